<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmClient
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
        Me.lblTitre = New System.Windows.Forms.Label()
        Me.PnlBoutons = New System.Windows.Forms.Panel()
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.btnEnregistrer = New System.Windows.Forms.Button()
        Me.lblErreur = New System.Windows.Forms.Label()
        Me.tblLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.lblType = New System.Windows.Forms.Label()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.lblActif = New System.Windows.Forms.Label()
        Me.chkActif = New System.Windows.Forms.CheckBox()
        Me.lblNom = New System.Windows.Forms.Label()
        Me.txtNom = New System.Windows.Forms.TextBox()
        Me.lblPrenom = New System.Windows.Forms.Label()
        Me.txtPrenom = New System.Windows.Forms.TextBox()
        Me.lblSociete = New System.Windows.Forms.Label()
        Me.txtSociete = New System.Windows.Forms.TextBox()
        Me.lblContactSociete = New System.Windows.Forms.Label()
        Me.txtContactSociete = New System.Windows.Forms.TextBox()
        Me.lblRccm = New System.Windows.Forms.Label()
        Me.txtRccm = New System.Windows.Forms.TextBox()
        Me.lblIfu = New System.Windows.Forms.Label()
        Me.txtIfu = New System.Windows.Forms.TextBox()
        Me.lblTelephone = New System.Windows.Forms.Label()
        Me.txtTelephone = New System.Windows.Forms.TextBox()
        Me.lblTelephone2 = New System.Windows.Forms.Label()
        Me.txtTelephone2 = New System.Windows.Forms.TextBox()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.lblVille = New System.Windows.Forms.Label()
        Me.txtVille = New System.Windows.Forms.TextBox()
        Me.lblAdresse = New System.Windows.Forms.Label()
        Me.txtAdresse = New System.Windows.Forms.TextBox()
        Me.lblCodePostal = New System.Windows.Forms.Label()
        Me.txtCodePostal = New System.Windows.Forms.TextBox()
        Me.lblPays = New System.Windows.Forms.Label()
        Me.txtPays = New System.Windows.Forms.TextBox()
        Me.lblRemise = New System.Windows.Forms.Label()
        Me.nudRemise = New System.Windows.Forms.NumericUpDown()
        Me.lblPlafond = New System.Windows.Forms.Label()
        Me.nudPlafond = New System.Windows.Forms.NumericUpDown()
        Me.lblNotes = New System.Windows.Forms.Label()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.PnlHeader.SuspendLayout()
        Me.PnlBoutons.SuspendLayout()
        Me.tblLayout.SuspendLayout()
        CType(Me.nudRemise, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPlafond, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PnlHeader
        '
        Me.PnlHeader.BackColor = System.Drawing.Color.FromArgb(15, 23, 42)
        Me.PnlHeader.Controls.Add(Me.lblTitre)
        Me.PnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.PnlHeader.Name = "PnlHeader"
        Me.PnlHeader.Size = New System.Drawing.Size(760, 56)
        Me.PnlHeader.TabIndex = 2
        '
        'lblTitre
        '
        Me.lblTitre.AutoSize = True
        Me.lblTitre.Font = New System.Drawing.Font("Segoe UI", 15.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitre.ForeColor = System.Drawing.Color.White
        Me.lblTitre.Location = New System.Drawing.Point(16, 10)
        Me.lblTitre.Name = "lblTitre"
        Me.lblTitre.Size = New System.Drawing.Size(180, 28)
        Me.lblTitre.TabIndex = 0
        Me.lblTitre.Text = "  Nouveau client"
        '
        'PnlBoutons
        '
        Me.PnlBoutons.BackColor = System.Drawing.Color.FromArgb(30, 41, 59)
        Me.PnlBoutons.Controls.Add(Me.btnAnnuler)
        Me.PnlBoutons.Controls.Add(Me.btnEnregistrer)
        Me.PnlBoutons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlBoutons.Location = New System.Drawing.Point(0, 516)
        Me.PnlBoutons.Name = "PnlBoutons"
        Me.PnlBoutons.Padding = New System.Windows.Forms.Padding(10)
        Me.PnlBoutons.Size = New System.Drawing.Size(760, 54)
        Me.PnlBoutons.TabIndex = 1
        '
        'btnAnnuler
        '
        Me.btnAnnuler.BackColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.btnAnnuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnuler.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAnnuler.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnAnnuler.ForeColor = System.Drawing.Color.White
        Me.btnAnnuler.Location = New System.Drawing.Point(150, 10)
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.Size = New System.Drawing.Size(110, 34)
        Me.btnAnnuler.TabIndex = 1
        Me.btnAnnuler.Text = "X  Annuler"
        Me.btnAnnuler.UseVisualStyleBackColor = False
        '
        'btnEnregistrer
        '
        Me.btnEnregistrer.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.btnEnregistrer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEnregistrer.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnEnregistrer.ForeColor = System.Drawing.Color.White
        Me.btnEnregistrer.Location = New System.Drawing.Point(10, 10)
        Me.btnEnregistrer.Name = "btnEnregistrer"
        Me.btnEnregistrer.Size = New System.Drawing.Size(130, 34)
        Me.btnEnregistrer.TabIndex = 0
        Me.btnEnregistrer.Text = "Enregistrer"
        Me.btnEnregistrer.UseVisualStyleBackColor = False
        '
        'lblErreur
        '
        Me.lblErreur.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblErreur.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblErreur.ForeColor = System.Drawing.Color.FromArgb(220, 38, 38)
        Me.lblErreur.Location = New System.Drawing.Point(0, 490)
        Me.lblErreur.Name = "lblErreur"
        Me.lblErreur.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        Me.lblErreur.Size = New System.Drawing.Size(760, 26)
        Me.lblErreur.TabIndex = 3
        Me.lblErreur.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tblLayout
        '
        Me.tblLayout.BackColor = System.Drawing.Color.FromArgb(248, 250, 252)
        Me.tblLayout.ColumnCount = 4
        Me.tblLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.tblLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.tblLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblLayout.Controls.Add(Me.lblType, 0, 0)
        Me.tblLayout.Controls.Add(Me.cmbType, 1, 0)
        Me.tblLayout.Controls.Add(Me.lblActif, 2, 0)
        Me.tblLayout.Controls.Add(Me.chkActif, 3, 0)
        Me.tblLayout.Controls.Add(Me.lblNom, 0, 1)
        Me.tblLayout.Controls.Add(Me.txtNom, 1, 1)
        Me.tblLayout.Controls.Add(Me.lblPrenom, 2, 1)
        Me.tblLayout.Controls.Add(Me.txtPrenom, 3, 1)
        Me.tblLayout.Controls.Add(Me.lblSociete, 0, 2)
        Me.tblLayout.Controls.Add(Me.txtSociete, 1, 2)
        Me.tblLayout.Controls.Add(Me.lblContactSociete, 2, 2)
        Me.tblLayout.Controls.Add(Me.txtContactSociete, 3, 2)
        Me.tblLayout.Controls.Add(Me.lblRccm, 0, 3)
        Me.tblLayout.Controls.Add(Me.txtRccm, 1, 3)
        Me.tblLayout.Controls.Add(Me.lblIfu, 2, 3)
        Me.tblLayout.Controls.Add(Me.txtIfu, 3, 3)
        Me.tblLayout.Controls.Add(Me.lblTelephone, 0, 4)
        Me.tblLayout.Controls.Add(Me.txtTelephone, 1, 4)
        Me.tblLayout.Controls.Add(Me.lblTelephone2, 2, 4)
        Me.tblLayout.Controls.Add(Me.txtTelephone2, 3, 4)
        Me.tblLayout.Controls.Add(Me.lblEmail, 0, 5)
        Me.tblLayout.Controls.Add(Me.txtEmail, 1, 5)
        Me.tblLayout.Controls.Add(Me.lblVille, 2, 5)
        Me.tblLayout.Controls.Add(Me.txtVille, 3, 5)
        Me.tblLayout.Controls.Add(Me.lblAdresse, 0, 6)
        Me.tblLayout.Controls.Add(Me.txtAdresse, 1, 6)
        Me.tblLayout.Controls.Add(Me.lblCodePostal, 2, 6)
        Me.tblLayout.Controls.Add(Me.txtCodePostal, 3, 6)
        Me.tblLayout.Controls.Add(Me.lblPays, 0, 7)
        Me.tblLayout.Controls.Add(Me.txtPays, 1, 7)
        Me.tblLayout.Controls.Add(Me.lblRemise, 2, 7)
        Me.tblLayout.Controls.Add(Me.nudRemise, 3, 7)
        Me.tblLayout.Controls.Add(Me.lblPlafond, 0, 8)
        Me.tblLayout.Controls.Add(Me.nudPlafond, 1, 8)
        Me.tblLayout.Controls.Add(Me.lblNotes, 0, 9)
        Me.tblLayout.Controls.Add(Me.txtNotes, 1, 9)
        Me.tblLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblLayout.Location = New System.Drawing.Point(0, 56)
        Me.tblLayout.Name = "tblLayout"
        Me.tblLayout.Padding = New System.Windows.Forms.Padding(8, 8, 12, 0)
        Me.tblLayout.RowCount = 10
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblLayout.Size = New System.Drawing.Size(760, 434)
        Me.tblLayout.TabIndex = 0
        '
        'lblType
        '
        Me.lblType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblType.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblType.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblType.Name = "lblType"
        Me.lblType.TabIndex = 0
        Me.lblType.Text = "Type de client :"
        Me.lblType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbType
        '
        Me.cmbType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbType.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.TabIndex = 1
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.Items.AddRange(New Object() {"particulier", "société", "inconnu"})
        '
        'lblActif
        '
        Me.lblActif.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblActif.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblActif.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblActif.Name = "lblActif"
        Me.lblActif.TabIndex = 2
        Me.lblActif.Text = ""
        Me.lblActif.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkActif
        '
        Me.chkActif.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkActif.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.chkActif.Name = "chkActif"
        Me.chkActif.TabIndex = 3
        Me.chkActif.Checked = True
        Me.chkActif.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkActif.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.chkActif.Text = "Client actif"
        '
        'lblNom
        '
        Me.lblNom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNom.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblNom.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblNom.Name = "lblNom"
        Me.lblNom.TabIndex = 4
        Me.lblNom.Text = "Nom * :"
        Me.lblNom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNom
        '
        Me.txtNom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNom.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtNom.Name = "txtNom"
        Me.txtNom.TabIndex = 5
        Me.txtNom.MaxLength = 100
        '
        'lblPrenom
        '
        Me.lblPrenom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPrenom.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblPrenom.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblPrenom.Name = "lblPrenom"
        Me.lblPrenom.TabIndex = 6
        Me.lblPrenom.Text = "Prénom :"
        Me.lblPrenom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPrenom
        '
        Me.txtPrenom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPrenom.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtPrenom.Name = "txtPrenom"
        Me.txtPrenom.TabIndex = 7
        Me.txtPrenom.MaxLength = 100
        '
        'lblSociete
        '
        Me.lblSociete.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSociete.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblSociete.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblSociete.Name = "lblSociete"
        Me.lblSociete.TabIndex = 8
        Me.lblSociete.Text = "Société :"
        Me.lblSociete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSociete
        '
        Me.txtSociete.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSociete.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtSociete.Name = "txtSociete"
        Me.txtSociete.TabIndex = 9
        Me.txtSociete.MaxLength = 150
        '
        'lblContactSociete
        '
        Me.lblContactSociete.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblContactSociete.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblContactSociete.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblContactSociete.Name = "lblContactSociete"
        Me.lblContactSociete.TabIndex = 10
        Me.lblContactSociete.Text = "Contact société :"
        Me.lblContactSociete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtContactSociete
        '
        Me.txtContactSociete.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtContactSociete.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtContactSociete.Name = "txtContactSociete"
        Me.txtContactSociete.TabIndex = 11
        Me.txtContactSociete.MaxLength = 120
        '
        'lblRccm
        '
        Me.lblRccm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRccm.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblRccm.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblRccm.Name = "lblRccm"
        Me.lblRccm.TabIndex = 12
        Me.lblRccm.Text = "RCCM :"
        Me.lblRccm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRccm
        '
        Me.txtRccm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtRccm.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtRccm.Name = "txtRccm"
        Me.txtRccm.TabIndex = 13
        Me.txtRccm.MaxLength = 60
        '
        'lblIfu
        '
        Me.lblIfu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblIfu.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblIfu.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblIfu.Name = "lblIfu"
        Me.lblIfu.TabIndex = 14
        Me.lblIfu.Text = "IFU :"
        Me.lblIfu.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIfu
        '
        Me.txtIfu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtIfu.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtIfu.Name = "txtIfu"
        Me.txtIfu.TabIndex = 15
        Me.txtIfu.MaxLength = 60
        '
        'lblTelephone
        '
        Me.lblTelephone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTelephone.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblTelephone.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblTelephone.Name = "lblTelephone"
        Me.lblTelephone.TabIndex = 16
        Me.lblTelephone.Text = "Téléphone :"
        Me.lblTelephone.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTelephone
        '
        Me.txtTelephone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtTelephone.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtTelephone.Name = "txtTelephone"
        Me.txtTelephone.TabIndex = 17
        Me.txtTelephone.MaxLength = 40
        '
        'lblTelephone2
        '
        Me.lblTelephone2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTelephone2.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblTelephone2.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblTelephone2.Name = "lblTelephone2"
        Me.lblTelephone2.TabIndex = 18
        Me.lblTelephone2.Text = "Téléphone 2 :"
        Me.lblTelephone2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTelephone2
        '
        Me.txtTelephone2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtTelephone2.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtTelephone2.Name = "txtTelephone2"
        Me.txtTelephone2.TabIndex = 19
        Me.txtTelephone2.MaxLength = 40
        '
        'lblEmail
        '
        Me.lblEmail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblEmail.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblEmail.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.TabIndex = 20
        Me.lblEmail.Text = "Email :"
        Me.lblEmail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEmail
        '
        Me.txtEmail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtEmail.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.TabIndex = 21
        Me.txtEmail.MaxLength = 150
        '
        'lblVille
        '
        Me.lblVille.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblVille.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblVille.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblVille.Name = "lblVille"
        Me.lblVille.TabIndex = 22
        Me.lblVille.Text = "Ville :"
        Me.lblVille.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtVille
        '
        Me.txtVille.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtVille.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtVille.Name = "txtVille"
        Me.txtVille.TabIndex = 23
        Me.txtVille.MaxLength = 80
        '
        'lblAdresse
        '
        Me.lblAdresse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAdresse.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblAdresse.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblAdresse.Name = "lblAdresse"
        Me.lblAdresse.TabIndex = 24
        Me.lblAdresse.Text = "Adresse :"
        Me.lblAdresse.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAdresse
        '
        Me.txtAdresse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAdresse.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtAdresse.Name = "txtAdresse"
        Me.txtAdresse.TabIndex = 25
        Me.txtAdresse.MaxLength = 200
        '
        'lblCodePostal
        '
        Me.lblCodePostal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCodePostal.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblCodePostal.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblCodePostal.Name = "lblCodePostal"
        Me.lblCodePostal.TabIndex = 26
        Me.lblCodePostal.Text = "Code postal :"
        Me.lblCodePostal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodePostal
        '
        Me.txtCodePostal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCodePostal.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtCodePostal.Name = "txtCodePostal"
        Me.txtCodePostal.TabIndex = 27
        Me.txtCodePostal.MaxLength = 20
        '
        'lblPays
        '
        Me.lblPays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPays.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblPays.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblPays.Name = "lblPays"
        Me.lblPays.TabIndex = 28
        Me.lblPays.Text = "Pays :"
        Me.lblPays.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPays
        '
        Me.txtPays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPays.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtPays.Name = "txtPays"
        Me.txtPays.TabIndex = 29
        Me.txtPays.MaxLength = 80
        '
        'lblRemise
        '
        Me.lblRemise.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRemise.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblRemise.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblRemise.Name = "lblRemise"
        Me.lblRemise.TabIndex = 30
        Me.lblRemise.Text = "Remise (%) :"
        Me.lblRemise.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudRemise
        '
        Me.nudRemise.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nudRemise.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.nudRemise.Name = "nudRemise"
        Me.nudRemise.TabIndex = 31
        Me.nudRemise.DecimalPlaces = 2
        Me.nudRemise.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'lblPlafond
        '
        Me.lblPlafond.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPlafond.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblPlafond.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblPlafond.Name = "lblPlafond"
        Me.lblPlafond.TabIndex = 32
        Me.lblPlafond.Text = "Plafond crédit (FCFA) :"
        Me.lblPlafond.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudPlafond
        '
        Me.nudPlafond.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nudPlafond.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.nudPlafond.Name = "nudPlafond"
        Me.nudPlafond.TabIndex = 33
        Me.nudPlafond.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.nudPlafond.ThousandsSeparator = True
        '
        'lblNotes
        '
        Me.lblNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNotes.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblNotes.ForeColor = System.Drawing.Color.FromArgb(51, 65, 85)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.TabIndex = 34
        Me.lblNotes.Text = "Notes :"
        Me.lblNotes.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNotes
        '
        Me.txtNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNotes.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.TabIndex = 35
        Me.tblLayout.SetColumnSpan(Me.txtNotes, 3)
        Me.txtNotes.MaxLength = 500
        Me.txtNotes.Multiline = True
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'FrmClient
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnAnnuler
        Me.ClientSize = New System.Drawing.Size(760, 570)
        Me.Controls.Add(Me.tblLayout)
        Me.Controls.Add(Me.lblErreur)
        Me.Controls.Add(Me.PnlBoutons)
        Me.Controls.Add(Me.PnlHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmClient"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Client"
        Me.PnlHeader.ResumeLayout(False)
        Me.PnlHeader.PerformLayout()
        Me.PnlBoutons.ResumeLayout(False)
        CType(Me.nudRemise, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPlafond, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tblLayout.ResumeLayout(False)
        Me.tblLayout.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PnlHeader          As Panel
    Friend WithEvents lblTitre           As Label
    Friend WithEvents tblLayout          As TableLayoutPanel
    Friend WithEvents lblType            As Label
    Friend WithEvents cmbType            As ComboBox
    Friend WithEvents lblActif           As Label
    Friend WithEvents chkActif           As CheckBox
    Friend WithEvents lblNom             As Label
    Friend WithEvents txtNom             As TextBox
    Friend WithEvents lblPrenom          As Label
    Friend WithEvents txtPrenom          As TextBox
    Friend WithEvents lblSociete         As Label
    Friend WithEvents txtSociete         As TextBox
    Friend WithEvents lblContactSociete  As Label
    Friend WithEvents txtContactSociete  As TextBox
    Friend WithEvents lblRccm            As Label
    Friend WithEvents txtRccm            As TextBox
    Friend WithEvents lblIfu             As Label
    Friend WithEvents txtIfu             As TextBox
    Friend WithEvents lblTelephone       As Label
    Friend WithEvents txtTelephone       As TextBox
    Friend WithEvents lblTelephone2      As Label
    Friend WithEvents txtTelephone2      As TextBox
    Friend WithEvents lblEmail           As Label
    Friend WithEvents txtEmail           As TextBox
    Friend WithEvents lblVille           As Label
    Friend WithEvents txtVille           As TextBox
    Friend WithEvents lblAdresse         As Label
    Friend WithEvents txtAdresse         As TextBox
    Friend WithEvents lblCodePostal      As Label
    Friend WithEvents txtCodePostal      As TextBox
    Friend WithEvents lblPays            As Label
    Friend WithEvents txtPays            As TextBox
    Friend WithEvents lblRemise          As Label
    Friend WithEvents nudRemise          As NumericUpDown
    Friend WithEvents lblPlafond         As Label
    Friend WithEvents nudPlafond         As NumericUpDown
    Friend WithEvents lblNotes           As Label
    Friend WithEvents txtNotes           As TextBox
    Friend WithEvents lblErreur          As Label
    Friend WithEvents PnlBoutons         As Panel
    Friend WithEvents btnEnregistrer     As Button
    Friend WithEvents btnAnnuler         As Button
End Class
