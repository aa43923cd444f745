<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmCategories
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
        Me.dgvCategories = New System.Windows.Forms.DataGridView()
        Me.sepSearch = New System.Windows.Forms.Panel()
        Me.pnlSearch = New System.Windows.Forms.Panel()
        Me.btnRechercher = New System.Windows.Forms.Button()
        Me.txtRecherche = New System.Windows.Forms.TextBox()
        Me.tblForm = New System.Windows.Forms.TableLayoutPanel()
        Me.lblNom = New System.Windows.Forms.Label()
        Me.txtNom = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.lblNbProduits = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.sepButtons = New System.Windows.Forms.Panel()
        Me.btnNouveau = New System.Windows.Forms.Button()
        Me.btnEnregistrer = New System.Windows.Forms.Button()
        Me.btnSupprimer = New System.Windows.Forms.Button()
        Me.btnFermer = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.pnlFormHeader = New System.Windows.Forms.Panel()
        Me.lblIdVal = New System.Windows.Forms.Label()
        Me.lblTitreFormulaire = New System.Windows.Forms.Label()
        Me.pnlHeader.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        CType(Me.dgvCategories, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSearch.SuspendLayout()
        Me.tblForm.SuspendLayout()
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
        Me.pnlHeader.Size = New System.Drawing.Size(900, 60)
        Me.pnlHeader.TabIndex = 0
        '
        'lblSousTitre
        '
        Me.lblSousTitre.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblSousTitre.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.lblSousTitre.ForeColor = System.Drawing.Color.FromArgb(130, 155, 215)
        Me.lblSousTitre.Location = New System.Drawing.Point(745, 0)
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
        Me.lblTitrePrincipal.Size = New System.Drawing.Size(900, 60)
        Me.lblTitrePrincipal.TabIndex = 0
        Me.lblTitrePrincipal.Text = "  🗂  Gestion des Catégories"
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
        Me.splitMain.Panel1.Controls.Add(Me.dgvCategories)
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
        Me.splitMain.Panel2MinSize = 240
        Me.splitMain.Size = New System.Drawing.Size(900, 600)
        Me.splitMain.SplitterDistance = 300
        Me.splitMain.SplitterWidth = 5
        Me.splitMain.TabIndex = 1
        '
        'dgvCategories
        '
        Me.dgvCategories.AllowUserToAddRows = False
        Me.dgvCategories.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(246, 248, 255)
        Me.dgvCategories.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvCategories.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvCategories.BackgroundColor = System.Drawing.Color.White
        Me.dgvCategories.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvCategories.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCategories.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvCategories.ColumnHeadersHeight = 36
        Me.dgvCategories.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(100, 130, 250)
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvCategories.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvCategories.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvCategories.EnableHeadersVisualStyles = False
        Me.dgvCategories.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.dgvCategories.GridColor = System.Drawing.Color.FromArgb(215, 224, 245)
        Me.dgvCategories.Location = New System.Drawing.Point(0, 53)
        Me.dgvCategories.MultiSelect = False
        Me.dgvCategories.Name = "dgvCategories"
        Me.dgvCategories.ReadOnly = True
        Me.dgvCategories.RowHeadersVisible = False
        Me.dgvCategories.RowTemplate.Height = 30
        Me.dgvCategories.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvCategories.Size = New System.Drawing.Size(900, 247)
        Me.dgvCategories.TabIndex = 2
        '
        'sepSearch
        '
        Me.sepSearch.BackColor = System.Drawing.Color.FromArgb(205, 216, 242)
        Me.sepSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.sepSearch.Location = New System.Drawing.Point(0, 52)
        Me.sepSearch.Name = "sepSearch"
        Me.sepSearch.Size = New System.Drawing.Size(900, 1)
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
        Me.pnlSearch.Size = New System.Drawing.Size(900, 52)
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
        Me.btnRechercher.Location = New System.Drawing.Point(775, 8)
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
        Me.txtRecherche.AccessibleDescription = "Rechercher une catégorie..."
        Me.txtRecherche.Size = New System.Drawing.Size(884, 25)
        Me.txtRecherche.TabIndex = 0
        '
        'tblForm
        '
        Me.tblForm.BackColor = System.Drawing.Color.White
        Me.tblForm.ColumnCount = 2
        Me.tblForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.tblForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblForm.Controls.Add(Me.lblNom, 0, 0)
        Me.tblForm.Controls.Add(Me.txtNom, 1, 0)
        Me.tblForm.Controls.Add(Me.lblDescription, 0, 1)
        Me.tblForm.Controls.Add(Me.txtDescription, 1, 1)
        Me.tblForm.Controls.Add(Me.lblNbProduits, 0, 2)
        Me.tblForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblForm.Location = New System.Drawing.Point(0, 38)
        Me.tblForm.Name = "tblForm"
        Me.tblForm.Padding = New System.Windows.Forms.Padding(16, 12, 16, 8)
        Me.tblForm.RowCount = 3
        Me.tblForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 42.0!))
        Me.tblForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.tblForm.Size = New System.Drawing.Size(900, 205)
        Me.tblForm.TabIndex = 2
        '
        'lblNom
        '
        Me.lblNom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNom.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblNom.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblNom.Location = New System.Drawing.Point(19, 12)
        Me.lblNom.Name = "lblNom"
        Me.lblNom.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblNom.Size = New System.Drawing.Size(134, 42)
        Me.lblNom.TabIndex = 0
        Me.lblNom.Text = "Nom catégorie *"
        Me.lblNom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNom
        '
        Me.txtNom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNom.BackColor = System.Drawing.Color.FromArgb(252, 253, 255)
        Me.txtNom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNom.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.txtNom.Location = New System.Drawing.Point(159, 15)
        Me.txtNom.MaxLength = 100
        Me.txtNom.Name = "txtNom"
        Me.txtNom.AccessibleDescription = "Ex : Boissons, Alimentaire, Cosmétiques..."
        Me.txtNom.Size = New System.Drawing.Size(722, 24)
        Me.txtNom.TabIndex = 1
        '
        'lblDescription
        '
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDescription.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblDescription.ForeColor = System.Drawing.Color.FromArgb(44, 62, 128)
        Me.lblDescription.Location = New System.Drawing.Point(19, 54)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Padding = New System.Windows.Forms.Padding(0, 6, 8, 0)
        Me.lblDescription.Size = New System.Drawing.Size(134, 117)
        Me.lblDescription.TabIndex = 2
        Me.lblDescription.Text = "Description :"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDescription
        '
        Me.txtDescription.BackColor = System.Drawing.Color.FromArgb(252, 253, 255)
        Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDescription.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.txtDescription.Location = New System.Drawing.Point(159, 57)
        Me.txtDescription.MaxLength = 500
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.Size = New System.Drawing.Size(722, 111)
        Me.txtDescription.TabIndex = 3
        '
        'lblNbProduits
        '
        Me.tblForm.SetColumnSpan(Me.lblNbProduits, 2)
        Me.lblNbProduits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNbProduits.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Italic)
        Me.lblNbProduits.ForeColor = System.Drawing.Color.FromArgb(90, 120, 180)
        Me.lblNbProduits.Location = New System.Drawing.Point(19, 171)
        Me.lblNbProduits.Name = "lblNbProduits"
        Me.lblNbProduits.Padding = New System.Windows.Forms.Padding(144, 0, 0, 0)
        Me.lblNbProduits.Size = New System.Drawing.Size(862, 26)
        Me.lblNbProduits.TabIndex = 4
        Me.lblNbProduits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.Color.White
        Me.pnlButtons.Controls.Add(Me.sepButtons)
        Me.pnlButtons.Controls.Add(Me.btnNouveau)
        Me.pnlButtons.Controls.Add(Me.btnEnregistrer)
        Me.pnlButtons.Controls.Add(Me.btnSupprimer)
        Me.pnlButtons.Controls.Add(Me.btnFermer)
        Me.pnlButtons.Controls.Add(Me.lblStatus)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 243)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(900, 52)
        Me.pnlButtons.TabIndex = 1
        '
        'sepButtons
        '
        Me.sepButtons.BackColor = System.Drawing.Color.FromArgb(195, 210, 238)
        Me.sepButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.sepButtons.Location = New System.Drawing.Point(0, 0)
        Me.sepButtons.Name = "sepButtons"
        Me.sepButtons.Size = New System.Drawing.Size(900, 1)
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
        Me.pnlFormHeader.Size = New System.Drawing.Size(900, 38)
        Me.pnlFormHeader.TabIndex = 0
        '
        'lblIdVal
        '
        Me.lblIdVal.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblIdVal.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.lblIdVal.ForeColor = System.Drawing.Color.FromArgb(175, 200, 255)
        Me.lblIdVal.Location = New System.Drawing.Point(765, 0)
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
        Me.lblTitreFormulaire.Size = New System.Drawing.Size(900, 38)
        Me.lblTitreFormulaire.TabIndex = 0
        Me.lblTitreFormulaire.Text = "  📝  Informations de la catégorie"
        Me.lblTitreFormulaire.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FrmCategories
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(232, 236, 252)
        Me.ClientSize = New System.Drawing.Size(900, 660)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(720, 540)
        Me.Name = "FrmCategories"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestion des Catégories — BrasavanPrint"
        Me.pnlHeader.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        CType(Me.dgvCategories, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSearch.ResumeLayout(False)
        Me.pnlSearch.PerformLayout()
        Me.tblForm.ResumeLayout(False)
        Me.tblForm.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        Me.pnlFormHeader.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents pnlHeader As Panel
    Friend WithEvents lblTitrePrincipal As Label
    Friend WithEvents lblSousTitre As Label
    Friend WithEvents splitMain As SplitContainer
    Friend WithEvents pnlSearch As Panel
    Friend WithEvents txtRecherche As TextBox
    Friend WithEvents btnRechercher As Button
    Friend WithEvents sepSearch As Panel
    Friend WithEvents dgvCategories As DataGridView
    Friend WithEvents pnlFormHeader As Panel
    Friend WithEvents lblIdVal As Label
    Friend WithEvents lblTitreFormulaire As Label
    Friend WithEvents tblForm As TableLayoutPanel
    Friend WithEvents lblNom As Label
    Friend WithEvents txtNom As TextBox
    Friend WithEvents lblDescription As Label
    Friend WithEvents txtDescription As TextBox
    Friend WithEvents lblNbProduits As Label
    Friend WithEvents pnlButtons As Panel
    Friend WithEvents sepButtons As Panel
    Friend WithEvents btnNouveau As Button
    Friend WithEvents btnEnregistrer As Button
    Friend WithEvents btnSupprimer As Button
    Friend WithEvents btnFermer As Button
    Friend WithEvents lblStatus As Label
End Class
