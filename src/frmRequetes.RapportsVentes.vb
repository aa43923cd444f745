Imports ReaLTaiizor
Imports ReaLTaiizor.Theme.Dark
Imports FontAwesome.Sharp
Imports System.Windows.Forms
Imports Microsoft.Data.Sqlite

Partial Public Class frmRequetes
    Inherits System.Windows.Forms.Form

    ' ============================================================
    ' RÉSUMÉS DE VENTES (Countdates)
    ' ============================================================

    Private Sub AfficherVentesDuJour()
        ' Joining lignes_facture yields one row per invoice line, and the GROUP BY folds them back
        ' to one row per invoice. COUNT(DISTINCT id_ligne) counts lines rather than quantities,
        ' and an invoice with no lines gets 0 because its joined id_ligne is NULL. Each amount is
        ' the invoice amount minus the returned amount, or minus 0 when the returns table has no
        ' row: montant_ttc 11800 with ret_ttc 2360 shows 9440. SQLite evaluates 'now' in UTC, so
        ' the UTC day sets the boundary of "today".
        Dim sql = "
        SELECT
            CAST(strftime('%H:%M:%S', f.date_facture) AS TEXT) AS Heure,
            f.numero_facture AS Num_Facture,
            CAST((COALESCE(c.nom,'') || ' ' || COALESCE(c.prenom,'')) AS TEXT) AS Client,
            COUNT(DISTINCT lf.id_ligne) AS Nb_Articles,
            CAST((f.montant_ht  - COALESCE(ret.ret_ht,0))  AS REAL) AS Montant_HT,
            CAST((f.montant_tva - COALESCE(ret.ret_tva,0)) AS REAL) AS TVA,
            CAST((f.montant_ttc - COALESCE(ret.ret_ttc,0)) AS REAL) AS Montant_TTC,
            f.statut       AS Statut,
            f.mode_paiement AS Mode_Paiement
        FROM factures f
        LEFT JOIN clients c ON f.id_client = c.id_client
        LEFT JOIN lignes_facture lf ON f.id_facture = lf.id_facture AND lf.is_deleted = 0
        LEFT JOIN " & RapportsSql.SqlRetoursParFacture() & " ret ON ret.id_facture = f.id_facture
        WHERE f.statut IN ('validée','payée')
          AND date(f.date_facture) = date('now')
        GROUP BY f.id_facture, f.numero_facture, c.nom, c.prenom,
                 f.date_facture, f.montant_ht, f.montant_tva,
                 f.montant_ttc, f.statut, f.mode_paiement,
                 ret.ret_ht, ret.ret_tva, ret.ret_ttc
        ORDER BY f.date_facture DESC"

        ' ExecRapport can hand back Nothing, which is why every caller tests dt before reading its
        ' rows.
        Dim dt = ExecRapport(sql)
        dgvResultats.DataSource = dt
        ' Called after the DataSource is assigned, so that it works on the columns the grid has
        ' just generated from the new table.
        FormaterDataGridView()

        ' The totals are summed in VB from the rows already shown, so they always match the grid,
        ' including the deduction of returns.
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Dim totalHT As Decimal = 0, totalTTC As Decimal = 0
            For Each r As DataRow In dt.Rows
                ' The columns are cast to REAL in SQL and reach VB as Double. Convert.ToDecimal
                ' turns them into Decimal, so the additions do not pile up floating-point error.
                totalHT += Convert.ToDecimal(r("Montant_HT"))
                totalTTC += Convert.ToDecimal(r("Montant_TTC"))
            Next
            ' The N0 format rounds to whole units and uses the current culture's group separator,
            ' so 1234567.6 is displayed as 1,234,568 with a comma separator.
            lblResultCount.Text = $"Ventes du jour : {dt.Rows.Count} facture(s) | Total HT : {totalHT:N0} FCFA | Total TTC : {totalTTC:N0} FCFA"
        Else
            lblResultCount.Text = "Aucune vente enregistrée aujourd'hui"
        End If
    End Sub

    Private Sub AfficherVentesDeLaSemaine()
        ' %w runs from 0 for Sunday to 6 for Saturday, so adding 1 makes Jour_Semaine run from 1
        ' for Sunday to 7. The filter joins the year to the %W week number. %W weeks start on
        ' Monday, and the days before a year's first Monday fall in week 00, so on those days
        ' "this week" covers only the days since the year began.
        Dim sql = "
        SELECT
            CAST((CAST(strftime('%w', f.date_facture) AS INTEGER) + 1) AS INTEGER) AS Jour_Semaine,
            CAST(date(f.date_facture) AS TEXT) AS Date,
            f.numero_facture AS Num_Facture,
            CAST((COALESCE(c.nom,'') || ' ' || COALESCE(c.prenom,'')) AS TEXT) AS Client,
            COUNT(DISTINCT lf.id_ligne) AS Nb_Articles,
            CAST((f.montant_ht  - COALESCE(ret.ret_ht,0))  AS REAL) AS Montant_HT,
            CAST((f.montant_tva - COALESCE(ret.ret_tva,0)) AS REAL) AS TVA,
            CAST((f.montant_ttc - COALESCE(ret.ret_ttc,0)) AS REAL) AS Montant_TTC,
            f.statut        AS Statut,
            f.mode_paiement AS Mode_Paiement
        FROM factures f
        LEFT JOIN clients c ON f.id_client = c.id_client
        LEFT JOIN lignes_facture lf ON f.id_facture = lf.id_facture AND lf.is_deleted = 0
        LEFT JOIN " & RapportsSql.SqlRetoursParFacture() & " ret ON ret.id_facture = f.id_facture
        WHERE f.statut IN ('validée','payée')
          AND strftime('%Y%W', f.date_facture) = strftime('%Y%W', 'now')
        GROUP BY f.id_facture, f.numero_facture, c.nom, c.prenom,
                 f.date_facture, f.montant_ht, f.montant_tva,
                 f.montant_ttc, f.statut, f.mode_paiement,
                 ret.ret_ht, ret.ret_tva, ret.ret_ttc
        ORDER BY f.date_facture DESC"

        Dim dt = ExecRapport(sql)
        dgvResultats.DataSource = dt
        FormaterDataGridView()

        ' The same summing pattern as the daily list, applied to every invoice whose year and %W
        ' week match the current ones.
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Dim totalHT As Decimal = 0, totalTTC As Decimal = 0
            For Each r As DataRow In dt.Rows
                totalHT += Convert.ToDecimal(r("Montant_HT"))
                totalTTC += Convert.ToDecimal(r("Montant_TTC"))
            Next
            lblResultCount.Text = $"Ventes de la semaine : {dt.Rows.Count} facture(s) | Total HT : {totalHT:N0} FCFA | Total TTC : {totalTTC:N0} FCFA"
        Else
            lblResultCount.Text = "Aucune vente cette semaine"
        End If
    End Sub

    Private Sub AfficherVentesDuMois()
        ' strftime('%Y-%m') compares year and month together, so the same month of another year
        ' never matches. Jour_Mois turns the two-digit day text into an integer, so '05' becomes
        ' 5.
        Dim sql = "
        SELECT
            CAST(strftime('%d', f.date_facture) AS INTEGER) AS Jour_Mois,
            CAST(date(f.date_facture) AS TEXT) AS Date,
            f.numero_facture AS Num_Facture,
            CAST((COALESCE(c.nom,'') || ' ' || COALESCE(c.prenom,'')) AS TEXT) AS Client,
            COUNT(DISTINCT lf.id_ligne) AS Nb_Articles,
            CAST((f.montant_ht  - COALESCE(ret.ret_ht,0))  AS REAL) AS Montant_HT,
            CAST((f.montant_tva - COALESCE(ret.ret_tva,0)) AS REAL) AS TVA,
            CAST((f.montant_ttc - COALESCE(ret.ret_ttc,0)) AS REAL) AS Montant_TTC,
            f.statut        AS Statut,
            f.mode_paiement AS Mode_Paiement
        FROM factures f
        LEFT JOIN clients c ON f.id_client = c.id_client
        LEFT JOIN lignes_facture lf ON f.id_facture = lf.id_facture AND lf.is_deleted = 0
        LEFT JOIN " & RapportsSql.SqlRetoursParFacture() & " ret ON ret.id_facture = f.id_facture
        WHERE f.statut IN ('validée','payée')
          AND strftime('%Y-%m', f.date_facture) = strftime('%Y-%m', 'now')
        GROUP BY f.id_facture, f.numero_facture, c.nom, c.prenom,
                 f.date_facture, f.montant_ht, f.montant_tva,
                 f.montant_ttc, f.statut, f.mode_paiement,
                 ret.ret_ht, ret.ret_tva, ret.ret_ttc
        ORDER BY f.date_facture DESC"

        Dim dt = ExecRapport(sql)
        dgvResultats.DataSource = dt
        FormaterDataGridView()

        ' Beyond the period filter and the wording of the label, the totals are built exactly as
        ' in the daily and weekly lists.
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Dim totalHT As Decimal = 0, totalTTC As Decimal = 0
            For Each r As DataRow In dt.Rows
                totalHT += Convert.ToDecimal(r("Montant_HT"))
                totalTTC += Convert.ToDecimal(r("Montant_TTC"))
            Next
            lblResultCount.Text = $"Ventes du mois : {dt.Rows.Count} facture(s) | Total HT : {totalHT:N0} FCFA | Total TTC : {totalTTC:N0} FCFA"
        Else
            lblResultCount.Text = "Aucune vente ce mois-ci"
        End If
    End Sub

    Private Sub AfficherVentesDeLAnnee()
        ' Matches on the four-digit year only. Unlike the week and month lists, it shows no
        ' day-of-period column.
        Dim sql = "
        SELECT
            CAST(date(f.date_facture) AS TEXT) AS Date,
            f.numero_facture AS Num_Facture,
            CAST((COALESCE(c.nom,'') || ' ' || COALESCE(c.prenom,'')) AS TEXT) AS Client,
            COUNT(DISTINCT lf.id_ligne) AS Nb_Articles,
            CAST((f.montant_ht  - COALESCE(ret.ret_ht,0))  AS REAL) AS Montant_HT,
            CAST((f.montant_tva - COALESCE(ret.ret_tva,0)) AS REAL) AS TVA,
            CAST((f.montant_ttc - COALESCE(ret.ret_ttc,0)) AS REAL) AS Montant_TTC,
            f.statut        AS Statut,
            f.mode_paiement AS Mode_Paiement
        FROM factures f
        LEFT JOIN clients c ON f.id_client = c.id_client
        LEFT JOIN lignes_facture lf ON f.id_facture = lf.id_facture AND lf.is_deleted = 0
        LEFT JOIN " & RapportsSql.SqlRetoursParFacture() & " ret ON ret.id_facture = f.id_facture
        WHERE f.statut IN ('validée','payée')
          AND strftime('%Y', f.date_facture) = strftime('%Y', 'now')
        GROUP BY f.id_facture, f.numero_facture, c.nom, c.prenom,
                 f.date_facture, f.montant_ht, f.montant_tva,
                 f.montant_ttc, f.statut, f.mode_paiement,
                 ret.ret_ht, ret.ret_tva, ret.ret_ttc
        ORDER BY f.date_facture DESC"

        Dim dt = ExecRapport(sql)
        dgvResultats.DataSource = dt
        FormaterDataGridView()

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Dim totalHT As Decimal = 0, totalTTC As Decimal = 0
            For Each r As DataRow In dt.Rows
                totalHT += Convert.ToDecimal(r("Montant_HT"))
                totalTTC += Convert.ToDecimal(r("Montant_TTC"))
            Next
            lblResultCount.Text = $"Ventes de l'année : {dt.Rows.Count} facture(s) | Total HT : {totalHT:N0} FCFA | Total TTC : {totalTTC:N0} FCFA"
        Else
            lblResultCount.Text = "Aucune vente cette année"
        End If
    End Sub

    Private Sub AfficherToutesLesVentes()
        ' No date filter is applied. Date keeps the raw stored date_facture, time included, rather
        ' than date(). Annee and Mois are extracted as integers so that the grid can sort or group
        ' on them numerically.
        Dim sql = "
        SELECT
            f.date_facture AS Date,
            f.numero_facture AS Num_Facture,
            CAST((COALESCE(c.nom,'') || ' ' || COALESCE(c.prenom,'')) AS TEXT) AS Client,
            COUNT(DISTINCT lf.id_ligne) AS Nb_Articles,
            CAST((f.montant_ht  - COALESCE(ret.ret_ht,0))  AS REAL) AS Montant_HT,
            CAST((f.montant_tva - COALESCE(ret.ret_tva,0)) AS REAL) AS TVA,
            CAST((f.montant_ttc - COALESCE(ret.ret_ttc,0)) AS REAL) AS Montant_TTC,
            f.statut        AS Statut,
            f.mode_paiement AS Mode_Paiement,
            CAST(strftime('%Y', f.date_facture) AS INTEGER) AS Annee,
            CAST(strftime('%m', f.date_facture) AS INTEGER) AS Mois
        FROM factures f
        LEFT JOIN clients c ON f.id_client = c.id_client
        LEFT JOIN lignes_facture lf ON f.id_facture = lf.id_facture AND lf.is_deleted = 0
        LEFT JOIN " & RapportsSql.SqlRetoursParFacture() & " ret ON ret.id_facture = f.id_facture
        WHERE f.statut IN ('validée','payée')
        GROUP BY f.id_facture, f.numero_facture, c.nom, c.prenom,
                 f.date_facture, f.montant_ht, f.montant_tva,
                 f.montant_ttc, f.statut, f.mode_paiement,
                 ret.ret_ht, ret.ret_tva, ret.ret_ttc
        ORDER BY f.date_facture DESC"

        Dim dt = ExecRapport(sql)
        dgvResultats.DataSource = dt
        FormaterDataGridView()

        ' Over the whole history this loop can run over many rows, but it still adds Decimal
        ' amounts one row at a time.
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Dim totalHT As Decimal = 0, totalTTC As Decimal = 0
            For Each r As DataRow In dt.Rows
                totalHT += Convert.ToDecimal(r("Montant_HT"))
                totalTTC += Convert.ToDecimal(r("Montant_TTC"))
            Next
            lblResultCount.Text = $"Total historique : {dt.Rows.Count} facture(s) | Total HT : {totalHT:N0} FCFA | Total TTC : {totalTTC:N0} FCFA"
        Else
            lblResultCount.Text = "Aucune vente dans l'historique"
        End If
    End Sub

    ' ============================================================
    ' NOUVEAU — FACTURES D'UN CLIENT (par nom/société/téléphone)
    ' ============================================================

    ''' <summary>
    ''' Construit un filtre texte robuste sur les colonnes du client :
    ''' nom, prénom, société, téléphone 1 + téléphone 2 (le champ de
    ''' recherche peut saisir nom, prénom, les deux dans un sens OU dans
    ''' l'autre, la société ou un téléphone).
    ''' Paramètre utilisé dans le SQL : @q
    ''' </summary>
    Private Function SqlFiltreClient() As String
        ' Every branch reuses the same named parameter @q, so a single bound value is tested
        ' against every field. The two concatenations let the user type the full name in either
        ' order, nom then prénom or prénom then nom. COALESCE turns NULL columns into '' so that
        ' the OR chain never yields NULL for a client whose optional fields are empty. SQLite's
        ' LIKE ignores case only for ASCII letters, so accented letters must match in case.
        Return "(COALESCE(c.nom,'') LIKE @q " &
               " OR COALESCE(c.prenom,'') LIKE @q " &
               " OR (COALESCE(c.nom,'') || ' ' || COALESCE(c.prenom,'')) LIKE @q " &
               " OR (COALESCE(c.prenom,'') || ' ' || COALESCE(c.nom,'')) LIKE @q " &
               " OR COALESCE(c.societe,'') LIKE @q " &
               " OR COALESCE(c.telephone,'') LIKE @q " &
               " OR COALESCE(c.telephone2,'') LIKE @q)"
    End Function

    ''' <summary>
    ''' Affiche, sur toute la période (le sélecteur de dates est ignoré),
    ''' les factures d'un client selon le nom, la société ou le téléphone
    ''' saisi dans le champ de recherche. Le nom du client et le total
    ''' TTC du(des) client(s) trouvé(s) s'affichent en barre de statut.
    ''' </summary>
    Private Sub AfficherFacturesClient()
        ' The trimmed text is used both as the search term and in the status messages, so stray
        ' spaces never reach the pattern.
        Dim motCle As String = txtRecherche.Text.Trim()
        If motCle = "" Then
            MessageBox.Show("Saisissez le nom, la société ou le téléphone du client.",
                            "Recherche client", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' Nom du client en un seul champ (société prioritaire, sinon nom + prénom)
        Dim sql = "
        SELECT
            f.date_facture AS Date,
            f.numero_facture AS Num_Facture,
            CAST(CASE WHEN COALESCE(c.societe,'') <> '' THEN c.societe
                 ELSE TRIM(COALESCE(c.nom,'') || ' ' || COALESCE(c.prenom,'')) END AS TEXT) AS Client,
            CAST(COALESCE(c.telephone,'') AS TEXT) AS Telephone,
            COUNT(DISTINCT lf.id_ligne) AS Nb_Articles,
            CAST((f.montant_ht  - COALESCE(ret.ret_ht,0))  AS REAL) AS Montant_HT,
            CAST((f.montant_tva - COALESCE(ret.ret_tva,0)) AS REAL) AS TVA,
            CAST((f.montant_ttc - COALESCE(ret.ret_ttc,0)) AS REAL) AS Montant_TTC,
            f.statut        AS Statut,
            f.mode_paiement AS Mode_Paiement
        FROM factures f
        JOIN clients c ON f.id_client = c.id_client
        LEFT JOIN lignes_facture lf ON f.id_facture = lf.id_facture AND lf.is_deleted = 0
        LEFT JOIN " & RapportsSql.SqlRetoursParFacture() & " ret ON ret.id_facture = f.id_facture
        WHERE f.statut IN ('validée','payée')
          AND " & SqlFiltreClient() & "
        GROUP BY f.id_facture, f.numero_facture, c.societe, c.nom, c.prenom, c.telephone,
                 f.date_facture, f.montant_ht, f.montant_tva,
                 f.montant_ttc, f.statut, f.mode_paiement,
                 ret.ret_ht, ret.ret_tva, ret.ret_ttc
        ORDER BY f.date_facture DESC"

        ' The term is wrapped in % on both sides, so it matches anywhere inside a field. For
        ' example, typing 7712 also finds a telephone number that merely contains those digits.
        ' The query uses an inner JOIN on clients, so invoices without a client never appear here.
        Dim dt = ExecRapport(sql, {DBConfig.P("@q", "%" & motCle & "%")})
        dgvResultats.DataSource = dt
        FormaterDataGridView()

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Dim totalHT As Decimal = 0, totalTTC As Decimal = 0
            ' Counts distinct Client labels without regard to case, so two clients who share the
            ' same company name or the same full name count as one.
            Dim clientsTrouves As New System.Collections.Generic.HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each r As DataRow In dt.Rows
                totalHT += Convert.ToDecimal(r("Montant_HT"))
                totalTTC += Convert.ToDecimal(r("Montant_TTC"))
                clientsTrouves.Add(Convert.ToString(r("Client")))
            Next

            ' With a single label, the first row's Client is the name of every row. With several
            ' labels, only the TTC total is shown, and the user is asked to narrow the search.
            If clientsTrouves.Count = 1 Then
                ' Un seul client : afficher SON nom en barre de statut, avec son total TTC
                lblResultCount.Text = $"Factures de {dt.Rows(0)("Client")} : {dt.Rows.Count} facture(s) | " &
                                      $"Total HT : {totalHT:N0} FCFA | Total TTC : {totalTTC:N0} FCFA"
            Else
                ' Plusieurs clients correspondent à la recherche
                lblResultCount.Text = $"« {motCle} » : {dt.Rows.Count} facture(s) pour {clientsTrouves.Count} clients différents — précisez la recherche | " &
                                      $"Total TTC : {totalTTC:N0} FCFA"
            End If
        Else
            ' Reached both when ExecRapport returns Nothing and when no invoice matches.
            lblResultCount.Text = "Aucune facture trouvée pour « " & motCle & " »"
        End If
    End Sub

    ' ============================================================
    ' VENTES PAR PÉRIODE
    ' ============================================================

    Private Sub AfficherVentesParJour()
        ' date() yields yyyy-MM-dd text, so BETWEEN compares strings and includes both end days.
        ' No lignes_facture join is made here, so each invoice enters the SUM once per row of the
        ' returns join.
        Dim sql = "
            SELECT
                CAST(date(f.date_facture) AS TEXT) AS Date,
                COUNT(DISTINCT f.id_facture) AS Nombre_Factures,
                CAST(SUM(f.montant_ht  - COALESCE(ret.ret_ht,0))  AS REAL) AS Total_HT,
                CAST(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)) AS REAL) AS Total_TTC,
                CAST(SUM(f.montant_tva - COALESCE(ret.ret_tva,0)) AS REAL) AS Total_TVA
            FROM factures f
            LEFT JOIN " & RapportsSql.SqlRetoursParFacture() & " ret ON ret.id_facture = f.id_facture
            WHERE f.statut IN ('validée','payée')
              AND date(f.date_facture) BETWEEN @debut AND @fin
            GROUP BY date(f.date_facture)
            ORDER BY Date DESC"
        ' The query is passed without parameters, so @debut and @fin have to be bound inside
        ' RemplirDataGridView for it to run. The summary line is also left to that method.
        RemplirDataGridView(sql)
    End Sub

    Private Sub AfficherVentesParSemaine()
        ' Grouping is by year plus the %W week. A week that spans New Year therefore splits into
        ' two rows, with the old year's last week and the new year's week 00. Debut_Semaine and
        ' Fin_Semaine are the dates of the earliest and latest invoices in the group, not calendar
        ' bounds. If a week only has sales on Wednesday and Friday, those two days are shown.
        Dim sql = "
            SELECT
                CAST(strftime('%Y', f.date_facture) AS INTEGER) AS Annee,
                CAST(strftime('%W', f.date_facture) AS INTEGER) AS Semaine,
                CAST(date(MIN(f.date_facture)) AS TEXT) AS Debut_Semaine,
                CAST(date(MAX(f.date_facture)) AS TEXT) AS Fin_Semaine,
                COUNT(DISTINCT f.id_facture) AS Nombre_Factures,
                CAST(SUM(f.montant_ht  - COALESCE(ret.ret_ht,0))  AS REAL) AS Total_HT,
                CAST(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)) AS REAL) AS Total_TTC,
                CAST(SUM(f.montant_tva - COALESCE(ret.ret_tva,0)) AS REAL) AS Total_TVA
            FROM factures f
            LEFT JOIN " & RapportsSql.SqlRetoursParFacture() & " ret ON ret.id_facture = f.id_facture
            WHERE f.statut IN ('validée','payée')
              AND date(f.date_facture) BETWEEN @debut AND @fin
            GROUP BY strftime('%Y', f.date_facture), strftime('%W', f.date_facture)
            ORDER BY Annee DESC, Semaine DESC"
        RemplirDataGridView(sql)
    End Sub

    Private Sub AfficherVentesParMois()
        ' MoisFr returns SQL text, not a value, and that text is spliced into the SELECT for
        ' f.date_facture. It must therefore be a valid expression that is either constant within
        ' each month group or aggregated.
        Dim mois_exp = MoisFr("f.date_facture")
        ' Mois is yyyy-MM text, so ordering it as a string also orders it by date, most recent
        ' first.
        Dim sql = "
            SELECT
                CAST(strftime('%Y-%m', f.date_facture) AS TEXT) AS Mois,
                " & mois_exp & " AS Mois_Libelle,
                COUNT(DISTINCT f.id_facture) AS Nombre_Factures,
                CAST(SUM(f.montant_ht  - COALESCE(ret.ret_ht,0))  AS REAL) AS Total_HT,
                CAST(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)) AS REAL) AS Total_TTC,
                CAST(SUM(f.montant_tva - COALESCE(ret.ret_tva,0)) AS REAL) AS Total_TVA
            FROM factures f
            LEFT JOIN " & RapportsSql.SqlRetoursParFacture() & " ret ON ret.id_facture = f.id_facture
            WHERE f.statut IN ('validée','payée')
              AND date(f.date_facture) BETWEEN @debut AND @fin
            GROUP BY strftime('%Y-%m', f.date_facture)
            ORDER BY Mois DESC"
        RemplirDataGridView(sql)
    End Sub

    Private Sub AfficherVentesParAnnee()
        ' This filter compares whole year numbers rather than dates, so a range from March of one
        ' year to October of the next covers both full years.
        Dim sql = "
            SELECT
                CAST(strftime('%Y', f.date_facture) AS INTEGER) AS Annee,
                COUNT(DISTINCT f.id_facture) AS Nombre_Factures,
                CAST(SUM(f.montant_ht  - COALESCE(ret.ret_ht,0))  AS REAL) AS Total_HT,
                CAST(SUM(f.montant_ttc - COALESCE(ret.ret_ttc,0)) AS REAL) AS Total_TTC,
                CAST(SUM(f.montant_tva - COALESCE(ret.ret_tva,0)) AS REAL) AS Total_TVA
            FROM factures f
            LEFT JOIN " & RapportsSql.SqlRetoursParFacture() & " ret ON ret.id_facture = f.id_facture
            WHERE f.statut IN ('validée','payée')
              AND CAST(strftime('%Y', f.date_facture) AS INTEGER) BETWEEN @annee_debut AND @annee_fin
            GROUP BY strftime('%Y', f.date_facture)
            ORDER BY Annee DESC"

        ' Only the Year of each picker is bound. This is the only period summary in this file that
        ' binds its own parameters and writes its own status line.
        Dim dt = ExecRapport(sql, {DBConfig.P("@annee_debut", dtpDateDebut.Value.Year),
                                   DBConfig.P("@annee_fin", dtpDateFin.Value.Year)})
        dgvResultats.DataSource = dt
        FormaterDataGridView()

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            ' Sums the per-year totals the SQL has already produced, converting each to Decimal as
            ' the per-invoice lists do.
            Dim totalHT = dt.Rows.Cast(Of DataRow)().Sum(Function(r) Convert.ToDecimal(r("Total_HT")))
            Dim totalTTC = dt.Rows.Cast(Of DataRow)().Sum(Function(r) Convert.ToDecimal(r("Total_TTC")))
            lblResultCount.Text = $"Ventes par année : {dt.Rows.Count} année(s)  |  Total HT : {totalHT:N0} FCFA  |  Total TTC : {totalTTC:N0} FCFA"
        Else
            lblResultCount.Text = "Aucune vente trouvée sur cette période"
        End If
    End Sub

    Private Sub AfficherMeilleuresVentes()
        ' Quantities and amounts are netted per invoice line using the line-level returns table: a
        ' line of 10 with 3 returned counts as 7. The inner JOINs drop products without a category
        ' and products never invoiced. LIMIT 20 keeps the top twenty by net quantity, and the
        ' order between equal quantities is not fixed. Nombre_Ventes counts distinct invoices, not
        ' lines.
        Dim sql = "
            SELECT
                p.code_produit   AS Code,
                p.nom_produit    AS Produit,
                c.nom_categorie  AS Categorie,
                CAST(SUM(lf.quantite - COALESCE(lret.qte_ret,0))    AS REAL) AS Quantite_Vendue,
                CAST(SUM(lf.montant_ttc - COALESCE(lret.ret_ttc,0)) AS REAL) AS Chiffre_Affaires,
                COUNT(DISTINCT f.id_facture) AS Nombre_Ventes
            FROM produits p
            JOIN categories c      ON p.id_categorie = c.id_categorie
            JOIN lignes_facture lf ON p.id_produit   = lf.id_produit AND lf.is_deleted = 0
            JOIN factures f        ON lf.id_facture  = f.id_facture
            LEFT JOIN " & RapportsSql.SqlRetoursParLigne() & " lret ON lret.id_ligne_facture = lf.id_ligne
            WHERE f.statut IN ('validée','payée')
              AND date(f.date_facture) BETWEEN @debut AND @fin
            GROUP BY p.id_produit, p.code_produit, p.nom_produit, c.nom_categorie
            ORDER BY Quantite_Vendue DESC
            LIMIT 20"
        RemplirDataGridView(sql)
    End Sub

    Private Sub AfficherEtatProduits()
        ' The sales subquery v is aggregated before it is joined. Joining it after the stock
        ' movements would otherwise repeat each sale once per movement row. Quantite_Initiale
        ' works backwards from the current stock over the movements since the period start: stock_actuel 40,
        ' entries 25, exits 12 and losses 3 give 40 − 25 + 15 = 30. Quantite_Restante is always
        ' the current stock, whatever @fin is. v.qte_vendue and v.ca are listed in the GROUP BY
        ' because they are constant for each product. Only active, non-deleted products are
        ' listed, and a product with no sales shows 0.
        Dim sql = "
            SELECT
                p.code_produit  AS Code,
                p.nom_produit   AS Produit,
                c.nom_categorie AS Categorie,
                p.unite_mesure  AS Unite,
                (p.stock_actuel
                    - COALESCE(SUM(CASE WHEN m.type_mouvement = 'entree' THEN m.quantite ELSE 0 END), 0)
                    + COALESCE(SUM(CASE WHEN m.type_mouvement IN ('sortie','perte') THEN m.quantite ELSE 0 END), 0)
                ) AS Quantite_Initiale,
                COALESCE(v.qte_vendue, 0) AS Quantite_Vendue,
                p.stock_actuel  AS Quantite_Restante,
                COALESCE(v.ca, 0) AS Chiffre_Affaires
            FROM produits p
            JOIN categories c ON p.id_categorie = c.id_categorie
            LEFT JOIN mouvements_stock m ON p.id_produit = m.id_produit
                AND date(m.date_mouvement) >= @debut
            LEFT JOIN (
                SELECT lf.id_produit,
                       CAST(SUM(lf.quantite - COALESCE(lret.qte_ret,0))    AS REAL) AS qte_vendue,
                       CAST(SUM(lf.montant_ttc - COALESCE(lret.ret_ttc,0)) AS REAL) AS ca
                FROM lignes_facture lf
                JOIN factures f ON lf.id_facture = f.id_facture
                LEFT JOIN " & RapportsSql.SqlRetoursParLigne() & " lret ON lret.id_ligne_facture = lf.id_ligne
                WHERE f.statut IN ('validée','payée') AND lf.is_deleted = 0
                  AND date(f.date_facture) BETWEEN @debut AND @fin
                GROUP BY lf.id_produit
            ) v ON v.id_produit = p.id_produit
            WHERE p.actif = 1 AND p.is_deleted = 0
            GROUP BY p.id_produit, p.code_produit, p.nom_produit, c.nom_categorie,
                     p.unite_mesure, p.stock_actuel, v.qte_vendue, v.ca
            ORDER BY Chiffre_Affaires DESC"
        ' As with the other period reports, @debut and @fin are expected to be bound by
        ' RemplirDataGridView. Here @debut appears twice, once in the movement join and once in the
        ' sales subquery.
        RemplirDataGridView(sql)
    End Sub

    ' ============================================================
    ' ÉTAT DU STOCK
    ' ============================================================

    Private Sub AfficherStockProduit()
        ' IsNullOrWhiteSpace rejects text made only of spaces before any query runs. The value is
        ' then trimmed again when it is bound.
        If String.IsNullOrWhiteSpace(txtRecherche.Text) Then
            MessageBox.Show("Veuillez saisir un code ou nom de produit",
                            "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' No date range applies. Inactive products are still listed, because only is_deleted = 0
        ' is required. The status checks run in order: a stock of 0 or below is 'Rupture', a stock
        ' below the minimum is 'Stock Faible', and a stock equal to the minimum is 'Normal'. So a
        ' stock of 5 with a minimum of 5 is Normal, and 4 is Stock Faible.
        Dim sql = "
            SELECT
                p.code_produit  AS Code,
                p.nom_produit   AS Produit,
                c.nom_categorie AS Categorie,
                p.stock_actuel  AS Stock_Actuel,
                p.stock_minimum AS Stock_Minimum,
                p.unite_mesure  AS Unite,
                CASE
                    WHEN p.stock_actuel <= 0                    THEN 'Rupture'
                    WHEN p.stock_actuel <  p.stock_minimum      THEN 'Stock Faible'
                    ELSE 'Normal'
                END AS Statut_Stock,
                p.prix_vente AS Prix_Vente,
                p.prix_achat AS Prix_Achat,
                CASE WHEN p.perissable = 1 THEN 'Oui' ELSE 'Non' END AS Perissable,
                p.date_peremption AS Date_Peremption
            FROM produits p
            JOIN categories c ON p.id_categorie = c.id_categorie
            WHERE (p.code_produit LIKE @recherche OR p.nom_produit LIKE @recherche)
              AND p.is_deleted = 0
            ORDER BY p.nom_produit"

        ' A single pattern is tested against both the code and the name, so a partial code or a
        ' word from the name is enough.
        Dim dt = ExecRapport(sql, {DBConfig.P("@recherche", "%" & txtRecherche.Text.Trim() & "%")})
        dgvResultats.DataSource = dt
        FormaterDataGridView()

        ' The grid has already been bound, so an empty result clears the previous report before
        ' the message box appears.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            MessageBox.Show("Aucun produit trouvé", "Information",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

End Class
