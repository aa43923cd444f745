Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data
Imports System.Globalization
Imports System.Drawing
Imports System.Windows.Forms


''' <summary>
''' Home dashboard form. It fills the designer's KPI tiles, four charts, alert tiles and top-product
''' cards from SQL queries run through DBConfig.ExecDataTable. It also injects a licence panel into
''' the second column of TableLayoutPanel3. Data is reloaded at load, on every refresh tick and from
''' the refresh button, always through ChargerDonnees. A second timer only updates the clock label.
''' </summary>
Public Class frmAccueil
    ' Timer pour actualisation automatique
    Private timerActualisation As Timer
    ''' <summary>
    ''' One-second timer that writes the current time into lblHeure. It is created in
    ''' frmAccueil_Load and released in frmAccueil_Disposed.
    ''' </summary>
    Private timerHeure As Timer

    ''' <summary>
    ''' Signature used by Me.Invoke to re-enter ChargerDonnees on the UI thread when it is called
    ''' from another thread.
    ''' </summary>
    Private Delegate Sub UpdateUICallback()

    Public Sub New()
        ' Appel requis pour le concepteur
        InitializeComponent()
        ' Abonnement des gestionnaires après la construction des contrôles
        AddHandler Load, AddressOf frmAccueil_Load
        ' Handlers are attached here, after InitializeComponent, because the controls they
        ' reference only exist once the designer code has run. The designer declares the controls
        ' WithEvents but wires no events itself.
        AddHandler Disposed, AddressOf frmAccueil_Disposed
        AddHandler btnActualiser.Click, AddressOf btnActualiser_Click
        AddHandler btnExport.Click, AddressOf btnExport_Click
        AddHandler LienStatistiques.LinkClicked, AddressOf LienStatistiques_LinkClicked
        AddHandler LienGraphiques.LinkClicked, AddressOf LienGraphiques_LinkClicked
    End Sub

    ''' <summary>
    ''' Runs after the form is disposed. Each timer is stopped, disposed and cleared in its own Try,
    ''' so an error on the first one cannot leave the second running. OnFormClosed may already have
    ''' disposed timerActualisation without clearing the field, so this block can meet an already
    ''' disposed timer.
    ''' </summary>
    Private Sub frmAccueil_Disposed(sender As Object, e As EventArgs)
        ' Nettoyer le timer principal
        Try
            If timerActualisation IsNot Nothing Then
                timerActualisation.Stop()
                timerActualisation.Dispose()
                timerActualisation = Nothing
            End If
        Catch
        End Try

        ' Nettoyer le timer heure
        Try
            If timerHeure IsNot Nothing Then
                timerHeure.Stop()
                timerHeure.Dispose()
                timerHeure = Nothing
            End If
        Catch
        End Try
    End Sub

    Private Sub frmAccueil_Load(sender As Object, e As EventArgs)
        ' Configurer le formulaire pour être redimensionnable
        Me.AutoScroll = True
        ' Below 1100 by 780 pixels the form shows scroll bars instead of squeezing its layout
        ' further. The designer's MinimumSize of 1024 by 768 still limits the window itself.
        Me.AutoScrollMinSize = New Size(1100, 780)
        Me.WindowState = FormWindowState.Maximized

        ' Order matters here. ConfigurerStyle builds the chart areas and legends that the loaders
        ' then fill, the refresh timer starts before the first load, and the licence panel is
        ' added last into TableLayoutPanel3.
        ConfigurerStyle()
        ConfigurerTimer()
        ChargerDonnees()
        LoadLicensePanel()

        ' Initialisation du timer heure
        timerHeure = New Timer()
        ' 1000 ms, so the clock label changes once per second. Windows Forms timers tick on the UI
        ' thread, so the label can be set directly.
        timerHeure.Interval = 1000
        AddHandler timerHeure.Tick, AddressOf TimerHeure_Tick
        timerHeure.Start()
    End Sub

    ''' <summary>
    ''' Stops its own timer if the form is gone or has no window handle, so a tick arriving during
    ''' teardown never touches a disposed label.
    ''' </summary>
    Private Sub TimerHeure_Tick(sender As Object, e As EventArgs)
        ' Vérifier que le form et ses contrôles sont toujours valides
        If Me.IsDisposed OrElse Not Me.IsHandleCreated Then
            CType(sender, Timer).Stop()
            Exit Sub
        End If
        If lblHeure IsNot Nothing Then
            lblHeure.Text = DateTime.Now.ToString("HH:mm:ss")
        End If
    End Sub

    ''' <summary>
    ''' Sets the form colour and title, writes the initial date and time text, and prepares the four
    ''' chart shells.
    ''' </summary>
    Private Sub ConfigurerStyle()
        ' Design moderne et professionnel
        Me.BackColor = Color.FromArgb(240, 242, 245)
        ' Replaces the title set by the designer.
        Me.Text = "Tableau de Bord - G-BOUTIQUE"

        ' Date system
        lblDate.Text = DateTime.Now.ToString("dddd dd MMMM yyyy", New CultureInfo("fr-FR"))

        ' Heure
        lblHeure.Text = DateTime.Now.ToString("HH:mm:ss")

        ' Configurer les charts avec style moderne
        ConfigurerChartVentes()
        ' Each chart helper clears and recreates the chart area and legend. The loaders later
        ' clear only the series, so these settings survive every refresh.
        ConfigurerChartTopProduits()
        ConfigurerChartRepartition()
        ConfigurerChartEvolution()

    End Sub

    Private Sub ConfigurerTimer()
        timerActualisation = New Timer()
        ' 300000 ms between automatic reloads. The tick calls the same ChargerDonnees as the
        ' refresh button.
        timerActualisation.Interval = 300000 ' 5 minutes
        AddHandler timerActualisation.Tick, AddressOf TimerActualisation_Tick
        timerActualisation.Start()
    End Sub

    Private Sub TimerActualisation_Tick(sender As Object, e As EventArgs)
        ChargerDonnees()
    End Sub

    ''' <summary>
    ''' Charge toutes les données sur le thread UI
    ''' </summary>
    Private Sub ChargerDonnees()
        ' A call arriving after disposal or before the handle exists does nothing; Invoke below
        ' needs a handle.
        If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Exit Sub

        ' S'assurer que le traitement est exécuté sur le thread UI
        If Me.InvokeRequired Then
            ' Marshals the whole reload onto the UI thread and blocks the caller until it
            ' finishes. The re-entered call then takes the Else branch.
            Me.Invoke(New UpdateUICallback(AddressOf ChargerDonnees))
        Else
            Try
                ' Afficher le loading
                lblLoading.Visible = True
                lblLoading.BringToFront()
                ' Pumps pending messages so the loading label is painted before the synchronous
                ' queries run. This also lets other queued events, such as a button click, run at
                ' this point.
                Application.DoEvents()

                ' Charger les données
                ChargerKPIs()
                ' Each loader wraps its work in its own Try that swallows errors. A failed query
                ' therefore leaves its tile or chart with old values while the others still
                ' refresh, and the message box below only sees errors raised outside those blocks.
                ChargerVentesJournalieres()
                ChargerTopProduits()
                ChargerRepartitionCategorie()
                ChargerEvolutionHebdo()

                ' Alertes
                ChargerAlertes()

            Catch ex As Exception
                MessageBox.Show("Erreur lors du chargement des données : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Runs on success and on failure, so the loading label never stays visible.
                lblLoading.Visible = False
            End Try
        End If
    End Sub

    ' ── Filtre caisse pour les requêtes d'accueil (par défaut caisse #1) ──────
    Private Shared Function FiltreCaisse(ByVal aliasFactures As String) As String
        ' The returned fragment is concatenated straight after the last WHERE condition of each
        ' sales query, using the given alias, so it has to read as a continuation of that
        ' condition. ChargerKPIs treats an empty result as the consolidated single-till mode.
        Return CaisseManager.FiltreCaisseSql(aliasFactures, 0)
    End Function

    Private Sub ChargerKPIs()
        ' The alias is the bare table name because the invoice subqueries below do not alias
        ' factures. The join in the payment subquery names the table the same way, so the same
        ' fragment fits there too.
        Dim fc As String = FiltreCaisse("factures")

        ' Caisse du jour – basée sur paiements liés aux factures de la caisse active
        Dim sqlCaisse As String
        ' With no till filter, the day's cash is every payment dated today. Otherwise payments are
        ' joined to their invoice so the filter can restrict them to that till's invoices.
        If fc = "" Then
            ' Mode coopérative : caisse unique consolidée
            sqlCaisse = "(SELECT COALESCE(SUM(montant), 0) FROM paiements
                              WHERE date(date_paiement) = date('now') AND is_deleted = 0)"
        Else
            sqlCaisse = "(SELECT COALESCE(SUM(p.montant), 0) FROM paiements p
                              JOIN factures ON factures.id_facture = p.id_facture
                              WHERE date(p.date_paiement) = date('now') AND p.is_deleted = 0" & fc & ")"
        End If

        ' Returns one row with one column per tile. Every aggregate is wrapped in COALESCE, so an
        ' empty day yields 0 rather than NULL. Invoice figures count only 'validée' and 'payée'
        ' statuses and respect the till filter. Stock value (stock times sale price of active
        ' products) and the day's non-deleted expenses are global. SQLite evaluates date('now') in
        ' UTC.
        Dim sql As String = "
            SELECT
                " & sqlCaisse & " AS Caisse_du_jour,

                (SELECT COALESCE(SUM(montant_ttc), 0) FROM factures
                 WHERE statut IN ('validée','payée')
                   AND date(date_facture) = date('now')" & fc & ") AS Ventes_du_jour,

                (SELECT COALESCE(COUNT(*), 0) FROM factures
                 WHERE statut IN ('validée','payée')
                   AND date(date_facture) = date('now')" & fc & ") AS Factures_jour,

                (SELECT COALESCE(SUM(montant_ttc), 0) FROM factures
                 WHERE statut IN ('validée','payée')
                   AND strftime('%Y', date_facture) = strftime('%Y', 'now')
                   AND strftime('%m', date_facture) = strftime('%m', 'now')" & fc & ") AS CA_Mois,

                (SELECT COALESCE(COUNT(DISTINCT id_client), 0) FROM factures
                 WHERE statut IN ('validée','payée')
                   AND date(date_facture) = date('now')" & fc & ") AS Clients_jour,

                (SELECT COALESCE(SUM(stock_actuel * prix_vente), 0) FROM produits
                 WHERE actif = 1) AS Valeur_Stock,

                (SELECT COALESCE(SUM(montant), 0) FROM depenses
                 WHERE is_deleted = 0
                   AND date(date_depense) = date('now')) AS Depenses_Jour"

        Try
            Dim dt As DataTable = DBConfig.ExecDataTable(sql, Nothing)
            ' If the query fails or returns no row, every label keeps its previous text, which on
            ' first load is the designer's placeholder.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim row As DataRow = dt.Rows(0)
                ' CType from the boxed column value goes through Visual Basic's runtime
                ' conversion, so both integer and real SUM results become Double. "N0" adds group
                ' separators and drops decimals.
                lblCaisseJour.Text = CType(row("Caisse_du_jour"), Double).ToString("N0") & " FCFA"
                lblVentesJour.Text = CType(row("Ventes_du_jour"), Double).ToString("N0") & " FCFA"
                lblFacturesJour.Text = row("Factures_jour").ToString()
                lblCAMois.Text = CType(row("CA_Mois"), Double).ToString("N0") & " FCFA"
                lblClientsJour.Text = row("Clients_jour").ToString()
                lblValeurStock.Text = CType(row("Valeur_Stock"), Double).ToString("N0") & " FCFA"
                ' Kept in a variable because it is both displayed and subtracted for the net
                ' balance.
                Dim decaisseJour As Double = CType(row("Depenses_Jour"), Double)
                lblDepensesJour.Text = decaisseJour.ToString("N0") & " FCFA"
                ' Solde net = encaissements du jour - décaissements du jour
                Dim soldeNet As Double = CType(row("Caisse_du_jour"), Double) - decaisseJour
                ' Net balance is cash in minus expenses. For example, 150,000 received and 200,000
                ' spent gives -50,000, which turns the tile red; exactly 0 stays green.
                lblSoldeNetJour.Text = soldeNet.ToString("N0") & " FCFA"
                ' Couleur : vert si positif ou nul, rouge si déficit
                pnlSoldeNet.BackColor = If(soldeNet >= 0,
                    Color.FromArgb(39, 174, 96),
                    Color.FromArgb(192, 57, 43))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the alert strip from one query in which each subquery is a separate counter.
    ''' </summary>
    Private Sub ChargerAlertes()
        ' Stock_Faible adds two counts. The first is articles below their minimum but still above
        ' zero, excluding the 'Commande spéciale' category; products with no type count as
        ' articles. The second is active consumables at or under a positive alert threshold.
        ' Articles at or below zero go to Rupture_Stock instead, so none counts in both.
        ' Produits_Perimes counts perishables in stock expiring between today and seven days
        ' ahead. Travaux_Retard is the subset of ongoing jobs whose planned delivery is before
        ' today.
        Dim sql As String = "
            SELECT
                (SELECT COUNT(*) FROM produits p
                 WHERE p.stock_actuel < p.stock_minimum
                   AND p.stock_actuel > 0
                   AND COALESCE(p.type_produit, 'article') = 'article'
                   AND NOT EXISTS (
                       SELECT 1 FROM categories c
                       WHERE c.id_categorie = p.id_categorie
                         AND c.nom_categorie = 'Commande spéciale'))
                +
                (SELECT COUNT(*) FROM consommables k
                 WHERE k.actif = 1 AND k.is_deleted = 0
                   AND k.seuil_alerte > 0
                   AND k.stock_actuel <= k.seuil_alerte) AS Stock_Faible,

                (SELECT COUNT(*) FROM produits p
                 WHERE p.stock_actuel <= 0
                   AND p.actif = 1
                   AND COALESCE(p.type_produit, 'article') = 'article'
                   AND NOT EXISTS (
                       SELECT 1 FROM categories c
                       WHERE c.id_categorie = p.id_categorie
                         AND c.nom_categorie = 'Commande spéciale')) AS Rupture_Stock,

                (SELECT COUNT(*) FROM produits
                 WHERE perissable = 1
                   AND date_peremption BETWEEN date('now') AND date('now', '+7 days')
                   AND stock_actuel > 0) AS Produits_Perimes,

                (SELECT COUNT(*) FROM factures
                 WHERE statut = 'validée'
                   AND date_echeance < date('now')) AS Factures_Impayees,

                (SELECT COUNT(*) FROM factures
                 WHERE is_deleted = 0
                   AND statut_travail IN ('commande','en_production','pret')) AS Travaux_En_Cours,

                (SELECT COUNT(*) FROM factures
                 WHERE is_deleted = 0
                   AND statut_travail IN ('commande','en_production','pret')
                   AND date_livraison_prevue IS NOT NULL
                   AND date(date_livraison_prevue) < date('now','localtime')) AS Travaux_Retard,

                (SELECT COUNT(*) FROM factures
                 WHERE is_deleted = 0
                   AND statut_travail = 'en_production') AS Travaux_En_Production"

        Try
            Dim dt As DataTable = DBConfig.ExecDataTable(sql, Nothing)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim row As DataRow = dt.Rows(0)
                ' COUNT yields whole numbers, converted here through Visual Basic's runtime
                ' conversion.
                Dim stockFaible As Integer = CType(row("Stock_Faible"), Integer)
                Dim rupture As Integer = CType(row("Rupture_Stock"), Integer)
                Dim perimes As Integer = CType(row("Produits_Perimes"), Integer)
                Dim impayees As Integer = CType(row("Factures_Impayees"), Integer)
                Dim travauxEnCours As Integer = CType(row("Travaux_En_Cours"), Integer)
                ' Late jobs are a subset of ongoing ones. When any exist, the jobs tile reads "5
                ' (2⚠)" for 5 ongoing and 2 late, and its panel turns orange.
                Dim travauxRetard As Integer = CType(row("Travaux_Retard"), Integer)
                Dim travauxProd As Integer = CType(row("Travaux_En_Production"), Integer)

                lblStockFaible.Text = stockFaible.ToString()
                lblRuptureStock.Text = rupture.ToString()
                lblProduitsPerimes.Text = perimes.ToString()
                lblFacturesImpayees.Text = impayees.ToString()

                ' Travaux en cours : montre aussi le retard dans le sous-titre
                lblTravauxJour.Text = If(travauxRetard > 0,
                    $"{travauxEnCours}  ({travauxRetard}⚠)",
                    travauxEnCours.ToString())

                ' Changer la couleur des labels selon la valeur
                ChangerCouleurAlerte(lblStockFaible, stockFaible)
                ' These four tiles are recoloured by value, overriding the designer colours: red
                ' above zero, green at zero. The jobs and production tiles are not passed here.
                ChangerCouleurAlerte(lblRuptureStock, rupture)
                ChangerCouleurAlerte(lblProduitsPerimes, perimes)
                ChangerCouleurAlerte(lblFacturesImpayees, impayees)

                ' Panel Travaux : couleur orange si en retard
                pnlTravauxJour.BackColor = If(travauxRetard > 0,
                    Color.FromArgb(230, 126, 34),
                    Color.FromArgb(41, 128, 185))

                ' The production count is shown without any recolouring.
                lblEnProduction.Text = travauxProd.ToString()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Colours the label's parent, which for every caller is the small tile panel holding the
    ''' number, not the label itself.
    ''' </summary>
    Private Sub ChangerCouleurAlerte(label As Label, valeur As Integer)
        If valeur > 0 Then
            label.Parent.BackColor = Color.FromArgb(231, 76, 60) ' Rouge
        Else
            label.Parent.BackColor = Color.FromArgb(46, 204, 113) ' Vert
        End If
    End Sub

     
    ''' <summary>
    ''' Prepares the column chart for daily sales, with formatted Y labels and a titled legend.
    ''' </summary>
    Private Sub ConfigurerChartVentes()
        Try
            With ChartVentes
                .ChartAreas.Clear()
                Dim area As New ChartArea("VentesArea")
                area.AxisX.Title = "Date"
                area.AxisX.TitleFont = New Font("Segoe UI", 9, FontStyle.Bold)
                area.AxisY.Title = "Montant (FCFA)"
                area.AxisY.TitleFont = New Font("Segoe UI", 9, FontStyle.Bold)
                area.AxisY.LabelStyle.Format = "N0"
                area.BackColor = Color.White
                .ChartAreas.Add(area)

                .Legends.Clear()
                Dim legend As New Legend("VentesLegend")
                legend.Title = "Légende"
                legend.TitleFont = New Font("Segoe UI", 9, FontStyle.Bold)
                .Legends.Add(legend)
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the bar chart for best sellers, with axis titles and no legend.
    ''' </summary>
    Private Sub ConfigurerChartTopProduits()
        Try
            With ChartTopProduits
                .ChartAreas.Clear()
                Dim area As New ChartArea("TopArea")
                area.AxisX.Title = "Produits"
                area.AxisX.TitleFont = New Font("Segoe UI", 9, FontStyle.Bold)
                area.AxisY.Title = "Quantité vendue"
                area.AxisY.TitleFont = New Font("Segoe UI", 9, FontStyle.Bold)
                area.BackColor = Color.White
                .ChartAreas.Add(area)

                .Legends.Clear()
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the pie chart area, with its legend docked below so category names do not crowd the
    ''' slices.
    ''' </summary>
    Private Sub ConfigurerChartRepartition()
        Try
            With ChartRepartition
                .ChartAreas.Clear()
                Dim area As New ChartArea("RepartitionArea")
                area.BackColor = Color.White
                .ChartAreas.Add(area)

                .Legends.Clear()
                Dim legend As New Legend("RepartitionLegend")
                legend.Title = "Catégories"
                legend.TitleFont = New Font("Segoe UI", 9, FontStyle.Bold)
                legend.Docking = Docking.Bottom
                .Legends.Add(legend)
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the line chart for this week's takings, with no legend.
    ''' </summary>
    Private Sub ConfigurerChartEvolution()
        Try
            With ChartEvolution
                .ChartAreas.Clear()
                Dim area As New ChartArea("EvolutionArea")
                area.AxisX.Title = "Jour"
                area.AxisX.TitleFont = New Font("Segoe UI", 9, FontStyle.Bold)
                area.AxisY.Title = "Chiffre d'affaires"
                area.AxisY.TitleFont = New Font("Segoe UI", 9, FontStyle.Bold)
                area.AxisY.LabelStyle.Format = "N0"
                area.BackColor = Color.White
                .ChartAreas.Add(area)

                .Legends.Clear()
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sums validated and paid invoices per calendar day from seven days before today through
    ''' today, so up to eight columns appear. Days without sales have no row and no column. Rows are
    ''' grouped and ordered by full date but labelled dd/mm, so the axis stays chronological across
    ''' a month change.
    ''' </summary>
    Private Sub ChargerVentesJournalieres()
        Try
            Dim sql As String = "
                SELECT strftime('%d/%m', date_facture) AS Date,
                       SUM(montant_ttc) AS Montant
                FROM factures
                WHERE statut IN ('validée','payée')
                  AND date(date_facture) >= date('now', '-7 days')" & FiltreCaisse("factures") & "
                GROUP BY date(date_facture)
                ORDER BY date(date_facture)"

            Dim dt As DataTable = DBConfig.ExecDataTable(sql, Nothing)
            ' A null table leaves the previous series in place.
            If dt Is Nothing Then Exit Sub

            ' Series are rebuilt on every refresh. Binding reads the Date and Montant columns by
            ' name, so the SQL aliases must match these member names.
            ChartVentes.Series.Clear()

            Dim serie As New Series("Ventes")
            serie.ChartType = SeriesChartType.Column
            serie.XValueMember = "Date"
            serie.YValueMembers = "Montant"
            serie.IsValueShownAsLabel = True
            serie.LabelFormat = "N0"
            serie.Color = Color.FromArgb(52, 152, 219)
            serie.Font = New Font("Segoe UI", 7)
            ChartVentes.Series.Add(serie)

            ChartVentes.DataSource = dt
            ChartVentes.DataBind()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Top five products by quantity sold over the last thirty days. Grouping by product id keeps
    ''' two products with the same name separate.
    ''' </summary>
    Private Sub ChargerTopProduits()
        Try
            Dim sql As String = "
                SELECT p.nom_produit AS Produit,
                       SUM(lf.quantite) AS Quantite
                FROM produits p
                JOIN lignes_facture lf ON p.id_produit = lf.id_produit AND lf.is_deleted = 0
                JOIN factures f ON lf.id_facture = f.id_facture
                WHERE f.statut IN ('validée','payée')
                  AND date(f.date_facture) >= date('now', '-30 days')" & FiltreCaisse("f") & "
                GROUP BY p.id_produit, p.nom_produit
                ORDER BY Quantite DESC
                LIMIT 5"

            Dim dt As DataTable = DBConfig.ExecDataTable(sql, Nothing)
            If dt Is Nothing Then Exit Sub

            ChartTopProduits.Series.Clear()
            Dim serie As New Series("Top 5")
            ' Bar draws horizontal bars, so product names run along the vertical axis.
            serie.ChartType = SeriesChartType.Bar
            serie.XValueMember = "Produit"
            serie.YValueMembers = "Quantite"
            serie.IsValueShownAsLabel = True
            serie.LabelFormat = "N0"
            serie.Color = Color.FromArgb(46, 204, 113)
            serie.Font = New Font("Segoe UI", 8)
            ChartTopProduits.Series.Add(serie)

            ChartTopProduits.DataSource = dt
            ChartTopProduits.DataBind()

            ' Remplir aussi la FlowLayoutPanel
            FlowTopProduits.Controls.Clear()
            ' The card list mirrors the chart: old cards are cleared first, then one 210 by 45
            ' card is built per row with the product name and its quantity.
            For Each row As DataRow In dt.Rows
                Dim pnl As New Panel()
                pnl.Size = New Size(210, 45)
                pnl.BackColor = Color.FromArgb(245, 245, 245)
                pnl.Margin = New Padding(5)

                Dim lblNom As New Label()
                lblNom.Text = row("Produit").ToString()
                lblNom.Location = New Point(8, 5)
                lblNom.Size = New Size(140, 18)
                lblNom.Font = New Font("Segoe UI", 8.5F, FontStyle.Bold)
                lblNom.ForeColor = Color.FromArgb(52, 73, 94)

                Dim lblQty As New Label()
                ' Quantity is converted to Double only for "N0" formatting, which uses the current
                ' culture's group separator.
                lblQty.Text = "Quantité: " & CType(row("Quantite"), Double).ToString("N0")
                lblQty.Location = New Point(8, 23)
                lblQty.Size = New Size(140, 15)
                lblQty.Font = New Font("Segoe UI", 7)
                lblQty.ForeColor = Color.FromArgb(46, 204, 113)

                pnl.Controls.Add(lblNom)
                pnl.Controls.Add(lblQty)
                FlowTopProduits.Controls.Add(pnl)
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Revenue per category from invoice lines over thirty days. HAVING drops categories whose
    ''' total is 0, and grouping by id keeps categories with the same name as distinct slices.
    ''' </summary>
    Private Sub ChargerRepartitionCategorie()
        Try
            Dim sql As String = "
                SELECT c.nom_categorie AS Categorie,
                       COALESCE(SUM(lf.montant_ttc), 0) AS Montant
                FROM categories c
                LEFT JOIN produits p ON c.id_categorie = p.id_categorie
                LEFT JOIN lignes_facture lf ON p.id_produit = lf.id_produit AND lf.is_deleted = 0
                JOIN factures f ON lf.id_facture = f.id_facture
                    AND f.statut IN ('validée','payée')
                    AND date(f.date_facture) >= date('now', '-30 days')" & FiltreCaisse("f") & "
                GROUP BY c.id_categorie, c.nom_categorie
                HAVING Montant > 0
                ORDER BY Montant DESC"

            Dim dt As DataTable = DBConfig.ExecDataTable(sql, Nothing)
            If dt Is Nothing Then Exit Sub

            ChartRepartition.Series.Clear()
            Dim serie As New Series("Répartition")
            serie.ChartType = SeriesChartType.Pie
            serie.XValueMember = "Categorie"
            serie.YValueMembers = "Montant"
            serie.IsValueShownAsLabel = True
            serie.LabelFormat = "N0 FCFA"
            ' Slice text is the share with one decimal followed by the category. For example, a
            ' category with 300,000 out of 1,000,000 shows about "30.0 % - Impression", depending
            ' on culture.
            serie.Label = "#PERCENT{P1} - #VALX"
            serie.Font = New Font("Segoe UI", 7)
            ChartRepartition.Series.Add(serie)

            ChartRepartition.DataSource = dt
            ChartRepartition.DataBind()

            ' Couleurs pour le camembert
            Dim couleurs() As Color = {
                Color.FromArgb(52, 152, 219),
                Color.FromArgb(46, 204, 113),
                Color.FromArgb(155, 89, 182),
                Color.FromArgb(241, 196, 15),
                Color.FromArgb(230, 126, 34),
                Color.FromArgb(231, 76, 60)
            }

            ' Colours are assigned after DataBind because the points exist only then. The palette
            ' cycles, so a seventh category reuses the first colour (6 Mod 6 = 0).
            For i As Integer = 0 To serie.Points.Count - 1
                serie.Points(i).Color = couleurs(i Mod couleurs.Length)
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This week's takings per weekday. strftime('%Y%W') pairs the year with SQLite's Monday-based
    ''' week number, so only invoices in the current calendar week match. Grouping and ordering use
    ''' the day number 0 to 6, where 0 is Sunday.
    ''' </summary>
    Private Sub ChargerEvolutionHebdo()
        Try
            Dim sql As String = "
                SELECT
                    CASE strftime('%w', date_facture)
                        WHEN '0' THEN 'Dimanche'
                        WHEN '1' THEN 'Lundi'
                        WHEN '2' THEN 'Mardi'
                        WHEN '3' THEN 'Mercredi'
                        WHEN '4' THEN 'Jeudi'
                        WHEN '5' THEN 'Vendredi'
                        WHEN '6' THEN 'Samedi'
                    END AS Jour,
                    SUM(montant_ttc) AS Montant
                FROM factures
                WHERE statut IN ('validée','payée')
                  AND strftime('%Y%W', date_facture) = strftime('%Y%W', 'now')" & FiltreCaisse("factures") & "
                GROUP BY strftime('%w', date_facture)
                ORDER BY CAST(strftime('%w', date_facture) AS INTEGER)"

            Dim dt As DataTable = DBConfig.ExecDataTable(sql, Nothing)
            If dt Is Nothing Then Exit Sub

            ChartEvolution.Series.Clear()
            Dim serie As New Series("Cette semaine")
            ' Line with circle markers and value labels. Days with no sales have no row, so the
            ' line joins only the days that do.
            serie.ChartType = SeriesChartType.Line
            serie.XValueMember = "Jour"
            serie.YValueMembers = "Montant"
            serie.BorderWidth = 3
            serie.Color = Color.FromArgb(52, 152, 219)
            serie.MarkerStyle = MarkerStyle.Circle
            serie.MarkerSize = 8
            serie.MarkerColor = Color.FromArgb(41, 128, 185)
            serie.IsValueShownAsLabel = True
            serie.LabelFormat = "N0"
            serie.Font = New Font("Segoe UI", 7)
            ChartEvolution.Series.Add(serie)

            ChartEvolution.DataSource = dt
            ChartEvolution.DataBind()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Manual refresh runs the same full reload as the timer; the licence panel is not rebuilt
    ''' here.
    ''' </summary>
    Private Sub btnActualiser_Click(sender As Object, e As EventArgs)
        ChargerDonnees()
    End Sub

    ''' <summary>
    ''' Saves an image of the whole form as PNG. The default file name is Dashboard_ followed by the
    ''' current date and time as yyyyMMdd_HHmmss.
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs)
        Try
            Using sfd As New SaveFileDialog()
                sfd.Filter = "Image PNG|*.png"
                sfd.FileName = "Dashboard_" & DateTime.Now.ToString("yyyyMMdd_HHmmss")
                If sfd.ShowDialog() = DialogResult.OK Then
                    Dim bmp As New Bitmap(Me.Width, Me.Height)
                    ' DrawToBitmap renders the form's controls at its current size, so a maximised
                    ' window gives a screen-sized image.
                    Me.DrawToBitmap(bmp, New Rectangle(0, 0, Me.Width, Me.Height))
                    ' Sous Mono, DrawToBitmap ne dessine que le contrôle lui-même : les enfants sont
                    ' ajoutés un à un.
                    If ImpressionHelper.SousMonoLinux Then
                        Using g = Graphics.FromImage(bmp)
                            DessinerEnfants(Me, g)
                        End Using
                    End If
                    bmp.Save(sfd.FileName, System.Drawing.Imaging.ImageFormat.Png)
                    MessageBox.Show("Dashboard exporté avec succès!", "Succès", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End Using
        Catch ex As Exception
            ' Dialog, drawing and save errors all end up here and are shown to the user.
            MessageBox.Show("Erreur lors de l'export : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Draws each visible child of parent, from the back to the front, at its place on g (parent's
    ''' surface); each child is drawn with its own children on an image of its size, so that nothing
    ''' spills out of it.
    ''' </summary>
    Private Sub DessinerEnfants(parent As Control, g As Graphics)
        For i = parent.Controls.Count - 1 To 0 Step -1
            Dim c = parent.Controls(i)
            If Not c.Visible OrElse c.Width <= 0 OrElse c.Height <= 0 Then Continue For
            Using img As New Bitmap(c.Width, c.Height), gi = Graphics.FromImage(img)
                c.DrawToBitmap(img, New Rectangle(Point.Empty, c.Size))
                DessinerEnfants(c, gi)
                g.DrawImage(img, c.Left, c.Top)
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Opens the statistics form modally. Any exception while creating or showing it is reported as
    ''' that form being unavailable.
    ''' </summary>
    Private Sub LienStatistiques_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Try
            Dim frm As New frmRequetes()
            frm.ShowDialog()
        Catch
            MessageBox.Show("Formulaire de statistiques non disponible", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the charts form.
    ''' </summary>
    Private Sub LienGraphiques_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Try
            Dim frm As New frmGraphiques()
            frm.ShowDialog()
        Catch
            MessageBox.Show("Formulaire de graphiques non disponible", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the licence card in column 1 of TableLayoutPanel3, beside the top-products panel. It
    ''' is called at load and again after the activation dialog closes.
    ''' </summary>
    Private Sub LoadLicensePanel()
        ' Remove any previously injected license panel
        Dim toRemove As New List(Of Control)
        ' Anything already in column 1 is collected first and removed in a second loop, so the
        ' collection is not changed while it is being enumerated. Each removed control is disposed
        ' with its children, so repeated calls never stack cards.
        For Each ctrl As Control In TableLayoutPanel3.Controls
            If TableLayoutPanel3.GetColumn(ctrl) = 1 Then toRemove.Add(ctrl)
        Next
        For Each ctrl In toRemove
            TableLayoutPanel3.Controls.Remove(ctrl)
            ctrl.Dispose()
        Next

        Dim info As LicenseInfo = LicenseManager.GetCurrentLicense()

        ' Statut color
        Dim statusColor As Color
        Dim statusText As String
        ' Maps the status to the title-bar colour and suffix: Valid green ACTIVE, GracePeriod
        ' orange HORS-LIGNE, Expired red EXPIREE, and any other status grey NON ACTIVEE.
        Select Case info.Status
            Case LicenseStatus.Valid
                statusColor = Color.FromArgb(39, 174, 96)
                statusText = "  ACTIVE"
            Case LicenseStatus.GracePeriod
                statusColor = Color.FromArgb(230, 126, 34)
                statusText = "  HORS-LIGNE"
            Case LicenseStatus.Expired
                statusColor = Color.FromArgb(192, 57, 43)
                statusText = "  EXPIREE"
            Case Else
                statusColor = Color.DimGray
                statusText = "  NON ACTIVEE"
        End Select

        ' Panel — même style que le panneau Top produits (fond blanc, bordure simple)
        Dim pnlLic As New Panel()
        pnlLic.Dock = DockStyle.Fill
        pnlLic.BackColor = Color.White
        pnlLic.BorderStyle = BorderStyle.FixedSingle
        ' The Tag labels the panel; the removal above relies on the column, not on this tag.
        pnlLic.Tag = "LicencePanel"
        pnlLic.AutoScroll = True

        ' ── Title bar : full-width strip using statusColor, inside panel ──
        Dim pnlTitleBar As New Panel()
        ' Docked to the top and 28 pixels high, so the detail rows are placed by hand from y 34
        ' downward.
        pnlTitleBar.Dock = DockStyle.Top
        pnlTitleBar.Height = 28
        pnlTitleBar.BackColor = statusColor
        ' This local lblTitre hides the form's designer field of the same name, so the page header
        ' title is not changed.
        Dim lblTitre As New Label()
        lblTitre.Text = "LICENCE BrasavanPrint" & statusText
        lblTitre.Font = New Font("Segoe UI", 8, FontStyle.Bold)
        lblTitre.ForeColor = Color.White
        lblTitre.Dock = DockStyle.Fill
        lblTitre.TextAlign = ContentAlignment.MiddleLeft
        lblTitre.Padding = New Padding(10, 0, 0, 0)
        pnlTitleBar.Controls.Add(lblTitre)
        pnlLic.Controls.Add(pnlTitleBar)

        ' ── Detail rows ──
        Dim lblCle = New Label()
        ' Only the masked form of the key is displayed; see MasquerCle.
        lblCle.Text = "Cle : " & MasquerCle(info.LicenseKey)
        lblCle.Font = New Font("Courier New", 7.5F)
        lblCle.ForeColor = Color.FromArgb(52, 73, 94)
        lblCle.Size = New Size(380, 18)
        lblCle.Location = New Point(10, 34)
        pnlLic.Controls.Add(lblCle)

        Dim lblClient = New Label()
        ' A missing customer name shows a dash, and a missing product name falls back to a default
        ' label.
        lblClient.Text = "Client : " & If(String.IsNullOrEmpty(info.CustomerName), "—", info.CustomerName)
        lblClient.Font = New Font("Segoe UI", 8.5F)
        lblClient.ForeColor = Color.FromArgb(52, 73, 94)
        lblClient.Size = New Size(380, 17)
        lblClient.Location = New Point(10, 53)
        pnlLic.Controls.Add(lblClient)

        Dim lblProduit = New Label()
        lblProduit.Text = "Produit : " & If(String.IsNullOrEmpty(info.ProductName), "BrasavanPrint", info.ProductName)
        lblProduit.Font = New Font("Segoe UI", 8.5F)
        lblProduit.ForeColor = Color.FromArgb(52, 73, 94)
        lblProduit.Size = New Size(380, 17)
        lblProduit.Location = New Point(10, 71)
        pnlLic.Controls.Add(lblProduit)

        Dim lblType = New Label()
        lblType.Text = "Type : " & info.TypeLabel
        lblType.Font = New Font("Segoe UI", 8.5F)
        lblType.ForeColor = Color.FromArgb(52, 73, 94)
        lblType.Size = New Size(380, 17)
        lblType.Location = New Point(10, 89)
        pnlLic.Controls.Add(lblType)

        Dim lblExp = New Label()
        lblExp.Font = New Font("Segoe UI", 8.5F, FontStyle.Bold)
        lblExp.Size = New Size(380, 17)
        lblExp.Location = New Point(10, 107)
        ' Definitive licences show unlimited expiry. Otherwise a known expiry date is shown with
        ' the days remaining, in orange-red at 14 days or fewer (10 days left is orange-red, 15
        ' stays green). With no date, a grey dash is shown.
        If info.LicenseType = LicenseType.Definitive Then
            lblExp.Text = "Expiration : Illimitee"
            lblExp.ForeColor = Color.FromArgb(39, 174, 96)
        ElseIf info.ExpiryDate.HasValue Then
            Dim d = info.DaysRemaining
            lblExp.Text = "Expire : " & info.ExpiryDate.Value.ToString("dd/MM/yyyy") & "  (" & d.ToString() & " j)"
            lblExp.ForeColor = If(d <= 14, Color.OrangeRed, Color.FromArgb(39, 174, 96))
        Else
            lblExp.Text = "Expiration : —"
            lblExp.ForeColor = Color.DimGray
        End If
        pnlLic.Controls.Add(lblExp)

        ' ── Action button ──
        Dim btn As New Button()
        ' Expired and not-yet-activated licences get a red activate or renew button; valid and
        ' grace-period ones get a manage button. Both open the same activation dialog.
        If info.Status = LicenseStatus.Expired OrElse info.Status = LicenseStatus.NotActivated Then
            btn.Text = "Activer / Renouveler"
            btn.BackColor = Color.FromArgb(192, 57, 43)
        Else
            btn.Text = "Gerer la licence"
            btn.BackColor = Color.FromArgb(30, 58, 95)
        End If
        btn.Location = New Point(10, 130)
        btn.Size = New Size(175, 28)
        btn.Font = New Font("Segoe UI", 8, FontStyle.Bold)
        btn.FlatStyle = FlatStyle.Flat
        btn.ForeColor = Color.White
        btn.FlatAppearance.BorderSize = 0
        btn.Cursor = Cursors.Hand
        AddHandler btn.Click, AddressOf BtnGererLicence_Click
        pnlLic.Controls.Add(btn)

        ' The new card fills row 0, column 1.
        TableLayoutPanel3.Controls.Add(pnlLic, 1, 0)
    End Sub

    ''' <summary>
    ''' Masks a licence key for display. With five or more dash-separated groups it keeps groups 1,
    ''' 2 and 5 and hides 3 and 4, so "ABCD-EFGH-IJKL-MNOP-QRST" becomes
    ''' "ABCD-EFGH-*****-*****-QRST"; groups after the fifth are dropped. A key with fewer groups
    ''' shows its first 10 characters plus an ellipsis when longer than 10, and is otherwise
    ''' unchanged. An empty or null key shows a dash.
    ''' </summary>
    Private Function MasquerCle(key As String) As String
        If String.IsNullOrEmpty(key) Then Return "—"
        Dim parts = key.Split("-"c)
        If parts.Length >= 5 Then
            Return parts(0) & "-" & parts(1) & "-*****-*****-" & parts(4)
        Else
            Return If(key.Length > 10, key.Substring(0, 10) & "…", key)
        End If
    End Function

    ''' <summary>
    ''' Shows the activation dialog modally and disposes it, then rebuilds the licence card so a
    ''' status change appears at once.
    ''' </summary>
    Private Sub BtnGererLicence_Click(sender As Object, e As EventArgs)
        Using frm As New FrmActivation()
            frm.ShowDialog()
        End Using
        LoadLicensePanel()
    End Sub

    ''' <summary>
    ''' Stops the automatic refresh as the form closes so no reload runs against a closing form. The
    ''' field is not cleared, and the clock timer is left to frmAccueil_Disposed and to its own tick
    ''' check.
    ''' </summary>
    Protected Overrides Sub OnFormClosed(e As System.Windows.Forms.FormClosedEventArgs)
        ' Arrêter et libérer le timer d'actualisation
        If timerActualisation IsNot Nothing Then
            timerActualisation.Stop()
            timerActualisation.Dispose()
        End If

        ' The base call raises the FormClosed event, so it stays after the cleanup.
        MyBase.OnFormClosed(e)
    End Sub
End Class
