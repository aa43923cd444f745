<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFournisseurs
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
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
        Me.PnlHeader = New System.Windows.Forms.Panel()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.lblTitre = New System.Windows.Forms.Label()
        Me.SplitMain = New System.Windows.Forms.SplitContainer()
        Me.dgvFournisseurs = New System.Windows.Forms.DataGridView()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.PnlRecherche = New System.Windows.Forms.Panel()
        Me.btnRechercher = New System.Windows.Forms.Button()
        Me.txtRecherche = New System.Windows.Forms.TextBox()
        Me.lblRecherche = New System.Windows.Forms.Label()
        Me.PnlBoutons = New System.Windows.Forms.Panel()
        Me.btnFermer = New System.Windows.Forms.Button()
        Me.btnSupprimer = New System.Windows.Forms.Button()
        Me.btnEnregistrer = New System.Windows.Forms.Button()
        Me.btnNouveau = New System.Windows.Forms.Button()
        Me.PnlForm = New System.Windows.Forms.Panel()
        Me.tblLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.lblNom = New System.Windows.Forms.Label()
        Me.txtNom = New System.Windows.Forms.TextBox()
        Me.lblContact = New System.Windows.Forms.Label()
        Me.txtContact = New System.Windows.Forms.TextBox()
        Me.lblTelephone = New System.Windows.Forms.Label()
        Me.txtTelephone = New System.Windows.Forms.TextBox()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.lblAdresse = New System.Windows.Forms.Label()
        Me.txtAdresse = New System.Windows.Forms.TextBox()
        Me.lblVille = New System.Windows.Forms.Label()
        Me.txtVille = New System.Windows.Forms.TextBox()
        Me.lblPays = New System.Windows.Forms.Label()
        Me.txtPays = New System.Windows.Forms.TextBox()
        Me.lblIdVal = New System.Windows.Forms.Label()
        Me.lblFormTitre = New System.Windows.Forms.Label()
        Me.PnlHeader.SuspendLayout()
        CType(Me.SplitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitMain.Panel1.SuspendLayout()
        Me.SplitMain.Panel2.SuspendLayout()
        Me.SplitMain.SuspendLayout()
        CType(Me.dgvFournisseurs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlRecherche.SuspendLayout()
        Me.PnlBoutons.SuspendLayout()
        Me.PnlForm.SuspendLayout()
        Me.tblLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlHeader
        '
        Me.PnlHeader.BackColor = System.Drawing.Color.FromArgb(15, 23, 42)
        Me.PnlHeader.Controls.Add(Me.lblCopyright)
        Me.PnlHeader.Controls.Add(Me.lblTitre)
        Me.PnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.PnlHeader.Name = "PnlHeader"
        Me.PnlHeader.Size = New System.Drawing.Size(960, 56)
        Me.PnlHeader.TabIndex = 1
        '
        'lblCopyright
        '
        Me.lblCopyright.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCopyright.AutoSize = True
        Me.lblCopyright.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.lblCopyright.ForeColor = System.Drawing.Color.FromArgb(100, 116, 139)
        Me.lblCopyright.Location = New System.Drawing.Point(840, 20)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(101, 13)
        Me.lblCopyright.TabIndex = 0
        Me.lblCopyright.Text = "BrasavanPrint © 2026"
        '
        'lblTitre
        '
        Me.lblTitre.AutoSize = True
        Me.lblTitre.Font = New System.Drawing.Font("Segoe UI", 15.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitre.ForeColor = System.Drawing.Color.White
        Me.lblTitre.Location = New System.Drawing.Point(16, 10)
        Me.lblTitre.Name = "lblTitre"
        Me.lblTitre.Size = New System.Drawing.Size(258, 28)
        Me.lblTitre.TabIndex = 1
        Me.lblTitre.Text = "  Gestion des Fournisseurs"
        '
        'SplitMain
        '
        Me.SplitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitMain.Location = New System.Drawing.Point(0, 56)
        Me.SplitMain.Name = "SplitMain"
        '
        'SplitMain.Panel1
        '
        Me.SplitMain.Panel1.Controls.Add(Me.dgvFournisseurs)
        Me.SplitMain.Panel1.Controls.Add(Me.lblStatus)
        Me.SplitMain.Panel1.Controls.Add(Me.PnlRecherche)
        Me.SplitMain.Panel1MinSize = 120
        '
        'SplitMain.Panel2
        '
        Me.SplitMain.Panel2.Controls.Add(Me.PnlBoutons)
        Me.SplitMain.Panel2.Controls.Add(Me.PnlForm)
        Me.SplitMain.Panel2MinSize = 280
        Me.SplitMain.Size = New System.Drawing.Size(960, 630)
        Me.SplitMain.SplitterDistance = 340
        Me.SplitMain.SplitterWidth = 5
        Me.SplitMain.TabIndex = 0
        '
        'dgvFournisseurs
        '
        Me.dgvFournisseurs.AllowUserToAddRows = False
        Me.dgvFournisseurs.AllowUserToDeleteRows = False
        Me.dgvFournisseurs.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvFournisseurs.BackgroundColor = System.Drawing.Color.White
        Me.dgvFournisseurs.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvFournisseurs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFournisseurs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFournisseurs.Location = New System.Drawing.Point(0, 46)
        Me.dgvFournisseurs.Name = "dgvFournisseurs"
        Me.dgvFournisseurs.ReadOnly = True
        Me.dgvFournisseurs.RowHeadersVisible = False
        Me.dgvFournisseurs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvFournisseurs.Size = New System.Drawing.Size(340, 560)
        Me.dgvFournisseurs.TabIndex = 0
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.FromArgb(241, 245, 249)
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Italic)
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.lblStatus.Location = New System.Drawing.Point(0, 606)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Padding = New System.Windows.Forms.Padding(8, 0, 0, 0)
        Me.lblStatus.Size = New System.Drawing.Size(340, 24)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = "0 fournisseur(s)"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PnlRecherche
        '
        Me.PnlRecherche.BackColor = System.Drawing.Color.FromArgb(248, 250, 252)
        Me.PnlRecherche.Controls.Add(Me.btnRechercher)
        Me.PnlRecherche.Controls.Add(Me.txtRecherche)
        Me.PnlRecherche.Controls.Add(Me.lblRecherche)
        Me.PnlRecherche.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlRecherche.Location = New System.Drawing.Point(0, 0)
        Me.PnlRecherche.Name = "PnlRecherche"
        Me.PnlRecherche.Padding = New System.Windows.Forms.Padding(8, 8, 8, 4)
        Me.PnlRecherche.Size = New System.Drawing.Size(340, 46)
        Me.PnlRecherche.TabIndex = 2
        '
        'btnRechercher
        '
        Me.btnRechercher.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.btnRechercher.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRechercher.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnRechercher.ForeColor = System.Drawing.Color.White
        Me.btnRechercher.Location = New System.Drawing.Point(244, 9)
        Me.btnRechercher.Name = "btnRechercher"
        Me.btnRechercher.Size = New System.Drawing.Size(90, 27)
        Me.btnRechercher.TabIndex = 0
        Me.btnRechercher.Text = "Chercher"
        Me.btnRechercher.UseVisualStyleBackColor = False
        '
        'txtRecherche
        '
        Me.txtRecherche.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtRecherche.Location = New System.Drawing.Point(100, 10)
        Me.txtRecherche.Name = "txtRecherche"
        Me.txtRecherche.AccessibleDescription = "Nom du fournisseur..."
        Me.txtRecherche.Size = New System.Drawing.Size(136, 25)
        Me.txtRecherche.TabIndex = 1
        '
        'lblRecherche
        '
        Me.lblRecherche.AutoSize = True
        Me.lblRecherche.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblRecherche.ForeColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.lblRecherche.Location = New System.Drawing.Point(12, 14)
        Me.lblRecherche.Name = "lblRecherche"
        Me.lblRecherche.Size = New System.Drawing.Size(72, 15)
        Me.lblRecherche.TabIndex = 2
        Me.lblRecherche.Text = "Rechercher :"
        '
        'PnlBoutons
        '
        Me.PnlBoutons.BackColor = System.Drawing.Color.FromArgb(30, 41, 59)
        Me.PnlBoutons.Controls.Add(Me.btnFermer)
        Me.PnlBoutons.Controls.Add(Me.btnSupprimer)
        Me.PnlBoutons.Controls.Add(Me.btnEnregistrer)
        Me.PnlBoutons.Controls.Add(Me.btnNouveau)
        Me.PnlBoutons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlBoutons.Location = New System.Drawing.Point(0, 576)
        Me.PnlBoutons.Name = "PnlBoutons"
        Me.PnlBoutons.Padding = New System.Windows.Forms.Padding(10)
        Me.PnlBoutons.Size = New System.Drawing.Size(615, 54)
        Me.PnlBoutons.TabIndex = 0
        '
        'btnFermer
        '
        Me.btnFermer.BackColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.btnFermer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFermer.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnFermer.ForeColor = System.Drawing.Color.White
        Me.btnFermer.Location = New System.Drawing.Point(390, 10)
        Me.btnFermer.Name = "btnFermer"
        Me.btnFermer.Size = New System.Drawing.Size(110, 34)
        Me.btnFermer.TabIndex = 0
        Me.btnFermer.Text = "X  Fermer"
        Me.btnFermer.UseVisualStyleBackColor = False
        '
        'btnSupprimer
        '
        Me.btnSupprimer.BackColor = System.Drawing.Color.FromArgb(220, 38, 38)
        Me.btnSupprimer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSupprimer.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnSupprimer.ForeColor = System.Drawing.Color.White
        Me.btnSupprimer.Location = New System.Drawing.Point(270, 10)
        Me.btnSupprimer.Name = "btnSupprimer"
        Me.btnSupprimer.Size = New System.Drawing.Size(110, 34)
        Me.btnSupprimer.TabIndex = 1
        Me.btnSupprimer.Text = "Supprimer"
        Me.btnSupprimer.UseVisualStyleBackColor = False
        '
        'btnEnregistrer
        '
        Me.btnEnregistrer.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.btnEnregistrer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEnregistrer.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnEnregistrer.ForeColor = System.Drawing.Color.White
        Me.btnEnregistrer.Location = New System.Drawing.Point(130, 10)
        Me.btnEnregistrer.Name = "btnEnregistrer"
        Me.btnEnregistrer.Size = New System.Drawing.Size(130, 34)
        Me.btnEnregistrer.TabIndex = 2
        Me.btnEnregistrer.Text = "Enregistrer"
        Me.btnEnregistrer.UseVisualStyleBackColor = False
        '
        'btnNouveau
        '
        Me.btnNouveau.BackColor = System.Drawing.Color.FromArgb(34, 197, 94)
        Me.btnNouveau.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNouveau.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnNouveau.ForeColor = System.Drawing.Color.White
        Me.btnNouveau.Location = New System.Drawing.Point(10, 10)
        Me.btnNouveau.Name = "btnNouveau"
        Me.btnNouveau.Size = New System.Drawing.Size(110, 34)
        Me.btnNouveau.TabIndex = 3
        Me.btnNouveau.Text = "+ Nouveau"
        Me.btnNouveau.UseVisualStyleBackColor = False
        '
        'PnlForm
        '
        Me.PnlForm.BackColor = System.Drawing.Color.FromArgb(248, 250, 252)
        Me.PnlForm.Controls.Add(Me.tblLayout)
        Me.PnlForm.Controls.Add(Me.lblIdVal)
        Me.PnlForm.Controls.Add(Me.lblFormTitre)
        Me.PnlForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlForm.Location = New System.Drawing.Point(0, 0)
        Me.PnlForm.Name = "PnlForm"
        Me.PnlForm.Padding = New System.Windows.Forms.Padding(12)
        Me.PnlForm.Size = New System.Drawing.Size(615, 630)
        Me.PnlForm.TabIndex = 1
        '
        'tblLayout
        '
        Me.tblLayout.ColumnCount = 2
        Me.tblLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.tblLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblLayout.Controls.Add(Me.lblNom, 0, 0)
        Me.tblLayout.Controls.Add(Me.txtNom, 1, 0)
        Me.tblLayout.Controls.Add(Me.lblContact, 0, 1)
        Me.tblLayout.Controls.Add(Me.txtContact, 1, 1)
        Me.tblLayout.Controls.Add(Me.lblTelephone, 0, 2)
        Me.tblLayout.Controls.Add(Me.txtTelephone, 1, 2)
        Me.tblLayout.Controls.Add(Me.lblEmail, 0, 3)
        Me.tblLayout.Controls.Add(Me.txtEmail, 1, 3)
        Me.tblLayout.Controls.Add(Me.lblAdresse, 0, 4)
        Me.tblLayout.Controls.Add(Me.txtAdresse, 1, 4)
        Me.tblLayout.Controls.Add(Me.lblVille, 0, 5)
        Me.tblLayout.Controls.Add(Me.txtVille, 1, 5)
        Me.tblLayout.Controls.Add(Me.lblPays, 0, 6)
        Me.tblLayout.Controls.Add(Me.txtPays, 1, 6)
        Me.tblLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblLayout.Location = New System.Drawing.Point(12, 44)
        Me.tblLayout.Name = "tblLayout"
        Me.tblLayout.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.tblLayout.RowCount = 7
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblLayout.Size = New System.Drawing.Size(591, 574)
        Me.tblLayout.TabIndex = 0
        '
        'lblNom
        '
        Me.lblNom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNom.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblNom.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblNom.Location = New System.Drawing.Point(3, 6)
        Me.lblNom.Name = "lblNom"
        Me.lblNom.Size = New System.Drawing.Size(124, 38)
        Me.lblNom.TabIndex = 0
        Me.lblNom.Text = "Nom fournisseur * :"
        Me.lblNom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNom
        '
        Me.txtNom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNom.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtNom.Location = New System.Drawing.Point(133, 9)
        Me.txtNom.MaxLength = 120
        Me.txtNom.Name = "txtNom"
        Me.txtNom.Size = New System.Drawing.Size(455, 25)
        Me.txtNom.TabIndex = 1
        '
        'lblContact
        '
        Me.lblContact.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblContact.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblContact.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblContact.Location = New System.Drawing.Point(3, 44)
        Me.lblContact.Name = "lblContact"
        Me.lblContact.Size = New System.Drawing.Size(124, 38)
        Me.lblContact.TabIndex = 2
        Me.lblContact.Text = "Contact :"
        Me.lblContact.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtContact
        '
        Me.txtContact.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtContact.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtContact.Location = New System.Drawing.Point(133, 47)
        Me.txtContact.MaxLength = 120
        Me.txtContact.Name = "txtContact"
        Me.txtContact.Size = New System.Drawing.Size(455, 25)
        Me.txtContact.TabIndex = 3
        '
        'lblTelephone
        '
        Me.lblTelephone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTelephone.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblTelephone.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblTelephone.Location = New System.Drawing.Point(3, 82)
        Me.lblTelephone.Name = "lblTelephone"
        Me.lblTelephone.Size = New System.Drawing.Size(124, 38)
        Me.lblTelephone.TabIndex = 4
        Me.lblTelephone.Text = "Téléphone :"
        Me.lblTelephone.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTelephone
        '
        Me.txtTelephone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtTelephone.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtTelephone.Location = New System.Drawing.Point(133, 85)
        Me.txtTelephone.MaxLength = 40
        Me.txtTelephone.Name = "txtTelephone"
        Me.txtTelephone.Size = New System.Drawing.Size(455, 25)
        Me.txtTelephone.TabIndex = 5
        '
        'lblEmail
        '
        Me.lblEmail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblEmail.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblEmail.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblEmail.Location = New System.Drawing.Point(3, 120)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(124, 38)
        Me.lblEmail.TabIndex = 6
        Me.lblEmail.Text = "Email :"
        Me.lblEmail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEmail
        '
        Me.txtEmail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtEmail.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtEmail.Location = New System.Drawing.Point(133, 123)
        Me.txtEmail.MaxLength = 150
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(455, 25)
        Me.txtEmail.TabIndex = 7
        '
        'lblAdresse
        '
        Me.lblAdresse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAdresse.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblAdresse.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblAdresse.Location = New System.Drawing.Point(3, 158)
        Me.lblAdresse.Name = "lblAdresse"
        Me.lblAdresse.Size = New System.Drawing.Size(124, 38)
        Me.lblAdresse.TabIndex = 8
        Me.lblAdresse.Text = "Adresse :"
        Me.lblAdresse.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAdresse
        '
        Me.txtAdresse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAdresse.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtAdresse.Location = New System.Drawing.Point(133, 161)
        Me.txtAdresse.MaxLength = 200
        Me.txtAdresse.Name = "txtAdresse"
        Me.txtAdresse.Size = New System.Drawing.Size(455, 25)
        Me.txtAdresse.TabIndex = 9
        '
        'lblVille
        '
        Me.lblVille.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblVille.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblVille.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblVille.Location = New System.Drawing.Point(3, 196)
        Me.lblVille.Name = "lblVille"
        Me.lblVille.Size = New System.Drawing.Size(124, 38)
        Me.lblVille.TabIndex = 10
        Me.lblVille.Text = "Ville :"
        Me.lblVille.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtVille
        '
        Me.txtVille.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtVille.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtVille.Location = New System.Drawing.Point(133, 199)
        Me.txtVille.MaxLength = 80
        Me.txtVille.Name = "txtVille"
        Me.txtVille.Size = New System.Drawing.Size(455, 25)
        Me.txtVille.TabIndex = 11
        '
        'lblPays
        '
        Me.lblPays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPays.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblPays.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblPays.Location = New System.Drawing.Point(3, 234)
        Me.lblPays.Name = "lblPays"
        Me.lblPays.Size = New System.Drawing.Size(124, 340)
        Me.lblPays.TabIndex = 12
        Me.lblPays.Text = "Pays :"
        Me.lblPays.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPays
        '
        Me.txtPays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPays.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtPays.Location = New System.Drawing.Point(133, 237)
        Me.txtPays.MaxLength = 80
        Me.txtPays.Name = "txtPays"
        Me.txtPays.Size = New System.Drawing.Size(455, 25)
        Me.txtPays.TabIndex = 13
        '
        'lblIdVal
        '
        Me.lblIdVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblIdVal.AutoSize = True
        Me.lblIdVal.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Italic)
        Me.lblIdVal.ForeColor = System.Drawing.Color.FromArgb(148, 163, 184)
        Me.lblIdVal.Location = New System.Drawing.Point(560, 8)
        Me.lblIdVal.Name = "lblIdVal"
        Me.lblIdVal.Size = New System.Drawing.Size(27, 13)
        Me.lblIdVal.TabIndex = 1
        Me.lblIdVal.Text = "ID: -"
        '
        'lblFormTitre
        '
        Me.lblFormTitre.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.lblFormTitre.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFormTitre.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblFormTitre.ForeColor = System.Drawing.Color.White
        Me.lblFormTitre.Location = New System.Drawing.Point(12, 12)
        Me.lblFormTitre.Name = "lblFormTitre"
        Me.lblFormTitre.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.lblFormTitre.Size = New System.Drawing.Size(591, 32)
        Me.lblFormTitre.TabIndex = 2
        Me.lblFormTitre.Text = "Informations du fournisseur"
        Me.lblFormTitre.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FrmFournisseurs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(960, 686)
        Me.Controls.Add(Me.SplitMain)
        Me.Controls.Add(Me.PnlHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "FrmFournisseurs"
        Me.Text = "Gestion des Fournisseurs"
        Me.PnlHeader.ResumeLayout(False)
        Me.PnlHeader.PerformLayout()
        Me.SplitMain.Panel1.ResumeLayout(False)
        Me.SplitMain.Panel2.ResumeLayout(False)
        CType(Me.SplitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitMain.ResumeLayout(False)
        CType(Me.dgvFournisseurs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlRecherche.ResumeLayout(False)
        Me.PnlRecherche.PerformLayout()
        Me.PnlBoutons.ResumeLayout(False)
        Me.PnlForm.ResumeLayout(False)
        Me.PnlForm.PerformLayout()
        Me.tblLayout.ResumeLayout(False)
        Me.tblLayout.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PnlHeader       As Panel
    Friend WithEvents lblTitre        As Label
    Friend WithEvents lblCopyright    As Label
    Friend WithEvents SplitMain       As SplitContainer
    Friend WithEvents PnlRecherche    As Panel
    Friend WithEvents lblRecherche    As Label
    Friend WithEvents txtRecherche    As TextBox
    Friend WithEvents btnRechercher   As Button
    Friend WithEvents dgvFournisseurs As DataGridView
    Friend WithEvents lblStatus       As Label
    Friend WithEvents PnlForm         As Panel
    Friend WithEvents lblFormTitre    As Label
    Friend WithEvents lblIdVal        As Label
    Friend WithEvents tblLayout       As TableLayoutPanel
    Friend WithEvents lblNom          As Label
    Friend WithEvents txtNom          As TextBox
    Friend WithEvents lblContact      As Label
    Friend WithEvents txtContact      As TextBox
    Friend WithEvents lblTelephone    As Label
    Friend WithEvents txtTelephone    As TextBox
    Friend WithEvents lblEmail        As Label
    Friend WithEvents txtEmail        As TextBox
    Friend WithEvents lblAdresse      As Label
    Friend WithEvents txtAdresse      As TextBox
    Friend WithEvents lblVille        As Label
    Friend WithEvents txtVille        As TextBox
    Friend WithEvents lblPays         As Label
    Friend WithEvents txtPays         As TextBox
    Friend WithEvents PnlBoutons      As Panel
    Friend WithEvents btnNouveau      As Button
    Friend WithEvents btnEnregistrer  As Button
    Friend WithEvents btnSupprimer    As Button
    Friend WithEvents btnFermer       As Button
End Class
