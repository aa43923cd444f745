<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Frmproduits
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblSousTitre = New System.Windows.Forms.Label()
        Me.lblTitrePrincipal = New System.Windows.Forms.Label()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.dgvProduits = New System.Windows.Forms.DataGridView()
        Me.sepSearch = New System.Windows.Forms.Panel()
        Me.pnlSearch = New System.Windows.Forms.Panel()
        Me.btnRechercher = New System.Windows.Forms.Button()
        Me.txtRecherche = New System.Windows.Forms.TextBox()
        Me.tblForm = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.txtCode = New System.Windows.Forms.TextBox()
        Me.lblNom = New System.Windows.Forms.Label()
        Me.txtNom = New System.Windows.Forms.TextBox()
        Me.lblCategorie = New System.Windows.Forms.Label()
        Me.cmbCategorie = New System.Windows.Forms.ComboBox()
        Me.lblFournisseur = New System.Windows.Forms.Label()
        Me.cmbFournisseur = New System.Windows.Forms.ComboBox()
        Me.lblTypeProduit = New System.Windows.Forms.Label()
        Me.cmbTypeProduit = New System.Windows.Forms.ComboBox()
        Me.lblPrixM2 = New System.Windows.Forms.Label()
        Me.nudPrixM2 = New System.Windows.Forms.NumericUpDown()
        Me.lblConsommable = New System.Windows.Forms.Label()
        Me.cmbConsommable = New System.Windows.Forms.ComboBox()
        Me.btnGererConsommables = New System.Windows.Forms.Button()
        Me.lblPrixAchat = New System.Windows.Forms.Label()
        Me.nudPrixAchat = New System.Windows.Forms.NumericUpDown()
        Me.lblPrixVente = New System.Windows.Forms.Label()
        Me.nudPrixVente = New System.Windows.Forms.NumericUpDown()
        Me.lblTVA = New System.Windows.Forms.Label()
        Me.nudTVA = New System.Windows.Forms.NumericUpDown()
        Me.lblUnite = New System.Windows.Forms.Label()
        Me.cmbUnite = New System.Windows.Forms.ComboBox()
        Me.lblStockActuel = New System.Windows.Forms.Label()
        Me.nudStockActuel = New System.Windows.Forms.NumericUpDown()
        Me.lblStockMin = New System.Windows.Forms.Label()
        Me.nudStockMin = New System.Windows.Forms.NumericUpDown()
        Me.lblOptions = New System.Windows.Forms.Label()
        Me.pnlOpt = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkPerissable = New System.Windows.Forms.CheckBox()
        Me.chkActif = New System.Windows.Forms.CheckBox()
        Me.lblDatePer = New System.Windows.Forms.Label()
        Me.dtpPeremption = New System.Windows.Forms.DateTimePicker()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.sepButtons = New System.Windows.Forms.Panel()
        Me.btnNouveau = New System.Windows.Forms.Button()
        Me.btnEnregistrer = New System.Windows.Forms.Button()
        Me.btnSupprimer = New System.Windows.Forms.Button()
        Me.btnFermer = New System.Windows.Forms.Button()
        Me.btnEtiquettes = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.pnlFormHeader = New System.Windows.Forms.Panel()
        Me.lblIdVal = New System.Windows.Forms.Label()
        Me.lblTitreFormulaire = New System.Windows.Forms.Label()
        Me.pnlHeader.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        CType(Me.dgvProduits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSearch.SuspendLayout()
        Me.tblForm.SuspendLayout()
        CType(Me.nudPrixM2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPrixAchat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPrixVente, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTVA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStockActuel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStockMin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOpt.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlFormHeader.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(10, 20, 80)
        Me.pnlHeader.Controls.Add(Me.lblSousTitre)
        Me.pnlHeader.Controls.Add(Me.lblTitrePrincipal)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(1200, 60)
        Me.pnlHeader.TabIndex = 0
        '
        'lblSousTitre
        '
        Me.lblSousTitre.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblSousTitre.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.lblSousTitre.ForeColor = System.Drawing.Color.FromArgb(130, 155, 215)
        Me.lblSousTitre.Location = New System.Drawing.Point(1045, 0)
        Me.lblSousTitre.Name = "lblSousTitre"
        Me.lblSousTitre.Padding = New System.Windows.Forms.Padding(0, 0, 14, 0)
        Me.lblSousTitre.Size = New System.Drawing.Size(155, 60)
        Me.lblSousTitre.TabIndex = 1
        Me.lblSousTitre.Text = "BrasavanPrint © 2026"
        Me.lblSousTitre.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTitrePrincipal
        '
        Me.lblTitrePrincipal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitrePrincipal.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitrePrincipal.ForeColor = System.Drawing.Color.White
        Me.lblTitrePrincipal.Location = New System.Drawing.Point(0, 0)
        Me.lblTitrePrincipal.Name = "lblTitrePrincipal"
        Me.lblTitrePrincipal.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        Me.lblTitrePrincipal.Size = New System.Drawing.Size(1200, 60)
        Me.lblTitrePrincipal.TabIndex = 0
        Me.lblTitrePrincipal.Text = "  📦  Gestion des Produits"
        Me.lblTitrePrincipal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'splitMain
        '
        Me.splitMain.BackColor = System.Drawing.Color.FromArgb(180, 195, 232)
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 60)
        Me.splitMain.Name = "splitMain"
        Me.splitMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.BackColor = System.Drawing.Color.White
        Me.splitMain.Panel1.Controls.Add(Me.dgvProduits)
        Me.splitMain.Panel1.Controls.Add(Me.sepSearch)
        Me.splitMain.Panel1.Controls.Add(Me.pnlSearch)
        Me.splitMain.Panel1MinSize = 80
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.BackColor = System.Drawing.Color.FromArgb(238, 241, 252)
        Me.splitMain.Panel2.Controls.Add(Me.tblForm)
        Me.splitMain.Panel2.Controls.Add(Me.pnlButtons)
        Me.splitMain.Panel2.Controls.Add(Me.pnlFormHeader)
        Me.splitMain.Panel2MinSize = 370
        Me.splitMain.Size = New System.Drawing.Size(1200, 720)
        Me.splitMain.SplitterDistance = 340
        Me.splitMain.SplitterWidth = 5
        Me.splitMain.TabIndex = 1
        '
        'dgvProduits
        '
        Me.dgvProduits.AllowUserToAddRows = False
        Me.dgvProduits.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(246, 248, 255)
        Me.dgvProduits.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvProduits.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvProduits.BackgroundColor = System.Drawing.Color.White
        Me.dgvProduits.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvProduits.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvProduits.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvProduits.ColumnHeadersHeight = 36
        Me.dgvProduits.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(100, 130, 250)
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvProduits.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvProduits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvProduits.EnableHeadersVisualStyles = False
        Me.dgvProduits.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.dgvProduits.GridColor = System.Drawing.Color.FromArgb(215, 224, 245)
        Me.dgvProduits.Location = New System.Drawing.Point(0, 53)
        Me.dgvProduits.MultiSelect = False
        Me.dgvProduits.Name = "dgvProduits"
        Me.dgvProduits.ReadOnly = True
        Me.dgvProduits.RowHeadersVisible = False
        Me.dgvProduits.RowTemplate.Height = 30
        Me.dgvProduits.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvProduits.Size = New System.Drawing.Size(1200, 287)
        Me.dgvProduits.TabIndex = 2
        '
        'sepSearch
        '
        Me.sepSearch.BackColor = System.Drawing.Color.FromArgb(205, 216, 242)
        Me.sepSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.sepSearch.Location = New System.Drawing.Point(0, 52)
        Me.sepSearch.Name = "sepSearch"
        Me.sepSearch.Size = New System.Drawing.Size(1200, 1)
        Me.sepSearch.TabIndex = 1
        '
        'pnlSearch
        '
        Me.pnlSearch.BackColor = System.Drawing.Color.FromArgb(245, 247, 254)
        Me.pnlSearch.Controls.Add(Me.btnRechercher)
        Me.pnlSearch.Controls.Add(Me.txtRecherche)
        Me.pnlSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSearch.Location = New System.Drawing.Point(0, 0)
        Me.pnlSearch.Name = "pnlSearch"
        Me.pnlSearch.Padding = New System.Windows.Forms.Padding(8)
        Me.pnlSearch.Size = New System.Drawing.Size(1200, 52)
        Me.pnlSearch.TabIndex = 0
        '
        'btnRechercher
        '
        Me.btnRechercher.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.btnRechercher.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRechercher.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRechercher.FlatAppearance.BorderSize = 0
        Me.btnRechercher.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRechercher.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnRechercher.ForeColor = System.Drawing.Color.White
        Me.btnRechercher.Location = New System.Drawing.Point(1075, 8)
        Me.btnRechercher.Name = "btnRechercher"
        Me.btnRechercher.Size = New System.Drawing.Size(117, 36)
        Me.btnRechercher.TabIndex = 1
        Me.btnRechercher.Text = "🔍  Chercher"
        Me.btnRechercher.UseVisualStyleBackColor = False
        '
        'txtRecherche
        '
        Me.txtRecherche.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtRecherche.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtRecherche.Location = New System.Drawing.Point(8, 8)
        Me.txtRecherche.Name = "txtRecherche"
        Me.txtRecherche.AccessibleDescription = "Rechercher par code ou nom de produit..."
        Me.txtRecherche.Size = New System.Drawing.Size(1184, 25)
        Me.txtRecherche.TabIndex = 0
        '
        'tblForm
        '
        Me.tblForm.AutoScroll = True
        Me.tblForm.BackColor = System.Drawing.Color.White
        Me.tblForm.ColumnCount = 4
        Me.tblForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 132.0!))
        Me.tblForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 132.0!))
        Me.tblForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblForm.Controls.Add(Me.lblCode, 0, 0)
        Me.tblForm.Controls.Add(Me.txtCode, 1, 0)
        Me.tblForm.Controls.Add(Me.lblNom, 2, 0)
        Me.tblForm.Controls.Add(Me.txtNom, 3, 0)
        Me.tblForm.Controls.Add(Me.lblCategorie, 0, 1)
        Me.tblForm.Controls.Add(Me.cmbCategorie, 1, 1)
        Me.tblForm.Controls.Add(Me.lblFournisseur, 2, 1)
        Me.tblForm.Controls.Add(Me.cmbFournisseur, 3, 1)
        Me.tblForm.Controls.Add(Me.lblTypeProduit, 0, 2)
        Me.tblForm.Controls.Add(Me.cmbTypeProduit, 1, 2)
        Me.tblForm.Controls.Add(Me.lblPrixM2, 2, 2)
        Me.tblForm.Controls.Add(Me.nudPrixM2, 3, 2)
        Me.tblForm.Controls.Add(Me.lblConsommable, 0, 3)
        Me.tblForm.Controls.Add(Me.cmbConsommable, 1, 3)
        Me.tblForm.Controls.Add(Me.btnGererConsommables, 2, 3)
        Me.tblForm.Controls.Add(Me.lblPrixAchat, 0, 4)
        Me.tblForm.Controls.Add(Me.nudPrixAchat, 1, 4)
        Me.tblForm.Controls.Add(Me.lblPrixVente, 2, 4)
        Me.tblForm.Controls.Add(Me.nudPrixVente, 3, 4)
        Me.tblForm.Controls.Add(Me.lblTVA, 0, 5)
        Me.tblForm.Controls.Add(Me.nudTVA, 1, 5)
        Me.tblForm.Controls.Add(Me.lblUnite, 2, 5)
        Me.tblForm.Controls.Add(Me.cmbUnite, 3, 5)
        Me.tblForm.Controls.Add(Me.lblStockActuel, 0, 6)
        Me.tblForm.Controls.Add(Me.nudStockActuel, 1, 6)
        Me.tblForm.Controls.Add(Me.lblStockMin, 2, 6)
        Me.tblForm.Controls.Add(Me.nudStockMin, 3, 6)
        Me.tblForm.Controls.Add(Me.lblOptions, 0, 7)
        Me.tblForm.Controls.Add(Me.pnlOpt, 1, 7)
        Me.tblForm.Controls.Add(Me.lblDatePer, 2, 7)
        Me.tblForm.Controls.Add(Me.dtpPeremption, 3, 7)
        Me.tblForm.Controls.Add(Me.lblDescription, 0, 8)
        Me.tblForm.Controls.Add(Me.txtDescription, 1, 8)
        Me.tblForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblForm.Location = New System.Drawing.Point(0, 38)
        Me.tblForm.Name = "tblForm"
        Me.tblForm.Padding = New System.Windows.Forms.Padding(16, 12, 16, 8)
        Me.tblForm.RowCount = 9
        Me.tblForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.tblForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.tblForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.tblForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.tblForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.tblForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.tblForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.tblForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.tblForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblForm.Size = New System.Drawing.Size(1200, 285)
        Me.tblForm.TabIndex = 2
        '
        'lblCode
        '
        Me.lblCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCode.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblCode.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblCode.Location = New System.Drawing.Point(19, 12)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblCode.Size = New System.Drawing.Size(126, 36)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "Code produit *"
        Me.lblCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCode
        '
        Me.txtCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCode.BackColor = System.Drawing.Color.FromArgb(252, 253, 255)
        Me.txtCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCode.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.txtCode.Location = New System.Drawing.Point(151, 15)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.AccessibleDescription = "Ex : PROD-001"
        Me.txtCode.Size = New System.Drawing.Size(446, 24)
        Me.txtCode.TabIndex = 1
        '
        'lblNom
        '
        Me.lblNom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNom.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblNom.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblNom.Location = New System.Drawing.Point(603, 12)
        Me.lblNom.Name = "lblNom"
        Me.lblNom.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblNom.Size = New System.Drawing.Size(126, 36)
        Me.lblNom.TabIndex = 2
        Me.lblNom.Text = "Nom du produit *"
        Me.lblNom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNom
        '
        Me.txtNom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNom.BackColor = System.Drawing.Color.FromArgb(252, 253, 255)
        Me.txtNom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNom.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.txtNom.Location = New System.Drawing.Point(735, 15)
        Me.txtNom.Name = "txtNom"
        Me.txtNom.AccessibleDescription = "Nom complet du produit"
        Me.txtNom.Size = New System.Drawing.Size(446, 24)
        Me.txtNom.TabIndex = 3
        '
        'lblCategorie
        '
        Me.lblCategorie.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCategorie.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblCategorie.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblCategorie.Location = New System.Drawing.Point(19, 48)
        Me.lblCategorie.Name = "lblCategorie"
        Me.lblCategorie.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblCategorie.Size = New System.Drawing.Size(126, 36)
        Me.lblCategorie.TabIndex = 4
        Me.lblCategorie.Text = "Catégorie :"
        Me.lblCategorie.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbCategorie
        '
        Me.cmbCategorie.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbCategorie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCategorie.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.cmbCategorie.Location = New System.Drawing.Point(151, 51)
        Me.cmbCategorie.Name = "cmbCategorie"
        Me.cmbCategorie.Size = New System.Drawing.Size(446, 25)
        Me.cmbCategorie.TabIndex = 5
        '
        'lblFournisseur
        '
        Me.lblFournisseur.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFournisseur.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblFournisseur.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblFournisseur.Location = New System.Drawing.Point(603, 48)
        Me.lblFournisseur.Name = "lblFournisseur"
        Me.lblFournisseur.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblFournisseur.Size = New System.Drawing.Size(126, 36)
        Me.lblFournisseur.TabIndex = 6
        Me.lblFournisseur.Text = "Fournisseur :"
        Me.lblFournisseur.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbFournisseur
        '
        Me.cmbFournisseur.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbFournisseur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFournisseur.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.cmbFournisseur.Location = New System.Drawing.Point(735, 51)
        Me.cmbFournisseur.Name = "cmbFournisseur"
        Me.cmbFournisseur.Size = New System.Drawing.Size(446, 25)
        Me.cmbFournisseur.TabIndex = 7
        '
        'lblTypeProduit
        '
        Me.lblTypeProduit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTypeProduit.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblTypeProduit.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblTypeProduit.Location = New System.Drawing.Point(19, 84)
        Me.lblTypeProduit.Name = "lblTypeProduit"
        Me.lblTypeProduit.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblTypeProduit.Size = New System.Drawing.Size(126, 36)
        Me.lblTypeProduit.TabIndex = 30
        Me.lblTypeProduit.Text = "Type de produit :"
        Me.lblTypeProduit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbTypeProduit
        '
        Me.cmbTypeProduit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbTypeProduit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTypeProduit.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.cmbTypeProduit.Items.AddRange(New Object() {"Article stocké", "Service au m² (bâche, vinyle…)", "Service à l'unité (photocopie…)"})
        Me.cmbTypeProduit.Location = New System.Drawing.Point(151, 87)
        Me.cmbTypeProduit.Name = "cmbTypeProduit"
        Me.cmbTypeProduit.Size = New System.Drawing.Size(446, 25)
        Me.cmbTypeProduit.TabIndex = 31
        '
        'lblPrixM2
        '
        Me.lblPrixM2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPrixM2.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblPrixM2.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblPrixM2.Location = New System.Drawing.Point(603, 84)
        Me.lblPrixM2.Name = "lblPrixM2"
        Me.lblPrixM2.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblPrixM2.Size = New System.Drawing.Size(126, 36)
        Me.lblPrixM2.TabIndex = 32
        Me.lblPrixM2.Text = "Prix au m² (FCFA) :"
        Me.lblPrixM2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudPrixM2
        '
        Me.nudPrixM2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudPrixM2.Enabled = False
        Me.nudPrixM2.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.nudPrixM2.Location = New System.Drawing.Point(735, 87)
        Me.nudPrixM2.Maximum = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.nudPrixM2.Name = "nudPrixM2"
        Me.nudPrixM2.Size = New System.Drawing.Size(446, 24)
        Me.nudPrixM2.TabIndex = 33
        Me.nudPrixM2.ThousandsSeparator = True
        '
        'lblConsommable
        '
        Me.lblConsommable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblConsommable.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblConsommable.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblConsommable.Location = New System.Drawing.Point(19, 120)
        Me.lblConsommable.Name = "lblConsommable"
        Me.lblConsommable.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblConsommable.Size = New System.Drawing.Size(126, 36)
        Me.lblConsommable.TabIndex = 34
        Me.lblConsommable.Text = "Consommable lié :"
        Me.lblConsommable.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbConsommable
        '
        Me.cmbConsommable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbConsommable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConsommable.Enabled = False
        Me.cmbConsommable.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.cmbConsommable.Location = New System.Drawing.Point(151, 123)
        Me.cmbConsommable.Name = "cmbConsommable"
        Me.cmbConsommable.Size = New System.Drawing.Size(446, 25)
        Me.cmbConsommable.TabIndex = 35
        '
        'btnGererConsommables
        '
        Me.btnGererConsommables.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnGererConsommables.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.tblForm.SetColumnSpan(Me.btnGererConsommables, 2)
        Me.btnGererConsommables.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGererConsommables.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnGererConsommables.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnGererConsommables.Location = New System.Drawing.Point(603, 124)
        Me.btnGererConsommables.Name = "btnGererConsommables"
        Me.btnGererConsommables.Size = New System.Drawing.Size(260, 28)
        Me.btnGererConsommables.TabIndex = 36
        Me.btnGererConsommables.Text = "🧻  Gérer les consommables…"
        Me.btnGererConsommables.UseVisualStyleBackColor = False
        '
        'lblPrixAchat
        '
        Me.lblPrixAchat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPrixAchat.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblPrixAchat.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblPrixAchat.Location = New System.Drawing.Point(19, 156)
        Me.lblPrixAchat.Name = "lblPrixAchat"
        Me.lblPrixAchat.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblPrixAchat.Size = New System.Drawing.Size(126, 36)
        Me.lblPrixAchat.TabIndex = 8
        Me.lblPrixAchat.Text = "Prix d'achat (DA) :"
        Me.lblPrixAchat.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudPrixAchat
        '
        Me.nudPrixAchat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudPrixAchat.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.nudPrixAchat.Location = New System.Drawing.Point(151, 159)
        Me.nudPrixAchat.Maximum = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.nudPrixAchat.Name = "nudPrixAchat"
        Me.nudPrixAchat.Size = New System.Drawing.Size(446, 24)
        Me.nudPrixAchat.TabIndex = 9
        Me.nudPrixAchat.ThousandsSeparator = True
        '
        'lblPrixVente
        '
        Me.lblPrixVente.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPrixVente.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblPrixVente.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblPrixVente.Location = New System.Drawing.Point(603, 156)
        Me.lblPrixVente.Name = "lblPrixVente"
        Me.lblPrixVente.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblPrixVente.Size = New System.Drawing.Size(126, 36)
        Me.lblPrixVente.TabIndex = 10
        Me.lblPrixVente.Text = "Prix de vente (DA) :"
        Me.lblPrixVente.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudPrixVente
        '
        Me.nudPrixVente.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudPrixVente.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.nudPrixVente.Location = New System.Drawing.Point(735, 159)
        Me.nudPrixVente.Maximum = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.nudPrixVente.Name = "nudPrixVente"
        Me.nudPrixVente.Size = New System.Drawing.Size(446, 24)
        Me.nudPrixVente.TabIndex = 11
        Me.nudPrixVente.ThousandsSeparator = True
        '
        'lblTVA
        '
        Me.lblTVA.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTVA.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblTVA.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblTVA.Location = New System.Drawing.Point(19, 192)
        Me.lblTVA.Name = "lblTVA"
        Me.lblTVA.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblTVA.Size = New System.Drawing.Size(126, 36)
        Me.lblTVA.TabIndex = 12
        Me.lblTVA.Text = "TVA (%) :"
        Me.lblTVA.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudTVA
        '
        Me.nudTVA.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudTVA.DecimalPlaces = 2
        Me.nudTVA.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.nudTVA.Location = New System.Drawing.Point(151, 195)
        Me.nudTVA.Name = "nudTVA"
        Me.nudTVA.Size = New System.Drawing.Size(446, 24)
        Me.nudTVA.TabIndex = 13
        '
        'lblUnite
        '
        Me.lblUnite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblUnite.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblUnite.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblUnite.Location = New System.Drawing.Point(603, 192)
        Me.lblUnite.Name = "lblUnite"
        Me.lblUnite.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblUnite.Size = New System.Drawing.Size(126, 36)
        Me.lblUnite.TabIndex = 14
        Me.lblUnite.Text = "Unité de mesure :"
        Me.lblUnite.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbUnite
        '
        Me.cmbUnite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbUnite.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.cmbUnite.Items.AddRange(New Object() {"unité", "kg", "g", "L", "mL", "m", "cm", "boîte", "carton", "sac", "pièce"})
        Me.cmbUnite.Location = New System.Drawing.Point(735, 195)
        Me.cmbUnite.Name = "cmbUnite"
        Me.cmbUnite.Size = New System.Drawing.Size(446, 25)
        Me.cmbUnite.TabIndex = 15
        Me.cmbUnite.Text = "unité"
        '
        'lblStockActuel
        '
        Me.lblStockActuel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStockActuel.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblStockActuel.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblStockActuel.Location = New System.Drawing.Point(19, 228)
        Me.lblStockActuel.Name = "lblStockActuel"
        Me.lblStockActuel.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblStockActuel.Size = New System.Drawing.Size(126, 36)
        Me.lblStockActuel.TabIndex = 16
        Me.lblStockActuel.Text = "Stock actuel :"
        Me.lblStockActuel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudStockActuel
        '
        Me.nudStockActuel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudStockActuel.DecimalPlaces = 3
        Me.nudStockActuel.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.nudStockActuel.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.nudStockActuel.Location = New System.Drawing.Point(151, 231)
        Me.nudStockActuel.Maximum = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.nudStockActuel.Name = "nudStockActuel"
        Me.nudStockActuel.Size = New System.Drawing.Size(446, 24)
        Me.nudStockActuel.TabIndex = 17
        Me.nudStockActuel.ThousandsSeparator = True
        '
        'lblStockMin
        '
        Me.lblStockMin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStockMin.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblStockMin.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblStockMin.Location = New System.Drawing.Point(603, 228)
        Me.lblStockMin.Name = "lblStockMin"
        Me.lblStockMin.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblStockMin.Size = New System.Drawing.Size(126, 36)
        Me.lblStockMin.TabIndex = 18
        Me.lblStockMin.Text = "Stock minimum :"
        Me.lblStockMin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudStockMin
        '
        Me.nudStockMin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudStockMin.DecimalPlaces = 3
        Me.nudStockMin.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.nudStockMin.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.nudStockMin.Location = New System.Drawing.Point(735, 231)
        Me.nudStockMin.Maximum = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.nudStockMin.Name = "nudStockMin"
        Me.nudStockMin.Size = New System.Drawing.Size(446, 24)
        Me.nudStockMin.TabIndex = 19
        Me.nudStockMin.ThousandsSeparator = True
        '
        'lblOptions
        '
        Me.lblOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblOptions.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblOptions.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblOptions.Location = New System.Drawing.Point(19, 264)
        Me.lblOptions.Name = "lblOptions"
        Me.lblOptions.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblOptions.Size = New System.Drawing.Size(126, 36)
        Me.lblOptions.TabIndex = 20
        Me.lblOptions.Text = "Options :"
        Me.lblOptions.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlOpt
        '
        Me.pnlOpt.BackColor = System.Drawing.Color.White
        Me.pnlOpt.Controls.Add(Me.chkPerissable)
        Me.pnlOpt.Controls.Add(Me.chkActif)
        Me.pnlOpt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlOpt.Location = New System.Drawing.Point(151, 267)
        Me.pnlOpt.Name = "pnlOpt"
        Me.pnlOpt.Padding = New System.Windows.Forms.Padding(0, 7, 0, 0)
        Me.pnlOpt.Size = New System.Drawing.Size(446, 30)
        Me.pnlOpt.TabIndex = 21
        Me.pnlOpt.WrapContents = False
        '
        'chkPerissable
        '
        Me.chkPerissable.AutoSize = True
        Me.chkPerissable.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.chkPerissable.Location = New System.Drawing.Point(0, 7)
        Me.chkPerissable.Margin = New System.Windows.Forms.Padding(0, 0, 22, 0)
        Me.chkPerissable.Name = "chkPerissable"
        Me.chkPerissable.Size = New System.Drawing.Size(82, 19)
        Me.chkPerissable.TabIndex = 0
        Me.chkPerissable.Text = " Périmable"
        '
        'chkActif
        '
        Me.chkActif.AutoSize = True
        Me.chkActif.Checked = True
        Me.chkActif.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkActif.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.chkActif.Location = New System.Drawing.Point(107, 10)
        Me.chkActif.Name = "chkActif"
        Me.chkActif.Size = New System.Drawing.Size(54, 19)
        Me.chkActif.TabIndex = 1
        Me.chkActif.Text = " Actif"
        '
        'lblDatePer
        '
        Me.lblDatePer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDatePer.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblDatePer.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblDatePer.Location = New System.Drawing.Point(603, 264)
        Me.lblDatePer.Name = "lblDatePer"
        Me.lblDatePer.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblDatePer.Size = New System.Drawing.Size(126, 36)
        Me.lblDatePer.TabIndex = 22
        Me.lblDatePer.Text = "Date péremption :"
        Me.lblDatePer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpPeremption
        '
        Me.dtpPeremption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtpPeremption.Enabled = False
        Me.dtpPeremption.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpPeremption.Location = New System.Drawing.Point(735, 267)
        Me.dtpPeremption.Name = "dtpPeremption"
        Me.dtpPeremption.Size = New System.Drawing.Size(446, 23)
        Me.dtpPeremption.TabIndex = 23
        '
        'lblDescription
        '
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDescription.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblDescription.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblDescription.Location = New System.Drawing.Point(19, 300)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblDescription.Size = New System.Drawing.Size(126, 1)
        Me.lblDescription.TabIndex = 24
        Me.lblDescription.Text = "Description :"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDescription
        '
        Me.txtDescription.BackColor = System.Drawing.Color.FromArgb(252, 253, 255)
        Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tblForm.SetColumnSpan(Me.txtDescription, 3)
        Me.txtDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDescription.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.txtDescription.Location = New System.Drawing.Point(151, 303)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.Size = New System.Drawing.Size(1030, 1)
        Me.txtDescription.TabIndex = 25
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.Color.White
        Me.pnlButtons.Controls.Add(Me.sepButtons)
        Me.pnlButtons.Controls.Add(Me.btnNouveau)
        Me.pnlButtons.Controls.Add(Me.btnEnregistrer)
        Me.pnlButtons.Controls.Add(Me.btnSupprimer)
        Me.pnlButtons.Controls.Add(Me.btnFermer)
        Me.pnlButtons.Controls.Add(Me.btnEtiquettes)
        Me.pnlButtons.Controls.Add(Me.lblStatus)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 323)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(1200, 52)
        Me.pnlButtons.TabIndex = 1
        '
        'sepButtons
        '
        Me.sepButtons.BackColor = System.Drawing.Color.FromArgb(195, 210, 238)
        Me.sepButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.sepButtons.Location = New System.Drawing.Point(0, 0)
        Me.sepButtons.Name = "sepButtons"
        Me.sepButtons.Size = New System.Drawing.Size(1200, 1)
        Me.sepButtons.TabIndex = 5
        '
        'btnNouveau
        '
        Me.btnNouveau.BackColor = System.Drawing.Color.FromArgb(34, 153, 84)
        Me.btnNouveau.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNouveau.FlatAppearance.BorderSize = 0
        Me.btnNouveau.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNouveau.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnNouveau.ForeColor = System.Drawing.Color.White
        Me.btnNouveau.Location = New System.Drawing.Point(10, 11)
        Me.btnNouveau.Name = "btnNouveau"
        Me.btnNouveau.Size = New System.Drawing.Size(115, 30)
        Me.btnNouveau.TabIndex = 0
        Me.btnNouveau.Text = "➕  Nouveau"
        Me.btnNouveau.UseVisualStyleBackColor = False
        '
        'btnEnregistrer
        '
        Me.btnEnregistrer.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.btnEnregistrer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnEnregistrer.FlatAppearance.BorderSize = 0
        Me.btnEnregistrer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEnregistrer.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnregistrer.ForeColor = System.Drawing.Color.White
        Me.btnEnregistrer.Location = New System.Drawing.Point(135, 11)
        Me.btnEnregistrer.Name = "btnEnregistrer"
        Me.btnEnregistrer.Size = New System.Drawing.Size(130, 30)
        Me.btnEnregistrer.TabIndex = 1
        Me.btnEnregistrer.Text = "💾  Enregistrer"
        Me.btnEnregistrer.UseVisualStyleBackColor = False
        '
        'btnSupprimer
        '
        Me.btnSupprimer.BackColor = System.Drawing.Color.FromArgb(185, 50, 40)
        Me.btnSupprimer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSupprimer.FlatAppearance.BorderSize = 0
        Me.btnSupprimer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSupprimer.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSupprimer.ForeColor = System.Drawing.Color.White
        Me.btnSupprimer.Location = New System.Drawing.Point(275, 11)
        Me.btnSupprimer.Name = "btnSupprimer"
        Me.btnSupprimer.Size = New System.Drawing.Size(115, 30)
        Me.btnSupprimer.TabIndex = 2
        Me.btnSupprimer.Text = "🗑  Supprimer"
        Me.btnSupprimer.UseVisualStyleBackColor = False
        '
        'btnFermer
        '
        Me.btnFermer.BackColor = System.Drawing.Color.FromArgb(108, 117, 125)
        Me.btnFermer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnFermer.FlatAppearance.BorderSize = 0
        Me.btnFermer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFermer.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnFermer.ForeColor = System.Drawing.Color.White
        Me.btnFermer.Location = New System.Drawing.Point(400, 11)
        Me.btnFermer.Name = "btnFermer"
        Me.btnFermer.Size = New System.Drawing.Size(95, 30)
        Me.btnFermer.TabIndex = 3
        Me.btnFermer.Text = "✖  Fermer"
        Me.btnFermer.UseVisualStyleBackColor = False
        '
        'btnEtiquettes
        '
        Me.btnEtiquettes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEtiquettes.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.btnEtiquettes.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnEtiquettes.FlatAppearance.BorderSize = 0
        Me.btnEtiquettes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEtiquettes.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnEtiquettes.ForeColor = System.Drawing.Color.White
        Me.btnEtiquettes.Location = New System.Drawing.Point(1060, 11)
        Me.btnEtiquettes.Name = "btnEtiquettes"
        Me.btnEtiquettes.Size = New System.Drawing.Size(130, 30)
        Me.btnEtiquettes.TabIndex = 4
        Me.btnEtiquettes.Text = "🏷  Étiquettes…"
        Me.btnEtiquettes.UseVisualStyleBackColor = False
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Italic)
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(90, 120, 180)
        Me.lblStatus.Location = New System.Drawing.Point(510, 17)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(26, 13)
        Me.lblStatus.TabIndex = 4
        Me.lblStatus.Text = "Prêt"
        '
        'pnlFormHeader
        '
        Me.pnlFormHeader.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.pnlFormHeader.Controls.Add(Me.lblIdVal)
        Me.pnlFormHeader.Controls.Add(Me.lblTitreFormulaire)
        Me.pnlFormHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFormHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlFormHeader.Name = "pnlFormHeader"
        Me.pnlFormHeader.Size = New System.Drawing.Size(1200, 38)
        Me.pnlFormHeader.TabIndex = 0
        '
        'lblIdVal
        '
        Me.lblIdVal.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblIdVal.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.lblIdVal.ForeColor = System.Drawing.Color.FromArgb(175, 200, 255)
        Me.lblIdVal.Location = New System.Drawing.Point(1065, 0)
        Me.lblIdVal.Name = "lblIdVal"
        Me.lblIdVal.Padding = New System.Windows.Forms.Padding(0, 0, 12, 0)
        Me.lblIdVal.Size = New System.Drawing.Size(135, 38)
        Me.lblIdVal.TabIndex = 1
        Me.lblIdVal.Text = "ID: Nouveau"
        Me.lblIdVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTitreFormulaire
        '
        Me.lblTitreFormulaire.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitreFormulaire.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitreFormulaire.ForeColor = System.Drawing.Color.White
        Me.lblTitreFormulaire.Location = New System.Drawing.Point(0, 0)
        Me.lblTitreFormulaire.Name = "lblTitreFormulaire"
        Me.lblTitreFormulaire.Size = New System.Drawing.Size(1200, 38)
        Me.lblTitreFormulaire.TabIndex = 0
        Me.lblTitreFormulaire.Text = "  ✏" & ChrW(&HFE0F) & "  Informations du produit"
        Me.lblTitreFormulaire.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Frmproduits
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(232, 236, 252)
        Me.ClientSize = New System.Drawing.Size(1200, 780)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(920, 640)
        Me.Name = "Frmproduits"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestion des Produits — BrasavanPrint"
        Me.pnlHeader.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        CType(Me.dgvProduits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSearch.ResumeLayout(False)
        Me.pnlSearch.PerformLayout()
        Me.tblForm.ResumeLayout(False)
        Me.tblForm.PerformLayout()
        CType(Me.nudPrixM2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPrixAchat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPrixVente, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTVA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStockActuel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStockMin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOpt.ResumeLayout(False)
        Me.pnlOpt.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        Me.pnlFormHeader.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblTitrePrincipal As System.Windows.Forms.Label
    Friend WithEvents lblSousTitre As System.Windows.Forms.Label
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlSearch As System.Windows.Forms.Panel
    Friend WithEvents txtRecherche As System.Windows.Forms.TextBox
    Friend WithEvents btnRechercher As System.Windows.Forms.Button
    Friend WithEvents sepSearch As System.Windows.Forms.Panel
    Friend WithEvents dgvProduits As System.Windows.Forms.DataGridView

    Friend WithEvents pnlFormHeader As System.Windows.Forms.Panel
    Friend WithEvents lblIdVal As System.Windows.Forms.Label
    Friend WithEvents lblTitreFormulaire As System.Windows.Forms.Label
    Friend WithEvents tblForm As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents lblNom As System.Windows.Forms.Label
    Friend WithEvents txtNom As System.Windows.Forms.TextBox
    Friend WithEvents lblCategorie As System.Windows.Forms.Label
    Friend WithEvents cmbCategorie As System.Windows.Forms.ComboBox
    Friend WithEvents lblFournisseur As System.Windows.Forms.Label
    Friend WithEvents cmbFournisseur As System.Windows.Forms.ComboBox
    Friend WithEvents lblTypeProduit As System.Windows.Forms.Label
    Friend WithEvents cmbTypeProduit As System.Windows.Forms.ComboBox
    Friend WithEvents lblPrixM2 As System.Windows.Forms.Label
    Friend WithEvents nudPrixM2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblConsommable As System.Windows.Forms.Label
    Friend WithEvents cmbConsommable As System.Windows.Forms.ComboBox
    Friend WithEvents btnGererConsommables As System.Windows.Forms.Button
    Friend WithEvents btnEtiquettes As System.Windows.Forms.Button
    Friend WithEvents lblPrixAchat As System.Windows.Forms.Label
    Friend WithEvents nudPrixAchat As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblPrixVente As System.Windows.Forms.Label
    Friend WithEvents nudPrixVente As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblTVA As System.Windows.Forms.Label
    Friend WithEvents nudTVA As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblUnite As System.Windows.Forms.Label
    Friend WithEvents cmbUnite As System.Windows.Forms.ComboBox
    Friend WithEvents lblStockActuel As System.Windows.Forms.Label
    Friend WithEvents nudStockActuel As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblStockMin As System.Windows.Forms.Label
    Friend WithEvents nudStockMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblOptions As System.Windows.Forms.Label
    Friend WithEvents pnlOpt As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents chkPerissable As System.Windows.Forms.CheckBox
    Friend WithEvents chkActif As System.Windows.Forms.CheckBox
    Friend WithEvents lblDatePer As System.Windows.Forms.Label
    Friend WithEvents dtpPeremption As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox

    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents sepButtons As System.Windows.Forms.Panel
    Friend WithEvents btnNouveau As System.Windows.Forms.Button
    Friend WithEvents btnEnregistrer As System.Windows.Forms.Button
    Friend WithEvents btnSupprimer As System.Windows.Forms.Button
    Friend WithEvents btnFermer As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label

End Class
