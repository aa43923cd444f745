<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAccueil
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
        TableLayoutPanel2 = New TableLayoutPanel()
        pnlAlertes = New Panel()
        lblAlertesTitre = New Label()
        pnlStockFaible = New Panel()
        lblStockFaible = New Label()
        lblTitreStockFaible = New Label()
        pnlRupture = New Panel()
        lblRuptureStock = New Label()
        lblTitreRupture = New Label()
        pnlPerimes = New Panel()
        lblProduitsPerimes = New Label()
        lblTitrePerimes = New Label()
        pnlImpayees = New Panel()
        lblFacturesImpayees = New Label()
        lblTitreImpayees = New Label()
        pnlTravauxJour = New Panel()
        lblTravauxJour = New Label()
        lblTitreTravauxJour = New Label()
        pnlEnProduction = New Panel()
        lblEnProduction = New Label()
        lblTitreEnProduction = New Label()
        TableLayoutPanel1 = New TableLayoutPanel()
        pnlChartEvolution = New Panel()
        lblChartEvolutionTitre = New Label()
        ChartEvolution = New DataVisualization.Charting.Chart()
        pnlChartRepartition = New Panel()
        lblChartRepartitionTitre = New Label()
        ChartRepartition = New DataVisualization.Charting.Chart()
        pnlChartTop = New Panel()
        lblLoading = New Label()
        lblChartTopTitre = New Label()
        ChartTopProduits = New DataVisualization.Charting.Chart()
        pnlChartVentes = New Panel()
        lblChartVentesTitre = New Label()
        ChartVentes = New DataVisualization.Charting.Chart()
        pnlKPIs = New Panel()
        pnlCaisse = New Panel()
        lblCaisseJour = New Label()
        lblTitreCaisse = New Label()
        pnlVentes = New Panel()
        lblVentesJour = New Label()
        lblTitreVentes = New Label()
        pnlFactures = New Panel()
        lblFacturesJour = New Label()
        lblTitreFactures = New Label()
        pnlCAMois = New Panel()
        lblCAMois = New Label()
        lblTitreCAMois = New Label()
        pnlClients = New Panel()
        lblClientsJour = New Label()
        lblTitreClients = New Label()
        pnlValeurStock = New Panel()
        lblValeurStock = New Label()
        lblTitreValeurStock = New Label()
        pnlDepenses = New Panel()
        lblDepensesJour = New Label()
        lblTitreDepenses = New Label()
        pnlSoldeNet = New Panel()
        lblSoldeNetJour = New Label()
        lblTitreSoldeNet = New Label()
        pnlHeader = New Panel()
        lblTitre = New Label()
        btnExport = New Button()
        btnActualiser = New Button()
        TableLayoutPanel3 = New TableLayoutPanel()
        pnlTopProduits = New Panel()
        lblTopTitre = New Label()
        FlowTopProduits = New FlowLayoutPanel()
        pnlFooter = New Panel()
        lblDate = New Label()
        lblHeure = New Label()
        LienStatistiques = New LinkLabel()
        LienGraphiques = New LinkLabel()
        TableLayoutPanel2.SuspendLayout()
        pnlAlertes.SuspendLayout()
        pnlStockFaible.SuspendLayout()
        pnlRupture.SuspendLayout()
        pnlPerimes.SuspendLayout()
        pnlImpayees.SuspendLayout()
        TableLayoutPanel1.SuspendLayout()
        pnlChartEvolution.SuspendLayout()
        CType(ChartEvolution, ComponentModel.ISupportInitialize).BeginInit()
        pnlChartRepartition.SuspendLayout()
        CType(ChartRepartition, ComponentModel.ISupportInitialize).BeginInit()
        pnlChartTop.SuspendLayout()
        CType(ChartTopProduits, ComponentModel.ISupportInitialize).BeginInit()
        pnlChartVentes.SuspendLayout()
        CType(ChartVentes, ComponentModel.ISupportInitialize).BeginInit()
        pnlKPIs.SuspendLayout()
        pnlCaisse.SuspendLayout()
        pnlVentes.SuspendLayout()
        pnlFactures.SuspendLayout()
        pnlCAMois.SuspendLayout()
        pnlClients.SuspendLayout()
        pnlValeurStock.SuspendLayout()
        pnlDepenses.SuspendLayout()
        pnlSoldeNet.SuspendLayout()
        pnlHeader.SuspendLayout()
        TableLayoutPanel3.SuspendLayout()
        pnlTopProduits.SuspendLayout()
        pnlFooter.SuspendLayout()
        SuspendLayout()
        ' 
        ' TableLayoutPanel2
        ' 
        TableLayoutPanel2.ColumnCount = 1
        TableLayoutPanel2.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
        TableLayoutPanel2.Controls.Add(pnlAlertes, 0, 3)
        TableLayoutPanel2.Controls.Add(TableLayoutPanel1, 0, 2)
        TableLayoutPanel2.Controls.Add(pnlKPIs, 0, 1)
        TableLayoutPanel2.Controls.Add(pnlHeader, 0, 0)
        TableLayoutPanel2.Controls.Add(TableLayoutPanel3, 0, 4)
        TableLayoutPanel2.Controls.Add(pnlFooter, 0, 5)
        TableLayoutPanel2.Dock = DockStyle.Fill
        TableLayoutPanel2.Location = New Point(0, 0)
        TableLayoutPanel2.Name = "TableLayoutPanel2"
        TableLayoutPanel2.RowCount = 6
        TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Percent, 8.853317F))
        TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Percent, 13.742457F))
        TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Percent, 41.426586F))
        TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Percent, 9.844119F))
        TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Percent, 19.38258F))
        TableLayoutPanel2.RowStyles.Add(New RowStyle(SizeType.Percent, 6.750939F))
        TableLayoutPanel2.Size = New Size(1200, 840)
        TableLayoutPanel2.TabIndex = 5
        ' 
        ' pnlAlertes
        ' 
        pnlAlertes.BackColor = Color.FromArgb(CByte(44), CByte(62), CByte(80))
        pnlAlertes.Controls.Add(lblAlertesTitre)
        pnlAlertes.Controls.Add(pnlStockFaible)
        pnlAlertes.Controls.Add(pnlRupture)
        pnlAlertes.Controls.Add(pnlPerimes)
        pnlAlertes.Controls.Add(pnlImpayees)
        pnlAlertes.Controls.Add(pnlTravauxJour)
        pnlAlertes.Controls.Add(pnlEnProduction)
        pnlAlertes.Dock = DockStyle.Fill
        pnlAlertes.Location = New Point(3, 539)
        pnlAlertes.Name = "pnlAlertes"
        pnlAlertes.Padding = New Padding(10)
        pnlAlertes.Size = New Size(1194, 76)
        pnlAlertes.TabIndex = 6
        ' 
        ' lblAlertesTitre
        ' 
        lblAlertesTitre.AutoSize = True
        lblAlertesTitre.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        lblAlertesTitre.ForeColor = Color.White
        lblAlertesTitre.Location = New Point(30, 25)
        lblAlertesTitre.Name = "lblAlertesTitre"
        lblAlertesTitre.Size = New Size(89, 19)
        lblAlertesTitre.TabIndex = 0
        lblAlertesTitre.Text = "⚠️ ALERTES"
        ' 
        ' pnlStockFaible
        ' 
        pnlStockFaible.BackColor = Color.FromArgb(CByte(243), CByte(156), CByte(18))
        pnlStockFaible.Controls.Add(lblStockFaible)
        pnlStockFaible.Controls.Add(lblTitreStockFaible)
        pnlStockFaible.Font = New Font("Segoe UI", 12F)
        pnlStockFaible.Location = New Point(120, 15)
        pnlStockFaible.Name = "pnlStockFaible"
        pnlStockFaible.Size = New Size(120, 50)
        pnlStockFaible.TabIndex = 1
        ' 
        ' lblStockFaible
        ' 
        lblStockFaible.AutoSize = True
        lblStockFaible.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblStockFaible.ForeColor = Color.White
        lblStockFaible.Location = New Point(5, 20)
        lblStockFaible.Name = "lblStockFaible"
        lblStockFaible.Size = New Size(23, 25)
        lblStockFaible.TabIndex = 1
        lblStockFaible.Text = "0"
        ' 
        ' lblTitreStockFaible
        ' 
        lblTitreStockFaible.AutoSize = True
        lblTitreStockFaible.Font = New Font("Segoe UI", 7F)
        lblTitreStockFaible.ForeColor = Color.White
        lblTitreStockFaible.Location = New Point(5, 5)
        lblTitreStockFaible.Name = "lblTitreStockFaible"
        lblTitreStockFaible.Size = New Size(57, 12)
        lblTitreStockFaible.TabIndex = 0
        lblTitreStockFaible.Text = "Stock Faible"
        ' 
        ' pnlRupture
        ' 
        pnlRupture.BackColor = Color.FromArgb(CByte(231), CByte(76), CByte(60))
        pnlRupture.Controls.Add(lblRuptureStock)
        pnlRupture.Controls.Add(lblTitreRupture)
        pnlRupture.Font = New Font("Segoe UI", 12F)
        pnlRupture.Location = New Point(255, 15)
        pnlRupture.Name = "pnlRupture"
        pnlRupture.Size = New Size(120, 50)
        pnlRupture.TabIndex = 2
        ' 
        ' lblRuptureStock
        ' 
        lblRuptureStock.AutoSize = True
        lblRuptureStock.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblRuptureStock.ForeColor = Color.White
        lblRuptureStock.Location = New Point(5, 20)
        lblRuptureStock.Name = "lblRuptureStock"
        lblRuptureStock.Size = New Size(23, 25)
        lblRuptureStock.TabIndex = 1
        lblRuptureStock.Text = "0"
        ' 
        ' lblTitreRupture
        ' 
        lblTitreRupture.AutoSize = True
        lblTitreRupture.Font = New Font("Segoe UI", 7F)
        lblTitreRupture.ForeColor = Color.White
        lblTitreRupture.Location = New Point(5, 5)
        lblTitreRupture.Name = "lblTitreRupture"
        lblTitreRupture.Size = New Size(44, 12)
        lblTitreRupture.TabIndex = 0
        lblTitreRupture.Text = "Ruptures"
        ' 
        ' pnlPerimes
        ' 
        pnlPerimes.BackColor = Color.FromArgb(CByte(192), CByte(57), CByte(43))
        pnlPerimes.Controls.Add(lblProduitsPerimes)
        pnlPerimes.Controls.Add(lblTitrePerimes)
        pnlPerimes.Font = New Font("Segoe UI", 12F)
        pnlPerimes.Location = New Point(390, 15)
        pnlPerimes.Name = "pnlPerimes"
        pnlPerimes.Size = New Size(120, 50)
        pnlPerimes.TabIndex = 3
        ' 
        ' lblProduitsPerimes
        ' 
        lblProduitsPerimes.AutoSize = True
        lblProduitsPerimes.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblProduitsPerimes.ForeColor = Color.White
        lblProduitsPerimes.Location = New Point(5, 20)
        lblProduitsPerimes.Name = "lblProduitsPerimes"
        lblProduitsPerimes.Size = New Size(23, 25)
        lblProduitsPerimes.TabIndex = 1
        lblProduitsPerimes.Text = "0"
        ' 
        ' lblTitrePerimes
        ' 
        lblTitrePerimes.AutoSize = True
        lblTitrePerimes.Font = New Font("Segoe UI", 7F)
        lblTitrePerimes.ForeColor = Color.White
        lblTitrePerimes.Location = New Point(5, 5)
        lblTitrePerimes.Name = "lblTitrePerimes"
        lblTitrePerimes.Size = New Size(39, 12)
        lblTitrePerimes.TabIndex = 0
        lblTitrePerimes.Text = "Périmés"
        ' 
        ' pnlImpayees
        ' 
        pnlImpayees.BackColor = Color.FromArgb(CByte(142), CByte(68), CByte(173))
        pnlImpayees.Controls.Add(lblFacturesImpayees)
        pnlImpayees.Controls.Add(lblTitreImpayees)
        pnlImpayees.Font = New Font("Segoe UI", 12F)
        pnlImpayees.Location = New Point(525, 15)
        pnlImpayees.Name = "pnlImpayees"
        pnlImpayees.Size = New Size(120, 50)
        pnlImpayees.TabIndex = 4
        ' 
        ' lblFacturesImpayees
        ' 
        lblFacturesImpayees.AutoSize = True
        lblFacturesImpayees.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblFacturesImpayees.ForeColor = Color.White
        lblFacturesImpayees.Location = New Point(5, 20)
        lblFacturesImpayees.Name = "lblFacturesImpayees"
        lblFacturesImpayees.Size = New Size(23, 25)
        lblFacturesImpayees.TabIndex = 1
        lblFacturesImpayees.Text = "0"
        ' 
        ' lblTitreImpayees
        ' 
        lblTitreImpayees.AutoSize = True
        lblTitreImpayees.Font = New Font("Segoe UI", 7F)
        lblTitreImpayees.ForeColor = Color.White
        lblTitreImpayees.Location = New Point(5, 5)
        lblTitreImpayees.Name = "lblTitreImpayees"
        lblTitreImpayees.Size = New Size(47, 12)
        lblTitreImpayees.TabIndex = 0
        lblTitreImpayees.Text = "Impayées"
        ' 
        ' pnlTravauxJour
        ' 
        pnlTravauxJour.BackColor = Color.FromArgb(CByte(41), CByte(128), CByte(185))
        pnlTravauxJour.Controls.Add(lblTravauxJour)
        pnlTravauxJour.Controls.Add(lblTitreTravauxJour)
        pnlTravauxJour.Font = New Font("Segoe UI", 12F)
        pnlTravauxJour.Location = New Point(660, 15)
        pnlTravauxJour.Name = "pnlTravauxJour"
        pnlTravauxJour.Size = New Size(165, 50)
        pnlTravauxJour.TabIndex = 5
        ' 
        ' lblTravauxJour
        ' 
        lblTravauxJour.AutoSize = True
        lblTravauxJour.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblTravauxJour.ForeColor = Color.White
        lblTravauxJour.Location = New Point(5, 20)
        lblTravauxJour.Name = "lblTravauxJour"
        lblTravauxJour.Size = New Size(23, 25)
        lblTravauxJour.TabIndex = 1
        lblTravauxJour.Text = "0"
        ' 
        ' lblTitreTravauxJour
        ' 
        lblTitreTravauxJour.AutoSize = True
        lblTitreTravauxJour.Font = New Font("Segoe UI", 7F)
        lblTitreTravauxJour.ForeColor = Color.White
        lblTitreTravauxJour.Location = New Point(5, 5)
        lblTitreTravauxJour.Name = "lblTitreTravauxJour"
        lblTitreTravauxJour.Size = New Size(47, 12)
        lblTitreTravauxJour.TabIndex = 0
        lblTitreTravauxJour.Text = "Travaux en cours"
        ' 
        ' pnlEnProduction
        ' 
        pnlEnProduction.BackColor = Color.FromArgb(CByte(22), CByte(160), CByte(133))
        pnlEnProduction.Controls.Add(lblEnProduction)
        pnlEnProduction.Controls.Add(lblTitreEnProduction)
        pnlEnProduction.Font = New Font("Segoe UI", 12F)
        pnlEnProduction.Location = New Point(835, 15)
        pnlEnProduction.Name = "pnlEnProduction"
        pnlEnProduction.Size = New Size(160, 50)
        pnlEnProduction.TabIndex = 6
        ' 
        ' lblEnProduction
        ' 
        lblEnProduction.AutoSize = True
        lblEnProduction.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblEnProduction.ForeColor = Color.White
        lblEnProduction.Location = New Point(5, 20)
        lblEnProduction.Name = "lblEnProduction"
        lblEnProduction.Size = New Size(23, 25)
        lblEnProduction.TabIndex = 1
        lblEnProduction.Text = "0"
        ' 
        ' lblTitreEnProduction
        ' 
        lblTitreEnProduction.AutoSize = True
        lblTitreEnProduction.Font = New Font("Segoe UI", 7F)
        lblTitreEnProduction.ForeColor = Color.White
        lblTitreEnProduction.Location = New Point(5, 5)
        lblTitreEnProduction.Name = "lblTitreEnProduction"
        lblTitreEnProduction.Size = New Size(47, 12)
        lblTitreEnProduction.TabIndex = 0
        lblTitreEnProduction.Text = "En production"
        ' 
        ' TableLayoutPanel1
        ' 
        TableLayoutPanel1.ColumnCount = 2
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 48.187634F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 51.812366F))
        TableLayoutPanel1.Controls.Add(pnlChartEvolution, 1, 1)
        TableLayoutPanel1.Controls.Add(pnlChartRepartition, 0, 1)
        TableLayoutPanel1.Controls.Add(pnlChartTop, 1, 0)
        TableLayoutPanel1.Controls.Add(pnlChartVentes, 0, 0)
        TableLayoutPanel1.Dock = DockStyle.Fill
        TableLayoutPanel1.Location = New Point(3, 192)
        TableLayoutPanel1.Name = "TableLayoutPanel1"
        TableLayoutPanel1.RowCount = 2
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 47.16981F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 36.981133F))
        TableLayoutPanel1.Size = New Size(1194, 341)
        TableLayoutPanel1.TabIndex = 5
        ' 
        ' pnlChartEvolution
        ' 
        pnlChartEvolution.BackColor = Color.White
        pnlChartEvolution.BorderStyle = BorderStyle.FixedSingle
        pnlChartEvolution.Controls.Add(lblChartEvolutionTitre)
        pnlChartEvolution.Controls.Add(ChartEvolution)
        pnlChartEvolution.Dock = DockStyle.Fill
        pnlChartEvolution.Font = New Font("Segoe UI", 12F)
        pnlChartEvolution.Location = New Point(578, 194)
        pnlChartEvolution.Name = "pnlChartEvolution"
        pnlChartEvolution.Size = New Size(613, 144)
        pnlChartEvolution.TabIndex = 4
        ' 
        ' lblChartEvolutionTitre
        ' 
        lblChartEvolutionTitre.AutoSize = True
        lblChartEvolutionTitre.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblChartEvolutionTitre.ForeColor = Color.FromArgb(CByte(52), CByte(73), CByte(94))
        lblChartEvolutionTitre.Location = New Point(10, 5)
        lblChartEvolutionTitre.Name = "lblChartEvolutionTitre"
        lblChartEvolutionTitre.Size = New Size(124, 15)
        lblChartEvolutionTitre.TabIndex = 0
        lblChartEvolutionTitre.Text = "📈 Évolution semaine"
        ' 
        ' ChartEvolution
        ' 
        ChartEvolution.Location = New Point(10, 25)
        ChartEvolution.Name = "ChartEvolution"
        ChartEvolution.Size = New Size(550, 115)
        ChartEvolution.TabIndex = 1
        ' 
        ' pnlChartRepartition
        ' 
        pnlChartRepartition.BackColor = Color.White
        pnlChartRepartition.BorderStyle = BorderStyle.FixedSingle
        pnlChartRepartition.Controls.Add(lblChartRepartitionTitre)
        pnlChartRepartition.Controls.Add(ChartRepartition)
        pnlChartRepartition.Dock = DockStyle.Fill
        pnlChartRepartition.Font = New Font("Segoe UI", 12F)
        pnlChartRepartition.Location = New Point(3, 194)
        pnlChartRepartition.Name = "pnlChartRepartition"
        pnlChartRepartition.Size = New Size(569, 144)
        pnlChartRepartition.TabIndex = 3
        ' 
        ' lblChartRepartitionTitre
        ' 
        lblChartRepartitionTitre.AutoSize = True
        lblChartRepartitionTitre.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblChartRepartitionTitre.ForeColor = Color.FromArgb(CByte(52), CByte(73), CByte(94))
        lblChartRepartitionTitre.Location = New Point(10, 5)
        lblChartRepartitionTitre.Name = "lblChartRepartitionTitre"
        lblChartRepartitionTitre.Size = New Size(163, 15)
        lblChartRepartitionTitre.TabIndex = 0
        lblChartRepartitionTitre.Text = "🥧 Répartition par catégorie"
        ' 
        ' ChartRepartition
        ' 
        ChartRepartition.Location = New Point(10, 25)
        ChartRepartition.Name = "ChartRepartition"
        ChartRepartition.Size = New Size(550, 115)
        ChartRepartition.TabIndex = 1
        ' 
        ' pnlChartTop
        ' 
        pnlChartTop.BackColor = Color.White
        pnlChartTop.BorderStyle = BorderStyle.FixedSingle
        pnlChartTop.Controls.Add(lblLoading)
        pnlChartTop.Controls.Add(lblChartTopTitre)
        pnlChartTop.Controls.Add(ChartTopProduits)
        pnlChartTop.Dock = DockStyle.Fill
        pnlChartTop.Font = New Font("Segoe UI", 12F)
        pnlChartTop.Location = New Point(578, 3)
        pnlChartTop.Name = "pnlChartTop"
        pnlChartTop.Size = New Size(613, 185)
        pnlChartTop.TabIndex = 2
        ' 
        ' lblLoading
        ' 
        lblLoading.AutoSize = True
        lblLoading.BackColor = Color.FromArgb(CByte(52), CByte(73), CByte(94))
        lblLoading.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        lblLoading.ForeColor = Color.White
        lblLoading.Location = New Point(6, 143)
        lblLoading.Name = "lblLoading"
        lblLoading.Size = New Size(103, 19)
        lblLoading.TabIndex = 7
        lblLoading.Text = "Chargement..."
        lblLoading.Visible = False
        ' 
        ' lblChartTopTitre
        ' 
        lblChartTopTitre.AutoSize = True
        lblChartTopTitre.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblChartTopTitre.ForeColor = Color.FromArgb(CByte(52), CByte(73), CByte(94))
        lblChartTopTitre.Location = New Point(10, 5)
        lblChartTopTitre.Name = "lblChartTopTitre"
        lblChartTopTitre.Size = New Size(102, 15)
        lblChartTopTitre.TabIndex = 0
        lblChartTopTitre.Text = "🏆 Top 5 Produits"
        ' 
        ' ChartTopProduits
        ' 
        ChartTopProduits.Location = New Point(10, 25)
        ChartTopProduits.Name = "ChartTopProduits"
        ChartTopProduits.Size = New Size(550, 115)
        ChartTopProduits.TabIndex = 1
        ' 
        ' pnlChartVentes
        ' 
        pnlChartVentes.BackColor = Color.White
        pnlChartVentes.BorderStyle = BorderStyle.FixedSingle
        pnlChartVentes.Controls.Add(lblChartVentesTitre)
        pnlChartVentes.Controls.Add(ChartVentes)
        pnlChartVentes.Dock = DockStyle.Fill
        pnlChartVentes.Font = New Font("Segoe UI", 12F)
        pnlChartVentes.Location = New Point(3, 3)
        pnlChartVentes.Name = "pnlChartVentes"
        pnlChartVentes.Size = New Size(569, 185)
        pnlChartVentes.TabIndex = 1
        ' 
        ' lblChartVentesTitre
        ' 
        lblChartVentesTitre.AutoSize = True
        lblChartVentesTitre.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblChartVentesTitre.ForeColor = Color.FromArgb(CByte(52), CByte(73), CByte(94))
        lblChartVentesTitre.Location = New Point(10, 5)
        lblChartVentesTitre.Name = "lblChartVentesTitre"
        lblChartVentesTitre.Size = New Size(150, 15)
        lblChartVentesTitre.TabIndex = 0
        lblChartVentesTitre.Text = "📊 Ventes 7 derniers jours"
        ' 
        ' ChartVentes
        ' 
        ChartVentes.Location = New Point(10, 25)
        ChartVentes.Name = "ChartVentes"
        ChartVentes.Size = New Size(550, 115)
        ChartVentes.TabIndex = 1
        ' 
        ' pnlKPIs
        ' 
        pnlKPIs.BackColor = Color.FromArgb(CByte(248), CByte(249), CByte(252))
        pnlKPIs.Controls.Add(pnlCaisse)
        pnlKPIs.Controls.Add(pnlVentes)
        pnlKPIs.Controls.Add(pnlFactures)
        pnlKPIs.Controls.Add(pnlCAMois)
        pnlKPIs.Controls.Add(pnlClients)
        pnlKPIs.Controls.Add(pnlValeurStock)
        pnlKPIs.Controls.Add(pnlDepenses)
        pnlKPIs.Controls.Add(pnlSoldeNet)
        pnlKPIs.AutoScroll = True
        pnlKPIs.Dock = DockStyle.Fill
        pnlKPIs.Location = New Point(3, 77)
        pnlKPIs.Name = "pnlKPIs"
        pnlKPIs.Padding = New Padding(10)
        pnlKPIs.Size = New Size(1194, 109)
        pnlKPIs.TabIndex = 2
        ' 
        ' pnlCaisse
        ' 
        pnlCaisse.BackColor = Color.FromArgb(CByte(52), CByte(152), CByte(219))
        pnlCaisse.Controls.Add(lblCaisseJour)
        pnlCaisse.Controls.Add(lblTitreCaisse)
        pnlCaisse.Font = New Font("Segoe UI", 12F)
        pnlCaisse.Location = New Point(15, 15)
        pnlCaisse.Name = "pnlCaisse"
        pnlCaisse.Size = New Size(180, 80)
        pnlCaisse.TabIndex = 0
        ' 
        ' lblCaisseJour
        ' 
        lblCaisseJour.AutoSize = True
        lblCaisseJour.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblCaisseJour.ForeColor = Color.White
        lblCaisseJour.Location = New Point(10, 35)
        lblCaisseJour.Name = "lblCaisseJour"
        lblCaisseJour.Size = New Size(72, 25)
        lblCaisseJour.TabIndex = 1
        lblCaisseJour.Text = "0 FCFA"
        ' 
        ' lblTitreCaisse
        ' 
        lblTitreCaisse.AutoSize = True
        lblTitreCaisse.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblTitreCaisse.ForeColor = Color.White
        lblTitreCaisse.Location = New Point(10, 10)
        lblTitreCaisse.Name = "lblTitreCaisse"
        lblTitreCaisse.Size = New Size(98, 15)
        lblTitreCaisse.TabIndex = 0
        lblTitreCaisse.Text = "💰 Caisse du jour"
        ' 
        ' pnlVentes
        ' 
        pnlVentes.BackColor = Color.FromArgb(CByte(46), CByte(204), CByte(113))
        pnlVentes.Controls.Add(lblVentesJour)
        pnlVentes.Controls.Add(lblTitreVentes)
        pnlVentes.Font = New Font("Segoe UI", 12F)
        pnlVentes.Location = New Point(205, 15)
        pnlVentes.Name = "pnlVentes"
        pnlVentes.Size = New Size(180, 80)
        pnlVentes.TabIndex = 1
        ' 
        ' lblVentesJour
        ' 
        lblVentesJour.AutoSize = True
        lblVentesJour.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblVentesJour.ForeColor = Color.White
        lblVentesJour.Location = New Point(10, 35)
        lblVentesJour.Name = "lblVentesJour"
        lblVentesJour.Size = New Size(72, 25)
        lblVentesJour.TabIndex = 1
        lblVentesJour.Text = "0 FCFA"
        ' 
        ' lblTitreVentes
        ' 
        lblTitreVentes.AutoSize = True
        lblTitreVentes.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblTitreVentes.ForeColor = Color.White
        lblTitreVentes.Location = New Point(10, 10)
        lblTitreVentes.Name = "lblTitreVentes"
        lblTitreVentes.Size = New Size(103, 15)
        lblTitreVentes.TabIndex = 0
        lblTitreVentes.Text = "📊 Ventes du jour"
        ' 
        ' pnlFactures
        ' 
        pnlFactures.BackColor = Color.FromArgb(CByte(155), CByte(89), CByte(182))
        pnlFactures.Controls.Add(lblFacturesJour)
        pnlFactures.Controls.Add(lblTitreFactures)
        pnlFactures.Font = New Font("Segoe UI", 12F)
        pnlFactures.Location = New Point(395, 15)
        pnlFactures.Name = "pnlFactures"
        pnlFactures.Size = New Size(180, 80)
        pnlFactures.TabIndex = 2
        ' 
        ' lblFacturesJour
        ' 
        lblFacturesJour.AutoSize = True
        lblFacturesJour.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblFacturesJour.ForeColor = Color.White
        lblFacturesJour.Location = New Point(10, 35)
        lblFacturesJour.Name = "lblFacturesJour"
        lblFacturesJour.Size = New Size(23, 25)
        lblFacturesJour.TabIndex = 1
        lblFacturesJour.Text = "0"
        ' 
        ' lblTitreFactures
        ' 
        lblTitreFactures.AutoSize = True
        lblTitreFactures.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblTitreFactures.ForeColor = Color.White
        lblTitreFactures.Location = New Point(10, 10)
        lblTitreFactures.Name = "lblTitreFactures"
        lblTitreFactures.Size = New Size(95, 15)
        lblTitreFactures.TabIndex = 0
        lblTitreFactures.Text = "🧾 Factures jour"
        ' 
        ' pnlCAMois
        ' 
        pnlCAMois.BackColor = Color.FromArgb(CByte(241), CByte(196), CByte(15))
        pnlCAMois.Controls.Add(lblCAMois)
        pnlCAMois.Controls.Add(lblTitreCAMois)
        pnlCAMois.Font = New Font("Segoe UI", 12F)
        pnlCAMois.Location = New Point(585, 15)
        pnlCAMois.Name = "pnlCAMois"
        pnlCAMois.Size = New Size(180, 80)
        pnlCAMois.TabIndex = 3
        ' 
        ' lblCAMois
        ' 
        lblCAMois.AutoSize = True
        lblCAMois.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblCAMois.ForeColor = Color.White
        lblCAMois.Location = New Point(10, 35)
        lblCAMois.Name = "lblCAMois"
        lblCAMois.Size = New Size(72, 25)
        lblCAMois.TabIndex = 1
        lblCAMois.Text = "0 FCFA"
        ' 
        ' lblTitreCAMois
        ' 
        lblTitreCAMois.AutoSize = True
        lblTitreCAMois.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblTitreCAMois.ForeColor = Color.White
        lblTitreCAMois.Location = New Point(10, 10)
        lblTitreCAMois.Name = "lblTitreCAMois"
        lblTitreCAMois.Size = New Size(88, 15)
        lblTitreCAMois.TabIndex = 0
        lblTitreCAMois.Text = "📅 CA Mensuel"
        ' 
        ' pnlClients
        ' 
        pnlClients.BackColor = Color.FromArgb(CByte(230), CByte(126), CByte(34))
        pnlClients.Controls.Add(lblClientsJour)
        pnlClients.Controls.Add(lblTitreClients)
        pnlClients.Font = New Font("Segoe UI", 12F)
        pnlClients.Location = New Point(775, 15)
        pnlClients.Name = "pnlClients"
        pnlClients.Size = New Size(180, 80)
        pnlClients.TabIndex = 4
        ' 
        ' lblClientsJour
        ' 
        lblClientsJour.AutoSize = True
        lblClientsJour.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblClientsJour.ForeColor = Color.White
        lblClientsJour.Location = New Point(10, 35)
        lblClientsJour.Name = "lblClientsJour"
        lblClientsJour.Size = New Size(23, 25)
        lblClientsJour.TabIndex = 1
        lblClientsJour.Text = "0"
        ' 
        ' lblTitreClients
        ' 
        lblTitreClients.AutoSize = True
        lblTitreClients.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblTitreClients.ForeColor = Color.White
        lblTitreClients.Location = New Point(10, 10)
        lblTitreClients.Name = "lblTitreClients"
        lblTitreClients.Size = New Size(85, 15)
        lblTitreClients.TabIndex = 0
        lblTitreClients.Text = "👥 Clients jour"
        ' 
        ' pnlValeurStock
        ' 
        pnlValeurStock.BackColor = Color.FromArgb(CByte(26), CByte(188), CByte(156))
        pnlValeurStock.Controls.Add(lblValeurStock)
        pnlValeurStock.Controls.Add(lblTitreValeurStock)
        pnlValeurStock.Font = New Font("Segoe UI", 12F)
        pnlValeurStock.Location = New Point(965, 15)
        pnlValeurStock.Name = "pnlValeurStock"
        pnlValeurStock.Size = New Size(180, 80)
        pnlValeurStock.TabIndex = 5
        ' 
        ' lblValeurStock
        ' 
        lblValeurStock.AutoSize = True
        lblValeurStock.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblValeurStock.ForeColor = Color.White
        lblValeurStock.Location = New Point(10, 35)
        lblValeurStock.Name = "lblValeurStock"
        lblValeurStock.Size = New Size(72, 25)
        lblValeurStock.TabIndex = 1
        lblValeurStock.Text = "0 FCFA"
        ' 
        ' lblTitreValeurStock
        ' 
        lblTitreValeurStock.AutoSize = True
        lblTitreValeurStock.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblTitreValeurStock.ForeColor = Color.White
        lblTitreValeurStock.Location = New Point(10, 10)
        lblTitreValeurStock.Name = "lblTitreValeurStock"
        lblTitreValeurStock.Size = New Size(93, 15)
        lblTitreValeurStock.TabIndex = 0
        lblTitreValeurStock.Text = "📦 Valeur Stock"
        ' 
        ' pnlDepenses
        ' 
        pnlDepenses.BackColor = Color.FromArgb(CByte(192), CByte(57), CByte(43))
        pnlDepenses.Controls.Add(lblDepensesJour)
        pnlDepenses.Controls.Add(lblTitreDepenses)
        pnlDepenses.Font = New Font("Segoe UI", 12F)
        pnlDepenses.Location = New Point(1155, 15)
        pnlDepenses.Name = "pnlDepenses"
        pnlDepenses.Size = New Size(180, 80)
        pnlDepenses.TabIndex = 6
        ' 
        ' lblDepensesJour
        ' 
        lblDepensesJour.AutoSize = True
        lblDepensesJour.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblDepensesJour.ForeColor = Color.White
        lblDepensesJour.Location = New Point(10, 35)
        lblDepensesJour.Name = "lblDepensesJour"
        lblDepensesJour.Size = New Size(72, 25)
        lblDepensesJour.TabIndex = 1
        lblDepensesJour.Text = "0 FCFA"
        ' 
        ' lblTitreDepenses
        ' 
        lblTitreDepenses.AutoSize = True
        lblTitreDepenses.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblTitreDepenses.ForeColor = Color.White
        lblTitreDepenses.Location = New Point(10, 10)
        lblTitreDepenses.Name = "lblTitreDepenses"
        lblTitreDepenses.Size = New Size(100, 15)
        lblTitreDepenses.TabIndex = 0
        lblTitreDepenses.Text = "📉 Dépenses jour"
        ' 
        ' pnlSoldeNet
        ' 
        pnlSoldeNet.BackColor = Color.FromArgb(CByte(52), CByte(73), CByte(94))
        pnlSoldeNet.Controls.Add(lblSoldeNetJour)
        pnlSoldeNet.Controls.Add(lblTitreSoldeNet)
        pnlSoldeNet.Font = New Font("Segoe UI", 12F)
        pnlSoldeNet.Location = New Point(1345, 15)
        pnlSoldeNet.Name = "pnlSoldeNet"
        pnlSoldeNet.Size = New Size(180, 80)
        pnlSoldeNet.TabIndex = 7
        ' 
        ' lblSoldeNetJour
        ' 
        lblSoldeNetJour.AutoSize = True
        lblSoldeNetJour.Font = New Font("Segoe UI", 14F, FontStyle.Bold)
        lblSoldeNetJour.ForeColor = Color.White
        lblSoldeNetJour.Location = New Point(10, 35)
        lblSoldeNetJour.Name = "lblSoldeNetJour"
        lblSoldeNetJour.Size = New Size(72, 25)
        lblSoldeNetJour.TabIndex = 1
        lblSoldeNetJour.Text = "0 FCFA"
        ' 
        ' lblTitreSoldeNet
        ' 
        lblTitreSoldeNet.AutoSize = True
        lblTitreSoldeNet.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblTitreSoldeNet.ForeColor = Color.White
        lblTitreSoldeNet.Location = New Point(10, 10)
        lblTitreSoldeNet.Name = "lblTitreSoldeNet"
        lblTitreSoldeNet.Size = New Size(100, 15)
        lblTitreSoldeNet.TabIndex = 0
        lblTitreSoldeNet.Text = "💰 Solde net jour"
        ' 
        ' pnlHeader
        ' 
        pnlHeader.BackColor = Color.FromArgb(CByte(30), CByte(39), CByte(73))
        pnlHeader.Controls.Add(lblTitre)
        pnlHeader.Controls.Add(btnExport)
        pnlHeader.Controls.Add(btnActualiser)
        pnlHeader.Dock = DockStyle.Fill
        pnlHeader.Location = New Point(3, 3)
        pnlHeader.Name = "pnlHeader"
        pnlHeader.Size = New Size(1194, 68)
        pnlHeader.TabIndex = 1
        ' 
        ' lblTitre
        ' 
        lblTitre.AutoSize = True
        lblTitre.Font = New Font("Segoe UI", 20F, FontStyle.Bold)
        lblTitre.ForeColor = Color.White
        lblTitre.Location = New Point(20, 18)
        lblTitre.Name = "lblTitre"
        lblTitre.Size = New Size(445, 37)
        lblTitre.TabIndex = 0
        lblTitre.Text = "🏠 TABLEAU DE BORD BOUTIQUE"
        ' 
        ' btnExport
        ' 
        btnExport.BackColor = Color.FromArgb(CByte(46), CByte(204), CByte(113))
        btnExport.Dock = DockStyle.Right
        btnExport.FlatAppearance.BorderSize = 0
        btnExport.FlatStyle = FlatStyle.Flat
        btnExport.Font = New Font("Segoe UI", 20.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnExport.ForeColor = Color.White
        btnExport.Location = New Point(956, 0)
        btnExport.Name = "btnExport"
        btnExport.Size = New Size(123, 68)
        btnExport.TabIndex = 2
        btnExport.Text = "📷"
        btnExport.UseVisualStyleBackColor = False
        ' 
        ' btnActualiser
        ' 
        btnActualiser.BackColor = Color.FromArgb(CByte(52), CByte(152), CByte(219))
        btnActualiser.Dock = DockStyle.Right
        btnActualiser.FlatAppearance.BorderSize = 0
        btnActualiser.FlatStyle = FlatStyle.Flat
        btnActualiser.Font = New Font("Segoe UI", 20.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnActualiser.ForeColor = Color.White
        btnActualiser.Location = New Point(1079, 0)
        btnActualiser.Name = "btnActualiser"
        btnActualiser.Size = New Size(115, 68)
        btnActualiser.TabIndex = 1
        btnActualiser.Text = "🔄"
        btnActualiser.UseVisualStyleBackColor = False
        ' 
        ' TableLayoutPanel3
        ' 
        TableLayoutPanel3.ColumnCount = 2
        TableLayoutPanel3.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 66.164154F))
        TableLayoutPanel3.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.835846F))
        TableLayoutPanel3.Controls.Add(pnlTopProduits, 0, 0)
        TableLayoutPanel3.Dock = DockStyle.Fill
        TableLayoutPanel3.Location = New Point(3, 621)
        TableLayoutPanel3.Name = "TableLayoutPanel3"
        TableLayoutPanel3.RowCount = 1
        TableLayoutPanel3.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        TableLayoutPanel3.Size = New Size(1194, 156)
        TableLayoutPanel3.TabIndex = 7
        ' 
        ' pnlTopProduits
        ' 
        pnlTopProduits.BackColor = Color.White
        pnlTopProduits.BorderStyle = BorderStyle.FixedSingle
        pnlTopProduits.Controls.Add(lblTopTitre)
        pnlTopProduits.Controls.Add(FlowTopProduits)
        pnlTopProduits.Dock = DockStyle.Fill
        pnlTopProduits.Font = New Font("Segoe UI", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        pnlTopProduits.Location = New Point(3, 3)
        pnlTopProduits.Name = "pnlTopProduits"
        pnlTopProduits.Size = New Size(784, 150)
        pnlTopProduits.TabIndex = 5
        ' 
        ' lblTopTitre
        ' 
        lblTopTitre.AutoSize = True
        lblTopTitre.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        lblTopTitre.ForeColor = Color.FromArgb(CByte(52), CByte(73), CByte(94))
        lblTopTitre.Location = New Point(10, 10)
        lblTopTitre.Name = "lblTopTitre"
        lblTopTitre.Size = New Size(130, 19)
        lblTopTitre.TabIndex = 0
        lblTopTitre.Text = "🏆 Top 5 Produits"
        ' 
        ' FlowTopProduits
        ' 
        FlowTopProduits.AutoScroll = True
        FlowTopProduits.Location = New Point(10, 35)
        FlowTopProduits.Name = "FlowTopProduits"
        FlowTopProduits.Size = New Size(550, 105)
        FlowTopProduits.TabIndex = 1
        ' 
        ' pnlFooter
        ' 
        pnlFooter.BackColor = Color.FromArgb(CByte(44), CByte(62), CByte(80))
        pnlFooter.Controls.Add(lblDate)
        pnlFooter.Controls.Add(lblHeure)
        pnlFooter.Controls.Add(LienStatistiques)
        pnlFooter.Controls.Add(LienGraphiques)
        pnlFooter.Dock = DockStyle.Bottom
        pnlFooter.Location = New Point(3, 797)
        pnlFooter.Name = "pnlFooter"
        pnlFooter.Size = New Size(1194, 40)
        pnlFooter.TabIndex = 8
        ' 
        ' lblDate
        ' 
        lblDate.AutoSize = True
        lblDate.Font = New Font("Segoe UI", 9F)
        lblDate.ForeColor = Color.White
        lblDate.Location = New Point(20, 12)
        lblDate.Name = "lblDate"
        lblDate.Size = New Size(65, 15)
        lblDate.TabIndex = 0
        lblDate.Text = "21/02/2026"
        ' 
        ' lblHeure
        ' 
        lblHeure.AutoSize = True
        lblHeure.Font = New Font("Segoe UI", 9F)
        lblHeure.ForeColor = Color.White
        lblHeure.Location = New Point(120, 12)
        lblHeure.Name = "lblHeure"
        lblHeure.Size = New Size(49, 15)
        lblHeure.TabIndex = 1
        lblHeure.Text = "15:14:16"
        ' 
        ' LienStatistiques
        ' 
        LienStatistiques.AutoSize = True
        LienStatistiques.Font = New Font("Segoe UI", 9F)
        LienStatistiques.LinkColor = Color.White
        LienStatistiques.Location = New Point(900, 12)
        LienStatistiques.Name = "LienStatistiques"
        LienStatistiques.Size = New Size(104, 15)
        LienStatistiques.TabIndex = 2
        LienStatistiques.TabStop = True
        LienStatistiques.Text = "📊 Voir statistiques"
        ' 
        ' LienGraphiques
        ' 
        LienGraphiques.AutoSize = True
        LienGraphiques.Font = New Font("Segoe UI", 9F)
        LienGraphiques.LinkColor = Color.White
        LienGraphiques.Location = New Point(1050, 12)
        LienGraphiques.Name = "LienGraphiques"
        LienGraphiques.Size = New Size(104, 15)
        LienGraphiques.TabIndex = 3
        LienGraphiques.TabStop = True
        LienGraphiques.Text = "📈 Voir graphiques"
        ' 
        ' frmAccueil
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1200, 840)
        Controls.Add(TableLayoutPanel2)
        Font = New Font("Segoe UI", 9F)
        FormBorderStyle = FormBorderStyle.None
        MinimumSize = New Size(1024, 768)
        Name = "frmAccueil"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Boutique - Tableau de Bord"
        TableLayoutPanel2.ResumeLayout(False)
        pnlAlertes.ResumeLayout(False)
        pnlAlertes.PerformLayout()
        pnlStockFaible.ResumeLayout(False)
        pnlStockFaible.PerformLayout()
        pnlRupture.ResumeLayout(False)
        pnlRupture.PerformLayout()
        pnlPerimes.ResumeLayout(False)
        pnlPerimes.PerformLayout()
        pnlImpayees.ResumeLayout(False)
        pnlImpayees.PerformLayout()
        TableLayoutPanel1.ResumeLayout(False)
        pnlChartEvolution.ResumeLayout(False)
        pnlChartEvolution.PerformLayout()
        CType(ChartEvolution, ComponentModel.ISupportInitialize).EndInit()
        pnlChartRepartition.ResumeLayout(False)
        pnlChartRepartition.PerformLayout()
        CType(ChartRepartition, ComponentModel.ISupportInitialize).EndInit()
        pnlChartTop.ResumeLayout(False)
        pnlChartTop.PerformLayout()
        CType(ChartTopProduits, ComponentModel.ISupportInitialize).EndInit()
        pnlChartVentes.ResumeLayout(False)
        pnlChartVentes.PerformLayout()
        CType(ChartVentes, ComponentModel.ISupportInitialize).EndInit()
        pnlKPIs.ResumeLayout(False)
        pnlCaisse.ResumeLayout(False)
        pnlCaisse.PerformLayout()
        pnlVentes.ResumeLayout(False)
        pnlVentes.PerformLayout()
        pnlFactures.ResumeLayout(False)
        pnlFactures.PerformLayout()
        pnlCAMois.ResumeLayout(False)
        pnlCAMois.PerformLayout()
        pnlClients.ResumeLayout(False)
        pnlClients.PerformLayout()
        pnlValeurStock.ResumeLayout(False)
        pnlValeurStock.PerformLayout()
        pnlDepenses.ResumeLayout(False)
        pnlDepenses.PerformLayout()
        pnlSoldeNet.ResumeLayout(False)
        pnlSoldeNet.PerformLayout()
        pnlHeader.ResumeLayout(False)
        pnlHeader.PerformLayout()
        TableLayoutPanel3.ResumeLayout(False)
        pnlTopProduits.ResumeLayout(False)
        pnlTopProduits.PerformLayout()
        pnlFooter.ResumeLayout(False)
        pnlFooter.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents pnlChartEvolution As Panel
    Friend WithEvents lblChartEvolutionTitre As Label
    Friend WithEvents ChartEvolution As DataVisualization.Charting.Chart
    Friend WithEvents pnlChartRepartition As Panel
    Friend WithEvents lblChartRepartitionTitre As Label
    Friend WithEvents ChartRepartition As DataVisualization.Charting.Chart
    Friend WithEvents pnlChartTop As Panel
    Friend WithEvents lblChartTopTitre As Label
    Friend WithEvents ChartTopProduits As DataVisualization.Charting.Chart
    Friend WithEvents pnlChartVentes As Panel
    Friend WithEvents lblChartVentesTitre As Label
    Friend WithEvents ChartVentes As DataVisualization.Charting.Chart
    Friend WithEvents pnlKPIs As Panel
    Friend WithEvents pnlCaisse As Panel
    Friend WithEvents lblCaisseJour As Label
    Friend WithEvents lblTitreCaisse As Label
    Friend WithEvents pnlVentes As Panel
    Friend WithEvents lblVentesJour As Label
    Friend WithEvents lblTitreVentes As Label
    Friend WithEvents pnlFactures As Panel
    Friend WithEvents lblFacturesJour As Label
    Friend WithEvents lblTitreFactures As Label
    Friend WithEvents pnlCAMois As Panel
    Friend WithEvents lblCAMois As Label
    Friend WithEvents lblTitreCAMois As Label
    Friend WithEvents pnlClients As Panel
    Friend WithEvents lblClientsJour As Label
    Friend WithEvents lblTitreClients As Label
    Friend WithEvents pnlValeurStock As Panel
    Friend WithEvents lblValeurStock As Label
    Friend WithEvents lblTitreValeurStock As Label
    Friend WithEvents pnlDepenses As Panel
    Friend WithEvents lblDepensesJour As Label
    Friend WithEvents lblTitreDepenses As Label
    Friend WithEvents pnlSoldeNet As Panel
    Friend WithEvents lblSoldeNetJour As Label
    Friend WithEvents lblTitreSoldeNet As Label
    Friend WithEvents pnlHeader As Panel
    Friend WithEvents lblTitre As Label
    Friend WithEvents btnExport As Button
    Friend WithEvents btnActualiser As Button
    Friend WithEvents pnlAlertes As Panel
    Friend WithEvents lblAlertesTitre As Label
    Friend WithEvents pnlStockFaible As Panel
    Friend WithEvents lblStockFaible As Label
    Friend WithEvents lblTitreStockFaible As Label
    Friend WithEvents pnlRupture As Panel
    Friend WithEvents lblRuptureStock As Label
    Friend WithEvents lblTitreRupture As Label
    Friend WithEvents pnlPerimes As Panel
    Friend WithEvents lblProduitsPerimes As Label
    Friend WithEvents lblTitrePerimes As Label
    Friend WithEvents pnlImpayees As Panel
    Friend WithEvents lblFacturesImpayees As Label
    Friend WithEvents lblTitreImpayees As Label
    Friend WithEvents pnlTravauxJour As Panel
    Friend WithEvents lblTravauxJour As Label
    Friend WithEvents lblTitreTravauxJour As Label
    Friend WithEvents pnlEnProduction As Panel
    Friend WithEvents lblEnProduction As Label
    Friend WithEvents lblTitreEnProduction As Label
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents pnlTopProduits As Panel
    Friend WithEvents lblTopTitre As Label
    Friend WithEvents FlowTopProduits As FlowLayoutPanel
    Friend WithEvents pnlFooter As Panel
    Friend WithEvents lblDate As Label
    Friend WithEvents lblHeure As Label
    Friend WithEvents LienStatistiques As LinkLabel
    Friend WithEvents LienGraphiques As LinkLabel
    Friend WithEvents lblLoading As Label

End Class
