<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmParametresBoutique
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmParametresBoutique))
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblSousTitre = New System.Windows.Forms.Label()
        Me.lblTitre = New System.Windows.Forms.Label()
        Me.tabControl = New System.Windows.Forms.TabControl()
        Me.tabIdentite = New System.Windows.Forms.TabPage()
        Me.lblNomBoutique = New System.Windows.Forms.Label()
        Me.txtNomBoutique = New System.Windows.Forms.TextBox()
        Me.lblSepA = New System.Windows.Forms.Label()
        Me.lblMsgFin = New System.Windows.Forms.Label()
        Me.txtMsgFin = New System.Windows.Forms.TextBox()
        Me.lblSepB = New System.Windows.Forms.Label()
        Me.lblPiedPage = New System.Windows.Forms.Label()
        Me.txtPiedPage = New System.Windows.Forms.TextBox()
        Me.pnlSepVertical = New System.Windows.Forms.Panel()
        Me.lblApercu = New System.Windows.Forms.Label()
        Me.pnlApercu = New System.Windows.Forms.Panel()
        Me.txtApercu = New System.Windows.Forms.TextBox()
        Me.tabContact = New System.Windows.Forms.TabPage()
        Me.lblTel1 = New System.Windows.Forms.Label()
        Me.txtTel1 = New System.Windows.Forms.TextBox()
        Me.lblTel2 = New System.Windows.Forms.Label()
        Me.txtTel2 = New System.Windows.Forms.TextBox()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.pnlInfoContactBox = New System.Windows.Forms.Panel()
        Me.lblCredit = New System.Windows.Forms.Label()
        Me.tabAdresse = New System.Windows.Forms.TabPage()
        Me.lblAdresse = New System.Windows.Forms.Label()
        Me.txtAdresse = New System.Windows.Forms.TextBox()
        Me.lblVille = New System.Windows.Forms.Label()
        Me.txtVille = New System.Windows.Forms.TextBox()
        Me.lblPays = New System.Windows.Forms.Label()
        Me.txtPays = New System.Windows.Forms.TextBox()
        Me.tabFiscal = New System.Windows.Forms.TabPage()
        Me.lblRccm = New System.Windows.Forms.Label()
        Me.txtRccm = New System.Windows.Forms.TextBox()
        Me.lblIfu = New System.Windows.Forms.Label()
        Me.txtIfu = New System.Windows.Forms.TextBox()
        Me.pnlInfoFiscalBox = New System.Windows.Forms.Panel()
        Me.lblInfoFiscal = New System.Windows.Forms.Label()
        Me.chkFactureQrCode = New System.Windows.Forms.CheckBox()
        Me.lblInfoFactureConforme = New System.Windows.Forms.Label()
        Me.tabMaintenance = New System.Windows.Forms.TabPage()
        Me.lblMaintenanceTitre = New System.Windows.Forms.Label()
        Me.lblMaintenanceInfo = New System.Windows.Forms.Label()
        Me.btnImporterDonneesTest = New System.Windows.Forms.Button()
        Me.lblImportResultat = New System.Windows.Forms.Label()
        Me.lblCleTitre = New System.Windows.Forms.Label()
        Me.lblCleInfo = New System.Windows.Forms.Label()
        Me.btnExporterCle = New System.Windows.Forms.Button()
        Me.lblSauvTitre = New System.Windows.Forms.Label()
        Me.lblSauvInfo = New System.Windows.Forms.Label()
        Me.btnSauvegarder = New System.Windows.Forms.Button()
        Me.lblCaisseTitre = New System.Windows.Forms.Label()
        Me.lblCaisseInfo = New System.Windows.Forms.Label()
        Me.chkMultiCaisse = New System.Windows.Forms.CheckBox()
        Me.btnGererCaisses = New System.Windows.Forms.Button()
        Me.pnlFooter = New System.Windows.Forms.Panel()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.btnEnregistrer = New System.Windows.Forms.Button()
        Me.pnlHeader.SuspendLayout()
        Me.tabControl.SuspendLayout()
        Me.tabIdentite.SuspendLayout()
        Me.pnlApercu.SuspendLayout()
        Me.tabContact.SuspendLayout()
        Me.pnlInfoContactBox.SuspendLayout()
        Me.tabAdresse.SuspendLayout()
        Me.tabFiscal.SuspendLayout()
        Me.pnlInfoFiscalBox.SuspendLayout()
        Me.tabMaintenance.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(33, Byte), Integer), CType(CType(62, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.lblSousTitre)
        Me.pnlHeader.Controls.Add(Me.lblTitre)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(760, 72)
        Me.pnlHeader.TabIndex = 2
        '
        'lblSousTitre
        '
        Me.lblSousTitre.AutoSize = True
        Me.lblSousTitre.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblSousTitre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(147, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.lblSousTitre.Location = New System.Drawing.Point(20, 44)
        Me.lblSousTitre.Name = "lblSousTitre"
        Me.lblSousTitre.Size = New System.Drawing.Size(386, 15)
        Me.lblSousTitre.TabIndex = 0
        Me.lblSousTitre.Text = "Configurez les informations qui apparaissent sur chaque ticket imprimé."
        '
        'lblTitre
        '
        Me.lblTitre.AutoSize = True
        Me.lblTitre.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitre.ForeColor = System.Drawing.Color.White
        Me.lblTitre.Location = New System.Drawing.Point(18, 10)
        Me.lblTitre.Name = "lblTitre"
        Me.lblTitre.Size = New System.Drawing.Size(246, 25)
        Me.lblTitre.TabIndex = 1
        Me.lblTitre.Text = "Paramètres de la Boutique"
        '
        'tabControl
        '
        Me.tabControl.Controls.Add(Me.tabIdentite)
        Me.tabControl.Controls.Add(Me.tabContact)
        Me.tabControl.Controls.Add(Me.tabAdresse)
        Me.tabControl.Controls.Add(Me.tabFiscal)
        Me.tabControl.Controls.Add(Me.tabMaintenance)
        Me.tabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabControl.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.tabControl.ItemSize = New System.Drawing.Size(136, 28)
        Me.tabControl.Location = New System.Drawing.Point(0, 72)
        Me.tabControl.Name = "tabControl"
        Me.tabControl.Padding = New System.Drawing.Point(8, 4)
        Me.tabControl.SelectedIndex = 0
        Me.tabControl.Size = New System.Drawing.Size(760, 446)
        Me.tabControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabControl.TabIndex = 0
        '
        'tabIdentite
        '
        Me.tabIdentite.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.tabIdentite.Controls.Add(Me.lblNomBoutique)
        Me.tabIdentite.Controls.Add(Me.txtNomBoutique)
        Me.tabIdentite.Controls.Add(Me.lblSepA)
        Me.tabIdentite.Controls.Add(Me.lblMsgFin)
        Me.tabIdentite.Controls.Add(Me.txtMsgFin)
        Me.tabIdentite.Controls.Add(Me.lblSepB)
        Me.tabIdentite.Controls.Add(Me.lblPiedPage)
        Me.tabIdentite.Controls.Add(Me.txtPiedPage)
        Me.tabIdentite.Controls.Add(Me.pnlSepVertical)
        Me.tabIdentite.Controls.Add(Me.lblApercu)
        Me.tabIdentite.Controls.Add(Me.pnlApercu)
        Me.tabIdentite.Location = New System.Drawing.Point(4, 32)
        Me.tabIdentite.Name = "tabIdentite"
        Me.tabIdentite.Size = New System.Drawing.Size(752, 410)
        Me.tabIdentite.TabIndex = 0
        Me.tabIdentite.Text = "  Identite  "
        '
        'lblNomBoutique
        '
        Me.lblNomBoutique.AutoSize = True
        Me.lblNomBoutique.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblNomBoutique.ForeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lblNomBoutique.Location = New System.Drawing.Point(16, 18)
        Me.lblNomBoutique.Name = "lblNomBoutique"
        Me.lblNomBoutique.Size = New System.Drawing.Size(124, 15)
        Me.lblNomBoutique.TabIndex = 0
        Me.lblNomBoutique.Text = "Nom de la boutique *"
        '
        'txtNomBoutique
        '
        Me.txtNomBoutique.BackColor = System.Drawing.Color.White
        Me.txtNomBoutique.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNomBoutique.Font = New System.Drawing.Font("Segoe UI", 11.0!)
        Me.txtNomBoutique.Location = New System.Drawing.Point(16, 42)
        Me.txtNomBoutique.MaxLength = 100
        Me.txtNomBoutique.Name = "txtNomBoutique"
        Me.txtNomBoutique.Size = New System.Drawing.Size(330, 27)
        Me.txtNomBoutique.TabIndex = 1
        '
        'lblSepA
        '
        Me.lblSepA.BackColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.lblSepA.Location = New System.Drawing.Point(16, 88)
        Me.lblSepA.Name = "lblSepA"
        Me.lblSepA.Size = New System.Drawing.Size(330, 1)
        Me.lblSepA.TabIndex = 2
        '
        'lblMsgFin
        '
        Me.lblMsgFin.AutoSize = True
        Me.lblMsgFin.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblMsgFin.ForeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lblMsgFin.Location = New System.Drawing.Point(16, 102)
        Me.lblMsgFin.Name = "lblMsgFin"
        Me.lblMsgFin.Size = New System.Drawing.Size(143, 15)
        Me.lblMsgFin.TabIndex = 3
        Me.lblMsgFin.Text = "Message de fin de ticket"
        '
        'txtMsgFin
        '
        Me.txtMsgFin.BackColor = System.Drawing.Color.White
        Me.txtMsgFin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMsgFin.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtMsgFin.Location = New System.Drawing.Point(16, 126)
        Me.txtMsgFin.MaxLength = 200
        Me.txtMsgFin.Name = "txtMsgFin"
        Me.txtMsgFin.Size = New System.Drawing.Size(330, 25)
        Me.txtMsgFin.TabIndex = 4
        '
        'lblSepB
        '
        Me.lblSepB.BackColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.lblSepB.Location = New System.Drawing.Point(16, 172)
        Me.lblSepB.Name = "lblSepB"
        Me.lblSepB.Size = New System.Drawing.Size(330, 1)
        Me.lblSepB.TabIndex = 5
        '
        'lblPiedPage
        '
        Me.lblPiedPage.AutoSize = True
        Me.lblPiedPage.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblPiedPage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lblPiedPage.Location = New System.Drawing.Point(16, 186)
        Me.lblPiedPage.Name = "lblPiedPage"
        Me.lblPiedPage.Size = New System.Drawing.Size(142, 15)
        Me.lblPiedPage.TabIndex = 6
        Me.lblPiedPage.Text = "Pied de page (optionnel)"
        '
        'txtPiedPage
        '
        Me.txtPiedPage.BackColor = System.Drawing.Color.White
        Me.txtPiedPage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPiedPage.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtPiedPage.Location = New System.Drawing.Point(16, 210)
        Me.txtPiedPage.MaxLength = 200
        Me.txtPiedPage.Name = "txtPiedPage"
        Me.txtPiedPage.Size = New System.Drawing.Size(330, 25)
        Me.txtPiedPage.TabIndex = 7
        '
        'pnlSepVertical
        '
        Me.pnlSepVertical.BackColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.pnlSepVertical.Location = New System.Drawing.Point(358, 10)
        Me.pnlSepVertical.Name = "pnlSepVertical"
        Me.pnlSepVertical.Size = New System.Drawing.Size(1, 400)
        Me.pnlSepVertical.TabIndex = 8
        '
        'lblApercu
        '
        Me.lblApercu.AutoSize = True
        Me.lblApercu.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblApercu.ForeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lblApercu.Location = New System.Drawing.Point(372, 18)
        Me.lblApercu.Name = "lblApercu"
        Me.lblApercu.Size = New System.Drawing.Size(100, 15)
        Me.lblApercu.TabIndex = 9
        Me.lblApercu.Text = "Apercu du ticket"
        '
        'pnlApercu
        '
        Me.pnlApercu.BackColor = System.Drawing.Color.White
        Me.pnlApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlApercu.Controls.Add(Me.txtApercu)
        Me.pnlApercu.Location = New System.Drawing.Point(372, 42)
        Me.pnlApercu.Name = "pnlApercu"
        Me.pnlApercu.Size = New System.Drawing.Size(366, 368)
        Me.pnlApercu.TabIndex = 10
        '
        'txtApercu
        '
        Me.txtApercu.BackColor = System.Drawing.Color.White
        Me.txtApercu.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtApercu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtApercu.Font = New System.Drawing.Font("Courier New", 8.5!)
        Me.txtApercu.Location = New System.Drawing.Point(0, 0)
        Me.txtApercu.Multiline = True
        Me.txtApercu.Name = "txtApercu"
        Me.txtApercu.ReadOnly = True
        Me.txtApercu.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtApercu.Size = New System.Drawing.Size(364, 366)
        Me.txtApercu.TabIndex = 0
        '
        'tabContact
        '
        Me.tabContact.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.tabContact.Controls.Add(Me.lblTel1)
        Me.tabContact.Controls.Add(Me.txtTel1)
        Me.tabContact.Controls.Add(Me.lblTel2)
        Me.tabContact.Controls.Add(Me.txtTel2)
        Me.tabContact.Controls.Add(Me.lblEmail)
        Me.tabContact.Controls.Add(Me.txtEmail)
        Me.tabContact.Controls.Add(Me.pnlInfoContactBox)
        Me.tabContact.Location = New System.Drawing.Point(4, 32)
        Me.tabContact.Name = "tabContact"
        Me.tabContact.Size = New System.Drawing.Size(192, 64)
        Me.tabContact.TabIndex = 1
        Me.tabContact.Text = "  Contact  "
        '
        'lblTel1
        '
        Me.lblTel1.AutoSize = True
        Me.lblTel1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblTel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lblTel1.Location = New System.Drawing.Point(16, 20)
        Me.lblTel1.Name = "lblTel1"
        Me.lblTel1.Size = New System.Drawing.Size(123, 15)
        Me.lblTel1.TabIndex = 0
        Me.lblTel1.Text = "Telephone principal *"
        '
        'txtTel1
        '
        Me.txtTel1.BackColor = System.Drawing.Color.White
        Me.txtTel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTel1.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtTel1.Location = New System.Drawing.Point(16, 44)
        Me.txtTel1.MaxLength = 30
        Me.txtTel1.Name = "txtTel1"
        Me.txtTel1.Size = New System.Drawing.Size(214, 25)
        Me.txtTel1.TabIndex = 1
        '
        'lblTel2
        '
        Me.lblTel2.AutoSize = True
        Me.lblTel2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblTel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblTel2.Location = New System.Drawing.Point(250, 20)
        Me.lblTel2.Name = "lblTel2"
        Me.lblTel2.Size = New System.Drawing.Size(192, 15)
        Me.lblTel2.TabIndex = 2
        Me.lblTel2.Text = "Telephone secondaire (optionnel)"
        '
        'txtTel2
        '
        Me.txtTel2.BackColor = System.Drawing.Color.White
        Me.txtTel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTel2.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtTel2.Location = New System.Drawing.Point(250, 44)
        Me.txtTel2.MaxLength = 30
        Me.txtTel2.Name = "txtTel2"
        Me.txtTel2.Size = New System.Drawing.Size(214, 25)
        Me.txtTel2.TabIndex = 3
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblEmail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lblEmail.Location = New System.Drawing.Point(16, 96)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(148, 15)
        Me.lblEmail.TabIndex = 4
        Me.lblEmail.Text = "Adresse email (optionnel)"
        '
        'txtEmail
        '
        Me.txtEmail.BackColor = System.Drawing.Color.White
        Me.txtEmail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEmail.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtEmail.Location = New System.Drawing.Point(16, 120)
        Me.txtEmail.MaxLength = 100
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(448, 25)
        Me.txtEmail.TabIndex = 5
        '
        'pnlInfoContactBox
        '
        Me.pnlInfoContactBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.pnlInfoContactBox.Controls.Add(Me.lblCredit)
        Me.pnlInfoContactBox.Location = New System.Drawing.Point(16, 176)
        Me.pnlInfoContactBox.Name = "pnlInfoContactBox"
        Me.pnlInfoContactBox.Size = New System.Drawing.Size(448, 56)
        Me.pnlInfoContactBox.TabIndex = 6
        '
        'lblCredit
        '
        Me.lblCredit.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Italic)
        Me.lblCredit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.lblCredit.Location = New System.Drawing.Point(6, 6)
        Me.lblCredit.Name = "lblCredit"
        Me.lblCredit.Size = New System.Drawing.Size(428, 44)
        Me.lblCredit.TabIndex = 0
        Me.lblCredit.Text = "  Mention fixe sur le ticket : ""Logiciel BrasavanPrint par PrideLix""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "  Cette mention n'est pas modifia" &
    "ble."
        '
        'tabAdresse
        '
        Me.tabAdresse.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.tabAdresse.Controls.Add(Me.lblAdresse)
        Me.tabAdresse.Controls.Add(Me.txtAdresse)
        Me.tabAdresse.Controls.Add(Me.lblVille)
        Me.tabAdresse.Controls.Add(Me.txtVille)
        Me.tabAdresse.Controls.Add(Me.lblPays)
        Me.tabAdresse.Controls.Add(Me.txtPays)
        Me.tabAdresse.Location = New System.Drawing.Point(4, 32)
        Me.tabAdresse.Name = "tabAdresse"
        Me.tabAdresse.Size = New System.Drawing.Size(192, 64)
        Me.tabAdresse.TabIndex = 2
        Me.tabAdresse.Text = "  Adresse  "
        '
        'lblAdresse
        '
        Me.lblAdresse.AutoSize = True
        Me.lblAdresse.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblAdresse.ForeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lblAdresse.Location = New System.Drawing.Point(16, 20)
        Me.lblAdresse.Name = "lblAdresse"
        Me.lblAdresse.Size = New System.Drawing.Size(196, 15)
        Me.lblAdresse.TabIndex = 0
        Me.lblAdresse.Text = "Adresse complete (rue, quartier...)"
        '
        'txtAdresse
        '
        Me.txtAdresse.BackColor = System.Drawing.Color.White
        Me.txtAdresse.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAdresse.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtAdresse.Location = New System.Drawing.Point(16, 44)
        Me.txtAdresse.MaxLength = 200
        Me.txtAdresse.Name = "txtAdresse"
        Me.txtAdresse.Size = New System.Drawing.Size(448, 25)
        Me.txtAdresse.TabIndex = 1
        '
        'lblVille
        '
        Me.lblVille.AutoSize = True
        Me.lblVille.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblVille.ForeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lblVille.Location = New System.Drawing.Point(16, 96)
        Me.lblVille.Name = "lblVille"
        Me.lblVille.Size = New System.Drawing.Size(31, 15)
        Me.lblVille.TabIndex = 2
        Me.lblVille.Text = "Ville"
        '
        'txtVille
        '
        Me.txtVille.BackColor = System.Drawing.Color.White
        Me.txtVille.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtVille.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtVille.Location = New System.Drawing.Point(16, 120)
        Me.txtVille.MaxLength = 100
        Me.txtVille.Name = "txtVille"
        Me.txtVille.Size = New System.Drawing.Size(210, 25)
        Me.txtVille.TabIndex = 3
        '
        'lblPays
        '
        Me.lblPays.AutoSize = True
        Me.lblPays.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblPays.ForeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lblPays.Location = New System.Drawing.Point(250, 96)
        Me.lblPays.Name = "lblPays"
        Me.lblPays.Size = New System.Drawing.Size(31, 15)
        Me.lblPays.TabIndex = 4
        Me.lblPays.Text = "Pays"
        '
        'txtPays
        '
        Me.txtPays.BackColor = System.Drawing.Color.White
        Me.txtPays.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPays.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtPays.Location = New System.Drawing.Point(250, 120)
        Me.txtPays.MaxLength = 100
        Me.txtPays.Name = "txtPays"
        Me.txtPays.Size = New System.Drawing.Size(210, 25)
        Me.txtPays.TabIndex = 5
        '
        'tabFiscal
        '
        Me.tabFiscal.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.tabFiscal.Controls.Add(Me.lblRccm)
        Me.tabFiscal.Controls.Add(Me.txtRccm)
        Me.tabFiscal.Controls.Add(Me.lblIfu)
        Me.tabFiscal.Controls.Add(Me.txtIfu)
        Me.tabFiscal.Controls.Add(Me.pnlInfoFiscalBox)
        Me.tabFiscal.Controls.Add(Me.chkFactureQrCode)
        Me.tabFiscal.Controls.Add(Me.lblInfoFactureConforme)
        Me.tabFiscal.Location = New System.Drawing.Point(4, 32)
        Me.tabFiscal.Name = "tabFiscal"
        Me.tabFiscal.Size = New System.Drawing.Size(192, 64)
        Me.tabFiscal.TabIndex = 3
        Me.tabFiscal.Text = "  Fiscal  "
        '
        'lblRccm
        '
        Me.lblRccm.AutoSize = True
        Me.lblRccm.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblRccm.ForeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lblRccm.Location = New System.Drawing.Point(16, 20)
        Me.lblRccm.Name = "lblRccm"
        Me.lblRccm.Size = New System.Drawing.Size(300, 15)
        Me.lblRccm.TabIndex = 0
        Me.lblRccm.Text = "RCCM  (Registre du Commerce et du Credit Mobilier)"
        '
        'txtRccm
        '
        Me.txtRccm.BackColor = System.Drawing.Color.White
        Me.txtRccm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRccm.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtRccm.Location = New System.Drawing.Point(16, 44)
        Me.txtRccm.MaxLength = 50
        Me.txtRccm.Name = "txtRccm"
        Me.txtRccm.Size = New System.Drawing.Size(330, 25)
        Me.txtRccm.TabIndex = 1
        '
        'lblIfu
        '
        Me.lblIfu.AutoSize = True
        Me.lblIfu.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblIfu.ForeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lblIfu.Location = New System.Drawing.Point(16, 96)
        Me.lblIfu.Name = "lblIfu"
        Me.lblIfu.Size = New System.Drawing.Size(174, 15)
        Me.lblIfu.TabIndex = 2
        Me.lblIfu.Text = "IFU  (Identifiant Fiscal Unique)"
        '
        'txtIfu
        '
        Me.txtIfu.BackColor = System.Drawing.Color.White
        Me.txtIfu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIfu.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtIfu.Location = New System.Drawing.Point(16, 120)
        Me.txtIfu.MaxLength = 30
        Me.txtIfu.Name = "txtIfu"
        Me.txtIfu.Size = New System.Drawing.Size(220, 25)
        Me.txtIfu.TabIndex = 3
        '
        'pnlInfoFiscalBox
        '
        Me.pnlInfoFiscalBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.pnlInfoFiscalBox.Controls.Add(Me.lblInfoFiscal)
        Me.pnlInfoFiscalBox.Location = New System.Drawing.Point(16, 176)
        Me.pnlInfoFiscalBox.Name = "pnlInfoFiscalBox"
        Me.pnlInfoFiscalBox.Size = New System.Drawing.Size(448, 50)
        Me.pnlInfoFiscalBox.TabIndex = 4
        '
        'lblInfoFiscal
        '
        Me.lblInfoFiscal.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Italic)
        Me.lblInfoFiscal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.lblInfoFiscal.Location = New System.Drawing.Point(6, 6)
        Me.lblInfoFiscal.Name = "lblInfoFiscal"
        Me.lblInfoFiscal.Size = New System.Drawing.Size(428, 38)
        Me.lblInfoFiscal.TabIndex = 0
        Me.lblInfoFiscal.Text = "  Le RCCM et l'IFU s'affichent dans le pied du ticket si renseignes."
        '
        'chkFactureQrCode
        '
        Me.chkFactureQrCode.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.chkFactureQrCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.chkFactureQrCode.Location = New System.Drawing.Point(16, 240)
        Me.chkFactureQrCode.Name = "chkFactureQrCode"
        Me.chkFactureQrCode.Size = New System.Drawing.Size(448, 24)
        Me.chkFactureQrCode.TabIndex = 5
        Me.chkFactureQrCode.Text = "Facture Électronique Conforme (ajouter un QR code de vérification sur les factur" &
    "es)"
        '
        'lblInfoFactureConforme
        '
        Me.lblInfoFactureConforme.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Italic)
        Me.lblInfoFactureConforme.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.lblInfoFactureConforme.Location = New System.Drawing.Point(16, 268)
        Me.lblInfoFactureConforme.Name = "lblInfoFactureConforme"
        Me.lblInfoFactureConforme.Size = New System.Drawing.Size(448, 56)
        Me.lblInfoFactureConforme.TabIndex = 6
        Me.lblInfoFactureConforme.Text = resources.GetString("lblInfoFactureConforme.Text")
        '
        'tabMaintenance
        '
        Me.tabMaintenance.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.tabMaintenance.Controls.Add(Me.lblMaintenanceTitre)
        Me.tabMaintenance.Controls.Add(Me.lblMaintenanceInfo)
        Me.tabMaintenance.Controls.Add(Me.btnImporterDonneesTest)
        Me.tabMaintenance.Controls.Add(Me.lblImportResultat)
        Me.tabMaintenance.Controls.Add(Me.lblCleTitre)
        Me.tabMaintenance.Controls.Add(Me.lblCleInfo)
        Me.tabMaintenance.Controls.Add(Me.btnExporterCle)
        Me.tabMaintenance.Controls.Add(Me.lblSauvTitre)
        Me.tabMaintenance.Controls.Add(Me.lblSauvInfo)
        Me.tabMaintenance.Controls.Add(Me.btnSauvegarder)
        Me.tabMaintenance.Controls.Add(Me.lblCaisseTitre)
        Me.tabMaintenance.Controls.Add(Me.lblCaisseInfo)
        Me.tabMaintenance.Controls.Add(Me.chkMultiCaisse)
        Me.tabMaintenance.Controls.Add(Me.btnGererCaisses)
        Me.tabMaintenance.AutoScroll = True
        Me.tabMaintenance.Location = New System.Drawing.Point(4, 32)
        Me.tabMaintenance.Name = "tabMaintenance"
        Me.tabMaintenance.Size = New System.Drawing.Size(752, 410)
        Me.tabMaintenance.TabIndex = 4
        Me.tabMaintenance.Text = "  Maintenance  "
        '
        'lblMaintenanceTitre
        '
        Me.lblMaintenanceTitre.AutoSize = True
        Me.lblMaintenanceTitre.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblMaintenanceTitre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lblMaintenanceTitre.Location = New System.Drawing.Point(16, 20)
        Me.lblMaintenanceTitre.Name = "lblMaintenanceTitre"
        Me.lblMaintenanceTitre.Size = New System.Drawing.Size(232, 15)
        Me.lblMaintenanceTitre.TabIndex = 0
        Me.lblMaintenanceTitre.Text = "Données de test (matériel informatique)"
        '
        'lblMaintenanceInfo
        '
        Me.lblMaintenanceInfo.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblMaintenanceInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblMaintenanceInfo.Location = New System.Drawing.Point(16, 48)
        Me.lblMaintenanceInfo.Name = "lblMaintenanceInfo"
        Me.lblMaintenanceInfo.Size = New System.Drawing.Size(448, 80)
        Me.lblMaintenanceInfo.TabIndex = 1
        Me.lblMaintenanceInfo.Text = resources.GetString("lblMaintenanceInfo.Text")
        '
        'btnImporterDonneesTest
        '
        Me.btnImporterDonneesTest.BackColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnImporterDonneesTest.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnImporterDonneesTest.FlatAppearance.BorderSize = 0
        Me.btnImporterDonneesTest.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImporterDonneesTest.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnImporterDonneesTest.ForeColor = System.Drawing.Color.White
        Me.btnImporterDonneesTest.Location = New System.Drawing.Point(16, 140)
        Me.btnImporterDonneesTest.Name = "btnImporterDonneesTest"
        Me.btnImporterDonneesTest.Size = New System.Drawing.Size(260, 38)
        Me.btnImporterDonneesTest.TabIndex = 2
        Me.btnImporterDonneesTest.Text = "Importer les données de démonstration"
        Me.btnImporterDonneesTest.UseVisualStyleBackColor = False
        '
        'lblImportResultat
        '
        Me.lblImportResultat.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.lblImportResultat.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(76, Byte), Integer))
        Me.lblImportResultat.Location = New System.Drawing.Point(16, 188)
        Me.lblImportResultat.Name = "lblImportResultat"
        Me.lblImportResultat.Size = New System.Drawing.Size(448, 40)
        Me.lblImportResultat.TabIndex = 3
        '
        'lblCleTitre
        '
        Me.lblCleTitre.AutoSize = True
        Me.lblCleTitre.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblCleTitre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(43, Byte), Integer))
        Me.lblCleTitre.Location = New System.Drawing.Point(16, 244)
        Me.lblCleTitre.Name = "lblCleTitre"
        Me.lblCleTitre.Size = New System.Drawing.Size(216, 15)
        Me.lblCleTitre.TabIndex = 4
        Me.lblCleTitre.Text = "Clé de chiffrement de la base (Admin)"
        '
        'lblCleInfo
        '
        Me.lblCleInfo.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblCleInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblCleInfo.Location = New System.Drawing.Point(16, 270)
        Me.lblCleInfo.Name = "lblCleInfo"
        Me.lblCleInfo.Size = New System.Drawing.Size(448, 60)
        Me.lblCleInfo.TabIndex = 5
        Me.lblCleInfo.Text = "Exporte la clé de chiffrement de boutique.db dans un fichier texte." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Indispensable pour" &
    " ouvrir la base en dépannage (DB Browser SQLCipher)." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
    "⚠ Conservez ce fichier en lieu sûr, HORS de cet ordinateur."
        '
        'btnExporterCle
        '
        Me.btnExporterCle.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(43, Byte), Integer))
        Me.btnExporterCle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExporterCle.Enabled = False
        Me.btnExporterCle.FlatAppearance.BorderSize = 0
        Me.btnExporterCle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExporterCle.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExporterCle.ForeColor = System.Drawing.Color.White
        Me.btnExporterCle.Location = New System.Drawing.Point(16, 338)
        Me.btnExporterCle.Name = "btnExporterCle"
        Me.btnExporterCle.Size = New System.Drawing.Size(260, 38)
        Me.btnExporterCle.TabIndex = 6
        Me.btnExporterCle.Text = "🔑 Exporter la clé de chiffrement"
        Me.btnExporterCle.UseVisualStyleBackColor = False
        '
        'lblSauvTitre
        '
        Me.lblSauvTitre.AutoSize = True
        Me.lblSauvTitre.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblSauvTitre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(76, Byte), Integer))
        Me.lblSauvTitre.Location = New System.Drawing.Point(16, 400)
        Me.lblSauvTitre.Name = "lblSauvTitre"
        Me.lblSauvTitre.Size = New System.Drawing.Size(216, 15)
        Me.lblSauvTitre.TabIndex = 7
        Me.lblSauvTitre.Text = "Sauvegarde de la base de données"
        '
        'lblSauvInfo
        '
        Me.lblSauvInfo.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblSauvInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblSauvInfo.Location = New System.Drawing.Point(16, 426)
        Me.lblSauvInfo.Name = "lblSauvInfo"
        Me.lblSauvInfo.Size = New System.Drawing.Size(500, 60)
        Me.lblSauvInfo.TabIndex = 8
        Me.lblSauvInfo.Text = "Copie la base (chiffrée) dans Mes Documents\ZalriVel (créé au besoin)." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "À faire régulière" &
    "ment : c'est votre filet de sécurité en cas de panne du PC." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Copiez ensuite ce dossier sur une clé USB ou un disque" &
    " externe."
        '
        'btnSauvegarder
        '
        Me.btnSauvegarder.BackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(76, Byte), Integer))
        Me.btnSauvegarder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSauvegarder.FlatAppearance.BorderSize = 0
        Me.btnSauvegarder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSauvegarder.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnSauvegarder.ForeColor = System.Drawing.Color.White
        Me.btnSauvegarder.Location = New System.Drawing.Point(16, 494)
        Me.btnSauvegarder.Name = "btnSauvegarder"
        Me.btnSauvegarder.Size = New System.Drawing.Size(300, 38)
        Me.btnSauvegarder.TabIndex = 9
        Me.btnSauvegarder.Text = "💾 Sauvegarder la base maintenant"
        Me.btnSauvegarder.UseVisualStyleBackColor = False
        Me.btnExporterCle.Visible = False
        '
        'lblCaisseTitre
        '
        Me.lblCaisseTitre.AutoSize = True
        Me.lblCaisseTitre.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblCaisseTitre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.lblCaisseTitre.Location = New System.Drawing.Point(16, 560)
        Me.lblCaisseTitre.Name = "lblCaisseTitre"
        Me.lblCaisseTitre.Size = New System.Drawing.Size(216, 15)
        Me.lblCaisseTitre.TabIndex = 10
        Me.lblCaisseTitre.Text = "Caisses (points de vente)"
        '
        'lblCaisseInfo
        '
        Me.lblCaisseInfo.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblCaisseInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblCaisseInfo.Location = New System.Drawing.Point(16, 586)
        Me.lblCaisseInfo.Name = "lblCaisseInfo"
        Me.lblCaisseInfo.Size = New System.Drawing.Size(560, 60)
        Me.lblCaisseInfo.TabIndex = 11
        Me.lblCaisseInfo.Text = "Par défaut, la boutique fonctionne avec une caisse unique." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Activez le multi-caisses pour s" &
    "cinder les ventes (ex. « Grand format » et" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "« Secrétariat ») : chaque vente est rattachée à la caisse" &
    " de l'utilisateur."
        '
        'chkMultiCaisse
        '
        Me.chkMultiCaisse.AutoSize = True
        Me.chkMultiCaisse.Cursor = System.Windows.Forms.Cursors.Hand
        Me.chkMultiCaisse.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.chkMultiCaisse.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.chkMultiCaisse.Location = New System.Drawing.Point(16, 652)
        Me.chkMultiCaisse.Name = "chkMultiCaisse"
        Me.chkMultiCaisse.Size = New System.Drawing.Size(300, 23)
        Me.chkMultiCaisse.TabIndex = 12
        Me.chkMultiCaisse.Text = "Activer le mode multi-caisses"
        Me.chkMultiCaisse.UseVisualStyleBackColor = True
        '
        'btnGererCaisses
        '
        Me.btnGererCaisses.BackColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnGererCaisses.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnGererCaisses.FlatAppearance.BorderSize = 0
        Me.btnGererCaisses.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGererCaisses.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnGererCaisses.ForeColor = System.Drawing.Color.White
        Me.btnGererCaisses.Location = New System.Drawing.Point(16, 686)
        Me.btnGererCaisses.Name = "btnGererCaisses"
        Me.btnGererCaisses.Size = New System.Drawing.Size(300, 38)
        Me.btnGererCaisses.TabIndex = 13
        Me.btnGererCaisses.Text = "🗄  Gérer les caisses…"
        Me.btnGererCaisses.UseVisualStyleBackColor = False
        '
        'pnlFooter
        '
        Me.pnlFooter.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.pnlFooter.Controls.Add(Me.lblVersion)
        Me.pnlFooter.Controls.Add(Me.btnAnnuler)
        Me.pnlFooter.Controls.Add(Me.btnEnregistrer)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 518)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(760, 62)
        Me.pnlFooter.TabIndex = 1
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Italic)
        Me.lblVersion.ForeColor = System.Drawing.Color.DarkGray
        Me.lblVersion.Location = New System.Drawing.Point(18, 24)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(235, 13)
        Me.lblVersion.TabIndex = 0
        Me.lblVersion.Text = "BrasavanPrint  |  Logiciel de gestion par PrideLix"
        '
        'btnAnnuler
        '
        Me.btnAnnuler.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAnnuler.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btnAnnuler.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAnnuler.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.btnAnnuler.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.btnAnnuler.Location = New System.Drawing.Point(612, 13)
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.Size = New System.Drawing.Size(130, 36)
        Me.btnAnnuler.TabIndex = 1
        Me.btnAnnuler.Text = "  Annuler"
        '
        'btnEnregistrer
        '
        Me.btnEnregistrer.BackColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnEnregistrer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnEnregistrer.FlatAppearance.BorderSize = 0
        Me.btnEnregistrer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEnregistrer.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnregistrer.ForeColor = System.Drawing.Color.White
        Me.btnEnregistrer.Location = New System.Drawing.Point(400, 13)
        Me.btnEnregistrer.Name = "btnEnregistrer"
        Me.btnEnregistrer.Size = New System.Drawing.Size(200, 36)
        Me.btnEnregistrer.TabIndex = 0
        Me.btnEnregistrer.Text = "   Enregistrer"
        Me.btnEnregistrer.UseVisualStyleBackColor = False
        '
        'FrmParametresBoutique
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 580)
        Me.Controls.Add(Me.tabControl)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.pnlHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmParametresBoutique"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Parametres de la Boutique — BrasavanPrint"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.tabControl.ResumeLayout(False)
        Me.tabIdentite.ResumeLayout(False)
        Me.tabIdentite.PerformLayout()
        Me.pnlApercu.ResumeLayout(False)
        Me.pnlApercu.PerformLayout()
        Me.tabContact.ResumeLayout(False)
        Me.tabContact.PerformLayout()
        Me.pnlInfoContactBox.ResumeLayout(False)
        Me.tabAdresse.ResumeLayout(False)
        Me.tabAdresse.PerformLayout()
        Me.tabFiscal.ResumeLayout(False)
        Me.tabFiscal.PerformLayout()
        Me.pnlInfoFiscalBox.ResumeLayout(False)
        Me.tabMaintenance.ResumeLayout(False)
        Me.tabMaintenance.PerformLayout()
        Me.pnlFooter.ResumeLayout(False)
        Me.pnlFooter.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlHeader As Panel
    Friend WithEvents lblTitre As Label
    Friend WithEvents lblSousTitre As Label
    Friend WithEvents tabControl As TabControl
    Friend WithEvents tabIdentite As TabPage
    Friend WithEvents tabContact As TabPage
    Friend WithEvents tabAdresse As TabPage
    Friend WithEvents tabFiscal As TabPage
    Friend WithEvents lblNomBoutique As Label
    Friend WithEvents txtNomBoutique As TextBox
    Friend WithEvents lblMsgFin As Label
    Friend WithEvents txtMsgFin As TextBox
    Friend WithEvents lblPiedPage As Label
    Friend WithEvents txtPiedPage As TextBox
    Friend WithEvents lblApercu As Label
    Friend WithEvents pnlApercu As Panel
    Friend WithEvents txtApercu As TextBox
    Friend WithEvents lblTel1 As Label
    Friend WithEvents txtTel1 As TextBox
    Friend WithEvents lblTel2 As Label
    Friend WithEvents txtTel2 As TextBox
    Friend WithEvents lblEmail As Label
    Friend WithEvents txtEmail As TextBox
    Friend WithEvents lblCredit As Label
    Friend WithEvents lblAdresse As Label
    Friend WithEvents txtAdresse As TextBox
    Friend WithEvents lblVille As Label
    Friend WithEvents txtVille As TextBox
    Friend WithEvents lblPays As Label
    Friend WithEvents txtPays As TextBox
    Friend WithEvents lblRccm As Label
    Friend WithEvents txtRccm As TextBox
    Friend WithEvents lblIfu As Label
    Friend WithEvents txtIfu As TextBox
    Friend WithEvents lblInfoFiscal As Label
    Friend WithEvents chkFactureQrCode As CheckBox
    Friend WithEvents lblInfoFactureConforme As Label
    Friend WithEvents tabMaintenance As TabPage
    Friend WithEvents lblMaintenanceTitre As Label
    Friend WithEvents lblMaintenanceInfo As Label
    Friend WithEvents btnImporterDonneesTest As Button
    Friend WithEvents lblImportResultat As Label
    Friend WithEvents lblCleTitre As Label
    Friend WithEvents lblCleInfo As Label
    Friend WithEvents btnExporterCle As Button
    Friend WithEvents lblSauvTitre As Label
    Friend WithEvents lblSauvInfo As Label
    Friend WithEvents btnSauvegarder As Button
    Friend WithEvents lblCaisseTitre As Label
    Friend WithEvents lblCaisseInfo As Label
    Friend WithEvents chkMultiCaisse As CheckBox
    Friend WithEvents btnGererCaisses As Button
    Friend WithEvents pnlFooter As Panel
    Friend WithEvents btnEnregistrer As Button
    Friend WithEvents btnAnnuler As Button
    Private pnlSepVertical As Panel
    Private pnlInfoContactBox As Panel
    Private pnlInfoFiscalBox As Panel
    Private lblVersion As Label
    Private lblSepA As Label
    Private lblSepB As Label
End Class
