<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmApprovisionnement
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblTitre = New System.Windows.Forms.Label()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.tblChamps = New System.Windows.Forms.TableLayoutPanel()
        Me.lblNumeroLbl = New System.Windows.Forms.Label()
        Me.txtNumero = New System.Windows.Forms.TextBox()
        Me.lblFournisseurLbl = New System.Windows.Forms.Label()
        Me.cboFournisseur = New System.Windows.Forms.ComboBox()
        Me.lblDateLbl = New System.Windows.Forms.Label()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.lblStatutLbl = New System.Windows.Forms.Label()
        Me.lblStatut = New System.Windows.Forms.Label()
        Me.lblNotesLbl = New System.Windows.Forms.Label()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.pnlSommaire = New System.Windows.Forms.Panel()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.pnlBoutons = New System.Windows.Forms.Panel()
        Me.btnNouveau = New System.Windows.Forms.Button()
        Me.btnEnregistrer = New System.Windows.Forms.Button()
        Me.btnReceptionner = New System.Windows.Forms.Button()
        Me.btnSupprimerLigne = New System.Windows.Forms.Button()
        Me.btnFermer = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.pnlProduit = New System.Windows.Forms.Panel()
        Me.lblRechProd = New System.Windows.Forms.Label()
        Me.txtRechProd = New System.Windows.Forms.TextBox()
        Me.btnChercherProd = New System.Windows.Forms.Button()
        Me.lblQteCmd = New System.Windows.Forms.Label()
        Me.nudQteCmd = New System.Windows.Forms.NumericUpDown()
        Me.lblQteRec = New System.Windows.Forms.Label()
        Me.nudQteRec = New System.Windows.Forms.NumericUpDown()
        Me.lblPrixAchat = New System.Windows.Forms.Label()
        Me.nudPrixAchat = New System.Windows.Forms.NumericUpDown()
        Me.btnAjouterLigne = New System.Windows.Forms.Button()
        Me.lblProduitInfo = New System.Windows.Forms.Label()
        Me.pnlLignesLabel = New System.Windows.Forms.Panel()
        Me.lblLignesTitle = New System.Windows.Forms.Label()
        Me.dgvLignes = New System.Windows.Forms.DataGridView()
        Me.pnlHistoriqueLabel = New System.Windows.Forms.Panel()
        Me.lblHistoriqueTitle = New System.Windows.Forms.Label()
        Me.dgvHistorique = New System.Windows.Forms.DataGridView()
        Me.pnlHeader.SuspendLayout()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.tblChamps.SuspendLayout()
        Me.pnlSommaire.SuspendLayout()
        Me.pnlBoutons.SuspendLayout()
        Me.pnlProduit.SuspendLayout()
        CType(Me.nudQteCmd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudQteRec, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPrixAchat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLignesLabel.SuspendLayout()
        CType(Me.dgvLignes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHistoriqueLabel.SuspendLayout()
        CType(Me.dgvHistorique, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.lblTitre)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Height = 55
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.TabIndex = 0
        '
        'lblTitre
        '
        Me.lblTitre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitre.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitre.ForeColor = System.Drawing.Color.White
        Me.lblTitre.Name = "lblTitre"
        Me.lblTitre.Padding = New System.Windows.Forms.Padding(18, 0, 0, 0)
        Me.lblTitre.Text = "📦  Gestion des Approvisionnements"
        Me.lblTitre.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitMain.Name = "splitMain"
        Me.splitMain.SplitterWidth = 5
        Me.splitMain.TabIndex = 1
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(252, Byte), Integer))
        '
        'tblChamps
        '
        Me.tblChamps.ColumnCount = 2
        Me.tblChamps.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 108.0!))
        Me.tblChamps.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblChamps.Controls.Add(Me.lblNumeroLbl, 0, 0)
        Me.tblChamps.Controls.Add(Me.txtNumero, 1, 0)
        Me.tblChamps.Controls.Add(Me.lblFournisseurLbl, 0, 1)
        Me.tblChamps.Controls.Add(Me.cboFournisseur, 1, 1)
        Me.tblChamps.Controls.Add(Me.lblDateLbl, 0, 2)
        Me.tblChamps.Controls.Add(Me.dtpDate, 1, 2)
        Me.tblChamps.Controls.Add(Me.lblStatutLbl, 0, 3)
        Me.tblChamps.Controls.Add(Me.lblStatut, 1, 3)
        Me.tblChamps.Controls.Add(Me.lblNotesLbl, 0, 4)
        Me.tblChamps.Controls.Add(Me.txtNotes, 1, 4)
        Me.tblChamps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblChamps.Name = "tblChamps"
        Me.tblChamps.Padding = New System.Windows.Forms.Padding(10, 12, 10, 6)
        Me.tblChamps.RowCount = 5
        Me.tblChamps.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblChamps.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblChamps.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblChamps.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tblChamps.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblChamps.TabIndex = 0
        Dim largeurBouton, hauteurBouton As Integer
        '
        'Libellés des champs
        '
        Dim etiquettes As System.Windows.Forms.Label() = {Me.lblNumeroLbl, Me.lblFournisseurLbl, Me.lblDateLbl, Me.lblStatutLbl, Me.lblNotesLbl}
        For Each etiquette As System.Windows.Forms.Label In etiquettes
            etiquette.Dock = System.Windows.Forms.DockStyle.Fill
            etiquette.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            etiquette.ForeColor = System.Drawing.Color.FromArgb(CType(CType(75, Byte), Integer), CType(CType(95, Byte), Integer), CType(CType(135, Byte), Integer))
            etiquette.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Next
        Me.lblNumeroLbl.Text = "N° Appro :"
        Me.lblFournisseurLbl.Text = "Fournisseur :"
        Me.lblDateLbl.Text = "Date :"
        Me.lblStatutLbl.Text = "Statut :"
        Me.lblNotesLbl.Text = "Notes :"
        '
        'txtNumero
        '
        Me.txtNumero.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNumero.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.txtNumero.Name = "txtNumero"
        Me.txtNumero.ReadOnly = True
        Me.txtNumero.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(245, Byte), Integer))
        '
        'cboFournisseur
        '
        Me.cboFournisseur.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboFournisseur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFournisseur.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.cboFournisseur.Name = "cboFournisseur"
        '
        'dtpDate
        '
        Me.dtpDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDate.Name = "dtpDate"
        '
        'lblStatut
        '
        Me.lblStatut.AutoSize = False
        Me.lblStatut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStatut.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblStatut.ForeColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(36, Byte), Integer))
        Me.lblStatut.Name = "lblStatut"
        Me.lblStatut.Text = "Brouillon"
        Me.lblStatut.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNotes
        '
        Me.txtNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNotes.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'pnlSommaire
        '
        Me.pnlSommaire.BackColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.pnlSommaire.Controls.Add(Me.lblTotal)
        Me.pnlSommaire.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSommaire.Height = 40
        Me.pnlSommaire.Name = "pnlSommaire"
        Me.pnlSommaire.Padding = New System.Windows.Forms.Padding(12, 6, 12, 6)
        '
        'lblTotal
        '
        Me.lblTotal.AutoSize = False
        Me.lblTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotal.Font = New System.Drawing.Font("Segoe UI", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblTotal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(211, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Text = "Total : 0 FCFA"
        Me.lblTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlBoutons
        '
        Me.pnlBoutons.BackColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(23, Byte), Integer), CType(CType(42, Byte), Integer))
        Me.pnlBoutons.Controls.Add(Me.btnNouveau)
        Me.pnlBoutons.Controls.Add(Me.btnEnregistrer)
        Me.pnlBoutons.Controls.Add(Me.btnReceptionner)
        Me.pnlBoutons.Controls.Add(Me.btnSupprimerLigne)
        Me.pnlBoutons.Controls.Add(Me.btnFermer)
        Me.pnlBoutons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBoutons.Height = 255
        Me.pnlBoutons.Name = "pnlBoutons"
        Me.pnlBoutons.Padding = New System.Windows.Forms.Padding(10)
        largeurBouton = 268
        hauteurBouton = 42
        '
        'btnNouveau
        '
        Me.btnNouveau.BackColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.btnNouveau.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNouveau.FlatAppearance.BorderSize = 0
        Me.btnNouveau.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnNouveau.ForeColor = System.Drawing.Color.White
        Me.btnNouveau.Location = New System.Drawing.Point(10, 10)
        Me.btnNouveau.Name = "btnNouveau"
        Me.btnNouveau.Size = New System.Drawing.Size(largeurBouton, hauteurBouton)
        Me.btnNouveau.TabIndex = 0
        Me.btnNouveau.Text = "✚  Nouveau bon"
        Me.btnNouveau.UseVisualStyleBackColor = False
        '
        'btnEnregistrer
        '
        Me.btnEnregistrer.BackColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(99, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnEnregistrer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEnregistrer.FlatAppearance.BorderSize = 0
        Me.btnEnregistrer.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnregistrer.ForeColor = System.Drawing.Color.White
        Me.btnEnregistrer.Location = New System.Drawing.Point(10, 60)
        Me.btnEnregistrer.Name = "btnEnregistrer"
        Me.btnEnregistrer.Size = New System.Drawing.Size(largeurBouton, hauteurBouton)
        Me.btnEnregistrer.TabIndex = 1
        Me.btnEnregistrer.Text = "💾  Enregistrer (Brouillon)"
        Me.btnEnregistrer.UseVisualStyleBackColor = False
        '
        'btnReceptionner
        '
        Me.btnReceptionner.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(12, Byte), Integer))
        Me.btnReceptionner.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReceptionner.FlatAppearance.BorderSize = 0
        Me.btnReceptionner.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnReceptionner.ForeColor = System.Drawing.Color.White
        Me.btnReceptionner.Location = New System.Drawing.Point(10, 110)
        Me.btnReceptionner.Name = "btnReceptionner"
        Me.btnReceptionner.Size = New System.Drawing.Size(largeurBouton, hauteurBouton)
        Me.btnReceptionner.TabIndex = 2
        Me.btnReceptionner.Text = "✔  Réceptionner le stock"
        Me.btnReceptionner.UseVisualStyleBackColor = False
        '
        'btnSupprimerLigne
        '
        Me.btnSupprimerLigne.BackColor = System.Drawing.Color.FromArgb(CType(CType(185, Byte), Integer), CType(CType(28, Byte), Integer), CType(CType(28, Byte), Integer))
        Me.btnSupprimerLigne.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSupprimerLigne.FlatAppearance.BorderSize = 0
        Me.btnSupprimerLigne.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnSupprimerLigne.ForeColor = System.Drawing.Color.White
        Me.btnSupprimerLigne.Location = New System.Drawing.Point(10, 160)
        Me.btnSupprimerLigne.Name = "btnSupprimerLigne"
        Me.btnSupprimerLigne.Size = New System.Drawing.Size(largeurBouton, hauteurBouton)
        Me.btnSupprimerLigne.TabIndex = 3
        Me.btnSupprimerLigne.Text = "✖  Retirer la ligne sélectionnée"
        Me.btnSupprimerLigne.UseVisualStyleBackColor = False
        '
        'btnFermer
        '
        Me.btnFermer.BackColor = System.Drawing.Color.FromArgb(CType(CType(55, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(81, Byte), Integer))
        Me.btnFermer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFermer.FlatAppearance.BorderSize = 0
        Me.btnFermer.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnFermer.ForeColor = System.Drawing.Color.White
        Me.btnFermer.Location = New System.Drawing.Point(10, 205)
        Me.btnFermer.Name = "btnFermer"
        Me.btnFermer.Size = New System.Drawing.Size(largeurBouton, hauteurBouton)
        Me.btnFermer.TabIndex = 4
        Me.btnFermer.Text = "✕  Fermer"
        Me.btnFermer.UseVisualStyleBackColor = False
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = False
        Me.lblStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(16, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI", 8.5!)
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblStatus.Height = 24
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.lblStatus.Text = "Prêt"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.tblChamps)
        Me.splitMain.Panel1.Controls.Add(Me.pnlSommaire)
        Me.splitMain.Panel1.Controls.Add(Me.pnlBoutons)
        Me.splitMain.Panel1.Controls.Add(Me.lblStatus)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(248, Byte), Integer))
        '
        'pnlProduit
        '
        Me.pnlProduit.BackColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.pnlProduit.Controls.Add(Me.lblRechProd)
        Me.pnlProduit.Controls.Add(Me.txtRechProd)
        Me.pnlProduit.Controls.Add(Me.btnChercherProd)
        Me.pnlProduit.Controls.Add(Me.lblQteCmd)
        Me.pnlProduit.Controls.Add(Me.nudQteCmd)
        Me.pnlProduit.Controls.Add(Me.lblQteRec)
        Me.pnlProduit.Controls.Add(Me.nudQteRec)
        Me.pnlProduit.Controls.Add(Me.lblPrixAchat)
        Me.pnlProduit.Controls.Add(Me.nudPrixAchat)
        Me.pnlProduit.Controls.Add(Me.btnAjouterLigne)
        Me.pnlProduit.Controls.Add(Me.lblProduitInfo)
        Me.pnlProduit.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlProduit.Height = 75
        Me.pnlProduit.Name = "pnlProduit"
        Me.pnlProduit.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        '
        'lblRechProd
        '
        Me.lblRechProd.AutoSize = True
        Me.lblRechProd.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblRechProd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblRechProd.Location = New System.Drawing.Point(8, 10)
        Me.lblRechProd.Text = "Produit :"
        '
        'txtRechProd
        '
        Me.txtRechProd.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.txtRechProd.Location = New System.Drawing.Point(72, 7)
        Me.txtRechProd.Name = "txtRechProd"
        Me.txtRechProd.AccessibleDescription = "Code ou nom…"
        Me.txtRechProd.Size = New System.Drawing.Size(185, 23)
        '
        'btnChercherProd
        '
        Me.btnChercherProd.BackColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(99, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnChercherProd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChercherProd.FlatAppearance.BorderSize = 0
        Me.btnChercherProd.Font = New System.Drawing.Font("Segoe UI", 8.5!)
        Me.btnChercherProd.ForeColor = System.Drawing.Color.White
        Me.btnChercherProd.Location = New System.Drawing.Point(262, 6)
        Me.btnChercherProd.Name = "btnChercherProd"
        Me.btnChercherProd.Size = New System.Drawing.Size(78, 25)
        Me.btnChercherProd.Text = "Chercher"
        Me.btnChercherProd.UseVisualStyleBackColor = False
        '
        'lblQteCmd
        '
        Me.lblQteCmd.AutoSize = True
        Me.lblQteCmd.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblQteCmd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblQteCmd.Location = New System.Drawing.Point(348, 10)
        Me.lblQteCmd.Text = "Qté Cmd :"
        '
        'nudQteCmd
        '
        Me.nudQteCmd.DecimalPlaces = 3
        Me.nudQteCmd.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudQteCmd.Location = New System.Drawing.Point(425, 7)
        Me.nudQteCmd.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.nudQteCmd.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudQteCmd.Name = "nudQteCmd"
        Me.nudQteCmd.Size = New System.Drawing.Size(72, 23)
        Me.nudQteCmd.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudQteCmd.ThousandsSeparator = False
        '
        'lblQteRec
        '
        Me.lblQteRec.AutoSize = True
        Me.lblQteRec.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblQteRec.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblQteRec.Location = New System.Drawing.Point(504, 10)
        Me.lblQteRec.Text = "Qté Reçue :"
        '
        'nudQteRec
        '
        Me.nudQteRec.DecimalPlaces = 3
        Me.nudQteRec.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudQteRec.Location = New System.Drawing.Point(591, 7)
        Me.nudQteRec.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.nudQteRec.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudQteRec.Name = "nudQteRec"
        Me.nudQteRec.Size = New System.Drawing.Size(72, 23)
        Me.nudQteRec.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudQteRec.ThousandsSeparator = False
        '
        'lblPrixAchat
        '
        Me.lblPrixAchat.AutoSize = True
        Me.lblPrixAchat.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblPrixAchat.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblPrixAchat.Location = New System.Drawing.Point(670, 10)
        Me.lblPrixAchat.Text = "P.Achat :"
        '
        'nudPrixAchat
        '
        Me.nudPrixAchat.DecimalPlaces = 0
        Me.nudPrixAchat.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudPrixAchat.Location = New System.Drawing.Point(738, 7)
        Me.nudPrixAchat.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.nudPrixAchat.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudPrixAchat.Name = "nudPrixAchat"
        Me.nudPrixAchat.Size = New System.Drawing.Size(95, 23)
        Me.nudPrixAchat.ThousandsSeparator = True
        '
        'btnAjouterLigne
        '
        Me.btnAjouterLigne.BackColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.btnAjouterLigne.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAjouterLigne.FlatAppearance.BorderSize = 0
        Me.btnAjouterLigne.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnAjouterLigne.ForeColor = System.Drawing.Color.White
        Me.btnAjouterLigne.Location = New System.Drawing.Point(840, 5)
        Me.btnAjouterLigne.Name = "btnAjouterLigne"
        Me.btnAjouterLigne.Size = New System.Drawing.Size(105, 26)
        Me.btnAjouterLigne.Text = "+ Ajouter"
        Me.btnAjouterLigne.UseVisualStyleBackColor = False
        '
        'lblProduitInfo
        '
        Me.lblProduitInfo.AutoSize = False
        Me.lblProduitInfo.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Italic)
        Me.lblProduitInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.lblProduitInfo.Location = New System.Drawing.Point(8, 38)
        Me.lblProduitInfo.Name = "lblProduitInfo"
        Me.lblProduitInfo.Size = New System.Drawing.Size(950, 20)
        Me.lblProduitInfo.Text = "── Sélectionnez un produit ──"
        '
        'pnlLignesLabel
        '
        Me.pnlLignesLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(25, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.pnlLignesLabel.Controls.Add(Me.lblLignesTitle)
        Me.pnlLignesLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLignesLabel.Height = 22
        Me.pnlLignesLabel.Name = "pnlLignesLabel"
        '
        'lblLignesTitle
        '
        Me.lblLignesTitle.AutoSize = False
        Me.lblLignesTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLignesTitle.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblLignesTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.lblLignesTitle.Name = "lblLignesTitle"
        Me.lblLignesTitle.Padding = New System.Windows.Forms.Padding(8, 0, 0, 0)
        Me.lblLignesTitle.Text = "Lignes de la commande en cours :"
        Me.lblLignesTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgvLignes
        '
        Me.dgvLignes.AllowUserToAddRows = False
        Me.dgvLignes.AllowUserToDeleteRows = False
        Me.dgvLignes.BackgroundColor = System.Drawing.Color.White
        Me.dgvLignes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLignes.ColumnHeadersDefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(99, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgvLignes.ColumnHeadersDefaultCellStyle.ForeColor = System.Drawing.Color.White
        Me.dgvLignes.ColumnHeadersDefaultCellStyle.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.dgvLignes.EnableHeadersVisualStyles = False
        Me.dgvLignes.Dock = System.Windows.Forms.DockStyle.Top
        Me.dgvLignes.Height = 220
        Me.dgvLignes.MultiSelect = False
        Me.dgvLignes.Name = "dgvLignes"
        Me.dgvLignes.ReadOnly = True
        Me.dgvLignes.RowHeadersVisible = False
        Me.dgvLignes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'pnlHistoriqueLabel
        '
        Me.pnlHistoriqueLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(25, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.pnlHistoriqueLabel.Controls.Add(Me.lblHistoriqueTitle)
        Me.pnlHistoriqueLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHistoriqueLabel.Height = 22
        Me.pnlHistoriqueLabel.Name = "pnlHistoriqueLabel"
        '
        'lblHistoriqueTitle
        '
        Me.lblHistoriqueTitle.AutoSize = False
        Me.lblHistoriqueTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblHistoriqueTitle.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblHistoriqueTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.lblHistoriqueTitle.Name = "lblHistoriqueTitle"
        Me.lblHistoriqueTitle.Padding = New System.Windows.Forms.Padding(8, 0, 0, 0)
        Me.lblHistoriqueTitle.Text = "Historique des approvisionnements (50 derniers) — Double-clic pour charger :"
        Me.lblHistoriqueTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgvHistorique
        '
        Me.dgvHistorique.AllowUserToAddRows = False
        Me.dgvHistorique.AllowUserToDeleteRows = False
        Me.dgvHistorique.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.dgvHistorique.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvHistorique.ColumnHeadersDefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.dgvHistorique.ColumnHeadersDefaultCellStyle.ForeColor = System.Drawing.Color.White
        Me.dgvHistorique.ColumnHeadersDefaultCellStyle.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.dgvHistorique.EnableHeadersVisualStyles = False
        Me.dgvHistorique.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvHistorique.MultiSelect = False
        Me.dgvHistorique.Name = "dgvHistorique"
        Me.dgvHistorique.ReadOnly = True
        Me.dgvHistorique.RowHeadersVisible = False
        Me.dgvHistorique.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.dgvHistorique)
        Me.splitMain.Panel2.Controls.Add(Me.pnlHistoriqueLabel)
        Me.splitMain.Panel2.Controls.Add(Me.dgvLignes)
        Me.splitMain.Panel2.Controls.Add(Me.pnlLignesLabel)
        Me.splitMain.Panel2.Controls.Add(Me.pnlProduit)
        '
        'FrmApprovisionnement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1100, 700)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.pnlHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "FrmApprovisionnement"
        Me.Text = "Gestion des Approvisionnements"
        Me.pnlHeader.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        Me.splitMain.ResumeLayout(False)
        Me.tblChamps.ResumeLayout(False)
        Me.tblChamps.PerformLayout()
        Me.pnlSommaire.ResumeLayout(False)
        Me.pnlBoutons.ResumeLayout(False)
        Me.pnlProduit.ResumeLayout(False)
        Me.pnlProduit.PerformLayout()
        CType(Me.nudQteCmd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudQteRec, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPrixAchat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLignesLabel.ResumeLayout(False)
        CType(Me.dgvLignes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHistoriqueLabel.ResumeLayout(False)
        CType(Me.dgvHistorique, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblTitre As System.Windows.Forms.Label
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents tblChamps As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblNumeroLbl As System.Windows.Forms.Label
    Friend WithEvents txtNumero As System.Windows.Forms.TextBox
    Friend WithEvents lblFournisseurLbl As System.Windows.Forms.Label
    Friend WithEvents cboFournisseur As System.Windows.Forms.ComboBox
    Friend WithEvents lblDateLbl As System.Windows.Forms.Label
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblStatutLbl As System.Windows.Forms.Label
    Friend WithEvents lblStatut As System.Windows.Forms.Label
    Friend WithEvents lblNotesLbl As System.Windows.Forms.Label
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents pnlSommaire As System.Windows.Forms.Panel
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents pnlBoutons As System.Windows.Forms.Panel
    Friend WithEvents btnNouveau As System.Windows.Forms.Button
    Friend WithEvents btnEnregistrer As System.Windows.Forms.Button
    Friend WithEvents btnReceptionner As System.Windows.Forms.Button
    Friend WithEvents btnSupprimerLigne As System.Windows.Forms.Button
    Friend WithEvents btnFermer As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents pnlProduit As System.Windows.Forms.Panel
    Friend WithEvents lblRechProd As System.Windows.Forms.Label
    Friend WithEvents txtRechProd As System.Windows.Forms.TextBox
    Friend WithEvents btnChercherProd As System.Windows.Forms.Button
    Friend WithEvents lblQteCmd As System.Windows.Forms.Label
    Friend WithEvents nudQteCmd As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblQteRec As System.Windows.Forms.Label
    Friend WithEvents nudQteRec As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblPrixAchat As System.Windows.Forms.Label
    Friend WithEvents nudPrixAchat As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnAjouterLigne As System.Windows.Forms.Button
    Friend WithEvents lblProduitInfo As System.Windows.Forms.Label
    Friend WithEvents pnlLignesLabel As System.Windows.Forms.Panel
    Friend WithEvents lblLignesTitle As System.Windows.Forms.Label
    Friend WithEvents dgvLignes As System.Windows.Forms.DataGridView
    Friend WithEvents pnlHistoriqueLabel As System.Windows.Forms.Panel
    Friend WithEvents lblHistoriqueTitle As System.Windows.Forms.Label
    Friend WithEvents dgvHistorique As System.Windows.Forms.DataGridView

End Class
