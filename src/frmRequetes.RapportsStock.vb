Imports Microsoft.Data.Sqlite

Partial Public Class frmRequetes
    Inherits System.Windows.Forms.Form

#Region "Fonctions spécifiques — rapports SQL"

    Private Sub RechercherProduit()
        ' The search term is required. Without this check the pattern would become "%%", which
        ' matches every product.
        If String.IsNullOrWhiteSpace(txtRecherche.Text) Then
            MessageBox.Show("Veuillez saisir un terme de recherche", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim query As String = "
            SELECT
                p.code_produit  AS Code,
                p.nom_produit   AS Produit,
                c.nom_categorie AS Categorie,
                p.stock_actuel  AS Stock,
                p.prix_vente    AS Prix_Vente,
                p.prix_achat    AS Prix_Achat,
                p.unite_mesure  AS Unite,
                CASE WHEN p.perissable = 1 THEN 'Oui' ELSE 'Non' END AS Perissable
            FROM produits p
            JOIN categories c ON p.id_categorie = c.id_categorie
            WHERE (p.nom_produit   LIKE @recherche
                OR p.code_produit  LIKE @recherche
                OR c.nom_categorie LIKE @recherche)
              AND p.is_deleted = 0
            ORDER BY p.nom_produit"

        ' The trimmed term is wrapped in wildcards, so "riz" becomes "%riz%" and matches anywhere
        ' in the name, the code or the category name. SQLite's LIKE ignores case for ASCII
        ' letters.
        Dim dt As DataTable = ExecRapport(query, New SqliteParameter() {DBConfig.P("@recherche", "%" & txtRecherche.Text.Trim() & "%")})
        dgvResultats.DataSource = dt
        ' Formatting must follow the binding, because the grid's columns only exist once
        ' DataSource is set.
        FormaterDataGridView()

        ' No footer text is set here, so the footer keeps the "Nombre de résultats" count written
        ' by FormaterDataGridView.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            MessageBox.Show("Aucun produit trouvé", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub


    Private Sub AfficherDifferenceStock()
        ' The LEFT JOIN keeps the period filter in its ON clause, so every active product takes
        ' part in the grouping even with no movements. HAVING then drops the products whose
        ' entries and exits are both zero. Losses count as exits. For example, an entry of 50, a
        ' sale of 20 and a loss of 5 give Difference_Stock 25.
        Dim query As String = "
        SELECT
            p.code_produit  AS Code_Produit,
            p.nom_produit   AS Produit,
            c.nom_categorie AS Categorie,
            SUM(CASE WHEN m.type_mouvement = 'entree'              THEN m.quantite ELSE 0 END) AS Total_Entrees,
            SUM(CASE WHEN m.type_mouvement IN ('sortie','perte')   THEN m.quantite ELSE 0 END) AS Total_Sorties,
            SUM(CASE WHEN m.type_mouvement = 'entree'              THEN m.quantite ELSE 0 END) -
            SUM(CASE WHEN m.type_mouvement IN ('sortie','perte')   THEN m.quantite ELSE 0 END) AS Difference_Stock,
            p.stock_actuel  AS Stock_Actuel,
            p.unite_mesure  AS Unite,
            COUNT(DISTINCT m.id_mouvement) AS Nb_Mouvements
        FROM produits p
        JOIN categories c ON p.id_categorie = c.id_categorie
        LEFT JOIN mouvements_stock m ON p.id_produit = m.id_produit
            AND date(m.date_mouvement) BETWEEN @debut AND @fin
        WHERE p.actif = 1
        GROUP BY p.id_produit, p.code_produit, p.nom_produit, c.nom_categorie, p.stock_actuel, p.unite_mesure
        HAVING Total_Entrees > 0 OR Total_Sorties > 0
        ORDER BY Difference_Stock DESC"

        Dim dt As DataTable = ExecRapport(query, New SqliteParameter() {
            DBConfig.P("@debut", dtpDateDebut.Value.ToString("yyyy-MM-dd")),
            DBConfig.P("@fin", dtpDateFin.Value.ToString("yyyy-MM-dd 23:59:59"))
        })
        dgvResultats.DataSource = dt
        FormaterDataGridView()

        ' The totals are summed from the rows already returned, so they cover only products that
        ' had movements in the period.
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Dim totalEntrees As Decimal = Decimal.Zero
            Dim totalSorties As Decimal = Decimal.Zero
            Dim totalDifference As Decimal = Decimal.Zero
            For Each row As DataRow In dt.Rows
                totalEntrees += Convert.ToDecimal(row("Total_Entrees"))
                totalSorties += Convert.ToDecimal(row("Total_Sorties"))
                totalDifference += Convert.ToDecimal(row("Difference_Stock"))
            Next
            ' This text replaces the row count set by FormaterDataGridView, which is why it must
            ' come after that call.
            lblResultCount.Text = $"Bilan Stock : Total Entrées: {totalEntrees:N0} | Total Sorties: {totalSorties:N0} | Différence Globale: {totalDifference:N0} unités"
        Else
            lblResultCount.Text = "Aucun mouvement de stock dans cette période"
        End If
    End Sub


    Private Sub AfficherStockCritique()
        ' A product appears when its stock is at or below its minimum. With a minimum of 10, a
        ' stock of 0 or less gives RUPTURE, a stock of 4 gives CRITIQUE, and a stock of exactly 10
        ' gives FAIBLE. Items that are not of type 'article' and the 'Commande spéciale' category
        ' are left out. A NULL type_produit counts as 'article'.
        Dim query As String = "
        SELECT
            p.code_produit  AS Code,
            p.nom_produit   AS Produit,
            c.nom_categorie AS Categorie,
            p.stock_actuel  AS Stock_Actuel,
            p.stock_minimum AS Stock_Minimum,
            (p.stock_actuel - p.stock_minimum) AS Ecart,
            p.unite_mesure  AS Unite,
            p.prix_achat    AS Prix_Achat,
            CASE
                WHEN p.stock_actuel <= 0                 THEN 'RUPTURE'
                WHEN p.stock_actuel <  p.stock_minimum   THEN 'CRITIQUE'
                ELSE 'FAIBLE'
            END AS Alerte,
            CASE WHEN p.perissable = 1 THEN 'Oui' ELSE 'Non' END AS Perissable,
            p.date_peremption AS Date_Peremption
        FROM produits p
        JOIN categories c ON p.id_categorie = c.id_categorie
        WHERE p.actif = 1 AND p.is_deleted = 0
          AND p.stock_actuel <= p.stock_minimum
          AND COALESCE(p.type_produit, 'article') = 'article'
          AND c.nom_categorie <> 'Commande spéciale'
        ORDER BY p.stock_actuel ASC, Alerte ASC"

        Dim dt As DataTable = ExecRapport(query, Nothing)
        dgvResultats.DataSource = dt
        FormaterDataGridView()
        ' ColorerLignesStock runs after formatting, once the rows are bound.
        ColorerLignesStock()

        If dt IsNot Nothing Then
            ' FAIBLE rows get no counter of their own. Their number is the total row count minus
            ' ruptures minus critical products.
            Dim nbRuptures As Integer = dt.Rows.Cast(Of DataRow)().Count(Function(r) r("Alerte").ToString() = "RUPTURE")
            Dim nbCritique As Integer = dt.Rows.Cast(Of DataRow)().Count(Function(r) r("Alerte").ToString() = "CRITIQUE")
            lblResultCount.Text = $"Alertes stock : {dt.Rows.Count} produit(s)  |  🔴 Ruptures : {nbRuptures}  |  🟠 Critiques : {nbCritique}"
        End If
    End Sub


    Private Sub AfficherTopClients()
        ' Each invoice amount is reduced by its returns from RapportsSql.SqlRetoursParFacture().
        ' COALESCE gives 0 when an invoice has no return, so an invoice of 10 000 TTC with 2 000
        ' returned counts as 8 000. The name parts are COALESCEd because concatenating a NULL in
        ' SQLite yields NULL. With nom 'A' and prenom NULL, the client shows as 'A '. Only the ten
        ' clients with the highest net revenue are kept.
        Dim query As String = "
        SELECT
            CAST((COALESCE(c.nom,'') || ' ' || COALESCE(c.prenom,'')) AS TEXT) AS Client,
            c.telephone AS Telephone,
            COUNT(DISTINCT f.id_facture) AS Nb_Achats,
            CAST(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)) AS REAL) AS CA_Total,
            CAST(AVG(f.montant_ttc - COALESCE(ret.ret_ttc,0)) AS REAL) AS Panier_Moyen,
            CAST(date(MAX(f.date_facture)) AS TEXT) AS Date_Dernier_Achat
        FROM clients c
        JOIN factures f ON c.id_client = f.id_client
        LEFT JOIN " & RapportsSql.SqlRetoursParFacture() & " ret ON ret.id_facture = f.id_facture
        WHERE f.statut IN ('validée','payée')
          AND date(f.date_facture) BETWEEN @debut AND @fin
        GROUP BY c.id_client, c.nom, c.prenom, c.telephone
        ORDER BY CA_Total DESC
        LIMIT 10"

        Dim dt As DataTable = ExecRapport(query, New SqliteParameter() {
            DBConfig.P("@debut", dtpDateDebut.Value.ToString("yyyy-MM-dd")),
            DBConfig.P("@fin", dtpDateFin.Value.ToString("yyyy-MM-dd"))
        })
        dgvResultats.DataSource = dt
        FormaterDataGridView()

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            ' This total covers only the ten clients shown, not every client in the period.
            Dim totalCA As Decimal = dt.Rows.Cast(Of DataRow)().Sum(Function(r) Convert.ToDecimal(r("CA_Total")))
            lblResultCount.Text = $"Top {dt.Rows.Count} client(s) | CA Total : {totalCA:N0} FCFA"
        Else
            lblResultCount.Text = "Aucun client trouvé sur cette période"
        End If
    End Sub


    Private Sub AfficherTVAMensuelle()
        ' MoisFr returns a SQL expression built on f.date_facture. It is interpolated into the
        ' query text, while the dates still go in as parameters.
        Dim moisLib = MoisFr("f.date_facture")
        ' Months are grouped on 'YYYY-MM', so sorting on that text is also chronological. Taux_Pct
        ' is the net VAT divided by the net HT base, times 100, rounded to 2 places. For example,
        ' 18 000 VAT on 100 000 HT gives 18.00. NULLIF turns a zero base into NULL, so the rate is
        ' NULL instead of a division by zero.
        Dim query As String = $"
        SELECT
            strftime('%Y-%m', f.date_facture) AS Mois,
            {moisLib} AS Mois_Libelle,
            COUNT(DISTINCT f.id_facture) AS Nb_Factures,
            CAST(SUM(f.montant_ht  - COALESCE(ret.ret_ht,0))  AS REAL) AS Base_HT,
            CAST(SUM(f.montant_tva - COALESCE(ret.ret_tva,0)) AS REAL) AS TVA_Collectee,
            CAST(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)) AS REAL) AS Total_TTC,
            CAST(ROUND(SUM(f.montant_tva - COALESCE(ret.ret_tva,0)) / NULLIF(SUM(f.montant_ht - COALESCE(ret.ret_ht,0)),0) * 100, 2) AS REAL) AS Taux_Pct
        FROM factures f
        LEFT JOIN {RapportsSql.SqlRetoursParFacture()} ret ON ret.id_facture = f.id_facture
        WHERE f.statut IN ('validée','payée')
          AND date(f.date_facture) BETWEEN @debut AND @fin
        GROUP BY strftime('%Y-%m', f.date_facture)
        ORDER BY Mois"

        Dim dt As DataTable = ExecRapport(query, New SqliteParameter() {
            DBConfig.P("@debut", dtpDateDebut.Value.ToString("yyyy-MM-dd")),
            DBConfig.P("@fin", dtpDateFin.Value.ToString("yyyy-MM-dd"))
        })
        dgvResultats.DataSource = dt
        FormaterDataGridView()

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            ' The period totals are summed from the monthly rows, not read back from the database.
            Dim totalHT As Decimal = dt.Rows.Cast(Of DataRow)().Sum(Function(r) Convert.ToDecimal(r("Base_HT")))
            Dim totalTVA As Decimal = dt.Rows.Cast(Of DataRow)().Sum(Function(r) Convert.ToDecimal(r("TVA_Collectee")))
            Dim totalTTC As Decimal = dt.Rows.Cast(Of DataRow)().Sum(Function(r) Convert.ToDecimal(r("Total_TTC")))
            lblResultCount.Text = $"{dt.Rows.Count} mois  |  Base HT : {totalHT:N0} FCFA  |  TVA : {totalTVA:N0} FCFA  |  TTC : {totalTTC:N0} FCFA"
        Else
            lblResultCount.Text = "Aucune facture dans cette période"
        End If
    End Sub


    Private Sub RemplirDataGridView(ByVal query As String)
        Dim dt As DataTable = ExecRapport(query, New SqliteParameter() {
            DBConfig.P("@debut", dtpDateDebut.Value.ToString("yyyy-MM-dd")),
            DBConfig.P("@fin", dtpDateFin.Value.ToString("yyyy-MM-dd"))
        })
        dgvResultats.DataSource = dt
        FormaterDataGridView()

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            If dt.Columns.Contains("Total_HT") AndAlso dt.Columns.Contains("Total_TTC") Then
                Dim totalHT As Decimal = dt.Rows.Cast(Of DataRow)().Sum(Function(r) Convert.ToDecimal(r("Total_HT")))
                Dim totalTTC As Decimal = dt.Rows.Cast(Of DataRow)().Sum(Function(r) Convert.ToDecimal(r("Total_TTC")))
                lblResultCount.Text = $"{dt.Rows.Count} ligne(s)  |  Total HT : {totalHT:N0} FCFA  |  Total TTC : {totalTTC:N0} FCFA"
            ElseIf dt.Columns.Contains("Chiffre_Affaires") Then
                Dim totalCA As Decimal = dt.Rows.Cast(Of DataRow)().Sum(Function(r) Convert.ToDecimal(r("Chiffre_Affaires")))
                ' Quantite_Vendue is optional. When it is missing, the quantity shown is 0.
                Dim totalQte As Decimal = If(dt.Columns.Contains("Quantite_Vendue"), dt.Rows.Cast(Of DataRow)().Sum(Function(r) Convert.ToDecimal(r("Quantite_Vendue"))), Decimal.Zero)
                lblResultCount.Text = $"{dt.Rows.Count} produit(s)  |  Qté vendue : {totalQte:N0}  |  CA : {totalCA:N0} FCFA"
            End If
        End If
    End Sub


    ''' <summary>
    ''' This method fills the three summary boxes for the report chosen in cmbTypeRequete. It uses
    ''' one aggregate query whose single row always names its values TF, TH and TT. The selected
    ''' index decides both the captions and the query, and two indexes return early with their own
    ''' logic.
    ''' </summary>
    Private Sub MettreAJourStatistiques()
        Try
            Dim idx = cmbTypeRequete.SelectedIndex

            If idx = 14 Then
                lblStatsFactures.Text = "Total Alertes"
                lblStatsHT.Text = "En Rupture"
                lblStatsTTC.Text = "Critiques"
                ' The WHERE clause already keeps only products at or below their minimum, so TF
                ' counts every alert row. TH counts stock at or below 0. TT counts stock above 0
                ' and below the minimum, which matches the RUPTURE and CRITIQUE rules in
                ' AfficherStockCritique.
                Dim qAlerte = "SELECT   COALESCE(SUM(CASE WHEN p.stock_actuel <= p.stock_minimum           THEN 1 ELSE 0 END),0) AS TF,   COALESCE(SUM(CASE WHEN p.stock_actuel <= 0                       THEN 1 ELSE 0 END),0) AS TH,   COALESCE(SUM(CASE WHEN p.stock_actuel > 0 AND p.stock_actuel < p.stock_minimum THEN 1 ELSE 0 END),0) AS TT FROM produits p JOIN categories c ON p.id_categorie = c.id_categorie WHERE p.actif = 1 AND p.is_deleted = 0 AND p.stock_actuel <= p.stock_minimum   AND COALESCE(p.type_produit, 'article') = 'article'   AND c.nom_categorie <> 'Commande spéciale'"
                Dim dtA = ExecRapport(qAlerte, Nothing)
                If dtA IsNot Nothing AndAlso dtA.Rows.Count > 0 Then
                    Dim rA = dtA.Rows(0)
                    lblTotalFactures.Text = rA("TF").ToString() & " produit(s)"
                    lblTotalHT.Text = rA("TH").ToString() & " produit(s)"
                    lblTotalTTC.Text = rA("TT").ToString() & " produit(s)"
                End If
                Return
            ElseIf idx = 17 Then
                lblStatsFactures.Text = "Factures du client"
                lblStatsHT.Text = "Total HT"
                lblStatsTTC.Text = "Total TTC"
                Dim txt = txtRecherche.Text.Trim()
                ' With an empty search box, the boxes show a dash instead of totals for every
                ' client.
                If txt = "" Then
                    lblTotalFactures.Text = "—"
                    lblTotalHT.Text = "—"
                    lblTotalTTC.Text = "—"
                    Return
                End If
                ' SqlFiltreClient supplies the client condition, and that condition is bound
                ' through @q. The search text is wrapped in wildcards in the same way as the
                ' product search.
                Dim qC = "SELECT COUNT(DISTINCT f.id_facture) AS TF,        COALESCE(SUM(f.montant_ht - COALESCE(ret.ret_ht,0)),0) AS TH,        COALESCE(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)),0) AS TT FROM factures f JOIN clients c ON f.id_client = c.id_client LEFT JOIN " & RapportsSql.SqlRetoursParFacture() & " ret ON ret.id_facture = f.id_facture WHERE f.statut IN ('validée','payée') AND " & SqlFiltreClient()
                Dim dtC = ExecRapport(qC, New SqliteParameter() {DBConfig.P("@q", "%" & txt & "%")})
                If dtC IsNot Nothing AndAlso dtC.Rows.Count > 0 Then
                    Dim rC = dtC.Rows(0)
                    lblTotalFactures.Text = rC("TF").ToString()
                    ' CDbl works here because the COALESCE around each SUM returns 0 instead of
                    ' NULL when no invoice matches.
                    lblTotalHT.Text = CDbl(rC("TH")).ToString("N0") & " FCFA"
                    lblTotalTTC.Text = CDbl(rC("TT")).ToString("N0") & " FCFA"
                End If
                Return
            End If

            Dim label1 As String = "Total Factures"
            Dim label2 As String = "Total HT"
            Dim label3 As String = "Total TTC"

            If idx = 13 Then
                label1 = "Nb Clients"
                label2 = "CA Total HT"
                label3 = "CA Total TTC"
            ElseIf idx = 15 Then
                label1 = "Nb Factures"
                label2 = "Base HT"
                label3 = "TVA Collectée"
            End If

            lblStatsFactures.Text = label1
            lblStatsHT.Text = label2
            lblStatsTTC.Text = label3

            Dim selectPart As String = ""
            Dim useDateRange As Boolean = False
            ' Every summary query nets out returns through the same join, so the boxes agree with
            ' the netted amounts in the report grids.
            Dim joinRet As String = "LEFT JOIN " & RapportsSql.SqlRetoursParFacture() & " ret ON ret.id_facture = f.id_facture "

            Select Case idx
                Case 0
                    selectPart = "SELECT COUNT(DISTINCT f.id_facture) AS TF, COALESCE(SUM(f.montant_ht - COALESCE(ret.ret_ht,0)),0) AS TH, COALESCE(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)),0) AS TT FROM factures f " & joinRet & "WHERE f.statut IN ('validée','payée') AND date(f.date_facture) = date('now')"
                Case 1
                    ' %W is SQLite's week of the year, counted from Monday. Prefixing it with %Y
                    ' keeps the same week number from matching across different years.
                    selectPart = "SELECT COUNT(DISTINCT f.id_facture) AS TF, COALESCE(SUM(f.montant_ht - COALESCE(ret.ret_ht,0)),0) AS TH, COALESCE(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)),0) AS TT FROM factures f " & joinRet & "WHERE f.statut IN ('validée','payée') AND strftime('%Y%W', f.date_facture) = strftime('%Y%W', 'now')"
                Case 2
                    selectPart = "SELECT COUNT(DISTINCT f.id_facture) AS TF, COALESCE(SUM(f.montant_ht - COALESCE(ret.ret_ht,0)),0) AS TH, COALESCE(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)),0) AS TT FROM factures f " & joinRet & "WHERE f.statut IN ('validée','payée') AND strftime('%Y-%m', f.date_facture) = strftime('%Y-%m', 'now')"
                Case 3
                    selectPart = "SELECT COUNT(DISTINCT f.id_facture) AS TF, COALESCE(SUM(f.montant_ht - COALESCE(ret.ret_ht,0)),0) AS TH, COALESCE(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)),0) AS TT FROM factures f " & joinRet & "WHERE f.statut IN ('validée','payée') AND strftime('%Y', f.date_facture) = strftime('%Y', 'now')"
                Case 4
                    selectPart = "SELECT COUNT(DISTINCT f.id_facture) AS TF, COALESCE(SUM(f.montant_ht - COALESCE(ret.ret_ht,0)),0) AS TH, COALESCE(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)),0) AS TT FROM factures f " & joinRet & "WHERE f.statut IN ('validée','payée')"
                Case 13
                    useDateRange = True
                    selectPart = "SELECT COUNT(DISTINCT c.id_client) AS TF, COALESCE(SUM(f.montant_ht - COALESCE(ret.ret_ht,0)),0) AS TH, COALESCE(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)),0) AS TT FROM clients c JOIN factures f ON c.id_client = f.id_client " & joinRet & "WHERE f.statut IN ('validée','payée') AND date(f.date_facture) BETWEEN @debut AND @fin"
                Case 15
                    useDateRange = True
                    ' For this index the third column holds net VAT instead of TTC, to match the
                    ' "TVA Collectée" caption set above.
                    selectPart = "SELECT COUNT(DISTINCT f.id_facture) AS TF, COALESCE(SUM(f.montant_ht - COALESCE(ret.ret_ht,0)),0) AS TH, COALESCE(SUM(f.montant_tva - COALESCE(ret.ret_tva,0)),0) AS TT FROM factures f " & joinRet & "WHERE f.statut IN ('validée','payée') AND date(f.date_facture) BETWEEN @debut AND @fin"
                Case Else
                    useDateRange = True
                    selectPart = "SELECT COUNT(DISTINCT f.id_facture) AS TF, COALESCE(SUM(f.montant_ht - COALESCE(ret.ret_ht,0)),0) AS TH, COALESCE(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)),0) AS TT FROM factures f " & joinRet & "WHERE f.statut IN ('validée','payée') AND date(f.date_facture) BETWEEN @debut AND @fin"
            End Select

            Dim dt1 As DataTable
            ' Only the date-range queries receive parameters. Cases 0 to 4 compare against
            ' SQLite's 'now' and take no parameters.
            If useDateRange Then
                dt1 = ExecRapport(selectPart, New SqliteParameter() {
                DBConfig.P("@debut", dtpDateDebut.Value.ToString("yyyy-MM-dd")),
                DBConfig.P("@fin", dtpDateFin.Value.ToString("yyyy-MM-dd"))
            })
            Else
                dt1 = ExecRapport(selectPart, Nothing)
            End If

            If dt1 IsNot Nothing AndAlso dt1.Rows.Count > 0 Then
                Dim r1 As DataRow = dt1.Rows(0)
                lblTotalFactures.Text = r1("TF").ToString()
                lblTotalHT.Text = CDbl(r1("TH")).ToString("N0") & " FCFA"
                lblTotalTTC.Text = CDbl(r1("TT")).ToString("N0") & " FCFA"
            End If

        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Columns are styled by substrings of their names, so a new report column gets number or date
    ''' formatting from its alias alone. Later rules set the same properties as earlier ones and
    ''' win. For example, Date_Dernier_Achat first matches "Achat" (N0, right-aligned) and then
    ''' "Date" (dd/MM/yyyy, centred).
    ''' </summary>
    Private Sub FormaterDataGridView()
        With dgvResultats
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .ReadOnly = True
            ' Turning off the new-row placeholder keeps it out of the row count written at the end
            ' of this method.
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False

            For Each col As DataGridViewColumn In .Columns
                If col.Name.Contains("HT") OrElse col.Name.Contains("TTC") OrElse
               col.Name.Contains("TVA") OrElse col.Name.Contains("Prix") OrElse
               col.Name.Contains("Achat") OrElse col.Name.Contains("Vente") OrElse
               col.Name.Contains("Affaires") OrElse col.Name.Contains("Total") OrElse
               col.Name.Contains("Panier") Then
                    col.DefaultCellStyle.Format = "N0"
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End If

                If col.Name.Contains("Quantite") OrElse
               (col.Name.Contains("Stock") AndAlso col.Name <> "Statut_Stock") OrElse
               col.Name.Contains("Entrees") OrElse col.Name.Contains("Sorties") OrElse
               col.Name.Contains("Difference") OrElse col.Name.Contains("Nb_") Then
                    col.DefaultCellStyle.Format = "N0"
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End If

                If col.Name.Contains("Date") OrElse col.Name.Contains("Peremption") Then
                    col.DefaultCellStyle.Format = "dd/MM/yyyy"
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End If

                If col.Name.Contains("Heure") Then
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End If

                If col.Name = "Alerte" Then
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    col.DefaultCellStyle.Font = New Font(dgvResultats.Font, FontStyle.Bold)
                End If

                If col.Name = "Taux_Pct" Then
                    col.DefaultCellStyle.Format = "N2"
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' Taux_Pct has no underscore-free form, so it gets an explicit header. The
                    ' underscore replacement below then leaves it unchanged.
                    col.HeaderText = "Taux %"
                End If

                ' Underscores in the SQL aliases become spaces in the headers, so Prix_Vente is
                ' shown as "Prix Vente".
                col.HeaderText = col.HeaderText.Replace("_", " ")
            Next
        End With

        ' Each report method that wants its own totals overwrites this footer after calling this
        ' method.
        lblResultCount.Text = "Nombre de résultats : " & dgvResultats.Rows.Count
    End Sub

#End Region

End Class
