''' <summary>
''' Manages the product catalogue: a grid lists every non-deleted product, and the edit panel below
''' it loads, validates and saves one product at a time. The grid's click and selection handlers
''' call ChargerProduit, which fills the controls from one produits row and sets _produitId and
''' _modeEdition. btnEnregistrer_Click reads those two fields to choose between UPDATE and INSERT,
''' and btnNouveau_Click clears them. The product type combo drives which fields are enabled and
''' which values are forced, so ChargerProduit selects the type before it fills the dependent
''' fields. Search only highlights rows and never filters them, and deletion only sets is_deleted.
''' </summary>
Public Class Frmproduits

    ''' <summary>
    ''' Id of the product shown in the form. The value 0 means no saved product is loaded, and
    ''' btnSupprimer_Click does nothing in that case.
    ''' </summary>
    Private _produitId As Integer  = 0
    ''' <summary>
    ''' When True, saving runs an UPDATE on _produitId; when False it runs an INSERT. ChargerProduit
    ''' and the "No" branch after an insert set it, and btnNouveau_Click clears it.
    ''' </summary>
    Private _modeEdition As Boolean = False

    ' Types de produit — ordre aligné sur le ComboBox cmbTypeProduit.
    Private Shared ReadOnly TYPES_PRODUIT As String() =
        {"article", "service_m2", "service_unite"}

    ''' <summary>
    ''' Maps the combo's SelectedIndex to the stored code through TYPES_PRODUIT, e.g. index 1 gives
    ''' "service_m2". With no selection (-1) or an index past the array, it falls back to "article".
    ''' </summary>
    Private Function TypeProduitSelectionne() As String
        Dim idx = cmbTypeProduit.SelectedIndex
        If idx < 0 OrElse idx >= TYPES_PRODUIT.Length Then Return "article"
        Return TYPES_PRODUIT(idx)
    End Function

    ''' <summary>
    ''' Reverse of TypeProduitSelectionne. A Nothing code is treated as "article", and an unknown
    ''' code selects index 0. Changing the index raises cmbTypeProduit_SelectedIndexChanged, which
    ''' resets the dependent fields.
    ''' </summary>
    Private Sub SelectionnerTypeProduit(code As String)
        Dim idx = Array.IndexOf(TYPES_PRODUIT, If(code, "article"))
        cmbTypeProduit.SelectedIndex = If(idx >= 0, idx, 0)
    End Sub

    ''' <summary>
    ''' True only when the selected row carries a real id. The leading "— Aucun consommable —" row
    ''' holds DBNull, so it counts as no selection.
    ''' </summary>
    Private Function ConsommableSelectionne() As Boolean
        Dim dr = TryCast(cmbConsommable.SelectedItem, DataRowView)
        Return dr IsNot Nothing AndAlso Not dr("id_consommable").Equals(DBNull.Value)
    End Function

    ' ════════════════════════════════════════════════════════════════════════════
    ' CHARGEMENT DU FORMULAIRE — différé via BeginInvoke
    ' ════════════════════════════════════════════════════════════════════════════
    Private Sub Frmproduits_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' S'assurer que tout le contenu est accessible (redimensionnement)
        AutoScroll = True
        ' Sets a minimum scrollable area of 1100×812, so a window smaller than that shows
        ' scrollbars instead of clipping the edit panel.
        AutoScrollMinSize = New Size(1100, 812)

        ' Valeur par défaut AVANT le différé (évite NullReference sur DataGridView/ComboBox)
        cmbTypeProduit.SelectedIndex = 0

        ' Scroll sur le panneau du bas (formulaire de saisie)
        splitMain.Panel2.AutoScroll = True

        ' Scroll sur le panneau du haut (liste)
        splitMain.Panel1.AutoScroll = True

        ' Bouton ✕ pour effacer la recherche (style identique à Frmclients)
        Dim btnClr As New Button()
        btnClr.Text      = "✕"
        btnClr.Dock      = DockStyle.Right
        btnClr.Width     = 36
        btnClr.FlatStyle = FlatStyle.Flat
        btnClr.Font      = New Font("Segoe UI", 10, FontStyle.Bold)
        btnClr.ForeColor = Color.FromArgb(150, 50, 50)
        btnClr.BackColor = Color.FromArgb(245, 247, 254)
        btnClr.Cursor    = Cursors.Hand
        btnClr.TabStop   = False
        btnClr.FlatAppearance.BorderSize = 0
        ' Clearing the text raises txtRecherche_TextChanged, which removes all highlights and
        ' clears the grid selection.
        AddHandler btnClr.Click, Sub(s2, ev2)
                                     txtRecherche.Text = ""
                                     txtRecherche.Focus()
                                 End Sub
        pnlSearch.Controls.Add(btnClr)

        ' Différer le chargement des données après l'affichage du formulaire
        BeginInvoke(New Action(Sub()
            ' BeginInvoke queues this block on the message loop, so it runs after Load returns and
            ' the form can appear before the queries finish.
            DgvHelper.AppliquerThemeClair(dgvProduits)
            ' The three combos are filled before the grid because binding the grid can select a
            ' row, and ChargerProduit then looks up category, supplier and consumable ids in those
            ' combos.
            ChargerCategories()
            ChargerFournisseurs()
            ChargerConsommables()
            ChargerProduits()
        End Sub))
    End Sub

    ' ─── Sélection d'une ligne cliquée ────────────────────────────────────────
    Private Sub dgvProduits_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvProduits.CellClick
        ' A click on a column header gives RowIndex -1, and it is ignored.
        If e.RowIndex >= 0 Then
            Dim cell = dgvProduits.Rows(e.RowIndex).Cells("id_produit")
            If cell.Value IsNot Nothing AndAlso cell.Value IsNot DBNull.Value Then
                Dim id = CInt(cell.Value)
                ' Clicking the row that is already loaded does not reload it, so edits typed into
                ' the form since it was loaded are kept.
                If id <> _produitId Then ChargerProduit(id)
            End If
        End If
    End Sub

    ' ════════════════════════════════════════════════════════════════════════════
    ' CHARGEMENT DES DONNÉES
    ' ════════════════════════════════════════════════════════════════════════════

    Private Sub ChargerCategories()
        Try
            ' Deleted categories are left out. There is no "none" entry, so whenever the list has
            ' rows some category is always selectable, which the save validation requires.
            Dim cats = DBConfig.ExecDataTable("SELECT id_categorie, nom_categorie FROM categories WHERE is_deleted = 0 ORDER BY nom_categorie", Nothing)
            If cats Is Nothing Then Return
            ' The DataSource is detached before DisplayMember and ValueMember are set, so the new
            ' member names are not applied to the previous list. A query that returns Nothing, or
            ' any exception, leaves the previous list in place.
            cmbCategorie.DataSource = Nothing
            cmbCategorie.DisplayMember = "nom_categorie"
            cmbCategorie.ValueMember = "id_categorie"
            cmbCategorie.DataSource = cats
        Catch
        End Try
    End Sub

    Private Sub ChargerFournisseurs()
        Try
            Dim fnrs = DBConfig.ExecDataTable("SELECT id_fournisseur, nom_fournisseur FROM fournisseurs WHERE is_deleted = 0 ORDER BY nom_fournisseur", Nothing)
            ' Ajouter option "Aucun" en tête
            Dim tbl As New DataTable()
            ' An Object-typed id column lets the first row hold DBNull alongside the database ids.
            ' Code elsewhere relies on index 0 being this "none" entry.
            tbl.Columns.Add("id_fournisseur", GetType(Object))
            tbl.Columns.Add("nom_fournisseur", GetType(String))
            ' The "— Aucun fournisseur —" row is always at index 0. Selecting it saves
            ' id_fournisseur as NULL, and when the query fails or returns Nothing it is the only
            ' row.
            Dim rowNull = tbl.NewRow()
            rowNull("id_fournisseur") = DBNull.Value
            rowNull("nom_fournisseur") = "— Aucun fournisseur —"
            tbl.Rows.Add(rowNull)
            If fnrs IsNot Nothing Then
                For Each r As DataRow In fnrs.Rows
                    Dim nr = tbl.NewRow()
                    nr("id_fournisseur") = r("id_fournisseur")
                    nr("nom_fournisseur") = r("nom_fournisseur").ToString()
                    tbl.Rows.Add(nr)
                Next
            End If
            cmbFournisseur.DataSource = Nothing
            cmbFournisseur.DisplayMember = "nom_fournisseur"
            cmbFournisseur.ValueMember = "id_fournisseur"
            cmbFournisseur.DataSource = tbl
        Catch
        End Try
    End Sub

    ' Charge la liste des consommables actifs (non supprimés) dans le combo,
    ' avec une entrée vide "Aucun" en tête (type article → pas de moteur).
    Private Sub ChargerConsommables()
        Try
            ' SQLite's || builds a label such as "Vinyle (m²)" from nom "Vinyle" and unite "m²".
            ' If either part is NULL the whole label is NULL, and ToString below turns it into an
            ' empty string.
            Dim consos = DBConfig.ExecDataTable("SELECT id_consommable, nom || ' (' || unite || ')' AS libelle FROM consommables WHERE is_deleted = 0 AND actif = 1 ORDER BY nom", Nothing)
            Dim tbl As New DataTable()
            tbl.Columns.Add("id_consommable", GetType(Object))
            tbl.Columns.Add("libelle", GetType(String))
            Dim rowNull = tbl.NewRow()
            rowNull("id_consommable") = DBNull.Value
            rowNull("libelle") = "— Aucun consommable —"
            tbl.Rows.Add(rowNull)
            If consos IsNot Nothing Then
                For Each r As DataRow In consos.Rows
                    Dim nr = tbl.NewRow()
                    nr("id_consommable") = r("id_consommable")
                    nr("libelle") = r("libelle").ToString()
                    tbl.Rows.Add(nr)
                Next
            End If
            ' Conserver la sélection courante (s'il y en a une)
            Dim selId As Object = If(cmbConsommable.SelectedValue, DBNull.Value)
            ' The current selection was read just above because detaching the DataSource drops it.
            ' A first load or a "none" selection yields DBNull, and nothing is restored in that
            ' case.
            cmbConsommable.DataSource = Nothing
            cmbConsommable.DisplayMember = "libelle"
            cmbConsommable.ValueMember = "id_consommable"
            cmbConsommable.DataSource = tbl
            ' Reselects the previous consumable by id. If that consumable no longer appears in the
            ' new list, SelectComboById leaves the fresh default at index 0.
            If selId IsNot Nothing AndAlso Not selId.Equals(DBNull.Value) Then
                SelectComboById(cmbConsommable, "id_consommable", CInt(selId))
            End If
        Catch
        End Try
    End Sub

    ' Ouvre l'écran de gestion des consommables (que EvnoFen gère lui-même).
    Private Sub btnGererConsommables_Click(sender As Object, e As EventArgs) Handles btnGererConsommables.Click
        ' Opened modally and disposed by Using. The reload that follows makes consumables created
        ' there selectable, and ChargerConsommables keeps the current choice.
        Using frm As New FrmConsommables()
            frm.ShowDialog(Me)
        End Using
        ' Recharger la liste après gestion (création d'un nouveau consommable)
        ChargerConsommables()
    End Sub

    ' Ouvre l'écran des étiquettes produits (QR code ou code-barres Code 128).
    Private Sub btnEtiquettes_Click(sender As Object, e As EventArgs) Handles btnEtiquettes.Click
        Using frm As New FrmEtiquettes()
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub ChargerProduits(Optional filtre As String = "")
        Try
            ' COALESCE gives every display column a value: empty text, 0, or "—" for a product
            ' without a category, which the LEFT JOIN keeps. For service_m2 rows the "P. Vente"
            ' column shows prix_m2, because those products carry no unit price.
            Dim sql As String =
                "SELECT p.id_produit, " +
                "       COALESCE(p.code_produit, '')   AS code_produit, " +
                "       COALESCE(p.nom_produit,  '')   AS nom_produit, " +
                "       CASE COALESCE(p.type_produit, 'article') " +
                "            WHEN 'service_m2'    THEN 'Service m²' " +
                "            WHEN 'service_unite' THEN 'Service' " +
                "            ELSE 'Article' END          AS type_produit, " +
                "       COALESCE(c.nom_categorie, '—') AS nom_categorie, " +
                "       COALESCE(p.prix_achat,   0)    AS prix_achat, " +
                "       CASE WHEN COALESCE(p.type_produit,'article') = 'service_m2' " +
                "            THEN COALESCE(p.prix_m2, 0) " +
                "            ELSE COALESCE(p.prix_vente, 0) END AS prix_vente, " +
                "       COALESCE(p.stock_actuel, 0)    AS stock_actuel, " +
                "       COALESCE(p.unite_mesure, '')   AS unite_mesure, " +
                "       CASE WHEN p.actif = 1 THEN 'Oui' ELSE 'Non' END AS actif " +
                "FROM produits p " +
                "LEFT JOIN categories c ON p.id_categorie = c.id_categorie " +
                "WHERE p.is_deleted = 0 " +
                "ORDER BY p.nom_produit"
            Dim dt = DBConfig.ExecDataTable(sql, Nothing)
            ' A Nothing result becomes an empty table, so the grid is cleared rather than left
            ' unbound.
            If dt Is Nothing Then dt = New DataTable()

            dgvProduits.DataSource = Nothing
            dgvProduits.Columns.Clear()
            dgvProduits.DataSource = dt

            ' The id column stays in the grid but is hidden, because the click, selection and
            ' double-click handlers read it by name.
            If dgvProduits.Columns.Contains("id_produit") Then dgvProduits.Columns("id_produit").Visible = False
            If dgvProduits.Columns.Contains("code_produit") Then dgvProduits.Columns("code_produit").HeaderText = "Code"
            If dgvProduits.Columns.Contains("nom_produit") Then dgvProduits.Columns("nom_produit").HeaderText = "Nom du produit"
            If dgvProduits.Columns.Contains("type_produit") Then dgvProduits.Columns("type_produit").HeaderText = "Type"
            If dgvProduits.Columns.Contains("nom_categorie") Then dgvProduits.Columns("nom_categorie").HeaderText = "Catégorie"
            If dgvProduits.Columns.Contains("prix_achat") Then dgvProduits.Columns("prix_achat").HeaderText = "P. Achat"
            If dgvProduits.Columns.Contains("prix_vente") Then dgvProduits.Columns("prix_vente").HeaderText = "P. Vente"
            If dgvProduits.Columns.Contains("stock_actuel") Then dgvProduits.Columns("stock_actuel").HeaderText = "Stock"
            If dgvProduits.Columns.Contains("unite_mesure") Then dgvProduits.Columns("unite_mesure").HeaderText = "Unité"
            If dgvProduits.Columns.Contains("actif") Then dgvProduits.Columns("actif").HeaderText = "Actif"


        Catch ex As Exception
            ' On failure the grid keeps what it had, and the error appears only in the status
            ' label.
            lblStatus.Text = "Erreur chargement : " & ex.Message
        End Try
    End Sub

    ' ════════════════════════════════════════════════════════════════════════════
    ' CHARGER UN PRODUIT DANS LE FORMULAIRE
    ' ════════════════════════════════════════════════════════════════════════════
    Private Sub ChargerProduit(id As Integer)
        Try
            ' SELECT * is used, so the Columns.Contains checks below decide whether the type,
            ' prix_m2 and id_consommable columns exist in this database.
            Dim dt = DBConfig.ExecDataTable(
                "SELECT * FROM produits WHERE id_produit = @id",
                {DBConfig.P("@id", id)})
            ' If the id matches no row, the method returns before touching any field, so the form
            ' and _produitId keep their previous values.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return

            Dim r As DataRow = dt.Rows(0)
            ' Setting these two fields makes the next save an UPDATE of this id.
            _produitId = id
            _modeEdition = True

            lblIdVal.Text = "ID: " & id.ToString()
            txtCode.Text = r("code_produit").ToString()
            txtNom.Text = r("nom_produit").ToString()
            ' Type produit (colonnes des migrations 16 & 17)
            If dt.Columns.Contains("type_produit") Then
                ' The type is selected first because its change handler zeroes the stock, sets the
                ' unit and resets the consumable. Every value filled in after this line overrides
                ' those resets with the stored data.
                SelectionnerTypeProduit(If(r.IsNull("type_produit"), "article", r("type_produit").ToString()))
            Else
                SelectionnerTypeProduit("article")
            End If
            If dt.Columns.Contains("prix_m2") AndAlso Not r.IsNull("prix_m2") Then
                ' The value is clamped because NumericUpDown throws when Value is set above
                ' Maximum (9,999,999 here).
                nudPrixM2.Value = Math.Min(CDec(r("prix_m2")), nudPrixM2.Maximum)
            Else
                nudPrixM2.Value = 0
            End If
            ' Consommable lié (colonne id_consommable — peut être null)
            If dt.Columns.Contains("id_consommable") AndAlso Not r.IsNull("id_consommable") Then
                ' With a NULL or missing consumable column the combo goes back to the "none" row
                ' at index 0. An id absent from the active list leaves the current selection
                ' unchanged.
                SelectComboById(cmbConsommable, "id_consommable", CInt(r("id_consommable")))
            ElseIf cmbConsommable.Items.Count > 0 Then
                cmbConsommable.SelectedIndex = 0
            End If
            txtDescription.Text = If(r.IsNull("description"), "", r("description").ToString())
            ' These CDec and CInt conversions expect non-null columns. A NULL throws, the Catch
            ' below reports it in lblStatus, and the fields already filled stay as they are.
            nudPrixAchat.Value = CDec(r("prix_achat"))
            nudPrixVente.Value = CDec(r("prix_vente"))
            nudTVA.Value = CDec(r("taux_tva"))
            cmbUnite.Text = If(r.IsNull("unite_mesure"), "unité", r("unite_mesure").ToString())
            nudStockActuel.Value = CDec(r("stock_actuel"))
            nudStockMin.Value = CDec(r("stock_minimum"))
            ' The flags are stored as integers, and only the value 1 counts as checked.
            chkPerissable.Checked = CInt(r("perissable")) = 1
            chkActif.Checked = CInt(r("actif")) = 1

            If Not r.IsNull("date_peremption") Then
                ' A date that does not parse is ignored. dtpPeremption then keeps whatever value
                ' it already had, and so does a NULL date.
                Try : dtpPeremption.Value = DateTime.Parse(r("date_peremption").ToString()) : Catch : End Try
            End If

            ' Sélectionner catégorie dans le combo
            If Not r.IsNull("id_categorie") Then
                ' A NULL category leaves the combo on its current selection.
                SelectComboById(cmbCategorie, "id_categorie", CInt(r("id_categorie")))
            End If

            ' Sélectionner fournisseur
            If Not r.IsNull("id_fournisseur") Then
                ' A NULL supplier selects the "none" row at index 0, so a supplier from the
                ' previous product does not stay selected.
                SelectComboById(cmbFournisseur, "id_fournisseur", CInt(r("id_fournisseur")))
            ElseIf cmbFournisseur.Items.Count > 0 Then
                cmbFournisseur.SelectedIndex = 0
            End If

            lblStatus.Text = "✔  Produit sélectionné : " & txtNom.Text
            ' Deletion becomes possible only once a saved product is loaded. btnNouveau_Click
            ' disables it again.
            btnSupprimer.Enabled = True

        Catch ex As Exception
            lblStatus.Text = "Erreur chargement produit : " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Walks the bound DataTable and selects the first row whose column equals id, skipping DBNull
    ''' rows such as the "none" entries. It expects the DataSource to be a DataTable. If no row
    ''' matches, the selection is left unchanged.
    ''' </summary>
    Private Shared Sub SelectComboById(cmb As ComboBox, colName As String, id As Integer)
        If cmb.DataSource Is Nothing Then Return
        Dim tbl = CType(cmb.DataSource, DataTable)
        For i = 0 To tbl.Rows.Count - 1
            ' Row index i equals the combo index because the combo is bound directly to this table
            ' without sorting.
            If Not tbl.Rows(i).IsNull(colName) AndAlso CInt(tbl.Rows(i)(colName)) = id Then
                cmb.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ' ════════════════════════════════════════════════════════════════════════════
    ' SÉLECTION DE LIGNE DANS LE DATAGRIDVIEW
    ' ════════════════════════════════════════════════════════════════════════════
    Private Sub dgvProduits_SelectionChanged(sender As Object, e As EventArgs) Handles dgvProduits.SelectionChanged
        ' Loads the product for whichever row becomes selected. This includes selections made from
        ' code, such as the first search match or the row the grid selects after a rebind.
        ' Clearing the selection gives zero rows and does nothing.
        If dgvProduits.SelectedRows.Count = 0 Then Return
        Dim row As DataGridViewRow = dgvProduits.SelectedRows(0)
        If row.Cells("id_produit").Value Is DBNull.Value Then Return
        ChargerProduit(CInt(row.Cells("id_produit").Value))
    End Sub

    ''' <summary>
    ''' Unlike CellClick, this reloads even the product already shown, which discards edits made in
    ''' the form.
    ''' </summary>
    Private Sub dgvProduits_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvProduits.CellDoubleClick
        If e.RowIndex < 0 Then Return
        Dim row = dgvProduits.Rows(e.RowIndex)
        If row.Cells("id_produit").Value IsNot DBNull.Value Then ChargerProduit(CInt(row.Cells("id_produit").Value))
    End Sub

    ' ════════════════════════════════════════════════════════════════════════════
    ' NOUVEAU PRODUIT
    ' ════════════════════════════════════════════════════════════════════════════
    Private Sub btnNouveau_Click(sender As Object, e As EventArgs) Handles btnNouveau.Click
        ' Putting the id back to 0 and edit mode to False makes the next save an INSERT.
        _produitId = 0
        _modeEdition = False
        lblIdVal.Text = "ID: Nouveau"

        txtCode.Text = ""
        txtNom.Text = ""
        txtDescription.Text = ""
        ' The type is set to article first. Its change handler then re-enables the stock,
        ' perishable and consumable-dependent fields before they are given their defaults.
        cmbTypeProduit.SelectedIndex = 0
        nudPrixM2.Value = 0
        If cmbConsommable.Items.Count > 0 Then cmbConsommable.SelectedIndex = 0
        nudPrixAchat.Value = 0
        nudPrixVente.Value = 0
        nudTVA.Value = 0
        cmbUnite.Text = "unité"
        nudStockActuel.Value = 0
        nudStockMin.Value = 0
        chkPerissable.Checked = False
        chkActif.Checked = True
        ' The date defaults to six months from today. It is only saved when Périmable is checked.
        dtpPeremption.Value = DateTime.Today.AddMonths(6)

        btnSupprimer.Enabled = False
        lblStatus.Text = "Prêt à saisir un nouveau produit"

        ' Revenir au premier item dans les combos
        If cmbCategorie.Items.Count > 0 Then cmbCategorie.SelectedIndex = 0
        ' Index 0 of the supplier combo is the "none" row. For categories it is the first name in
        ' alphabetical order.
        If cmbFournisseur.Items.Count > 0 Then cmbFournisseur.SelectedIndex = 0

        ' Effacer la recherche pour revoir toute la liste
        If txtRecherche.Text <> "" Then txtRecherche.Text = ""

        txtCode.Focus()
    End Sub

    ' ════════════════════════════════════════════════════════════════════════════
    ' ENREGISTRER (INSERT OU UPDATE)
    ' ════════════════════════════════════════════════════════════════════════════
    Private Sub btnEnregistrer_Click(sender As Object, e As EventArgs) Handles btnEnregistrer.Click
        ' Validations
        If String.IsNullOrWhiteSpace(txtCode.Text) Then
            ' The checks run in order and stop at the first failure, each one focusing the
            ' offending field.
            MessageBox.Show("Le code produit est obligatoire.", "Validation",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtCode.Focus() : Return
        End If
        If String.IsNullOrWhiteSpace(txtNom.Text) Then
            MessageBox.Show("Le nom du produit est obligatoire.", "Validation",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtNom.Focus() : Return
        End If
        ' SelectedItem is Nothing only when the category list is empty or failed to load.
        If cmbCategorie.SelectedItem Is Nothing Then
            MessageBox.Show("Veuillez sélectionner une catégorie.", "Validation",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbCategorie.Focus() : Return
        End If

        ' ── Règles selon le type de produit ─
        Dim typeProd = TypeProduitSelectionne()
        ' A square-metre service must have a price above 0. Its unit price is disabled and forced
        ' to 0, so prix_m2 is its only price.
        If typeProd = "service_m2" AndAlso nudPrixM2.Value <= 0 Then
            MessageBox.Show("Pour un service au m², le prix au m² est obligatoire.",
                "Validation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            nudPrixM2.Focus() : Return
        End If
        ' Both service types without a consumable get a Yes/No prompt instead of a hard block.
        ' Articles are never asked.
        If typeProd <> "article" AndAlso Not ConsommableSelectionne() Then
            Dim rep = MessageBox.Show(
                "Ce service n'a AUCUN consommable lié." & vbCrLf & vbCrLf &
                "À la vente, aucun stock de matière première (rouleau, papier, encre…) " &
                "ne sera décompté, et vous ne serez pas alerté quand la matière s'épuise." & vbCrLf & vbCrLf &
                "Enregistrer quand même sans consommable ?",
                "Consommable non renseigné",
                MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            ' No is the default button, so pressing Enter cancels the save and focuses the
            ' consumable combo.
            If rep <> DialogResult.Yes Then cmbConsommable.Focus() : Return
        End If

        Try
            ' The id comes from the DataRowView because the combo is bound to a DataTable.
            Dim idCat As Integer = CInt(CType(cmbCategorie.SelectedItem, DataRowView)("id_categorie"))
            ' Consommable lié — uniquement pour les services (NULL sinon, et 0 item = null)
            Dim idCons As Object = DBNull.Value
            ' Articles always save id_consommable as NULL, even if the disabled combo still shows
            ' a consumable. A service on the "none" row also saves NULL.
            If typeProd <> "article" AndAlso cmbConsommable.SelectedItem IsNot Nothing Then
                Dim drCons = CType(cmbConsommable.SelectedItem, DataRowView)
                If Not drCons("id_consommable").Equals(DBNull.Value) Then idCons = CInt(drCons("id_consommable"))
            End If
            Dim idFnr As Object = DBNull.Value
            ' The "none" row and an empty selection both save id_fournisseur as NULL.
            If cmbFournisseur.SelectedItem IsNot Nothing Then
                Dim drFnr = CType(cmbFournisseur.SelectedItem, DataRowView)
                If Not drFnr("id_fournisseur").Equals(DBNull.Value) Then idFnr = CInt(drFnr("id_fournisseur"))
            End If
            Dim datePer As Object = DBNull.Value
            ' The expiry date is stored as text in the form yyyy-MM-dd, and only for perishable
            ' products. Unchecking Périmable saves NULL.
            If chkPerissable.Checked Then datePer = dtpPeremption.Value.ToString("yyyy-MM-dd")
            ' Empty text becomes NULL. Text made only of spaces passes the empty-text test, is
            ' trimmed, and is stored as an empty string.
            Dim descVal As Object = If(Not String.IsNullOrEmpty(txtDescription.Text), txtDescription.Text.Trim(), CObj(DBNull.Value))

            ' Both branches send the same parameter set. The code is trimmed and uppercased, so "
            ' prod-001 " is saved as "PROD-001", and the name is trimmed.
            If _modeEdition Then
                ' All 18 columns are overwritten from the form, including stock_actuel, so the
                ' saved stock is whatever the field shows at save time.
                DBConfig.ExecNonQueryWithRetry(
                    "UPDATE produits SET " &
                    "  id_categorie  = @cat, " &
                    "  id_fournisseur  = @fnr, " &
                    "  code_produit = @code, " &
                    "  nom_produit     = @nom, " &
                    "  description  = @desc, " &
                    "  prix_achat      = @pa, " &
                    "  prix_vente   = @pv, " &
                    "  taux_tva        = @tva, " &
                    "  unite_mesure = @unite, " &
                    "  stock_actuel   = @stock, " &
                    "  stock_minimum = @smin, " &
                    "  perissable     = @per, " &
                    "  date_peremption = @dper, " &
                    "  actif        = @actif, " &
                    "  type_produit = @type, " &
                    "  prix_m2         = @pm2, " &
                    "  id_consommable = @cons " &
                    "WHERE id_produit = @id",
                    {DBConfig.P("@id", _produitId),
                    DBConfig.P("@type", TypeProduitSelectionne()),
                    DBConfig.P("@pm2", nudPrixM2.Value),
                    DBConfig.P("@cons", idCons),
                                DBConfig.P("@cat", idCat),
                                DBConfig.P("@fnr", idFnr),
                                DBConfig.P("@code", txtCode.Text.Trim().ToUpper()),
                                DBConfig.P("@nom", txtNom.Text.Trim()),
                                DBConfig.P("@desc", descVal),
                                DBConfig.P("@pa", nudPrixAchat.Value),
                                DBConfig.P("@pv", nudPrixVente.Value),
                                DBConfig.P("@tva", nudTVA.Value),
                                DBConfig.P("@unite", cmbUnite.Text),
                                DBConfig.P("@stock", nudStockActuel.Value),
                                DBConfig.P("@smin", nudStockMin.Value),
                                DBConfig.P("@per", If(chkPerissable.Checked, 1, 0)),
                                DBConfig.P("@dper", datePer),
                                DBConfig.P("@actif", If(chkActif.Checked, 1, 0))},
                    3)


                lblStatus.Text = "✔  Produit modifié : " & txtNom.Text

            Else
                ' No id is passed, so the database assigns a new id_produit. A duplicate code
                ' surfaces in the Catch below.
                DBConfig.ExecNonQueryWithRetry(
                    "INSERT INTO produits " &
                    "  (id_categorie, id_fournisseur, code_produit, nom_produit, description, " &
                    "   prix_achat, prix_vente, taux_tva, unite_mesure, " &
                    "   stock_actuel, stock_minimum, perissable, date_peremption, actif, " &
                    "   type_produit, prix_m2, id_consommable) " &
                    "VALUES " &
                    "  (@cat, @fnr, @code, @nom, @desc, " &
                    "   @pa, @pv, @tva, @unite, " &
                    "   @stock, @smin, @per, @dper, @actif, " &
                    "   @type, @pm2, @cons)",
                    {DBConfig.P("@type", TypeProduitSelectionne()),
                    DBConfig.P("@pm2", nudPrixM2.Value),
                    DBConfig.P("@cons", idCons),
                                DBConfig.P("@cat", idCat),
                                DBConfig.P("@fnr", idFnr),
                                DBConfig.P("@code", txtCode.Text.Trim().ToUpper()),
                                DBConfig.P("@nom", txtNom.Text.Trim()),
                                DBConfig.P("@desc", descVal),
                                DBConfig.P("@pa", nudPrixAchat.Value),
                                DBConfig.P("@pv", nudPrixVente.Value),
                                DBConfig.P("@tva", nudTVA.Value),
                                DBConfig.P("@unite", cmbUnite.Text),
                                DBConfig.P("@stock", nudStockActuel.Value),
                                DBConfig.P("@smin", nudStockMin.Value),
                                DBConfig.P("@per", If(chkPerissable.Checked, 1, 0)),
                                DBConfig.P("@dper", datePer),
                                DBConfig.P("@actif", If(chkActif.Checked, 1, 0))},
                    3)


                ' last_insert_rowid() returns the new product's id, which is stored in _produitId.
                ' If the call gives Nothing or DBNull, _produitId keeps its current value.
                Dim newId = LocalDB.ExecScalar("SELECT last_insert_rowid()", Nothing)
                If newId IsNot Nothing AndAlso newId IsNot DBNull.Value Then
                    _produitId = CInt(newId)
                End If

                ' ── Recharger la liste, puis proposer d'ajouter un autre produit ─
                Dim nomAjoute = txtNom.Text
                Dim idAjoute = _produitId
                ' The name and id were captured before this reload because rebinding the grid can
                ' raise SelectionChanged and load another product into the form.
                ChargerProduits(txtRecherche.Text)

                Dim rep2 = MessageBox.Show(
                    "✔  Produit « " & nomAjoute & " » enregistré avec succès." & vbCrLf & vbCrLf &
                    "Voulez-vous ajouter un autre produit ?",
                    "Produit ajouté",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                ' Yes clears the form for another entry. No keeps the new product in the form in
                ' edit mode, so the next save updates it instead of inserting a copy.
                If rep2 = DialogResult.Yes Then
                    ' Vider le formulaire et rester sur Frmproduits
                    btnNouveau_Click(Nothing, EventArgs.Empty)
                Else
                    ' Rester sur le formulaire en mode édition du produit fraîchement créé
                    ChargerProduit(idAjoute)
                    lblStatus.Text = "✔  Produit ajouté : " & nomAjoute
                    btnSupprimer.Enabled = True
                End If
                ' Insert exits here so that the shared reload below runs only after an update.
                Return  ' on a déjà rechargé la liste dans chaque branche
            End If

            ' The list is reloaded after an update so the grid shows the edited values. Rebinding
            ' the grid selects its first row and loads that product; the saved one is loaded back.
            Dim idModifie = _produitId, statut = lblStatus.Text
            ChargerProduits(txtRecherche.Text)
            ChargerProduit(idModifie) : lblStatus.Text = statut

        Catch ex As Exception
            ' A duplicate code is recognised by "UNIQUE" in the exception message, which SQLite
            ' constraint errors contain. Every other error is shown as a message.
            If ex.Message.Contains("UNIQUE") Then
                MessageBox.Show("Ce code produit existe déjà. Choisissez un code différent.",
                    "Code en doublon", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                MessageBox.Show("Erreur enregistrement : " & ex.Message, "Erreur",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub

    ' ════════════════════════════════════════════════════════════════════════════
    ' SUPPRESSION LOGIQUE
    ' ════════════════════════════════════════════════════════════════════════════
    Private Sub btnSupprimer_Click(sender As Object, e As EventArgs) Handles btnSupprimer.Click
        ' Returns silently when no saved product is loaded.
        If _produitId = 0 Then Return
        Dim rep = MessageBox.Show(
            "Supprimer le produit « " & txtNom.Text & " » ?" & vbCrLf &
            "(Marqué comme supprimé — non effacé définitivement.)",
            "Confirmation suppression",
            MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
        If rep <> DialogResult.Yes Then Return
        Try
            ' Soft delete: the row is kept, marked deleted and inactive. ChargerProduits lists
            ' only is_deleted = 0, so the product drops out of the grid.
            DBConfig.ExecNonQueryWithRetry(
            "UPDATE produits SET is_deleted = 1, actif = 0 WHERE id_produit = @id",
                {DBConfig.P("@id", _produitId)}, 3)

            lblStatus.Text = "✔  Produit supprimé."
            ' The form is reset first, so the reload that follows cannot leave the deleted id in
            ' _produitId.
            btnNouveau_Click(Nothing, EventArgs.Empty)
            ChargerProduits()
        Catch ex As Exception
            MessageBox.Show("Erreur suppression : " & ex.Message, "Erreur",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ════════════════════════════════════════════════════════════════════════════
    ' FERMER
    ' ════════════════════════════════════════════════════════════════════════════
    Private Sub btnFermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
        Me.Close()
    End Sub

    ' ════════════════════════════════════════════════════════════════════════════
    ' PÉRISSABLE : active/désactive la date de péremption
    ' ════════════════════════════════════════════════════════════════════════════
    Private Sub chkPerissable_CheckedChanged(sender As Object, e As EventArgs) Handles chkPerissable.CheckedChanged
        ' The date picker is usable only while the product is perishable.
        dtpPeremption.Enabled = chkPerissable.Checked
    End Sub

    ' ════════════════════════════════════════════════════════════════════════════
    ' TYPE DE PRODUIT : adapte les champs pertinents (affichage + logique métier)
    ' ════════════════════════════════════════════════════════════════════════════
    Private Sub cmbTypeProduit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTypeProduit.SelectedIndexChanged
        ' Runs on every index change, including changes made by SelectionnerTypeProduit and
        ' btnNouveau_Click, so it also overwrites values loaded from the database.
        Dim type = TypeProduitSelectionne()
        ' isArticle is True for both service types and False only for "article". Every line below
        ' uses it that way.
        Dim isArticle = (type <> "article")   ' service_m2 OU service_unite
        Dim isM2 = (type = "service_m2")

        ' Affichage des champs spécifiques
        nudPrixM2.Enabled = isM2
        ' A square-metre service is priced only through prix_m2, so its unit sale price is
        ' disabled.
        nudPrixVente.Enabled = Not isM2           ' un service au m² n'a PAS de prix unitaire

        ' Un SERVICE consomme une matière en stock → on LIE un consommable, on ne gère
        ' pas de stock du service lui-même (le stock de matière vit dans consommables).
        cmbConsommable.Enabled = isArticle
        ' Services keep no stock of their own, so stock, minimum and perishable are disabled for
        ' them and left active for articles.
        nudStockActuel.Enabled = Not isArticle
        nudStockMin.Enabled = Not isArticle
        chkPerissable.Enabled = Not isArticle
        dtpPeremption.Enabled = (Not isArticle) AndAlso chkPerissable.Checked

        ' Valeurs par défaut pour un service
        If isArticle Then
            ' Switching to a service zeroes the stock fields and unchecks Périmable. That uncheck
            ' disables the date through chkPerissable_CheckedChanged.
            nudStockActuel.Value = 0
            nudStockMin.Value = 0
            chkPerissable.Checked = False
        ElseIf cmbConsommable.Items.Count > 0 Then
            ' Switching to article puts the consumable back on the "none" row. Switching between
            ' service types keeps the chosen consumable.
            cmbConsommable.SelectedIndex = 0
        End If

        ' Service au m² → unité par défaut m²
        If isM2 Then
            ' "m²" is not among the designer's list items, but the unit combo is editable, so its
            ' Text can be set freely.
            cmbUnite.Text = "m²"
            nudPrixVente.Value = 0
        ElseIf type = "service_unite" AndAlso cmbUnite.Text = "m²" Then
            ' Moving from a square-metre service to a per-unit service replaces "m²" with "unité".
            ' Any other unit is left alone.
            cmbUnite.Text = "unité"
        End If
    End Sub

    ' ════════════════════════════════════════════════════════════════════════════
    ' RECHERCHE — FILTRE VISUEL (pattern Clients)
    ' ════════════════════════════════════════════════════════════════════════════
    Private Sub RechercherDansListe()
        ' The search is a case-insensitive substring match on code and name. It only recolours
        ' rows and never hides them.
        Dim termeRaw = txtRecherche.Text.Trim()
        Dim terme = termeRaw.ToLower()

        ' Réinitialiser les couleurs de toutes les lignes
        For Each r As DataGridViewRow In dgvProduits.Rows
            ' Color.Empty returns each row to the grid's default and alternating styles, so
            ' highlights from the previous term disappear.
            r.DefaultCellStyle.BackColor = Color.Empty
            r.DefaultCellStyle.ForeColor = Color.Empty
        Next

        ' An empty or whitespace-only term leaves every row unhighlighted and nothing selected.
        If String.IsNullOrEmpty(terme) Then
            dgvProduits.ClearSelection()
            Return
        End If

        Dim premiereLigne As Integer = -1

        For i = 0 To dgvProduits.Rows.Count - 1
            Dim row = dgvProduits.Rows(i)
            ' A missing cell value is treated as empty text and can never match.
            Dim code = (If(row.Cells("code_produit").Value?.ToString(), "")).ToLower()
            Dim nom = (If(row.Cells("nom_produit").Value?.ToString(), "")).ToLower()

            ' Example: the term "vin" matches a name "Bâche vinyle" and a code "VIN-02" alike.
            If code.Contains(terme) OrElse nom.Contains(terme) Then
                row.DefaultCellStyle.BackColor = Color.FromArgb(255, 243, 176)   ' jaune vif
                row.DefaultCellStyle.ForeColor = Color.FromArgb(80, 50, 0)          ' texte foncé lisible
                If premiereLigne = -1 Then premiereLigne = i
            End If
        Next

        If premiereLigne >= 0 Then
            dgvProduits.ClearSelection()
            ' Selecting the first match raises SelectionChanged, so typing a term also loads that
            ' product into the form.
            dgvProduits.Rows(premiereLigne).Selected = True
            ' Scrolls so that the first match is the top visible row.
            dgvProduits.FirstDisplayedScrollingRowIndex = premiereLigne
        End If
    End Sub

    ''' <summary>
    ''' The search reruns on every keystroke, so the button and F5 only repeat the same highlight.
    ''' </summary>
    Private Sub txtRecherche_TextChanged(sender As Object, e As EventArgs) Handles txtRecherche.TextChanged
        RechercherDansListe()
    End Sub

    Private Sub btnRechercher_Click(sender As Object, e As EventArgs) Handles btnRechercher.Click
        RechercherDansListe()
    End Sub

    ' ════════════════════════════════════════════════════════════════════════════
    ' RACCOURCIS CLAVIER : F2 = Enregistrer | F3 = Nouveau | F5 = Rechercher | Esc = Fermer
    ' ════════════════════════════════════════════════════════════════════════════
    Private Sub Form_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' KeyPreview, set in the designer, lets the form receive these keys even while a child
        ' control has focus. F2 runs the full save path, validation included.
        Select Case e.KeyCode
            Case Keys.F2
                btnEnregistrer_Click(Nothing, EventArgs.Empty)
            Case Keys.F3
                btnNouveau_Click(Nothing, EventArgs.Empty)
            Case Keys.F5
                RechercherDansListe()
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

    Private Sub dgvProduits_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvProduits.CellContentClick

    End Sub
End Class
