<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Panel1 = New ReaLTaiizor.Controls.Panel()
        btnMenuStatistiques = New FontAwesome.Sharp.IconButton()
        btnMenuParametres = New FontAwesome.Sharp.IconButton()
        btnMenuApprovisionnements = New FontAwesome.Sharp.IconButton()
        btnMenuFournisseurs = New FontAwesome.Sharp.IconButton()
        btnMenuCredits = New FontAwesome.Sharp.IconButton()
        btnMenuRetours = New FontAwesome.Sharp.IconButton()
        btnMenuDepenses = New FontAwesome.Sharp.IconButton()
        btnMenuUtilisateurs = New FontAwesome.Sharp.IconButton()
        btnMenuCategories = New FontAwesome.Sharp.IconButton()
        btnMenuProduits = New FontAwesome.Sharp.IconButton()
        btnMenuSync = New FontAwesome.Sharp.IconButton()
        lblUtilisateurConnecte = New FontAwesome.Sharp.IconButton()
        IconButtonLivraison = New FontAwesome.Sharp.IconButton()
        IconButtonRapport = New FontAwesome.Sharp.IconButton()
        IconButtonClient = New FontAwesome.Sharp.IconButton()
        IconButtonSell = New FontAwesome.Sharp.IconButton()
        btnMenuDevis = New FontAwesome.Sharp.IconButton()
        btnMenuTravaux = New FontAwesome.Sharp.IconButton()
        IconButtonHome = New FontAwesome.Sharp.IconButton()
        LostPanel1 = New ReaLTaiizor.Controls.LostPanel()
        PnlContent = New Panel()
        Panel2 = New ReaLTaiizor.Controls.Panel()
        ControlBox1 = New ReaLTaiizor.Controls.ControlBox()
        Label1 = New Label()
        Panel1.SuspendLayout()
        LostPanel1.SuspendLayout()
        Panel2.SuspendLayout()
        SuspendLayout()
        ' 
        ' Panel1
        ' 
        Panel1.BackColor = Color.FromArgb(15, 23, 42)
        Panel1.Controls.Add(btnMenuStatistiques)
        Panel1.Controls.Add(btnMenuParametres)
        Panel1.Controls.Add(btnMenuApprovisionnements)
        Panel1.Controls.Add(btnMenuFournisseurs)
        Panel1.Controls.Add(btnMenuCredits)
        Panel1.Controls.Add(btnMenuRetours)
        Panel1.Controls.Add(btnMenuDepenses)
        Panel1.Controls.Add(btnMenuUtilisateurs)
        Panel1.Controls.Add(btnMenuCategories)
        Panel1.Controls.Add(btnMenuProduits)
        Panel1.Controls.Add(btnMenuSync)
        Panel1.Controls.Add(lblUtilisateurConnecte)
        Panel1.Controls.Add(IconButtonLivraison)
        Panel1.Controls.Add(IconButtonRapport)
        Panel1.Controls.Add(IconButtonClient)
        Panel1.Controls.Add(IconButtonSell)
        Panel1.Controls.Add(btnMenuDevis)
        Panel1.Controls.Add(btnMenuTravaux)
        Panel1.Controls.Add(IconButtonHome)
        Panel1.Dock = DockStyle.Left
        Panel1.EdgeColor = Color.FromArgb(32, 41, 50)
        Panel1.Location = New Point(0, 0)
        Panel1.Name = "Panel1"
        Panel1.Padding = New Padding(5)
        Panel1.Size = New Size(217, 674)
        Panel1.SmoothingType = Drawing2D.SmoothingMode.HighQuality
        Panel1.TabIndex = 0
        Panel1.Text = "Panel1"
        ' 
        ' btnMenuStatistiques
        ' 
        btnMenuStatistiques.BackColor = Color.FromArgb(15, 23, 42)
        btnMenuStatistiques.FlatAppearance.BorderSize = 0
        btnMenuStatistiques.FlatStyle = FlatStyle.Flat
        btnMenuStatistiques.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnMenuStatistiques.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuStatistiques.IconChar = FontAwesome.Sharp.IconChar.ChartColumn
        btnMenuStatistiques.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuStatistiques.IconFont = FontAwesome.Sharp.IconFont.Auto
        btnMenuStatistiques.IconSize = 22
        btnMenuStatistiques.ImageAlign = ContentAlignment.MiddleLeft
        btnMenuStatistiques.Location = New Point(0, 606)
        btnMenuStatistiques.Name = "btnMenuStatistiques"
        btnMenuStatistiques.Size = New Size(215, 48)
        btnMenuStatistiques.TabIndex = 7
        btnMenuStatistiques.Text = " Statistique"
        btnMenuStatistiques.UseVisualStyleBackColor = False
        ' 
        ' btnMenuParametres
        ' 
        btnMenuParametres.BackColor = Color.FromArgb(15, 23, 42)
        btnMenuParametres.FlatAppearance.BorderSize = 0
        btnMenuParametres.FlatStyle = FlatStyle.Flat
        btnMenuParametres.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnMenuParametres.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuParametres.IconChar = FontAwesome.Sharp.IconChar.ScrewdriverWrench
        btnMenuParametres.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuParametres.IconFont = FontAwesome.Sharp.IconFont.Auto
        btnMenuParametres.IconSize = 22
        btnMenuParametres.ImageAlign = ContentAlignment.MiddleLeft
        btnMenuParametres.Location = New Point(0, 558)
        btnMenuParametres.Name = "btnMenuParametres"
        btnMenuParametres.Size = New Size(215, 48)
        btnMenuParametres.TabIndex = 6
        btnMenuParametres.Text = "Paramètres"
        btnMenuParametres.UseVisualStyleBackColor = False
        ' 
        ' btnMenuApprovisionnements
        ' 
        btnMenuApprovisionnements.BackColor = Color.FromArgb(15, 23, 42)
        btnMenuApprovisionnements.FlatAppearance.BorderSize = 0
        btnMenuApprovisionnements.FlatStyle = FlatStyle.Flat
        btnMenuApprovisionnements.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnMenuApprovisionnements.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuApprovisionnements.IconChar = FontAwesome.Sharp.IconChar.BoxesPacking
        btnMenuApprovisionnements.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuApprovisionnements.IconFont = FontAwesome.Sharp.IconFont.Auto
        btnMenuApprovisionnements.IconSize = 22
        btnMenuApprovisionnements.ImageAlign = ContentAlignment.MiddleLeft
        btnMenuApprovisionnements.Location = New Point(0, 496)
        btnMenuApprovisionnements.Name = "btnMenuApprovisionnements"
        btnMenuApprovisionnements.Size = New Size(215, 48)
        btnMenuApprovisionnements.TabIndex = 12
        btnMenuApprovisionnements.Text = " Appro. Stock"
        btnMenuApprovisionnements.UseVisualStyleBackColor = False
        ' 
        ' btnMenuFournisseurs
        ' 
        btnMenuFournisseurs.BackColor = Color.FromArgb(15, 23, 42)
        btnMenuFournisseurs.FlatAppearance.BorderSize = 0
        btnMenuFournisseurs.FlatStyle = FlatStyle.Flat
        btnMenuFournisseurs.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnMenuFournisseurs.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuFournisseurs.IconChar = FontAwesome.Sharp.IconChar.Truck
        btnMenuFournisseurs.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuFournisseurs.IconFont = FontAwesome.Sharp.IconFont.Auto
        btnMenuFournisseurs.IconSize = 22
        btnMenuFournisseurs.ImageAlign = ContentAlignment.MiddleLeft
        btnMenuFournisseurs.Location = New Point(0, 448)
        btnMenuFournisseurs.Name = "btnMenuFournisseurs"
        btnMenuFournisseurs.Size = New Size(215, 48)
        btnMenuFournisseurs.TabIndex = 11
        btnMenuFournisseurs.Text = " Fournisseurs"
        btnMenuFournisseurs.UseVisualStyleBackColor = False
        ' 
        ' btnMenuCredits
        ' 
        btnMenuCredits.BackColor = Color.FromArgb(15, 23, 42)
        btnMenuCredits.FlatAppearance.BorderSize = 0
        btnMenuCredits.FlatStyle = FlatStyle.Flat
        btnMenuCredits.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnMenuCredits.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuCredits.IconChar = FontAwesome.Sharp.IconChar.Wallet
        btnMenuCredits.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuCredits.IconFont = FontAwesome.Sharp.IconFont.Auto
        btnMenuCredits.IconSize = 22
        btnMenuCredits.ImageAlign = ContentAlignment.MiddleLeft
        btnMenuCredits.Location = New Point(0, 655)
        btnMenuCredits.Name = "btnMenuCredits"
        btnMenuCredits.Size = New Size(215, 48)
        btnMenuCredits.TabIndex = 13
        btnMenuCredits.Text = " Carnet de crédit"
        btnMenuCredits.UseVisualStyleBackColor = False
        ' 
        ' btnMenuDevis
        ' 
        btnMenuDevis.BackColor = Color.FromArgb(15, 23, 42)
        btnMenuDevis.FlatAppearance.BorderSize = 0
        btnMenuDevis.FlatStyle = FlatStyle.Flat
        btnMenuDevis.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnMenuDevis.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuDevis.IconChar = FontAwesome.Sharp.IconChar.FileInvoice
        btnMenuDevis.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuDevis.IconFont = FontAwesome.Sharp.IconFont.Auto
        btnMenuDevis.IconSize = 22
        btnMenuDevis.ImageAlign = ContentAlignment.MiddleLeft
        btnMenuDevis.Location = New Point(0, 136)
        btnMenuDevis.Name = "btnMenuDevis"
        btnMenuDevis.Size = New Size(215, 48)
        btnMenuDevis.TabIndex = 15
        btnMenuDevis.Text = " Devis"
        btnMenuDevis.UseVisualStyleBackColor = False
        ' 
        ' btnMenuTravaux
        ' 
        btnMenuTravaux.BackColor = Color.FromArgb(15, 23, 42)
        btnMenuTravaux.FlatAppearance.BorderSize = 0
        btnMenuTravaux.FlatStyle = FlatStyle.Flat
        btnMenuTravaux.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnMenuTravaux.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuTravaux.IconChar = FontAwesome.Sharp.IconChar.Print
        btnMenuTravaux.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuTravaux.IconFont = FontAwesome.Sharp.IconFont.Auto
        btnMenuTravaux.IconSize = 22
        btnMenuTravaux.ImageAlign = ContentAlignment.MiddleLeft
        btnMenuTravaux.Location = New Point(0, 184)
        btnMenuTravaux.Name = "btnMenuTravaux"
        btnMenuTravaux.Size = New Size(215, 48)
        btnMenuTravaux.TabIndex = 16
        btnMenuTravaux.Text = " Travaux"
        btnMenuTravaux.UseVisualStyleBackColor = False
        ' 
        ' btnMenuRetours
        ' 
        btnMenuRetours.BackColor = Color.FromArgb(15, 23, 42)
        btnMenuRetours.FlatAppearance.BorderSize = 0
        btnMenuRetours.FlatStyle = FlatStyle.Flat
        btnMenuRetours.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnMenuRetours.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuRetours.IconChar = FontAwesome.Sharp.IconChar.ArrowRotateLeft
        btnMenuRetours.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuRetours.IconFont = FontAwesome.Sharp.IconFont.Auto
        btnMenuRetours.IconSize = 22
        btnMenuRetours.ImageAlign = ContentAlignment.MiddleLeft
        btnMenuRetours.Location = New Point(0, 702)
        btnMenuRetours.Name = "btnMenuRetours"
        btnMenuRetours.Size = New Size(215, 48)
        btnMenuRetours.TabIndex = 14
        btnMenuRetours.Text = " Retours / Avoirs"
        btnMenuRetours.UseVisualStyleBackColor = False
        ' 
        ' btnMenuDepenses
        ' 
        btnMenuDepenses.BackColor = Color.FromArgb(15, 23, 42)
        btnMenuDepenses.FlatAppearance.BorderSize = 0
        btnMenuDepenses.FlatStyle = FlatStyle.Flat
        btnMenuDepenses.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnMenuDepenses.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuDepenses.IconChar = FontAwesome.Sharp.IconChar.MoneyBillWave
        btnMenuDepenses.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuDepenses.IconFont = FontAwesome.Sharp.IconFont.Auto
        btnMenuDepenses.IconSize = 22
        btnMenuDepenses.ImageAlign = ContentAlignment.MiddleLeft
        btnMenuDepenses.Location = New Point(0, 750)
        btnMenuDepenses.Name = "btnMenuDepenses"
        btnMenuDepenses.Size = New Size(215, 48)
        btnMenuDepenses.TabIndex = 15
        btnMenuDepenses.Text = " Dépenses"
        btnMenuDepenses.UseVisualStyleBackColor = False
        ' 
        ' btnMenuUtilisateurs
        ' 
        btnMenuUtilisateurs.BackColor = Color.FromArgb(15, 23, 42)
        btnMenuUtilisateurs.FlatAppearance.BorderSize = 0
        btnMenuUtilisateurs.FlatStyle = FlatStyle.Flat
        btnMenuUtilisateurs.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnMenuUtilisateurs.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuUtilisateurs.IconChar = FontAwesome.Sharp.IconChar.UsersGear
        btnMenuUtilisateurs.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuUtilisateurs.IconFont = FontAwesome.Sharp.IconFont.Auto
        btnMenuUtilisateurs.IconSize = 22
        btnMenuUtilisateurs.ImageAlign = ContentAlignment.MiddleLeft
        btnMenuUtilisateurs.Location = New Point(0, 798)
        btnMenuUtilisateurs.Name = "btnMenuUtilisateurs"
        btnMenuUtilisateurs.Size = New Size(215, 48)
        btnMenuUtilisateurs.TabIndex = 16
        btnMenuUtilisateurs.Text = " Utilisateurs"
        btnMenuUtilisateurs.UseVisualStyleBackColor = False
        ' 
        ' btnMenuCategories
        ' 
        btnMenuCategories.BackColor = Color.FromArgb(15, 23, 42)
        btnMenuCategories.FlatAppearance.BorderSize = 0
        btnMenuCategories.FlatStyle = FlatStyle.Flat
        btnMenuCategories.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnMenuCategories.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuCategories.IconChar = FontAwesome.Sharp.IconChar.Tags
        btnMenuCategories.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuCategories.IconFont = FontAwesome.Sharp.IconFont.Auto
        btnMenuCategories.IconSize = 22
        btnMenuCategories.ImageAlign = ContentAlignment.MiddleLeft
        btnMenuCategories.Location = New Point(0, 400)
        btnMenuCategories.Name = "btnMenuCategories"
        btnMenuCategories.Size = New Size(215, 48)
        btnMenuCategories.TabIndex = 10
        btnMenuCategories.Text = " Catégories"
        btnMenuCategories.UseVisualStyleBackColor = False
        ' 
        ' btnMenuProduits
        ' 
        btnMenuProduits.BackColor = Color.FromArgb(15, 23, 42)
        btnMenuProduits.FlatAppearance.BorderSize = 0
        btnMenuProduits.FlatStyle = FlatStyle.Flat
        btnMenuProduits.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnMenuProduits.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuProduits.IconChar = FontAwesome.Sharp.IconChar.BoxOpen
        btnMenuProduits.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuProduits.IconFont = FontAwesome.Sharp.IconFont.Auto
        btnMenuProduits.IconSize = 22
        btnMenuProduits.ImageAlign = ContentAlignment.MiddleLeft
        btnMenuProduits.Location = New Point(0, 352)
        btnMenuProduits.Name = "btnMenuProduits"
        btnMenuProduits.Size = New Size(215, 48)
        btnMenuProduits.TabIndex = 9
        btnMenuProduits.Text = " Produits"
        btnMenuProduits.UseVisualStyleBackColor = False
        ' 
        ' btnMenuSync
        ' 
        btnMenuSync.BackColor = Color.FromArgb(15, 23, 42)
        btnMenuSync.FlatAppearance.BorderSize = 0
        btnMenuSync.FlatStyle = FlatStyle.Flat
        btnMenuSync.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnMenuSync.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuSync.IconChar = FontAwesome.Sharp.IconChar.CloudArrowUp
        btnMenuSync.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        btnMenuSync.IconFont = FontAwesome.Sharp.IconFont.Auto
        btnMenuSync.IconSize = 22
        btnMenuSync.ImageAlign = ContentAlignment.MiddleLeft
        btnMenuSync.Location = New Point(0, 304)
        btnMenuSync.Name = "btnMenuSync"
        btnMenuSync.Size = New Size(215, 48)
        btnMenuSync.TabIndex = 8
        btnMenuSync.Text = " Sauvegarde Cloud"
        btnMenuSync.UseVisualStyleBackColor = False
        ' 
        ' lblUtilisateurConnecte
        ' 
        lblUtilisateurConnecte.BackColor = Color.FromArgb(10, 16, 32)
        lblUtilisateurConnecte.FlatAppearance.BorderSize = 0
        lblUtilisateurConnecte.FlatStyle = FlatStyle.Flat
        lblUtilisateurConnecte.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblUtilisateurConnecte.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        lblUtilisateurConnecte.IconChar = FontAwesome.Sharp.IconChar.UserCheck
        lblUtilisateurConnecte.IconColor = Color.FromArgb(CByte(100), CByte(140), CByte(200))
        lblUtilisateurConnecte.IconFont = FontAwesome.Sharp.IconFont.Auto
        lblUtilisateurConnecte.IconSize = 20
        lblUtilisateurConnecte.ImageAlign = ContentAlignment.MiddleLeft
        lblUtilisateurConnecte.Location = New Point(0, 0)
        lblUtilisateurConnecte.Name = "lblUtilisateurConnecte"
        lblUtilisateurConnecte.Size = New Size(217, 55)
        lblUtilisateurConnecte.TabIndex = 5
        lblUtilisateurConnecte.UseVisualStyleBackColor = False
        ' 
        ' IconButtonLivraison
        ' 
        IconButtonLivraison.BackColor = Color.FromArgb(15, 23, 42)
        IconButtonLivraison.FlatAppearance.BorderSize = 0
        IconButtonLivraison.FlatStyle = FlatStyle.Flat
        IconButtonLivraison.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        IconButtonLivraison.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        IconButtonLivraison.IconChar = FontAwesome.Sharp.IconChar.TruckFast
        IconButtonLivraison.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        IconButtonLivraison.IconFont = FontAwesome.Sharp.IconFont.Auto
        IconButtonLivraison.IconSize = 22
        IconButtonLivraison.ImageAlign = ContentAlignment.MiddleLeft
        IconButtonLivraison.Location = New Point(0, 208)
        IconButtonLivraison.Name = "IconButtonLivraison"
        IconButtonLivraison.Size = New Size(217, 48)
        IconButtonLivraison.TabIndex = 4
        IconButtonLivraison.Text = " Mouvements"
        IconButtonLivraison.UseVisualStyleBackColor = False
        ' 
        ' IconButtonRapport
        ' 
        IconButtonRapport.BackColor = Color.FromArgb(15, 23, 42)
        IconButtonRapport.FlatAppearance.BorderSize = 0
        IconButtonRapport.FlatStyle = FlatStyle.Flat
        IconButtonRapport.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        IconButtonRapport.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        IconButtonRapport.IconChar = FontAwesome.Sharp.IconChar.ChartLine
        IconButtonRapport.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        IconButtonRapport.IconFont = FontAwesome.Sharp.IconFont.Auto
        IconButtonRapport.IconSize = 22
        IconButtonRapport.ImageAlign = ContentAlignment.MiddleLeft
        IconButtonRapport.Location = New Point(0, 256)
        IconButtonRapport.Name = "IconButtonRapport"
        IconButtonRapport.Size = New Size(215, 48)
        IconButtonRapport.TabIndex = 3
        IconButtonRapport.Text = "Rapport"
        IconButtonRapport.UseVisualStyleBackColor = False
        ' 
        ' IconButtonClient
        ' 
        IconButtonClient.BackColor = Color.FromArgb(15, 23, 42)
        IconButtonClient.FlatAppearance.BorderSize = 0
        IconButtonClient.FlatStyle = FlatStyle.Flat
        IconButtonClient.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        IconButtonClient.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        IconButtonClient.IconChar = FontAwesome.Sharp.IconChar.UserPlus
        IconButtonClient.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        IconButtonClient.IconFont = FontAwesome.Sharp.IconFont.Auto
        IconButtonClient.IconSize = 22
        IconButtonClient.ImageAlign = ContentAlignment.MiddleLeft
        IconButtonClient.Location = New Point(0, 160)
        IconButtonClient.Name = "IconButtonClient"
        IconButtonClient.Size = New Size(217, 48)
        IconButtonClient.TabIndex = 2
        IconButtonClient.Text = "Client"
        IconButtonClient.UseVisualStyleBackColor = False
        ' 
        ' IconButtonSell
        ' 
        IconButtonSell.BackColor = Color.FromArgb(15, 23, 42)
        IconButtonSell.FlatAppearance.BorderSize = 0
        IconButtonSell.FlatStyle = FlatStyle.Flat
        IconButtonSell.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        IconButtonSell.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        IconButtonSell.IconChar = FontAwesome.Sharp.IconChar.BasketShopping
        IconButtonSell.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        IconButtonSell.IconFont = FontAwesome.Sharp.IconFont.Auto
        IconButtonSell.IconSize = 22
        IconButtonSell.ImageAlign = ContentAlignment.MiddleLeft
        IconButtonSell.Location = New Point(0, 112)
        IconButtonSell.Name = "IconButtonSell"
        IconButtonSell.Size = New Size(215, 48)
        IconButtonSell.TabIndex = 1
        IconButtonSell.Text = "Vendre"
        IconButtonSell.UseVisualStyleBackColor = False
        ' 
        ' IconButtonHome
        ' 
        IconButtonHome.BackColor = Color.FromArgb(15, 23, 42)
        IconButtonHome.FlatAppearance.BorderSize = 0
        IconButtonHome.FlatStyle = FlatStyle.Flat
        IconButtonHome.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        IconButtonHome.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        IconButtonHome.IconChar = FontAwesome.Sharp.IconChar.HouseChimney
        IconButtonHome.IconColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        IconButtonHome.IconFont = FontAwesome.Sharp.IconFont.Auto
        IconButtonHome.IconSize = 22
        IconButtonHome.ImageAlign = ContentAlignment.MiddleLeft
        IconButtonHome.Location = New Point(0, 58)
        IconButtonHome.Name = "IconButtonHome"
        IconButtonHome.Size = New Size(217, 48)
        IconButtonHome.TabIndex = 0
        IconButtonHome.Text = "Accueil"
        IconButtonHome.UseVisualStyleBackColor = False
        ' 
        ' LostPanel1
        ' 
        LostPanel1.BackColor = Color.FromArgb(248, 249, 252)
        LostPanel1.Controls.Add(PnlContent)
        LostPanel1.Controls.Add(Panel2)
        LostPanel1.Controls.Add(Panel1)
        LostPanel1.Dock = DockStyle.Fill
        LostPanel1.Font = New Font("Segoe UI", 12F)
        LostPanel1.ForeColor = Color.White
        LostPanel1.Location = New Point(0, 0)
        LostPanel1.Name = "LostPanel1"
        LostPanel1.Padding = New Padding(5)
        LostPanel1.ShowText = True
        LostPanel1.Size = New Size(800, 674)
        LostPanel1.TabIndex = 2
        ' 
        ' PnlContent
        ' 
        PnlContent.BackColor = Color.FromArgb(248, 249, 252)
        PnlContent.BackgroundImageLayout = ImageLayout.Stretch
        PnlContent.Dock = DockStyle.Fill
        PnlContent.Location = New Point(217, 55)
        PnlContent.Name = "PnlContent"
        PnlContent.Size = New Size(583, 619)
        PnlContent.TabIndex = 2
        ' 
        ' Panel2
        ' 
        Panel2.BackColor = Color.FromArgb(30, 39, 73)
        Panel2.Controls.Add(ControlBox1)
        Panel2.Controls.Add(Label1)
        Panel2.Dock = DockStyle.Top
        Panel2.EdgeColor = Color.FromArgb(32, 41, 50)
        Panel2.Location = New Point(217, 0)
        Panel2.Name = "Panel2"
        Panel2.Padding = New Padding(5)
        Panel2.Size = New Size(583, 55)
        Panel2.SmoothingType = Drawing2D.SmoothingMode.HighQuality
        Panel2.TabIndex = 1
        Panel2.Text = "Panel2"
        ' 
        ' ControlBox1
        ' 
        ControlBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        ControlBox1.BackColor = Color.FromArgb(30, 39, 73)
        ControlBox1.CloseHoverColor = Color.FromArgb(CByte(230), CByte(17), CByte(35))
        ControlBox1.DefaultLocation = True
        ControlBox1.EnableHoverHighlight = True
        ControlBox1.EnableMaximizeButton = True
        ControlBox1.EnableMinimizeButton = True
        ControlBox1.ForeColor = Color.White
        ControlBox1.Location = New Point(483, 18)
        ControlBox1.MaximizeHoverColor = Color.Transparent
        ControlBox1.MinimizeHoverColor = Color.Transparent
        ControlBox1.Name = "ControlBox1"
        ControlBox1.Size = New Size(90, 25)
        ControlBox1.TabIndex = 0
        ControlBox1.Text = "ControlBox1"
        ' 
        ' Label1
        ' 
        Label1.BackColor = Color.FromArgb(30, 39, 73)
        Label1.Dock = DockStyle.Fill
        Label1.FlatStyle = FlatStyle.Flat
        Label1.Font = New Font("Segoe UI", 16F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label1.ForeColor = Color.White
        Label1.Location = New Point(5, 5)
        Label1.Name = "Label1"
        Label1.Size = New Size(573, 45)
        Label1.TabIndex = 2
        Label1.Text = "BrasavanPrint"
        Label1.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Form1
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(15, 23, 42)
        ClientSize = New Size(800, 674)
        Controls.Add(LostPanel1)
        ForeColor = SystemColors.ActiveCaption
        FormBorderStyle = FormBorderStyle.None
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MaximumSize = New Size(1920, 1032)
        MinimumSize = New Size(126, 50)
        Name = "Form1"
        ShowIcon = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "FormTheme1"
        TransparencyKey = Color.Purple
        WindowState = FormWindowState.Maximized
        Panel1.ResumeLayout(False)
        LostPanel1.ResumeLayout(False)
        Panel2.ResumeLayout(False)
        ResumeLayout(False)
    End Sub
    Friend WithEvents Panel1 As ReaLTaiizor.Controls.Panel
    Friend WithEvents LostPanel1 As ReaLTaiizor.Controls.LostPanel
    Friend WithEvents Panel2 As ReaLTaiizor.Controls.Panel
    Friend WithEvents PnlContent As Panel
    Friend WithEvents ControlBox1 As ReaLTaiizor.Controls.ControlBox
    Friend WithEvents IconButtonHome As FontAwesome.Sharp.IconButton
    Friend WithEvents IconButtonSell As FontAwesome.Sharp.IconButton
    Friend WithEvents IconButtonClient As FontAwesome.Sharp.IconButton
    Friend WithEvents IconButtonLivraison As FontAwesome.Sharp.IconButton
    Friend WithEvents IconButton As FontAwesome.Sharp.IconButton
    Friend WithEvents IconButton3 As FontAwesome.Sharp.IconButton
    Friend WithEvents IconButton5 As FontAwesome.Sharp.IconButton
    Friend WithEvents IconButtonRapport As FontAwesome.Sharp.IconButton
    Friend WithEvents Label1 As Label
    Friend WithEvents lblUtilisateurConnecte As FontAwesome.Sharp.IconButton
    Friend WithEvents btnMenuParametres As FontAwesome.Sharp.IconButton
    Friend WithEvents btnMenuStatistiques As FontAwesome.Sharp.IconButton
    Friend WithEvents btnMenuSync As FontAwesome.Sharp.IconButton
    Friend WithEvents btnMenuProduits As FontAwesome.Sharp.IconButton
    Friend WithEvents btnMenuCategories As FontAwesome.Sharp.IconButton
    Friend WithEvents btnMenuFournisseurs As FontAwesome.Sharp.IconButton
    Friend WithEvents btnMenuApprovisionnements As FontAwesome.Sharp.IconButton
    Friend WithEvents btnMenuCredits As FontAwesome.Sharp.IconButton
    Friend WithEvents btnMenuRetours As FontAwesome.Sharp.IconButton
    Friend WithEvents btnMenuDevis As FontAwesome.Sharp.IconButton
    Friend WithEvents btnMenuTravaux As FontAwesome.Sharp.IconButton
    Friend WithEvents btnMenuDepenses As FontAwesome.Sharp.IconButton
    Friend WithEvents btnMenuUtilisateurs As FontAwesome.Sharp.IconButton

End Class
