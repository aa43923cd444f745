Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Data.Sqlite

''' <summary>
''' Statistics screen: four charts over a chosen period (sales per day, top products, sales by
''' category, takings by payment mode). Sales are counted as in the reports: validated or paid
''' invoices only, deleted invoices and lines left out, returns subtracted, and the register filter
''' of CaisseManager.FiltreCaisseSql. Form1 hosts it in its content panel; the dashboard opens it as
''' a dialog.
''' </summary>
Partial Public Class frmGraphiques

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmGraphiques_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Période par défaut : du premier du mois à aujourd'hui.
        dtpDebut.Value = New Date(Date.Today.Year, Date.Today.Month, 1)
        dtpFin.Value = Date.Today
        ChargerGraphiques()
    End Sub

    Private Sub btnAfficher_Click(sender As Object, e As EventArgs) Handles btnAfficher.Click
        ChargerGraphiques()
    End Sub

    ''' <summary>
    ''' New parameters on every call: a SqliteParameter is added to the collection of the command
    ''' that runs it, so each query gets its own pair.
    ''' </summary>
    Private Function Periode() As SqliteParameter()
        Return {DBConfig.P("@debut", dtpDebut.Value.ToString("yyyy-MM-dd")),
                DBConfig.P("@fin", dtpFin.Value.ToString("yyyy-MM-dd"))}
    End Function

    ' ══════════════════════════════════════════════════════════════════════════
    ' CHARGEMENT DES QUATRE GRAPHIQUES
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub ChargerGraphiques()
        If dtpDebut.Value.Date > dtpFin.Value.Date Then
            MessageBox.Show("La date de début doit précéder la date de fin.", "Période",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' The fragment uses the alias f, like every sales query below. In single-register mode, or
        ' for an admin or gérant with no register chosen, it is empty.
        Dim fc As String = CaisseManager.FiltreCaisseSql("f", 0)

        Try
            ' 1) Ventes par jour : montant de la facture moins ses retours.
            Dim dtJours = DBConfig.ExecDataTable(
                "SELECT strftime('%d/%m/%Y', f.date_facture) AS Jour, " &
                "       CAST(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)) AS REAL) AS Montant " &
                "FROM factures f " &
                "LEFT JOIN " & RapportsSql.SqlRetoursParFacture() & " ret ON ret.id_facture = f.id_facture " &
                "WHERE f.statut IN ('validée','payée') AND f.is_deleted = 0 " &
                "  AND date(f.date_facture) BETWEEN @debut AND @fin" & fc & " " &
                "GROUP BY date(f.date_facture) ORDER BY date(f.date_facture)", Periode())

            ' 2) Top 10 des produits par quantité nette (retours par ligne déduits).
            Dim dtTop = DBConfig.ExecDataTable(
                "SELECT p.nom_produit AS Produit, " &
                "       CAST(SUM(lf.quantite - COALESCE(lret.qte_ret,0)) AS REAL) AS Quantite " &
                "FROM lignes_facture lf " &
                "JOIN produits p ON p.id_produit = lf.id_produit " &
                "JOIN factures f ON f.id_facture = lf.id_facture " &
                "LEFT JOIN " & RapportsSql.SqlRetoursParLigne() & " lret ON lret.id_ligne_facture = lf.id_ligne " &
                "WHERE f.statut IN ('validée','payée') AND f.is_deleted = 0 AND lf.is_deleted = 0 " &
                "  AND date(f.date_facture) BETWEEN @debut AND @fin" & fc & " " &
                "GROUP BY p.id_produit, p.nom_produit HAVING Quantite > 0 " &
                "ORDER BY Quantite DESC LIMIT 10", Periode())

            ' 3) Ventes par catégorie : montant TTC net des lignes.
            Dim dtCat = DBConfig.ExecDataTable(
                "SELECT COALESCE(c.nom_categorie, 'Sans catégorie') AS Categorie, " &
                "       CAST(SUM(lf.montant_ttc - COALESCE(lret.ret_ttc,0)) AS REAL) AS Montant " &
                "FROM lignes_facture lf " &
                "JOIN factures f ON f.id_facture = lf.id_facture " &
                "LEFT JOIN produits p ON p.id_produit = lf.id_produit " &
                "LEFT JOIN categories c ON c.id_categorie = p.id_categorie " &
                "LEFT JOIN " & RapportsSql.SqlRetoursParLigne() & " lret ON lret.id_ligne_facture = lf.id_ligne " &
                "WHERE f.statut IN ('validée','payée') AND f.is_deleted = 0 AND lf.is_deleted = 0 " &
                "  AND date(f.date_facture) BETWEEN @debut AND @fin" & fc & " " &
                "GROUP BY c.id_categorie, c.nom_categorie HAVING Montant > 0 " &
                "ORDER BY Montant DESC", Periode())

            ' 4) Encaissements par mode : paiements de la période (un remboursement de retour y
            '    est un paiement négatif) plus les versements sur les ventes à crédit.
            Dim dtModes = DBConfig.ExecDataTable(
                "SELECT m.mode AS Mode, CAST(SUM(m.montant) AS REAL) AS Montant FROM (" &
                "  SELECT pa.mode_paiement AS mode, pa.montant AS montant FROM paiements pa " &
                "  JOIN factures f ON f.id_facture = pa.id_facture " &
                "  WHERE pa.is_deleted = 0 AND f.statut IN ('validée','payée') AND f.is_deleted = 0 " &
                "    AND date(pa.date_paiement) BETWEEN @debut AND @fin" & fc & " " &
                "  UNION ALL " &
                "  SELECT v.mode_paiement, v.montant FROM versements_credit v " &
                "  JOIN factures f ON f.id_facture = v.id_facture " &
                "  WHERE v.is_deleted = 0 AND f.statut IN ('validée','payée') AND f.is_deleted = 0 " &
                "    AND date(v.date_versement) BETWEEN @debut AND @fin" & fc & ") m " &
                "GROUP BY m.mode HAVING Montant <> 0 ORDER BY Montant DESC", Periode())

            RemplirGraphique(chartVentesJour, "Ventes par jour (FCFA TTC)", SeriesChartType.Column,
                             dtJours, "Jour", "Montant", Color.FromArgb(52, 152, 219))
            RemplirGraphique(chartTopProduits, "Top 10 des produits (quantité)", SeriesChartType.Bar,
                             dtTop, "Produit", "Quantite", Color.FromArgb(46, 204, 113))
            RemplirGraphique(chartCategories, "Ventes par catégorie (FCFA TTC)", SeriesChartType.Pie,
                             dtCat, "Categorie", "Montant", Color.Empty)
            For Each r As DataRow In dtModes.Rows
                r("Mode") = LibelleMode(r("Mode").ToString())
            Next
            RemplirGraphique(chartModesPaiement, "Encaissements par mode de paiement (FCFA)", SeriesChartType.Pie,
                             dtModes, "Mode", "Montant", Color.Empty)

            ' The summary adds up the same rows as the sales-per-day chart.
            Dim total As Decimal = dtJours.Rows.Cast(Of DataRow)().Sum(Function(r) Convert.ToDecimal(r("Montant")))
            lblResume.Text = $"{dtJours.Rows.Count} jour(s) de vente  |  Total TTC : " &
                             total.ToString("N0", Globalization.CultureInfo.CreateSpecificCulture("fr-FR")) & " FCFA"
        Catch ex As Exception
            MessageBox.Show("Erreur lors du chargement des graphiques : " & ex.Message, "Erreur",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds one chart from a two-column table: one point per row, X from colX and Y from colY.
    ''' Pie charts get a legend and a colour per slice; the other types one colour for the series.
    ''' </summary>
    Private Sub RemplirGraphique(chart As Chart, titre As String, type As SeriesChartType,
                                 dt As DataTable, colX As String, colY As String, couleur As Color)
        chart.Series.Clear()
        chart.ChartAreas.Clear()
        chart.Legends.Clear()
        chart.Titles.Clear()

        chart.Titles.Add(New Title(titre, Docking.Top, New Font("Segoe UI", 10, FontStyle.Bold),
                                   Color.FromArgb(10, 20, 80)))
        Dim area As New ChartArea("Zone") With {.BackColor = Color.White}
        area.AxisY.LabelStyle.Format = "N0"
        area.AxisX.Interval = 1
        chart.ChartAreas.Add(area)

        Dim serie As New Series("Valeurs") With {
            .ChartType = type,
            .IsValueShownAsLabel = True,
            .LabelFormat = "N0",
            .Font = New Font("Segoe UI", 7)
        }
        If type = SeriesChartType.Pie Then
            chart.Legends.Add(New Legend("Legende") With {.Docking = Docking.Right})
            serie.Label = "#PERCENT{P1}"
            serie.LegendText = "#VALX"
        Else
            serie.Color = couleur
            serie.IsVisibleInLegend = False
        End If
        chart.Series.Add(serie)

        For Each r As DataRow In dt.Rows
            serie.Points.AddXY(r(colX).ToString(), Convert.ToDouble(r(colY)))
        Next

        ' Même palette que les camemberts du tableau de bord.
        If type = SeriesChartType.Pie Then
            Dim couleurs() As Color = {
                Color.FromArgb(52, 152, 219), Color.FromArgb(46, 204, 113), Color.FromArgb(155, 89, 182),
                Color.FromArgb(241, 196, 15), Color.FromArgb(230, 126, 34), Color.FromArgb(231, 76, 60)}
            For i As Integer = 0 To serie.Points.Count - 1
                serie.Points(i).Color = couleurs(i Mod couleurs.Length)
            Next
        End If
    End Sub

    ' Libellé affiché pour un mode de paiement stocké (ex. « mobile_money » → « Mobile Money »).
    Private Function LibelleMode(mode As String) As String
        Select Case mode
            Case "espèces" : Return "Espèces"
            Case "carte" : Return "Carte"
            Case "chèque" : Return "Chèque"
            Case "virement" : Return "Virement"
            Case "mobile_money" : Return "Mobile Money"
            Case Else : Return mode
        End Select
    End Function

End Class
