Partial Class FrmVente
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim DataGridViewCellStyle1 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As DataGridViewCellStyle = New DataGridViewCellStyle()
        TableLayoutPanel1 = New TableLayoutPanel()
        StatusStrip1 = New StatusStrip()
        lblStatus = New ToolStripStatusLabel()
        lblScannerWifi = New ToolStripStatusLabel()
        lblUtilisateur = New ToolStripStatusLabel()
        ToolStripStatusLabel1 = New ToolStripStatusLabel()
        lblDateHeure = New ToolStripStatusLabel()
        TableLayoutPanel3 = New TableLayoutPanel()
        TableLayoutPanel2 = New TableLayoutPanel()
        GroupBox5 = New GroupBox()
        txtReference = New TextBox()
        Label14 = New Label()
        cmbModePaiement = New ComboBox()
        Label11 = New Label()
        txtNumeroMobileMoney = New TextBox()
        lblNumeroMobileMoney = New Label()
        GroupBox1 = New GroupBox()
        btnRechercherClient = New Button()
        txtTelephoneClient = New TextBox()
        Label4 = New Label()
        txtAdresseClient = New TextBox()
        Label3 = New Label()
        txtNomClient = New TextBox()
        Label2 = New Label()
        cmbTypeClient = New ComboBox()
        Label1 = New Label()
        GroupBox2 = New GroupBox()
        btnArticleSpecial = New Button()
        btnRetirerProduit = New Button()
        btnAjouterProduit = New Button()
        nudQuantite = New NumericUpDown()
        Label8 = New Label()
        txtPrixVente = New TextBox()
        Label7 = New Label()
        txtStock = New TextBox()
        Label6 = New Label()
        txtNomProduit = New TextBox()
        Label5 = New Label()
        btnRechercherProduit = New Button()
        btnQRCode = New Button()
        txtCodeProduit = New TextBox()
        Label9 = New Label()
        TableLayoutPanel4 = New TableLayoutPanel()
        btnImprimer = New Button()
        btnNouvelleVente = New Button()
        btnEnregistrer = New Button()
        TableLayoutPanel5 = New TableLayoutPanel()
        GroupBox4 = New GroupBox()
        btnAnnuler = New Button()
        lblDifference = New Label()
        Label15 = New Label()
        lblRendu = New Label()
        Label13 = New Label()
        txtMontantPercu = New TextBox()
        Label12 = New Label()
        lblTotalTTC = New Label()
        Label10 = New Label()
        lblTotalTVA = New Label()
        Label17 = New Label()
        lblTotalHT = New Label()
        Label18 = New Label()
        lblRemiseGlobaleTitre = New Label()
        txtRemiseGlobale = New TextBox()
        GroupBox3 = New GroupBox()
        dgvPanier = New DataGridView()
        colProduit = New DataGridViewTextBoxColumn()
        colQuantite = New DataGridViewTextBoxColumn()
        colPrix = New DataGridViewTextBoxColumn()
        colRemise = New DataGridViewTextBoxColumn()
        colTotal = New DataGridViewTextBoxColumn()
        Timer1 = New Timer(components)
        TableLayoutPanel1.SuspendLayout()
        StatusStrip1.SuspendLayout()
        TableLayoutPanel3.SuspendLayout()
        TableLayoutPanel2.SuspendLayout()
        GroupBox5.SuspendLayout()
        GroupBox1.SuspendLayout()
        GroupBox2.SuspendLayout()
        CType(nudQuantite, ComponentModel.ISupportInitialize).BeginInit()
        TableLayoutPanel4.SuspendLayout()
        TableLayoutPanel5.SuspendLayout()
        GroupBox4.SuspendLayout()
        GroupBox3.SuspendLayout()
        CType(dgvPanier, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' TableLayoutPanel1
        ' 
        TableLayoutPanel1.AutoScroll = True
        TableLayoutPanel1.BackColor = Color.FromArgb(CByte(248), CByte(249), CByte(252))
        TableLayoutPanel1.ColumnCount = 1
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
        TableLayoutPanel1.Controls.Add(StatusStrip1, 0, 1)
        TableLayoutPanel1.Controls.Add(TableLayoutPanel3, 0, 0)
        TableLayoutPanel1.Dock = DockStyle.Fill
        TableLayoutPanel1.Location = New Point(0, 0)
        TableLayoutPanel1.Name = "TableLayoutPanel1"
        TableLayoutPanel1.RowCount = 2
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 30F))
        TableLayoutPanel1.Size = New Size(1143, 768)
        TableLayoutPanel1.TabIndex = 0
        ' 
        ' StatusStrip1
        ' 
        StatusStrip1.BackColor = Color.FromArgb(CByte(30), CByte(39), CByte(73))
        StatusStrip1.Items.AddRange(New ToolStripItem() {lblStatus, lblScannerWifi, lblUtilisateur, ToolStripStatusLabel1, lblDateHeure})
        StatusStrip1.Location = New Point(0, 744)
        StatusStrip1.Name = "StatusStrip1"
        StatusStrip1.Padding = New Padding(1, 0, 16, 0)
        StatusStrip1.Size = New Size(1143, 24)
        StatusStrip1.TabIndex = 10
        StatusStrip1.Text = "StatusStrip1"
        ' 
        ' lblStatus
        ' 
        lblStatus.ForeColor = Color.White
        lblStatus.Name = "lblStatus"
        lblStatus.Size = New Size(864, 19)
        lblStatus.Spring = True
        lblStatus.Text = "Prêt"
        lblStatus.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' lblScannerWifi
        ' 
        lblScannerWifi.BorderSides = ToolStripStatusLabelBorderSides.Left
        lblScannerWifi.ForeColor = Color.FromArgb(CByte(251), CByte(191), CByte(36))
        lblScannerWifi.IsLink = True
        lblScannerWifi.LinkBehavior = LinkBehavior.HoverUnderline
        lblScannerWifi.Name = "lblScannerWifi"
        lblScannerWifi.Size = New Size(169, 19)
        lblScannerWifi.Text = "📡 Scanner WiFi : démarrage..."
        ' 
        ' lblUtilisateur
        ' 
        lblUtilisateur.BorderSides = ToolStripStatusLabelBorderSides.Left
        lblUtilisateur.ForeColor = Color.White
        lblUtilisateur.Name = "lblUtilisateur"
        lblUtilisateur.Size = New Size(79, 19)
        lblUtilisateur.Text = "Utilisateur: ..."
        ' 
        ' ToolStripStatusLabel1
        ' 
        ToolStripStatusLabel1.BorderSides = ToolStripStatusLabelBorderSides.Left
        ToolStripStatusLabel1.ForeColor = Color.White
        ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        ToolStripStatusLabel1.Size = New Size(14, 19)
        ToolStripStatusLabel1.Text = "|"
        ' 
        ' lblDateHeure
        ' 
        lblDateHeure.ForeColor = Color.White
        lblDateHeure.Name = "lblDateHeure"
        lblDateHeure.Size = New Size(0, 19)
        ' 
        ' TableLayoutPanel3
        ' 
        TableLayoutPanel3.BackColor = Color.Transparent
        TableLayoutPanel3.ColumnCount = 2
        TableLayoutPanel3.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 55F))
        TableLayoutPanel3.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 45F))
        TableLayoutPanel3.Controls.Add(TableLayoutPanel2, 0, 0)
        TableLayoutPanel3.Controls.Add(TableLayoutPanel5, 1, 0)
        TableLayoutPanel3.Dock = DockStyle.Fill
        TableLayoutPanel3.Location = New Point(3, 3)
        TableLayoutPanel3.Name = "TableLayoutPanel3"
        TableLayoutPanel3.RowCount = 1
        TableLayoutPanel3.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        TableLayoutPanel3.Size = New Size(1137, 732)
        TableLayoutPanel3.TabIndex = 1
        ' 
        ' TableLayoutPanel2
        ' 
        TableLayoutPanel2.BackColor = Color.Transparent
        TableLayoutPanel2.ColumnCount = 1
        TableLayoutPanel2.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
        TableLayoutPanel2.Controls.Add(GroupBox5, 0, 2)
        TableLayoutPanel2.Controls.Add(GroupBox1, 0, 0)
        TableLayoutPanel2.Controls.Add(GroupBox2, 0, 1)
        TableLayoutPanel2.Controls.Add(TableLayoutPanel4, 0, 3)
        TableLayoutPanel2.Dock = DockStyle.Fill
        TableLayoutPanel2.Location = New Point(3, 3)
        TableLayoutPanel2.Name = "TableLayoutPanel2"
        TableLayoutPanel2.RowCount = 4
        TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Absolute, 190F))
        TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Absolute, 220F))
        TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Absolute, 60F))
        TableLayoutPanel2.Size = New Size(619, 726)
        TableLayoutPanel2.TabIndex = 0
        ' 
        ' GroupBox5
        ' 
        GroupBox5.BackColor = Color.White
        GroupBox5.Controls.Add(txtReference)
        GroupBox5.Controls.Add(Label14)
        GroupBox5.Controls.Add(cmbModePaiement)
        GroupBox5.Controls.Add(Label11)
        GroupBox5.Controls.Add(txtNumeroMobileMoney)
        GroupBox5.Controls.Add(lblNumeroMobileMoney)
        GroupBox5.Dock = DockStyle.Fill
        GroupBox5.Font = New Font("Segoe UI Semibold", 12F, FontStyle.Bold)
        GroupBox5.ForeColor = Color.FromArgb(CByte(30), CByte(39), CByte(73))
        GroupBox5.Location = New Point(4, 463)
        GroupBox5.Margin = New Padding(4, 3, 4, 3)
        GroupBox5.Name = "GroupBox5"
        GroupBox5.Padding = New Padding(4, 3, 4, 3)
        GroupBox5.Size = New Size(611, 180)
        GroupBox5.TabIndex = 5
        GroupBox5.TabStop = False
        GroupBox5.Text = "Paiement"
        ' 
        ' txtReference
        ' 
        txtReference.BackColor = Color.FromArgb(CByte(248), CByte(249), CByte(252))
        txtReference.BorderStyle = BorderStyle.FixedSingle
        txtReference.Font = New Font("Segoe UI", 11F)
        txtReference.Location = New Point(415, 24)
        txtReference.Margin = New Padding(4, 3, 4, 3)
        txtReference.Name = "txtReference"
        txtReference.Size = New Size(150, 27)
        txtReference.TabIndex = 3
        ' 
        ' Label14
        ' 
        Label14.AutoSize = True
        Label14.Font = New Font("Segoe UI", 11F)
        Label14.ForeColor = Color.Black
        Label14.Location = New Point(333, 27)
        Label14.Margin = New Padding(4, 0, 4, 0)
        Label14.Name = "Label14"
        Label14.Size = New Size(78, 20)
        Label14.TabIndex = 2
        Label14.Text = "Référence:"
        ' 
        ' cmbModePaiement
        ' 
        cmbModePaiement.DropDownStyle = ComboBoxStyle.DropDownList
        cmbModePaiement.Font = New Font("Segoe UI", 11F)
        cmbModePaiement.FormattingEnabled = True
        cmbModePaiement.Items.AddRange(New Object() {"Espèces", "Carte bancaire", "Chèque", "Virement", "Mobile Money", "Crédit"})
        cmbModePaiement.Location = New Point(160, 24)
        cmbModePaiement.Margin = New Padding(4, 3, 4, 3)
        cmbModePaiement.Name = "cmbModePaiement"
        cmbModePaiement.Size = New Size(165, 28)
        cmbModePaiement.TabIndex = 1
        ' 
        ' Label11
        ' 
        Label11.AutoSize = True
        Label11.Font = New Font("Segoe UI", 11F)
        Label11.ForeColor = Color.Black
        Label11.Location = New Point(14, 27)
        Label11.Margin = New Padding(4, 0, 4, 0)
        Label11.Name = "Label11"
        Label11.Size = New Size(139, 20)
        Label11.TabIndex = 0
        Label11.Text = "Mode de paiement:"
        ' 
        ' txtNumeroMobileMoney
        ' 
        txtNumeroMobileMoney.BackColor = Color.FromArgb(CByte(248), CByte(249), CByte(252))
        txtNumeroMobileMoney.BorderStyle = BorderStyle.FixedSingle
        txtNumeroMobileMoney.Font = New Font("Segoe UI", 11F)
        txtNumeroMobileMoney.Location = New Point(160, 58)
        txtNumeroMobileMoney.Margin = New Padding(4, 3, 4, 3)
        txtNumeroMobileMoney.Name = "txtNumeroMobileMoney"
        txtNumeroMobileMoney.Size = New Size(165, 27)
        txtNumeroMobileMoney.TabIndex = 4
        txtNumeroMobileMoney.Visible = False
        ' 
        ' lblNumeroMobileMoney
        ' 
        lblNumeroMobileMoney.AutoSize = True
        lblNumeroMobileMoney.Font = New Font("Segoe UI", 11F)
        lblNumeroMobileMoney.ForeColor = Color.Black
        lblNumeroMobileMoney.Location = New Point(14, 61)
        lblNumeroMobileMoney.Margin = New Padding(4, 0, 4, 0)
        lblNumeroMobileMoney.Name = "lblNumeroMobileMoney"
        lblNumeroMobileMoney.Size = New Size(129, 20)
        lblNumeroMobileMoney.TabIndex = 5
        lblNumeroMobileMoney.Text = "N° Mobile Money:"
        lblNumeroMobileMoney.Visible = False
        ' 
        ' GroupBox1
        ' 
        GroupBox1.BackColor = Color.White
        GroupBox1.Controls.Add(btnRechercherClient)
        GroupBox1.Controls.Add(txtTelephoneClient)
        GroupBox1.Controls.Add(Label4)
        GroupBox1.Controls.Add(txtAdresseClient)
        GroupBox1.Controls.Add(Label3)
        GroupBox1.Controls.Add(txtNomClient)
        GroupBox1.Controls.Add(Label2)
        GroupBox1.Controls.Add(cmbTypeClient)
        GroupBox1.Controls.Add(Label1)
        GroupBox1.Dock = DockStyle.Fill
        GroupBox1.Font = New Font("Segoe UI Semibold", 12F, FontStyle.Bold)
        GroupBox1.ForeColor = Color.FromArgb(CByte(30), CByte(39), CByte(73))
        GroupBox1.Location = New Point(4, 3)
        GroupBox1.Margin = New Padding(4, 3, 4, 3)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Padding = New Padding(4, 3, 4, 3)
        GroupBox1.Size = New Size(611, 224)
        GroupBox1.TabIndex = 1
        GroupBox1.TabStop = False
        GroupBox1.Text = "Informations Client"
        ' 
        ' btnRechercherClient
        ' 
        btnRechercherClient.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnRechercherClient.BackColor = Color.FromArgb(CByte(67), CByte(97), CByte(238))
        btnRechercherClient.FlatAppearance.BorderSize = 0
        btnRechercherClient.FlatStyle = FlatStyle.Flat
        btnRechercherClient.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        btnRechercherClient.ForeColor = Color.White
        btnRechercherClient.Location = New Point(450, 24)
        btnRechercherClient.Margin = New Padding(4, 3, 4, 3)
        btnRechercherClient.Name = "btnRechercherClient"
        btnRechercherClient.Size = New Size(140, 32)
        btnRechercherClient.TabIndex = 8
        btnRechercherClient.Text = "Rechercher"
        btnRechercherClient.UseVisualStyleBackColor = False
        ' 
        ' txtTelephoneClient
        ' 
        txtTelephoneClient.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtTelephoneClient.BackColor = Color.FromArgb(CByte(248), CByte(249), CByte(252))
        txtTelephoneClient.BorderStyle = BorderStyle.FixedSingle
        txtTelephoneClient.Font = New Font("Segoe UI", 11F)
        txtTelephoneClient.ForeColor = Color.Black
        txtTelephoneClient.Location = New Point(139, 122)
        txtTelephoneClient.Margin = New Padding(4, 3, 4, 3)
        txtTelephoneClient.Name = "txtTelephoneClient"
        txtTelephoneClient.ReadOnly = True
        txtTelephoneClient.Size = New Size(451, 27)
        txtTelephoneClient.TabIndex = 7
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Font = New Font("Segoe UI", 11F)
        Label4.ForeColor = Color.Black
        Label4.Location = New Point(18, 125)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(81, 20)
        Label4.TabIndex = 6
        Label4.Text = "Téléphone:"
        ' 
        ' txtAdresseClient
        ' 
        txtAdresseClient.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtAdresseClient.BackColor = Color.FromArgb(CByte(248), CByte(249), CByte(252))
        txtAdresseClient.BorderStyle = BorderStyle.FixedSingle
        txtAdresseClient.Font = New Font("Segoe UI", 11F)
        txtAdresseClient.ForeColor = Color.Black
        txtAdresseClient.Location = New Point(139, 91)
        txtAdresseClient.Margin = New Padding(4, 3, 4, 3)
        txtAdresseClient.Name = "txtAdresseClient"
        txtAdresseClient.ReadOnly = True
        txtAdresseClient.Size = New Size(451, 27)
        txtAdresseClient.TabIndex = 5
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Font = New Font("Segoe UI", 11F)
        Label3.ForeColor = Color.Black
        Label3.Location = New Point(18, 94)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(64, 20)
        Label3.TabIndex = 4
        Label3.Text = "Adresse:"
        ' 
        ' txtNomClient
        ' 
        txtNomClient.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtNomClient.BackColor = Color.FromArgb(CByte(248), CByte(249), CByte(252))
        txtNomClient.BorderStyle = BorderStyle.FixedSingle
        txtNomClient.Font = New Font("Segoe UI", 11F)
        txtNomClient.ForeColor = Color.Black
        txtNomClient.Location = New Point(139, 60)
        txtNomClient.Margin = New Padding(4, 3, 4, 3)
        txtNomClient.Name = "txtNomClient"
        txtNomClient.ReadOnly = True
        txtNomClient.Size = New Size(451, 27)
        txtNomClient.TabIndex = 3
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Font = New Font("Segoe UI", 11F)
        Label2.ForeColor = Color.Black
        Label2.Location = New Point(18, 63)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(45, 20)
        Label2.TabIndex = 2
        Label2.Text = "Nom:"
        ' 
        ' cmbTypeClient
        ' 
        cmbTypeClient.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        cmbTypeClient.DropDownStyle = ComboBoxStyle.DropDownList
        cmbTypeClient.Font = New Font("Segoe UI", 11F)
        cmbTypeClient.ForeColor = Color.Black
        cmbTypeClient.FormattingEnabled = True
        cmbTypeClient.Items.AddRange(New Object() {"Particulier", "Professionnel"})
        cmbTypeClient.Location = New Point(139, 28)
        cmbTypeClient.Margin = New Padding(4, 3, 4, 3)
        cmbTypeClient.Name = "cmbTypeClient"
        cmbTypeClient.Size = New Size(288, 28)
        cmbTypeClient.TabIndex = 1
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("Segoe UI", 11F)
        Label1.ForeColor = Color.Black
        Label1.Location = New Point(18, 31)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(43, 20)
        Label1.TabIndex = 0
        Label1.Text = "Type:"
        ' 
        ' GroupBox2
        ' 
        GroupBox2.BackColor = Color.White
        GroupBox2.Controls.Add(btnArticleSpecial)
        GroupBox2.Controls.Add(btnRetirerProduit)
        GroupBox2.Controls.Add(btnAjouterProduit)
        GroupBox2.Controls.Add(nudQuantite)
        GroupBox2.Controls.Add(Label8)
        GroupBox2.Controls.Add(txtPrixVente)
        GroupBox2.Controls.Add(Label7)
        GroupBox2.Controls.Add(txtStock)
        GroupBox2.Controls.Add(Label6)
        GroupBox2.Controls.Add(txtNomProduit)
        GroupBox2.Controls.Add(Label5)
        GroupBox2.Controls.Add(btnRechercherProduit)
        GroupBox2.Controls.Add(btnQRCode)
        GroupBox2.Controls.Add(txtCodeProduit)
        GroupBox2.Controls.Add(Label9)
        GroupBox2.Dock = DockStyle.Fill
        GroupBox2.Font = New Font("Segoe UI Semibold", 12F, FontStyle.Bold)
        GroupBox2.ForeColor = Color.FromArgb(CByte(30), CByte(39), CByte(73))
        GroupBox2.Location = New Point(4, 233)
        GroupBox2.Margin = New Padding(4, 3, 4, 3)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Padding = New Padding(4, 3, 4, 3)
        GroupBox2.Size = New Size(611, 224)
        GroupBox2.TabIndex = 2
        GroupBox2.TabStop = False
        GroupBox2.Text = "Sélection Produit"
        ' 
        ' btnArticleSpecial
        ' 
        btnArticleSpecial.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnArticleSpecial.BackColor = Color.FromArgb(CByte(108), CByte(92), CByte(231))
        btnArticleSpecial.FlatAppearance.BorderSize = 0
        btnArticleSpecial.FlatStyle = FlatStyle.Flat
        btnArticleSpecial.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        btnArticleSpecial.ForeColor = Color.White
        btnArticleSpecial.Location = New Point(320, 88)
        btnArticleSpecial.Margin = New Padding(4, 3, 4, 3)
        btnArticleSpecial.Name = "btnArticleSpecial"
        btnArticleSpecial.Size = New Size(270, 30)
        btnArticleSpecial.TabIndex = 14
        btnArticleSpecial.Text = "+ Article sur commande spéciale"
        btnArticleSpecial.UseVisualStyleBackColor = False
        ' 
        ' btnRetirerProduit
        ' 
        btnRetirerProduit.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnRetirerProduit.BackColor = Color.FromArgb(CByte(220), CByte(53), CByte(69))
        btnRetirerProduit.FlatAppearance.BorderSize = 0
        btnRetirerProduit.FlatStyle = FlatStyle.Flat
        btnRetirerProduit.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        btnRetirerProduit.ForeColor = Color.White
        btnRetirerProduit.Location = New Point(495, 175)
        btnRetirerProduit.Margin = New Padding(4, 3, 4, 3)
        btnRetirerProduit.Name = "btnRetirerProduit"
        btnRetirerProduit.Size = New Size(95, 35)
        btnRetirerProduit.TabIndex = 12
        btnRetirerProduit.Text = "Retirer"
        btnRetirerProduit.UseVisualStyleBackColor = False
        ' 
        ' btnAjouterProduit
        ' 
        btnAjouterProduit.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnAjouterProduit.BackColor = Color.FromArgb(CByte(22), CByte(193), CByte(96))
        btnAjouterProduit.FlatAppearance.BorderSize = 0
        btnAjouterProduit.FlatStyle = FlatStyle.Flat
        btnAjouterProduit.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        btnAjouterProduit.ForeColor = Color.White
        btnAjouterProduit.Location = New Point(369, 175)
        btnAjouterProduit.Margin = New Padding(4, 3, 4, 3)
        btnAjouterProduit.Name = "btnAjouterProduit"
        btnAjouterProduit.Size = New Size(118, 35)
        btnAjouterProduit.TabIndex = 11
        btnAjouterProduit.Text = "Ajouter"
        btnAjouterProduit.UseVisualStyleBackColor = False
        ' 
        ' nudQuantite
        ' 
        nudQuantite.BackColor = Color.FromArgb(CByte(248), CByte(249), CByte(252))
        nudQuantite.BorderStyle = BorderStyle.FixedSingle
        nudQuantite.DecimalPlaces = 3
        nudQuantite.Font = New Font("Segoe UI", 12F, FontStyle.Bold)
        nudQuantite.ForeColor = Color.Black
        nudQuantite.Location = New Point(177, 152)
        nudQuantite.Margin = New Padding(4, 3, 4, 3)
        nudQuantite.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        nudQuantite.Minimum = New Decimal(New Integer() {1, 0, 0, 196608})
        nudQuantite.Name = "nudQuantite"
        nudQuantite.Size = New Size(130, 29)
        nudQuantite.TabIndex = 10
        nudQuantite.Value = New Decimal(New Integer() {1, 0, 0, 0})
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Font = New Font("Segoe UI", 11F)
        Label8.ForeColor = Color.Black
        Label8.Location = New Point(14, 155)
        Label8.Margin = New Padding(4, 0, 4, 0)
        Label8.Name = "Label8"
        Label8.Size = New Size(69, 20)
        Label8.TabIndex = 9
        Label8.Text = "Quantité:"
        ' 
        ' txtPrixVente
        ' 
        txtPrixVente.BackColor = Color.FromArgb(CByte(248), CByte(249), CByte(252))
        txtPrixVente.BorderStyle = BorderStyle.FixedSingle
        txtPrixVente.Font = New Font("Segoe UI", 11F)
        txtPrixVente.ForeColor = Color.Black
        txtPrixVente.Location = New Point(177, 121)
        txtPrixVente.Margin = New Padding(4, 3, 4, 3)
        txtPrixVente.Name = "txtPrixVente"
        txtPrixVente.ReadOnly = True
        txtPrixVente.Size = New Size(130, 27)
        txtPrixVente.TabIndex = 8
        txtPrixVente.TextAlign = HorizontalAlignment.Right
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Font = New Font("Segoe UI", 11F)
        Label7.ForeColor = Color.Black
        Label7.Location = New Point(14, 124)
        Label7.Margin = New Padding(4, 0, 4, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(97, 20)
        Label7.TabIndex = 7
        Label7.Text = "Prix de vente:"
        ' 
        ' txtStock
        ' 
        txtStock.BackColor = Color.FromArgb(CByte(248), CByte(249), CByte(252))
        txtStock.BorderStyle = BorderStyle.FixedSingle
        txtStock.Font = New Font("Segoe UI", 11F)
        txtStock.ForeColor = Color.Black
        txtStock.Location = New Point(177, 90)
        txtStock.Margin = New Padding(4, 3, 4, 3)
        txtStock.Name = "txtStock"
        txtStock.ReadOnly = True
        txtStock.Size = New Size(130, 27)
        txtStock.TabIndex = 6
        txtStock.TextAlign = HorizontalAlignment.Right
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Font = New Font("Segoe UI", 11F)
        Label6.ForeColor = Color.Black
        Label6.Location = New Point(14, 93)
        Label6.Margin = New Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(122, 20)
        Label6.TabIndex = 5
        Label6.Text = "Stock disponible:"
        ' 
        ' txtNomProduit
        ' 
        txtNomProduit.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtNomProduit.BackColor = Color.White
        txtNomProduit.BorderStyle = BorderStyle.FixedSingle
        txtNomProduit.Font = New Font("Segoe UI", 11F)
        txtNomProduit.ForeColor = Color.Black
        txtNomProduit.Location = New Point(177, 59)
        txtNomProduit.Margin = New Padding(4, 3, 4, 3)
        txtNomProduit.Name = "txtNomProduit"
        txtNomProduit.Size = New Size(413, 27)
        txtNomProduit.TabIndex = 4
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Font = New Font("Segoe UI", 11F)
        Label5.ForeColor = Color.Black
        Label5.Location = New Point(14, 62)
        Label5.Margin = New Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(141, 20)
        Label5.TabIndex = 3
        Label5.Text = "Nom du produit (↵):"
        ' 
        ' btnRechercherProduit
        ' 
        btnRechercherProduit.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnRechercherProduit.BackColor = Color.FromArgb(CByte(67), CByte(97), CByte(238))
        btnRechercherProduit.FlatAppearance.BorderSize = 0
        btnRechercherProduit.FlatStyle = FlatStyle.Flat
        btnRechercherProduit.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        btnRechercherProduit.ForeColor = Color.White
        btnRechercherProduit.Location = New Point(450, 25)
        btnRechercherProduit.Margin = New Padding(4, 3, 4, 3)
        btnRechercherProduit.Name = "btnRechercherProduit"
        btnRechercherProduit.Size = New Size(140, 32)
        btnRechercherProduit.TabIndex = 2
        btnRechercherProduit.Text = "Rechercher"
        btnRechercherProduit.UseVisualStyleBackColor = False
        ' 
        ' btnQRCode
        ' 
        btnQRCode.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnQRCode.BackColor = Color.FromArgb(CByte(245), CByte(139), CByte(40))
        btnQRCode.Cursor = Cursors.Hand
        btnQRCode.Enabled = False
        btnQRCode.FlatAppearance.BorderSize = 0
        btnQRCode.FlatStyle = FlatStyle.Flat
        btnQRCode.Font = New Font("Segoe UI", 8.5F, FontStyle.Bold)
        btnQRCode.ForeColor = Color.White
        btnQRCode.Location = New Point(394, 25)
        btnQRCode.Margin = New Padding(4, 3, 4, 3)
        btnQRCode.Name = "btnQRCode"
        btnQRCode.Size = New Size(50, 32)
        btnQRCode.TabIndex = 13
        btnQRCode.Text = "📷 QR"
        btnQRCode.UseVisualStyleBackColor = False
        ' 
        ' txtCodeProduit
        ' 
        txtCodeProduit.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        txtCodeProduit.BackColor = Color.FromArgb(CByte(248), CByte(249), CByte(252))
        txtCodeProduit.BorderStyle = BorderStyle.FixedSingle
        txtCodeProduit.Font = New Font("Segoe UI", 11F)
        txtCodeProduit.ForeColor = Color.Black
        txtCodeProduit.Location = New Point(177, 28)
        txtCodeProduit.Margin = New Padding(4, 3, 4, 3)
        txtCodeProduit.Name = "txtCodeProduit"
        txtCodeProduit.Size = New Size(208, 27)
        txtCodeProduit.TabIndex = 0
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Font = New Font("Segoe UI", 11F)
        Label9.ForeColor = Color.Black
        Label9.Location = New Point(14, 31)
        Label9.Margin = New Padding(4, 0, 4, 0)
        Label9.Name = "Label9"
        Label9.Size = New Size(134, 20)
        Label9.TabIndex = 0
        Label9.Text = "Code Produit/EAN:"
        ' 
        ' TableLayoutPanel4
        ' 
        TableLayoutPanel4.ColumnCount = 3
        TableLayoutPanel4.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.33333F))
        TableLayoutPanel4.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.33333F))
        TableLayoutPanel4.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.33333F))
        TableLayoutPanel4.Controls.Add(btnImprimer, 2, 0)
        TableLayoutPanel4.Controls.Add(btnNouvelleVente, 1, 0)
        TableLayoutPanel4.Controls.Add(btnEnregistrer, 0, 0)
        TableLayoutPanel4.Dock = DockStyle.Fill
        TableLayoutPanel4.Location = New Point(3, 649)
        TableLayoutPanel4.Name = "TableLayoutPanel4"
        TableLayoutPanel4.RowCount = 1
        TableLayoutPanel4.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        TableLayoutPanel4.Size = New Size(613, 74)
        TableLayoutPanel4.TabIndex = 6
        ' 
        ' btnImprimer
        ' 
        btnImprimer.BackColor = Color.FromArgb(CByte(100), CByte(116), CByte(139))
        btnImprimer.Dock = DockStyle.Fill
        btnImprimer.FlatAppearance.BorderSize = 0
        btnImprimer.FlatStyle = FlatStyle.Flat
        btnImprimer.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        btnImprimer.ForeColor = Color.White
        btnImprimer.Location = New Point(412, 3)
        btnImprimer.Margin = New Padding(4, 3, 4, 3)
        btnImprimer.Name = "btnImprimer"
        btnImprimer.Size = New Size(197, 68)
        btnImprimer.TabIndex = 8
        btnImprimer.Text = "IMPRIMER TICKET"
        btnImprimer.UseVisualStyleBackColor = False
        ' 
        ' btnNouvelleVente
        ' 
        btnNouvelleVente.BackColor = Color.FromArgb(CByte(67), CByte(97), CByte(238))
        btnNouvelleVente.Dock = DockStyle.Fill
        btnNouvelleVente.FlatAppearance.BorderSize = 0
        btnNouvelleVente.FlatStyle = FlatStyle.Flat
        btnNouvelleVente.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        btnNouvelleVente.ForeColor = Color.White
        btnNouvelleVente.Location = New Point(208, 3)
        btnNouvelleVente.Margin = New Padding(4, 3, 4, 3)
        btnNouvelleVente.Name = "btnNouvelleVente"
        btnNouvelleVente.Size = New Size(196, 68)
        btnNouvelleVente.TabIndex = 7
        btnNouvelleVente.Text = "NOUVELLE VENTE"
        btnNouvelleVente.UseVisualStyleBackColor = False
        ' 
        ' btnEnregistrer
        ' 
        btnEnregistrer.BackColor = Color.FromArgb(CByte(22), CByte(193), CByte(96))
        btnEnregistrer.Dock = DockStyle.Fill
        btnEnregistrer.FlatAppearance.BorderSize = 0
        btnEnregistrer.FlatStyle = FlatStyle.Flat
        btnEnregistrer.Font = New Font("Segoe UI", 11F, FontStyle.Bold)
        btnEnregistrer.ForeColor = Color.White
        btnEnregistrer.Location = New Point(4, 3)
        btnEnregistrer.Margin = New Padding(4, 3, 4, 3)
        btnEnregistrer.Name = "btnEnregistrer"
        btnEnregistrer.Size = New Size(196, 68)
        btnEnregistrer.TabIndex = 6
        btnEnregistrer.Text = "ENREGISTRER"
        btnEnregistrer.UseVisualStyleBackColor = False
        ' 
        ' TableLayoutPanel5
        ' 
        TableLayoutPanel5.ColumnCount = 1
        TableLayoutPanel5.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
        TableLayoutPanel5.Controls.Add(GroupBox4, 0, 1)
        TableLayoutPanel5.Controls.Add(GroupBox3, 0, 0)
        TableLayoutPanel5.Dock = DockStyle.Fill
        TableLayoutPanel5.Location = New Point(628, 3)
        TableLayoutPanel5.Name = "TableLayoutPanel5"
        TableLayoutPanel5.RowCount = 2
        TableLayoutPanel5.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        TableLayoutPanel5.RowStyles.Add(New RowStyle(SizeType.Absolute, 270F))
        TableLayoutPanel5.Size = New Size(506, 726)
        TableLayoutPanel5.TabIndex = 1
        ' 
        ' GroupBox4
        ' 
        GroupBox4.BackColor = Color.FromArgb(CByte(20), CByte(30), CByte(60))
        GroupBox4.Controls.Add(btnAnnuler)
        GroupBox4.Controls.Add(lblDifference)
        GroupBox4.Controls.Add(Label15)
        GroupBox4.Controls.Add(lblRendu)
        GroupBox4.Controls.Add(Label13)
        GroupBox4.Controls.Add(txtMontantPercu)
        GroupBox4.Controls.Add(Label12)
        GroupBox4.Controls.Add(lblTotalTTC)
        GroupBox4.Controls.Add(Label10)
        GroupBox4.Controls.Add(lblTotalTVA)
        GroupBox4.Controls.Add(Label17)
        GroupBox4.Controls.Add(lblTotalHT)
        GroupBox4.Controls.Add(Label18)
        GroupBox4.Controls.Add(lblRemiseGlobaleTitre)
        GroupBox4.Controls.Add(txtRemiseGlobale)
        GroupBox4.Dock = DockStyle.Fill
        GroupBox4.Font = New Font("Segoe UI", 12F, FontStyle.Bold)
        GroupBox4.ForeColor = Color.White
        GroupBox4.Location = New Point(4, 459)
        GroupBox4.Margin = New Padding(4, 3, 4, 3)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Padding = New Padding(4, 3, 4, 3)
        GroupBox4.Size = New Size(498, 264)
        GroupBox4.TabIndex = 4
        GroupBox4.TabStop = False
        GroupBox4.Text = "Totaux à Payer"
        ' 
        ' btnAnnuler
        ' 
        btnAnnuler.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnAnnuler.BackColor = Color.FromArgb(CByte(220), CByte(53), CByte(69))
        btnAnnuler.FlatAppearance.BorderSize = 0
        btnAnnuler.FlatStyle = FlatStyle.Flat
        btnAnnuler.ForeColor = Color.White
        btnAnnuler.Location = New Point(337, 205)
        btnAnnuler.Margin = New Padding(4, 3, 4, 3)
        btnAnnuler.Name = "btnAnnuler"
        btnAnnuler.Size = New Size(153, 48)
        btnAnnuler.TabIndex = 16
        btnAnnuler.Text = "ANNULER"
        btnAnnuler.UseVisualStyleBackColor = False
        ' 
        ' lblDifference
        ' 
        lblDifference.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblDifference.Font = New Font("Segoe UI", 16F, FontStyle.Bold)
        lblDifference.ForeColor = Color.Gold
        lblDifference.Location = New Point(300, 150)
        lblDifference.Margin = New Padding(4, 0, 4, 0)
        lblDifference.Name = "lblDifference"
        lblDifference.Size = New Size(190, 30)
        lblDifference.TabIndex = 15
        lblDifference.Text = "0 FCFA"
        lblDifference.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Label15
        ' 
        Label15.AutoSize = True
        Label15.Font = New Font("Segoe UI", 12F)
        Label15.ForeColor = Color.Silver
        Label15.Location = New Point(23, 157)
        Label15.Margin = New Padding(4, 0, 4, 0)
        Label15.Name = "Label15"
        Label15.Size = New Size(84, 21)
        Label15.TabIndex = 14
        Label15.Text = "Différence:"
        ' 
        ' lblRendu
        ' 
        lblRendu.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblRendu.Font = New Font("Segoe UI", 16F, FontStyle.Bold)
        lblRendu.ForeColor = Color.Lime
        lblRendu.Location = New Point(300, 110)
        lblRendu.Margin = New Padding(4, 0, 4, 0)
        lblRendu.Name = "lblRendu"
        lblRendu.Size = New Size(190, 30)
        lblRendu.TabIndex = 13
        lblRendu.Text = "0 FCFA"
        lblRendu.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Label13
        ' 
        Label13.AutoSize = True
        Label13.Font = New Font("Segoe UI", 12F)
        Label13.ForeColor = Color.Silver
        Label13.Location = New Point(23, 117)
        Label13.Margin = New Padding(4, 0, 4, 0)
        Label13.Name = "Label13"
        Label13.Size = New Size(58, 21)
        Label13.TabIndex = 12
        Label13.Text = "Rendu:"
        ' 
        ' txtMontantPercu
        ' 
        txtMontantPercu.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        txtMontantPercu.BorderStyle = BorderStyle.FixedSingle
        txtMontantPercu.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        txtMontantPercu.Location = New Point(337, 72)
        txtMontantPercu.Margin = New Padding(4, 3, 4, 3)
        txtMontantPercu.Name = "txtMontantPercu"
        txtMontantPercu.Size = New Size(153, 32)
        txtMontantPercu.TabIndex = 11
        txtMontantPercu.TextAlign = HorizontalAlignment.Right
        ' 
        ' Label12
        ' 
        Label12.AutoSize = True
        Label12.Font = New Font("Segoe UI", 12F)
        Label12.ForeColor = Color.White
        Label12.Location = New Point(23, 77)
        Label12.Margin = New Padding(4, 0, 4, 0)
        Label12.Name = "Label12"
        Label12.Size = New Size(115, 21)
        Label12.TabIndex = 10
        Label12.Text = "Montant perçu:"
        ' 
        ' lblTotalTTC
        ' 
        lblTotalTTC.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblTotalTTC.BackColor = Color.FromArgb(CByte(67), CByte(97), CByte(238))
        lblTotalTTC.Font = New Font("Segoe UI", 24F, FontStyle.Bold)
        lblTotalTTC.ForeColor = Color.White
        lblTotalTTC.Location = New Point(7, 25)
        lblTotalTTC.Margin = New Padding(4, 0, 4, 0)
        lblTotalTTC.Name = "lblTotalTTC"
        lblTotalTTC.Size = New Size(484, 45)
        lblTotalTTC.TabIndex = 9
        lblTotalTTC.Text = "0 FCFA"
        lblTotalTTC.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Font = New Font("Segoe UI", 12F)
        Label10.ForeColor = Color.White
        Label10.Location = New Point(23, 36)
        Label10.Margin = New Padding(4, 0, 4, 0)
        Label10.Name = "Label10"
        Label10.Size = New Size(74, 21)
        Label10.TabIndex = 8
        Label10.Text = "Total TTC:"
        ' 
        ' lblTotalTVA
        ' 
        lblTotalTVA.Font = New Font("Segoe UI", 10F)
        lblTotalTVA.ForeColor = Color.Silver
        lblTotalTVA.Location = New Point(117, 230)
        lblTotalTVA.Margin = New Padding(4, 0, 4, 0)
        lblTotalTVA.Name = "lblTotalTVA"
        lblTotalTVA.Size = New Size(144, 23)
        lblTotalTVA.TabIndex = 7
        lblTotalTVA.Text = "0 FCFA"
        lblTotalTVA.TextAlign = ContentAlignment.MiddleLeft
        lblTotalTVA.Visible = False
        ' 
        ' Label17
        ' 
        Label17.AutoSize = True
        Label17.Font = New Font("Segoe UI", 10F)
        Label17.ForeColor = Color.Silver
        Label17.Location = New Point(23, 232)
        Label17.Margin = New Padding(4, 0, 4, 0)
        Label17.Name = "Label17"
        Label17.Size = New Size(71, 19)
        Label17.TabIndex = 6
        Label17.Text = "Dont TVA:"
        Label17.Visible = False
        ' 
        ' lblTotalHT
        ' 
        lblTotalHT.Font = New Font("Segoe UI", 10F)
        lblTotalHT.ForeColor = Color.Silver
        lblTotalHT.Location = New Point(117, 209)
        lblTotalHT.Margin = New Padding(4, 0, 4, 0)
        lblTotalHT.Name = "lblTotalHT"
        lblTotalHT.Size = New Size(144, 23)
        lblTotalHT.TabIndex = 5
        lblTotalHT.Text = "0 FCFA"
        lblTotalHT.TextAlign = ContentAlignment.MiddleLeft
        lblTotalHT.Visible = False
        ' 
        ' Label18
        ' 
        Label18.AutoSize = True
        Label18.Font = New Font("Segoe UI", 10F)
        Label18.ForeColor = Color.Silver
        Label18.Location = New Point(23, 211)
        Label18.Margin = New Padding(4, 0, 4, 0)
        Label18.Name = "Label18"
        Label18.Size = New Size(62, 19)
        Label18.TabIndex = 4
        Label18.Text = "Total HT:"
        Label18.Visible = False
        ' 
        ' lblRemiseGlobaleTitre
        ' 
        lblRemiseGlobaleTitre.AutoSize = True
        lblRemiseGlobaleTitre.Font = New Font("Segoe UI", 10F)
        lblRemiseGlobaleTitre.ForeColor = Color.Silver
        lblRemiseGlobaleTitre.Location = New Point(23, 212)
        lblRemiseGlobaleTitre.Margin = New Padding(4, 0, 4, 0)
        lblRemiseGlobaleTitre.Name = "lblRemiseGlobaleTitre"
        lblRemiseGlobaleTitre.Size = New Size(59, 19)
        lblRemiseGlobaleTitre.TabIndex = 8
        lblRemiseGlobaleTitre.Text = "Remise :"
        ' 
        ' txtRemiseGlobale
        ' 
        txtRemiseGlobale.Font = New Font("Segoe UI", 10F)
        txtRemiseGlobale.Location = New Point(100, 209)
        txtRemiseGlobale.Margin = New Padding(4, 3, 4, 3)
        txtRemiseGlobale.Name = "txtRemiseGlobale"
        txtRemiseGlobale.Size = New Size(110, 25)
        txtRemiseGlobale.TabIndex = 9
        txtRemiseGlobale.Text = "0"
        txtRemiseGlobale.TextAlign = HorizontalAlignment.Right
        ' 
        ' GroupBox3
        ' 
        GroupBox3.BackColor = Color.White
        GroupBox3.Controls.Add(dgvPanier)
        GroupBox3.Dock = DockStyle.Fill
        GroupBox3.Font = New Font("Segoe UI Semibold", 12F, FontStyle.Bold)
        GroupBox3.ForeColor = Color.FromArgb(CByte(30), CByte(39), CByte(73))
        GroupBox3.Location = New Point(4, 3)
        GroupBox3.Margin = New Padding(4, 3, 4, 3)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Padding = New Padding(4, 3, 4, 3)
        GroupBox3.Size = New Size(498, 450)
        GroupBox3.TabIndex = 3
        GroupBox3.TabStop = False
        GroupBox3.Text = "Panier"
        ' 
        ' dgvPanier
        ' 
        dgvPanier.AllowUserToAddRows = False
        dgvPanier.AllowUserToDeleteRows = False
        dgvPanier.AllowUserToResizeRows = False
        dgvPanier.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dgvPanier.BackgroundColor = Color.White
        dgvPanier.BorderStyle = BorderStyle.None
        dgvPanier.CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal
        dgvPanier.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = Color.FromArgb(CByte(30), CByte(39), CByte(73))
        DataGridViewCellStyle1.Font = New Font("Segoe UI Semibold", 12F, FontStyle.Bold)
        DataGridViewCellStyle1.ForeColor = Color.White
        DataGridViewCellStyle1.SelectionBackColor = Color.FromArgb(CByte(67), CByte(97), CByte(238))
        DataGridViewCellStyle1.SelectionForeColor = SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = DataGridViewTriState.True
        dgvPanier.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        dgvPanier.ColumnHeadersHeight = 35
        dgvPanier.Columns.AddRange(New DataGridViewColumn() {colProduit, colQuantite, colPrix, colRemise, colTotal})
        dgvPanier.Dock = DockStyle.Fill
        dgvPanier.EnableHeadersVisualStyles = False
        dgvPanier.GridColor = Color.LightGray
        dgvPanier.Location = New Point(4, 25)
        dgvPanier.Margin = New Padding(4, 3, 4, 3)
        dgvPanier.MultiSelect = False
        dgvPanier.Name = "dgvPanier"
        dgvPanier.RowHeadersVisible = False
        dgvPanier.RowTemplate.Height = 30
        dgvPanier.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvPanier.Size = New Size(490, 422)
        dgvPanier.TabIndex = 0
        ' 
        ' colProduit
        ' 
        colProduit.HeaderText = "Produit"
        colProduit.Name = "colProduit"
        colProduit.ReadOnly = True
        ' 
        ' colQuantite
        ' 
        colQuantite.HeaderText = "Qté"
        colQuantite.Name = "colQuantite"
        colQuantite.ReadOnly = True
        ' 
        ' colPrix
        ' 
        DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "#,##0 FCFA"
        DataGridViewCellStyle2.NullValue = Nothing
        colPrix.DefaultCellStyle = DataGridViewCellStyle2
        colPrix.HeaderText = "P.U."
        colPrix.Name = "colPrix"
        colPrix.ReadOnly = True
        ' 
        ' colRemise
        ' 
        DataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N0"
        DataGridViewCellStyle3.NullValue = Nothing
        colRemise.DefaultCellStyle = DataGridViewCellStyle3
        colRemise.HeaderText = "Remise"
        colRemise.Name = "colRemise"
        ' 
        ' colTotal
        ' 
        DataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "#,##0 FCFA"
        DataGridViewCellStyle4.NullValue = Nothing
        colTotal.DefaultCellStyle = DataGridViewCellStyle4
        colTotal.HeaderText = "Total"
        colTotal.Name = "colTotal"
        colTotal.ReadOnly = True
        ' 
        ' Timer1
        ' 
        Timer1.Enabled = True
        Timer1.Interval = 1000
        ' 
        ' FrmVente
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.White
        ClientSize = New Size(1143, 768)
        ControlBox = False
        Controls.Add(TableLayoutPanel1)
        Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.None
        Margin = New Padding(4, 3, 4, 3)
        MaximizeBox = False
        MinimumSize = New Size(900, 520)
        Name = "FrmVente"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Enregistrement de Vente - Boutique Agroalimentaire"
        WindowState = FormWindowState.Maximized
        TableLayoutPanel1.ResumeLayout(False)
        TableLayoutPanel1.PerformLayout()
        StatusStrip1.ResumeLayout(False)
        StatusStrip1.PerformLayout()
        TableLayoutPanel3.ResumeLayout(False)
        TableLayoutPanel2.ResumeLayout(False)
        GroupBox5.ResumeLayout(False)
        GroupBox5.PerformLayout()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        CType(nudQuantite, ComponentModel.ISupportInitialize).EndInit()
        TableLayoutPanel4.ResumeLayout(False)
        TableLayoutPanel5.ResumeLayout(False)
        GroupBox4.ResumeLayout(False)
        GroupBox4.PerformLayout()
        GroupBox3.ResumeLayout(False)
        CType(dgvPanier, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

End Class
