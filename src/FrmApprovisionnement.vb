Imports Microsoft.Data.Sqlite

''' <summary>
''' Holds one purchase order at a time in the in-memory table `_lignes`, which is bound to
''' dgvLignes. Load defers its setup to `BeginInvoke`; `Nouveau` resets the form, and adding or
''' removing a line only edits `_lignes`. `EnregistrerBon` writes the header and lines in one
''' transaction, and reception updates products, stock movements, the order status and an expense in
''' another. `_approId` and `_modeEdition` decide between INSERT and UPDATE, and a double-click in
''' the history reloads a saved order into the same state.
''' </summary>
Public Class FrmApprovisionnement

    ''' <summary>
    ''' Zero means the order has never been saved. It is set from `last_insert_rowid()` on the first
    ''' save or by `ChargerApproExistant`. Reception reads it to decide whether it must save first
    ''' and which header row to mark as received.
    ''' </summary>
    Private _approId      As Integer  = 0
    ''' <summary>
    ''' Together with `_approId &gt; 0` this selects the UPDATE path in `EnregistrerBon`. It also
    ''' makes `btnNouveau_Click` skip its warning about lost lines.
    ''' </summary>
    Private _modeEdition  As Boolean  = False
    ''' <summary>
    ''' Columns are defined once in `InitLignes`. Because this table is dgvLignes's `DataSource`,
    ''' adding or removing rows shows up in the grid at once. Each row keeps `montant_total` equal
    ''' to `qte_recue × prix_achat`.
    ''' </summary>
    Private _lignes       As DataTable = New DataTable()

    ''' <summary>
    ''' The product found by the last search, filled by `ChargerProduitDansForm`. An id of 0 means
    ''' nothing is selected, and `btnAjouterLigne_Click` refuses to add a line in that state.
    ''' </summary>
    Private _produitSelId       As Integer  = 0
    Private _produitSelNom      As String   = ""
    Private _produitSelCode     As String   = ""
    Private _produitSelPrixAchat As Decimal = 0D

    ' ══════════════════════════════════════════════════════════════
    '  CHARGEMENT
    ' ══════════════════════════════════════════════════════════════
    Private Sub FrmApprovisionnement_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' ── Scroll vertical quand la fenêtre est plus petite que les contrôles ──
        Me.AutoScroll = True
        ' Scroll bars appear once the client area is smaller than 1000×660. This matters because
        ' the form has no border and its size is set by the caller.
        Me.AutoScrollMinSize = New Size(1000, 660)

        ' ── SplitContainer : dimensions et barre fixe ──────────────────────
        splitMain.Panel1MinSize  = 290
        splitMain.Panel2MinSize  = 400
        ' The splitter distance must fall within the two minimum sizes, and 295 leaves Panel1 just
        ' above its 290 minimum. Once the splitter is fixed, the user cannot drag the left pane
        ' wider.
        splitMain.SplitterDistance = 295
        splitMain.IsSplitterFixed  = True

        ' ── Forcer AutoScroll sur chaque panel du split ───────────────────
        ' (panel1 = form gauche, panel2 = grilles droite)
        splitMain.Panel1.AutoScroll = True
        splitMain.Panel2.AutoScroll = True

        ' ── Connecteurs d'erreur DGV (format N3 / N2 sur valeurs NULL) ────
        AddHandler dgvHistorique.DataError, AddressOf DgvSupprimerErreurFormatage
        ' The same handler serves both grids, so any format or conversion error in a cell is
        ' silenced in either grid.
        AddHandler dgvLignes.DataError,     AddressOf DgvSupprimerErreurFormatage

        ' ── Styles DGV et chargement via BeginInvoke ────────────────────────
        Me.BeginInvoke(New Action(Sub()
                                      ' Running after Load has finished means the grids have
                                      ' handles and a layout before they are styled and bound.
                                      DgvHelper.AppliquerThemeClair(dgvHistorique)
                                      DgvHelper.AppliquerThemeClair(dgvLignes)
                                      ' Must run before `Nouveau`, which clears `_lignes` rows and
                                      ' then sums their `montant_total` column.
                                      InitLignes()
                                      ' Suppliers must be loaded before `Nouveau` so that its
                                      ' `SelectedIndex = 0` lands on the placeholder row.
                                      ChargerFournisseurs()
                                      ChargerHistorique()
                                      Nouveau()
                                  End Sub))
    End Sub

    ''' <summary>
    ''' Setting `ThrowException` to False stops the exception from being raised. The grid then
    ''' leaves the cell as it is and shows no error dialog.
    ''' </summary>
    Private Sub DgvSupprimerErreurFormatage(sender As Object, e As DataGridViewDataErrorEventArgs)
        e.ThrowException = False
    End Sub

    ' ── Structure des lignes en session ─────────────────────────
    Private Sub InitLignes()
        ' Clearing the columns first lets `InitLignes` run again without adding duplicate columns.
        _lignes.Columns.Clear()
        _lignes.Columns.Add("id_produit",      GetType(Integer))
        _lignes.Columns.Add("code_produit",    GetType(String))
        _lignes.Columns.Add("nom_produit",     GetType(String))
        _lignes.Columns.Add("qte_commandee",   GetType(Decimal))
        _lignes.Columns.Add("qte_recue",       GetType(Decimal))
        _lignes.Columns.Add("prix_achat",      GetType(Decimal))
        _lignes.Columns.Add("montant_total",   GetType(Decimal))
        ' Binding generates one grid column per DataTable column, using the same names.
        ' `ConfigurerColonnesDgvLignes` looks those columns up by name.
        dgvLignes.DataSource = _lignes

        ' ── En-têtes lisibles, masquer id_produit ───────────────
        ConfigurerColonnesDgvLignes()
    End Sub

    Private Sub ConfigurerColonnesDgvLignes()
        ' Exits while binding has not yet produced any columns. Each block below also checks
        ' `Contains`, so an absent column is simply skipped.
        If dgvLignes.Columns.Count = 0 Then Exit Sub

        ' ── Masquer l'id_produit interne ────────────────────────
        If dgvLignes.Columns.Contains("id_produit") Then
            dgvLignes.Columns("id_produit").Visible = False
        End If

        ' ── Code produit ─────────────────────────────────────────
        If dgvLignes.Columns.Contains("code_produit") Then
            dgvLignes.Columns("code_produit").HeaderText  = "Code"
            dgvLignes.Columns("code_produit").Width        = 95
        End If

        ' ── Nom produit ──────────────────────────────────────────
        If dgvLignes.Columns.Contains("nom_produit") Then
            dgvLignes.Columns("nom_produit").HeaderText         = "Produit"
            dgvLignes.Columns("nom_produit").AutoSizeMode       = DataGridViewAutoSizeColumnMode.Fill
        End If

        ' ── Quantités ────────────────────────────────────────────
        If dgvLignes.Columns.Contains("qte_commandee") Then
            With dgvLignes.Columns("qte_commandee")
                .HeaderText = "Qté Cmd"
                .Width = 82
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' Three decimals match the `DecimalPlaces` of nudQteCmd and nudQteRec, so a
                ' quantity like 2.5 shows as 2.500.
                .DefaultCellStyle.Format    = "N3"
            End With
        End If
        If dgvLignes.Columns.Contains("qte_recue") Then
            With dgvLignes.Columns("qte_recue")
                .HeaderText = "Qté Reçue"
                .Width = 92
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .DefaultCellStyle.Format    = "N3"
            End With
        End If

        ' ── Prix ──────────────────────────────────────────────────
        If dgvLignes.Columns.Contains("prix_achat") Then
            With dgvLignes.Columns("prix_achat")
                .HeaderText = "P.Achat (FCFA)"
                .Width = 115
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' Zero decimals match nudPrixAchat, which only accepts whole amounts.
                .DefaultCellStyle.Format    = "N0"
            End With
        End If
        If dgvLignes.Columns.Contains("montant_total") Then
            With dgvLignes.Columns("montant_total")
                .HeaderText = "Montant"
                .Width = 110
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .DefaultCellStyle.Format    = "N0"
            End With
        End If
    End Sub

    ''' <summary>
    ''' Builds the combo's source by hand so that a placeholder row with id 0 comes first, followed
    ''' by the non-deleted suppliers sorted by name. `EnregistrerBon` reads id 0 as "no supplier"
    ''' and stores NULL. On error only the status label changes, and the combo keeps its previous
    ''' source.
    ''' </summary>
    Private Sub ChargerFournisseurs()
        Try
            Dim dtCombo As New DataTable()
            dtCombo.Columns.Add("id_fournisseur",  GetType(Integer))
            dtCombo.Columns.Add("nom_fournisseur", GetType(String))
            ' The placeholder's id 0 is what the save logic tests with `> 0`.
            dtCombo.Rows.Add(0, "-- Sélectionner un fournisseur --")

            Dim src = DBConfig.ExecDataTable(
                "SELECT id_fournisseur, nom_fournisseur" &
                " FROM fournisseurs" &
                " WHERE is_deleted = 0" &
                " ORDER BY nom_fournisseur", Nothing)

            If src IsNot Nothing Then
                For Each r As DataRow In src.Rows
                    dtCombo.Rows.Add(CInt(r("id_fournisseur")), r("nom_fournisseur").ToString())
                Next
            End If

            ' The `DataSource` is set before `DisplayMember` and `ValueMember`, and index 0 then
            ' selects the placeholder.
            cboFournisseur.DataSource    = dtCombo
            cboFournisseur.DisplayMember = "nom_fournisseur"
            cboFournisseur.ValueMember   = "id_fournisseur"
            cboFournisseur.SelectedIndex = 0
        Catch ex As Exception
            lblStatus.Text = "Erreur fournisseurs : " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Lists the 50 most recent non-deleted orders, newest `date_appro` first. A missing supplier
    ''' shows as '—', and the date is formatted as dd/mm/yyyy text in SQL. A correlated subquery
    ''' counts each order's non-deleted lines. The grid's column names come from the SQL aliases,
    ''' and the hidden ID column is what the double-click handler reads.
    ''' </summary>
    Private Sub ChargerHistorique()
        Try
            Dim dt = DBConfig.ExecDataTable(
                "SELECT a.id_approvisionnement AS ID," &
                "        a.numero_appro AS [N°]," &
                "        COALESCE(f.nom_fournisseur, '—') AS Fournisseur," &
                "        strftime('%d/%m/%Y', a.date_appro) AS Date," &
                "        a.statut AS Statut," &
                "        a.montant_total AS Total," &
                "        (SELECT COUNT(*) FROM lignes_approvisionnement la" &
                "         WHERE la.id_approvisionnement = a.id_approvisionnement" &
                "           AND la.is_deleted = 0) AS Lignes" &
                " FROM approvisionnements a" &
                " LEFT JOIN fournisseurs f ON a.id_fournisseur = f.id_fournisseur" &
                " WHERE a.is_deleted = 0" &
                " ORDER BY a.date_appro DESC" &
                " LIMIT 50", Nothing)

            ' ── Si aucune donnée, créer une table vide ──
            If dt Is Nothing Then dt = New DataTable()

            ' ── Vider d'abord le DataSource pour éviter les conflits de format ──
            dgvHistorique.DataSource = Nothing
            ' Unbinding and clearing removes columns generated from the previous result. The new
            ' binding then rebuilds them from this table's schema.
            dgvHistorique.Columns.Clear()
            dgvHistorique.DataSource = dt

            ' ── Masquer la colonne ID ──
            If dgvHistorique.Columns.Contains("ID") Then
                dgvHistorique.Columns("ID").Visible = False
            End If

            ' ── Configurer les autres colonnes ──
            If dgvHistorique.Columns.Contains("N°") Then
                dgvHistorique.Columns("N°").Width = 145
            End If
            If dgvHistorique.Columns.Contains("Fournisseur") Then
                dgvHistorique.Columns("Fournisseur").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If
            If dgvHistorique.Columns.Contains("Total") Then
                With dgvHistorique.Columns("Total")
                    .Width = 110
                    .DefaultCellStyle.Format = "N0"
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End With
            End If
            If dgvHistorique.Columns.Contains("Lignes") Then
                dgvHistorique.Columns("Lignes").Width = 60
                dgvHistorique.Columns("Lignes").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End If

            ' ── Coloriser les statuts ──
            For Each row As DataGridViewRow In dgvHistorique.Rows
                If row.Cells("Statut").Value IsNot Nothing Then
                    Select Case row.Cells("Statut").Value.ToString().ToLower()
                        Case "reçu"
                            ' Fond vert pâle
                            row.DefaultCellStyle.BackColor = Color.FromArgb(220, 252, 231)
                        Case "brouillon"
                            ' Fond jaune pâle
                            row.DefaultCellStyle.BackColor = Color.FromArgb(255, 251, 235)
                        Case "annulé"
                            ' Fond rouge pâle
                            row.DefaultCellStyle.BackColor = Color.FromArgb(254, 226, 226)
                    End Select
                End If
            Next

            ' Shows the number of rows returned, which is at most 50 because of the LIMIT.
            lblStatus.Text = $"{dt.Rows.Count} approvisionnement(s)"
        Catch ex As Exception
            lblStatus.Text = "Erreur historique : " & ex.Message
        End Try
    End Sub

    ' ══════════════════════════════════════════════════════════════
    '  NOUVEAU BON
    ' ══════════════════════════════════════════════════════════════
    Private Sub Nouveau()
        ' Returns the form to an unsaved draft. Clearing `_approId` makes the next save an INSERT.
        ' The Enabled flags undo the read-only state left by a reception or by loading a received
        ' order.
        _approId     = 0
        _modeEdition = False
        ' The number is fixed here but written to the database only by the INSERT in
        ' `EnregistrerBon`.
        txtNumero.Text = GenererNumero()
        If cboFournisseur.Items.Count > 0 Then cboFournisseur.SelectedIndex = 0
        dtpDate.Value = Date.Today
        txtNotes.Clear()
        lblStatut.Text      = "Brouillon"
        lblStatut.ForeColor = Color.FromArgb(251, 191, 36)
        btnEnregistrer.Enabled = True
        btnReceptionner.Enabled = False
        pnlProduit.Enabled      = True
        btnSupprimerLigne.Enabled = True

        ' Only the rows are cleared, so the columns and the grid binding set up by `InitLignes`
        ' stay in place. `RecalculerTotal` then shows 0 and disables reception.
        _lignes.Rows.Clear()
        RecalculerTotal()
        ResetSaisieProduit()
        lblStatus.Text = "Nouveau bon d'approvisionnement prêt"
    End Sub

    ''' <summary>
    ''' Builds "APPRO-" plus the current year and month, then counts the stored numbers that start
    ''' with that prefix and adds one, padded to four digits. For example, 12 existing numbers with
    ''' the prefix give prefix-0013.
    ''' </summary>
    Private Function GenererNumero() As String
        Dim base = "APPRO-" & DateTime.Now.ToString("yyyyMM")
        Try
            Dim res  = LocalDB.ExecScalar(
                "SELECT COUNT(*) FROM approvisionnements WHERE numero_appro LIKE @p",
                LocalDB.P("@p", base & "%"))
            ' A null or DBNull count is treated as 0, which gives the suffix 0001.
            Dim count As Integer = If(res Is Nothing OrElse res Is DBNull.Value, 0, CInt(res))
            Return base & "-" & (count + 1).ToString("D4")
        Catch
            ' If the query fails, the suffix becomes the current seconds and hundredths of a
            ' second, still four digits, instead of a sequence number.
            Return base & "-" & DateTime.Now.ToString("ssff")
        End Try
    End Function

    ' ══════════════════════════════════════════════════════════════
    '  RECHERCHE PRODUIT
    ' ══════════════════════════════════════════════════════════════
    Private Sub ResetSaisieProduit()
        ' Clears the selected product, so the next Add is refused until a new search succeeds. The
        ' quantities go back to 1 and the price to 0.
        _produitSelId        = 0
        _produitSelNom       = ""
        _produitSelCode      = ""
        _produitSelPrixAchat = 0D
        txtRechProd.Clear()
        nudQteCmd.Value    = 1
        nudQteRec.Value    = 1
        nudPrixAchat.Value = 0
        lblProduitInfo.Text      = "── Sélectionnez un produit ──"
        lblProduitInfo.ForeColor = Color.FromArgb(130, 180, 220)
    End Sub

    ''' <summary>
    ''' Enter starts a search. `SuppressKeyPress` keeps the keystroke from being processed further
    ''' by the text box.
    ''' </summary>
    Private Sub txtRechProd_KeyDown(sender As Object, e As KeyEventArgs) Handles txtRechProd.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ChercherProduit()
        End If
    End Sub

    Private Sub btnChercherProd_Click(sender As Object, e As EventArgs) Handles btnChercherProd.Click
        ChercherProduit()
    End Sub

    ''' <summary>
    ''' Searches in two stages. First it tries an exact match on `code_produit`; failing a single
    ''' hit, it runs a LIKE search on code or name. No match writes a message in lblProduitInfo, one
    ''' match loads that product, and several matches are listed in a message box without selecting
    ''' any.
    ''' </summary>
    Private Sub ChercherProduit()
        Dim code = txtRechProd.Text.Trim()
        ' Empty or blank input does nothing, and any current selection is kept.
        If String.IsNullOrEmpty(code) Then Exit Sub

        Try
            Dim dt = DBConfig.ExecDataTable(
                "SELECT id_produit, code_produit, nom_produit," &
                "        prix_achat, stock_actuel, unite_mesure" &
                " FROM produits WHERE code_produit = @c AND is_deleted = 0",
                DBConfig.P("@c", code))

            ' Only exactly one exact-code row loads directly. Zero or several rows fall through to
            ' the broader LIKE search.
            If dt IsNot Nothing AndAlso dt.Rows.Count = 1 Then
                ChargerProduitDansForm(dt.Rows(0))
                Exit Sub
            End If

            ' ── Recherche multi résultats ──
            Dim dt2 = DBConfig.ExecDataTable(
                "SELECT id_produit, code_produit, nom_produit," &
                "        prix_achat, stock_actuel, unite_mesure" &
                " FROM produits" &
                " WHERE (code_produit LIKE @s OR nom_produit LIKE @s)" &
                " AND is_deleted = 0" &
                " ORDER BY nom_produit",
                DBConfig.P("@s", "%" & code & "%"))

            ' The LIKE pattern wraps the input in `%` on both sides, so it matches anywhere in the
            ' code or the name.
            If dt2 Is Nothing OrElse dt2.Rows.Count = 0 Then
                lblProduitInfo.Text      = "✖  Aucun produit trouvé pour « " & code & " »"
                lblProduitInfo.ForeColor = Color.OrangeRed
            ElseIf dt2.Rows.Count = 1 Then
                ChargerProduitDansForm(dt2.Rows(0))
            Else
                Dim sb As New System.Text.StringBuilder()
                sb.AppendLine($"{dt2.Rows.Count} produits trouvés — précisez votre recherche :")
                ' At most 8 products are listed. With 11 results, nb is 8, the first 8 are shown,
                ' and "… et d'autres" is added.
                Dim nb = System.Math.Min(dt2.Rows.Count, 8)
                For i = 0 To nb - 1
                    Dim r = dt2.Rows(i)
                    sb.AppendLine("  [" & r("code_produit").ToString() & "]  " &
                                  r("nom_produit").ToString() & "  " &
                                  "(stock : " & r("stock_actuel").ToString() & " " & r("unite_mesure").ToString() & ")")
                Next
                If dt2.Rows.Count > nb Then sb.AppendLine("  … et d'autres")
                MessageBox.Show(sb.ToString(), "Plusieurs résultats", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Selecting the text lets the user type a narrower search straight over it.
                txtRechProd.SelectAll()
                txtRechProd.Focus()
            End If
        Catch ex As Exception
            lblStatus.Text = "Erreur recherche : " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Copies a product row into the selection fields. A NULL price or stock becomes 0, and a NULL
    ''' unit becomes "unité". The price box is prefilled with the product's current purchase price,
    ''' so a new line defaults to the last known cost.
    ''' </summary>
    Private Sub ChargerProduitDansForm(row As DataRow)
        _produitSelId        = CInt(row("id_produit"))
        _produitSelCode      = row("code_produit").ToString()
        _produitSelNom       = row("nom_produit").ToString()
        _produitSelPrixAchat = If(row.IsNull("prix_achat"), 0D, CDec(row("prix_achat")))
        Dim stock  = If(row.IsNull("stock_actuel"), 0D, CDec(row("stock_actuel")))
        Dim unite  = If(row.IsNull("unite_mesure"), "unité", row("unite_mesure").ToString())

        txtRechProd.Text = _produitSelCode
        ' NumericUpDown throws when a value lies outside its 0 to 99999999 range.
        ' `ChercherProduit`'s Catch would then show the message in the status label.
        nudPrixAchat.Value = _produitSelPrixAchat
        nudQteCmd.Value    = 1
        nudQteRec.Value    = 1

        lblProduitInfo.Text      = "✔  " & _produitSelNom & "  —  Stock actuel : " &
                                    stock.ToString("N3") & " " & unite
        lblProduitInfo.ForeColor = Color.FromArgb(52, 211, 153)
        ' Focus moves to the ordered quantity, ready for the next entry.
        nudQteCmd.Focus()
    End Sub

    ' ══════════════════════════════════════════════════════════════
    '  LIGNES (en mémoire DataTable)
    ' ══════════════════════════════════════════════════════════════
    Private Sub btnAjouterLigne_Click(sender As Object, e As EventArgs) Handles btnAjouterLigne.Click
        ' A product must have been loaded by a search first. Typing a code without searching
        ' leaves `_produitSelId` at 0.
        If _produitSelId = 0 Then
            MessageBox.Show("Sélectionnez d'abord un produit.", "Produit manquant",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtRechProd.Focus() : Exit Sub
        End If

        Dim qteCmd   = nudQteCmd.Value
        Dim qteRec   = nudQteRec.Value
        Dim prixAchat = nudPrixAchat.Value

        ' Only the ordered quantity must be positive. The received quantity may be 0, which gives
        ' the line an amount of 0.
        If qteCmd <= 0 Then
            MessageBox.Show("La quantité commandée doit être supérieure à 0.", "Validation",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            nudQteCmd.Focus() : Exit Sub
        End If

        ' ── Produit déjà dans les lignes ? Cumuler ──
        Dim existants = _lignes.Select($"id_produit = {_produitSelId}")
        ' If the product is already on the order, its quantities are added together and the new
        ' price replaces the old one for the whole line. For example, 10 received at 500 (amount
        ' 5000) plus 5 received at 600 becomes 15 received at 600, amount 9000.
        If existants.Length > 0 Then
            With existants(0)
                .Item("qte_commandee") = CDec(.Item("qte_commandee")) + qteCmd
                .Item("qte_recue")     = CDec(.Item("qte_recue")) + qteRec
                .Item("prix_achat")    = prixAchat
                ' This reads `qte_recue` after the line above has updated it, so the amount uses
                ' the combined received quantity.
                .Item("montant_total") = CDec(.Item("qte_recue")) * prixAchat
            End With
        Else
            ' The amount depends only on the received quantity: 3 received at 1500 gives 4500,
            ' whatever quantity was ordered.
            Dim newRow   = _lignes.NewRow()
            newRow("id_produit")    = _produitSelId
            newRow("code_produit")  = _produitSelCode
            newRow("nom_produit")   = _produitSelNom
            newRow("qte_commandee") = qteCmd
            newRow("qte_recue")     = qteRec
            newRow("prix_achat")    = prixAchat
            newRow("montant_total") = qteRec * prixAchat
            _lignes.Rows.Add(newRow)
        End If
        ' Marks all rows as Unchanged. Saving does not depend on row state, because
        ' `EnregistrerBon` rewrites every line.
        _lignes.AcceptChanges()

        ' ── Re-configurer les colonnes après AcceptChanges ──────────────
        ConfigurerColonnesDgvLignes()

        ' The name is captured before `ResetSaisieProduit` clears `_produitSelNom`.
        Dim nomAjoute = _produitSelNom
        RecalculerTotal()
        ResetSaisieProduit()
        lblStatus.Text = $"✔  {nomAjoute} ajouté — {_lignes.Rows.Count} ligne(s)"
        txtRechProd.Focus()
    End Sub

    ''' <summary>
    ''' Removes the selected line from `_lignes`. The grid follows through the binding, and the
    ''' total is recomputed.
    ''' </summary>
    Private Sub btnSupprimerLigne_Click(sender As Object, e As EventArgs) Handles btnSupprimerLigne.Click
        If dgvLignes.SelectedRows.Count = 0 Then
            MessageBox.Show("Sélectionnez une ligne à retirer.", "Sélection requise",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The bound item of a grid row is the `DataRowView` wrapping the `_lignes` row. Anything
        ' else is ignored.
        Dim drv = TryCast(dgvLignes.SelectedRows(0).DataBoundItem, DataRowView)
        If drv Is Nothing Then Exit Sub
        Dim nom = drv.Row("nom_produit").ToString()
        ' `Rows.Remove` takes the row out of the table at once. `Delete` would leave a Deleted
        ' row, and reading `montant_total` in the total loops throws on such a row.
        _lignes.Rows.Remove(drv.Row)
        RecalculerTotal()
        lblStatus.Text = $"✖  Ligne « {nom} » retirée"
    End Sub

    ''' <summary>
    ''' Sums each line's stored `montant_total`. Reception is enabled whenever lines exist, even
    ''' before a save, because reception saves first when `_approId` is 0. Callers that need
    ''' stricter rules, such as `ChargerApproExistant`, set the button again after this call.
    ''' </summary>
    Private Sub RecalculerTotal()
        Dim total As Decimal = 0D
        For Each row As DataRow In _lignes.Rows
            total += CDec(row("montant_total"))
        Next
        ' N0 drops decimals in the display only. The sum itself keeps full Decimal precision.
        lblTotal.Text           = $"Total : {total:N0} FCFA"
        btnReceptionner.Enabled = _lignes.Rows.Count > 0
    End Sub

    ' ══════════════════════════════════════════════════════════════
    '  ENREGISTRER
    ' ══════════════════════════════════════════════════════════════
    Private Sub btnEnregistrer_Click(sender As Object, e As EventArgs) Handles btnEnregistrer.Click
        ' `EnregistrerBon` has already shown any error message, so success is the only case left
        ' to report here.
        If EnregistrerBon() Then
            lblStatus.Text = $"✔  Bon enregistré : {txtNumero.Text}"
        End If
    End Sub

    ''' <summary>Enregistre (ou met à jour) le bon. Retourne True si succès.</summary>
    Private Function EnregistrerBon() As Boolean
        ' An order cannot be saved without lines, and no header row is written in that case.
        If _lignes.Rows.Count = 0 Then
            MessageBox.Show("Ajoutez au moins une ligne avant d'enregistrer.", "Lignes manquantes",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        Dim idFourn As Object = DBNull.Value
        ' The placeholder row's id 0 leaves the supplier as DBNull, which stores NULL.
        If cboFournisseur.SelectedValue IsNot Nothing AndAlso CInt(cboFournisseur.SelectedValue) > 0 Then
            idFourn = CInt(cboFournisseur.SelectedValue)
        End If

        ' The user id falls back to 1 when no session user exists or reading it throws.
        Dim idUser As Integer = 1
        Try
            If SessionMananger.CurrentUser IsNot Nothing Then idUser = SessionMananger.CurrentUser.UserId
        Catch
        End Try

        Dim totalGeneral As Decimal = 0D
        ' The header total is rebuilt from the lines here rather than read from lblTotal.
        For Each row As DataRow In _lignes.Rows : totalGeneral += CDec(row("montant_total")) : Next
        Dim approIdAvant As Integer = _approId
        Dim modeEditionAvant As Boolean = _modeEdition

        Try
            ' The header and all its lines go through one transaction on one connection. Any
            ' failure rolls everything back, and the outer Catch shows the message and returns
            ' False.
            Using conn = LocalDB.OpenConnection()
                Using tx = conn.BeginTransaction()
                    Try
                        ' An update rewrites the supplier, date, total and notes. The number, the
                        ' user and the status stay as they are. The old lines are then deleted and
                        ' reinserted from `_lignes` instead of being compared one by one.
                        If _modeEdition AndAlso _approId > 0 Then
                            ' ── UPDATE entête ──
                            Using cmd As New SqliteCommand("UPDATE approvisionnements SET" &
                                                           "   id_fournisseur = @idf, date_appro = @dat," &
                                                           "   montant_total  = @tot, notes      = @notes" &
                                                           " WHERE id_approvisionnement = @id", conn, tx)
                                cmd.Parameters.AddWithValue("@idf",   idFourn)
                                ' The date is stored as yyyy-MM-dd text. `ChargerHistorique`
                                ' reformats it with strftime, and `ChargerApproExistant` parses it
                                ' back.
                                cmd.Parameters.AddWithValue("@dat",   dtpDate.Value.ToString("yyyy-MM-dd"))
                                cmd.Parameters.AddWithValue("@tot",   totalGeneral)
                                ' Blank notes are stored as NULL. The `DirectCast` gives both
                                ' branches of `If` the type Object.
                                cmd.Parameters.AddWithValue("@notes", If(String.IsNullOrWhiteSpace(txtNotes.Text), DirectCast(DBNull.Value, Object), txtNotes.Text.Trim()))
                                cmd.Parameters.AddWithValue("@id",    _approId)
                                cmd.ExecuteNonQuery()
                            End Using

                            ' ── Supprimer les anciennes lignes ──
                            Using cmd2 As New SqliteCommand("DELETE FROM lignes_approvisionnement" &
                                                            " WHERE id_approvisionnement = @id", conn, tx)
                                cmd2.Parameters.AddWithValue("@id", _approId)
                                cmd2.ExecuteNonQuery()
                            End Using
                        Else
                            ' ── INSERT entête ──
                            Using cmd As New SqliteCommand("INSERT INTO approvisionnements" &
                                                           "   (numero_appro, id_fournisseur, id_utilisateur," &
                                                           "    date_appro, statut, montant_total, notes)" &
                                                           " VALUES (@num, @idf, @idu, @dat, 'brouillon', @tot, @notes)", conn, tx)
                                ' A new header always starts with the status 'brouillon' and the
                                ' number generated when `Nouveau` ran.
                                cmd.Parameters.AddWithValue("@num",   txtNumero.Text.Trim())
                                cmd.Parameters.AddWithValue("@idf",   idFourn)
                                cmd.Parameters.AddWithValue("@idu",   idUser)
                                cmd.Parameters.AddWithValue("@dat",   dtpDate.Value.ToString("yyyy-MM-dd"))
                                cmd.Parameters.AddWithValue("@tot",   totalGeneral)
                                cmd.Parameters.AddWithValue("@notes", If(String.IsNullOrWhiteSpace(txtNotes.Text), DirectCast(DBNull.Value, Object), txtNotes.Text.Trim()))
                                cmd.ExecuteNonQuery()
                            End Using

                            ' `last_insert_rowid()` on the same connection returns the header just
                            ' inserted. It has to be read before the lines, which reference it.
                            ' `_modeEdition` then makes the next save take the UPDATE path.
                            Using cmd2 As New SqliteCommand("SELECT last_insert_rowid()", conn, tx)
                                _approId = CInt(cmd2.ExecuteScalar())
                            End Using
                            _modeEdition = True
                        End If

                        ' ── INSERT lignes ──
                        For Each row As DataRow In _lignes.Rows
                            ' Every row in `_lignes` becomes one line under `_approId`, with the
                            ' in-memory values copied as they are.
                            Using cmdL As New SqliteCommand("INSERT INTO lignes_approvisionnement" &
                                                            "   (id_approvisionnement, id_produit, quantite_commandee," &
                                                            "    quantite_recue, prix_achat_unitaire, montant_total)" &
                                                            " VALUES (@ida, @idp, @qcmd, @qrec, @prix, @tot)", conn, tx)
                                cmdL.Parameters.AddWithValue("@ida",  _approId)
                                cmdL.Parameters.AddWithValue("@idp",  CInt(row("id_produit")))
                                cmdL.Parameters.AddWithValue("@qcmd", CDec(row("qte_commandee")))
                                cmdL.Parameters.AddWithValue("@qrec", CDec(row("qte_recue")))
                                cmdL.Parameters.AddWithValue("@prix", CDec(row("prix_achat")))
                                cmdL.Parameters.AddWithValue("@tot",  CDec(row("montant_total")))
                                cmdL.ExecuteNonQuery()
                            End Using
                        Next

                        ' The UI and the history are refreshed only after the commit succeeds, so
                        ' they show only stored data.
                        tx.Commit()
                        lblStatut.Text      = "Brouillon"
                        lblStatut.ForeColor = Color.FromArgb(251, 191, 36)
                        btnReceptionner.Enabled = True
                        ChargerHistorique()
                    Catch ex As Exception
                        ' The rollback undoes the partial writes. Rethrowing sends the error to
                        ' the outer Catch, which reports it and returns False.
                        _approId = approIdAvant : _modeEdition = modeEditionAvant
                        tx.Rollback() : Throw
                    End Try
                End Using
            End Using
            ' Reached only when the inner block committed without throwing.
            Return True
        Catch ex As Exception
            MessageBox.Show("Erreur enregistrement : " & ex.Message, "Erreur",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ' ══════════════════════════════════════════════════════════════
    '  RÉCEPTIONNER → MAJ STOCK + DÉPENSE
    ' ══════════════════════════════════════════════════════════════
    Private Sub btnReceptionner_Click(sender As Object, e As EventArgs) Handles btnReceptionner.Click
        ' ── D'abord s'assurer que c'est sauvegardé ──────────────────────
        If (_approId = 0 OrElse btnEnregistrer.Enabled) AndAlso Not EnregistrerBon() Then Exit Sub

        ' ── Vérifier que ce n'est pas déjà réceptionné ───────────────────
        Try
            ' Reads the stored status so that an order already received is never received twice.
            ' If this query fails, the error is swallowed and reception goes on to the
            ' confirmation.
            Dim stat = LocalDB.ExecScalar(
                "SELECT statut FROM approvisionnements WHERE id_approvisionnement = @id",
                LocalDB.P("@id", _approId))
            If stat IsNot Nothing AndAlso stat.ToString().ToLower() = "reçu" Then
                MessageBox.Show("Ce bon est déjà réceptionné.", "Déjà réceptionné",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch
        End Try

        ' ── Confirmation ─────────────────────────────────────────────────
        Dim rep = MessageBox.Show(
            $"Valider la réception du bon « {txtNumero.Text} » ?" & Chr(13) & Chr(10) & Chr(13) & Chr(10) &
            $"→ {_lignes.Rows.Count} produit(s) vont être ajoutés au stock." & Chr(13) & Chr(10) &
            "→ Le prix d'achat de chaque produit sera mis à jour." & Chr(13) & Chr(10) & Chr(13) & Chr(10) &
            "Cette action est irréversible.",
            "Confirmer la réception", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

        ' The default button is No, so pressing Enter on the prompt cancels the reception.
        If rep <> DialogResult.Yes Then Exit Sub

        Dim idUser As Integer = 1
        Try
            If SessionMananger.CurrentUser IsNot Nothing Then idUser = SessionMananger.CurrentUser.UserId
        Catch
        End Try

        ' A single transaction covers everything. For each line it reads the stock, adds the
        ' received quantity, replaces the purchase price and logs an incoming movement. It then
        ' marks the header 'reçu' with the reception time and total, and inserts a matching
        ' expense. The values come from the rows of `_lignes`.
        Try
            Using conn = LocalDB.OpenConnection()
                Using tx = conn.BeginTransaction()
                    Try
                        Dim totalGeneral As Decimal = 0D
                        For Each row As DataRow In _lignes.Rows
                            Dim idProd  = CInt(row("id_produit"))
                            Dim qteRec  = CDec(row("qte_recue"))
                            Dim prixAch = CDec(row("prix_achat"))
                            ' This total becomes both the header's `montant_total` and the expense
                            ' amount.
                            totalGeneral += CDec(row("montant_total"))

                            ' ── Récupérer le stock avant ────────────────────
                            Dim stockAvant As Decimal = 0D
                            Using cmdS As New SqliteCommand("SELECT stock_actuel FROM produits WHERE id_produit = @id", conn, tx)
                                cmdS.Parameters.AddWithValue("@id", idProd)
                                Dim res = cmdS.ExecuteScalar()
                                ' The stock is read before the UPDATE so the movement can record
                                ' before and after values. For example, a stock of 20 with 5
                                ' received gives 20 before and 25 after.
                                If res IsNot Nothing AndAlso res IsNot DBNull.Value Then stockAvant = CDec(res)
                            End Using

                            ' ── UPDATE produits : ajouter qté reçue + MAJ prix_achat ──
                            Using cmdU As New SqliteCommand("UPDATE produits SET" &
                                                            "   stock_actuel = stock_actuel + @qrec," &
                                                            "   prix_achat   = @prix" &
                                                            " WHERE id_produit = @id", conn, tx)
                                ' The product's purchase price is overwritten with this line's
                                ' price, not averaged with the old one.
                                cmdU.Parameters.AddWithValue("@qrec", qteRec)
                                cmdU.Parameters.AddWithValue("@prix", prixAch)
                                cmdU.Parameters.AddWithValue("@id",   idProd)
                                cmdU.ExecuteNonQuery()
                            End Using

                            Dim stockApres = stockAvant + qteRec

                            ' ── Mouvement de stock ──────────────────────────
                            Using cmdM As New SqliteCommand("INSERT INTO mouvements_stock" &
                                                            "   (id_produit, type_mouvement, quantite, quantite_avant," &
                                                            "    quantite_apres, id_utilisateur, raison)" &
                                                            " VALUES (@idp, 'entree', @qte, @avant, @apres, @idu, @raison)", conn, tx)
                                cmdM.Parameters.AddWithValue("@idp",    idProd)
                                cmdM.Parameters.AddWithValue("@qte",    qteRec)
                                cmdM.Parameters.AddWithValue("@avant",  stockAvant)
                                cmdM.Parameters.AddWithValue("@apres",  stockApres)
                                cmdM.Parameters.AddWithValue("@idu",    idUser)
                                ' The reason text carries the order number, which links each
                                ' movement back to its order.
                                cmdM.Parameters.AddWithValue("@raison", "Approvisionnement " & txtNumero.Text)
                                cmdM.ExecuteNonQuery()
                            End Using
                        Next

                        ' ── UPDATE statut approvisionnement → 'reçu' ────────
                        Using cmdA As New SqliteCommand("UPDATE approvisionnements SET" &
                                                        "   statut         = 'reçu'," &
                                                        "   date_reception = datetime('now')," &
                                                        "   montant_total  = @tot" &
                                                        " WHERE id_approvisionnement = @id", conn, tx)
                            ' The stored total is refreshed from the lines being received.
                            cmdA.Parameters.AddWithValue("@tot", totalGeneral)
                            cmdA.Parameters.AddWithValue("@id",  _approId)
                            cmdA.ExecuteNonQuery()
                        End Using

                        ' ── Créer la dépense liée ───────────────────────────
                        Using cmdD As New SqliteCommand("INSERT INTO depenses" &
                                                        "   (categorie, montant, description, id_reference, id_utilisateur)" &
                                                        " VALUES ('Approvisionnement', @montant, @desc, @ref, @idu)", conn, tx)
                            ' The expense mirrors the received total and references the order id.
                            cmdD.Parameters.AddWithValue("@montant", totalGeneral)
                            cmdD.Parameters.AddWithValue("@desc",    "Réception bon d'approvisionnement " & txtNumero.Text)
                            cmdD.Parameters.AddWithValue("@ref",     _approId)
                            cmdD.Parameters.AddWithValue("@idu",     idUser)
                            cmdD.ExecuteNonQuery()
                        End Using

                        ' The UI is locked only after the commit, so a failed reception leaves the
                        ' order editable.
                        tx.Commit()

                        ' ── UI ─────────────────────────────────────────────
                        lblStatut.Text      = "Reçu ✔"
                        lblStatut.ForeColor = Color.FromArgb(22, 163, 74)
                        ' A received order can no longer be saved, edited or received again from
                        ' this form.
                        btnEnregistrer.Enabled  = False
                        btnReceptionner.Enabled = False
                        pnlProduit.Enabled      = False
                        btnSupprimerLigne.Enabled = False

                        lblStatus.Text = $"✔  {txtNumero.Text} réceptionné — stock mis à jour pour {_lignes.Rows.Count} produit(s)"

                        MessageBox.Show(
                            $"Approvisionnement « {txtNumero.Text} » réceptionné avec succès !" & Chr(13) & Chr(10) &
                            $"Stock mis à jour pour {_lignes.Rows.Count} produit(s).",
                            "Réception validée", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        ' Refreshes the history so the row shows 'reçu' with its colour.
                        ChargerHistorique()
                    Catch ex As Exception
                        ' Any failure undoes every stock, price, movement, status and expense
                        ' write from this reception.
                        tx.Rollback() : Throw
                    End Try
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show("Erreur réception : " & ex.Message, "Erreur",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ══════════════════════════════════════════════════════════════
    '  CHARGER UN APPRO EXISTANT (double-clic historique)
    ' ══════════════════════════════════════════════════════════════
    Private Sub dgvHistorique_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvHistorique.CellDoubleClick
        ' A double-click on the header row gives a row index of -1, which is ignored.
        If e.RowIndex < 0 Then Exit Sub
        Dim row = dgvHistorique.Rows(e.RowIndex)
        ' The hidden ID column holds `id_approvisionnement` from `ChargerHistorique`.
        If row.Cells("ID").Value Is Nothing Then Exit Sub
        ChargerApproExistant(CInt(row.Cells("ID").Value))
    End Sub

    ''' <summary>
    ''' Reloads a saved order. It reads the header, selects its supplier in the combo, shows the
    ''' notes and status, and then rebuilds `_lignes` from the non-deleted lines. The line query
    ''' joins `produits`, so the code and name shown are the product's current ones. Edit and
    ''' reception buttons are enabled according to the status.
    ''' </summary>
    Private Sub ChargerApproExistant(idAppro As Integer)
        Try
            ' ── Entête ──────────────────────────────────────────────
            Dim dtE = DBConfig.ExecDataTable(
                "SELECT a.*, COALESCE(f.nom_fournisseur, '—') AS nom_fournisseur" &
                " FROM approvisionnements a" &
                " LEFT JOIN fournisseurs f ON a.id_fournisseur = f.id_fournisseur" &
                " WHERE a.id_approvisionnement = @id",
                DBConfig.P("@id", idAppro))

            If dtE Is Nothing OrElse dtE.Rows.Count = 0 Then Exit Sub

            Dim r = dtE.Rows(0)
            _approId     = idAppro
            _modeEdition = True
            txtNumero.Text = r("numero_appro").ToString()
            Try
                ' The stored text is parsed back into a date. If parsing throws, the picker keeps
                ' its previous value.
                dtpDate.Value = Convert.ToDateTime(r("date_appro"))
            Catch
                ' Valeur de date invalide en base : date affichée inchangée
            End Try

            ' A NULL supplier skips this search, so the combo shows the placeholder.
            If cboFournisseur.Items.Count > 0 Then cboFournisseur.SelectedIndex = 0
            If Not r.IsNull("id_fournisseur") Then
                Dim idF = CInt(r("id_fournisseur"))
                ' The combo lists only non-deleted suppliers, so an order whose supplier is
                ' deleted finds no match and leaves the placeholder selected.
                For i = 0 To cboFournisseur.Items.Count - 1
                    Dim drv = TryCast(cboFournisseur.Items(i), DataRowView)
                    If drv IsNot Nothing AndAlso CInt(drv("id_fournisseur")) = idF Then
                        cboFournisseur.SelectedIndex = i : Exit For
                    End If
                Next
            End If

            txtNotes.Text = If(r.IsNull("notes"), "", r("notes").ToString())

            ' The lower-case form is used for comparisons and the original text for display. Any
            ' status other than reçu or brouillon gets the third colour.
            Dim statut = r("statut").ToString().ToLower()
            lblStatut.Text      = r("statut").ToString()
            lblStatut.ForeColor = If(statut = "reçu", Color.FromArgb(22, 163, 74),
                                  If(statut = "brouillon", Color.FromArgb(251, 191, 36),
                                     Color.FromArgb(185, 28, 28)))

            ' ── Lignes ──────────────────────────────────────────────
            Dim dtL = DBConfig.ExecDataTable(
                "SELECT la.id_produit, p.code_produit, p.nom_produit," &
                "        la.quantite_commandee, la.quantite_recue," &
                "        la.prix_achat_unitaire, la.montant_total" &
                " FROM lignes_approvisionnement la" &
                " JOIN produits p ON la.id_produit = p.id_produit" &
                " WHERE la.id_approvisionnement = @id AND la.is_deleted = 0",
                DBConfig.P("@id", idAppro))

            ' Only the rows are replaced, so the columns and the grid binding from `InitLignes`
            ' stay in place.
            _lignes.Rows.Clear()
            If dtL IsNot Nothing Then
                For Each l As DataRow In dtL.Rows
                    Dim nr = _lignes.NewRow()
                    nr("id_produit")    = CInt(l("id_produit"))
                    nr("code_produit")  = l("code_produit").ToString()
                    nr("nom_produit")   = l("nom_produit").ToString()
                    nr("qte_commandee") = CDec(l("quantite_commandee"))
                    nr("qte_recue")     = CDec(l("quantite_recue"))
                    nr("prix_achat")    = CDec(l("prix_achat_unitaire"))
                    nr("montant_total") = CDec(l("montant_total"))
                    _lignes.Rows.Add(nr)
                Next
                _lignes.AcceptChanges()
            End If
            ' ── Re-configurer les colonnes après AcceptChanges ──────────
            ConfigurerColonnesDgvLignes()

            ' The displayed total is the sum of the stored line amounts, not the header's
            ' `montant_total`.
            RecalculerTotal()

            ' ── Adapter UI selon statut ──────────────────────────────
            Dim estRecu = (statut = "reçu")
            ' A received order is read-only: no saving, no line entry and no line removal.
            btnEnregistrer.Enabled  = Not estRecu
            ' This overrides the Enabled state that `RecalculerTotal` just set, so a received
            ' order cannot be received again.
            btnReceptionner.Enabled = Not estRecu AndAlso _lignes.Rows.Count > 0
            pnlProduit.Enabled      = Not estRecu
            btnSupprimerLigne.Enabled = Not estRecu

            lblStatus.Text = If(estRecu,
                                $"Bon {txtNumero.Text} — réceptionné (lecture seule)",
                                $"Bon {txtNumero.Text} chargé — modifiable")
        Catch ex As Exception
            lblStatus.Text = "Erreur chargement : " & ex.Message
        End Try
    End Sub

    ' ══════════════════════════════════════════════════════════════
    '  ACTIONS UI
    ' ══════════════════════════════════════════════════════════════
    Private Sub btnNouveau_Click(sender As Object, e As EventArgs) Handles btnNouveau.Click
        ' The prompt appears only for lines that were never saved. Once an order has been saved or
        ' loaded, `_modeEdition` is True and no prompt appears.
        If _lignes.Rows.Count > 0 AndAlso Not _modeEdition Then
            Dim rep = MessageBox.Show("Des lignes non enregistrées seront perdues. Continuer ?",
                                      "Confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If rep = DialogResult.No Then Exit Sub
        End If
        Nouveau()
    End Sub

    Private Sub btnFermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Form-level shortcuts work because KeyPreview is True, so the form sees keys before the
    ''' focused control. F2 saves, F3 starts a new order, F4 receives and F5 reloads the history,
    ''' each calling the handler directly.
    ''' </summary>
    Private Sub FrmApprovisionnement_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F2 : If btnEnregistrer.Enabled Then btnEnregistrer_Click(Nothing, EventArgs.Empty)
            Case Keys.F3 : btnNouveau_Click(Nothing, EventArgs.Empty)
            Case Keys.F4 : btnReceptionner_Click(Nothing, EventArgs.Empty)
            Case Keys.F5 : ChargerHistorique()
            ' Escape closes the form without any check for unsaved lines.
            Case Keys.Escape : Me.Close()
        End Select
    End Sub

End Class
