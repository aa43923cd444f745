''' <summary>
''' Holds the supplier currently shown in the edit panel and switches between adding and editing.
''' Grid selection loads a row into the text boxes, and Enregistrer writes them back. Deleting only
''' sets the is_deleted flag, so the row leaves every list query but stays in the table.
''' </summary>
Public Class FrmFournisseurs

    ''' <summary>
    ''' Id of the supplier loaded in the edit panel. 0 means none is loaded or a new one is being
    ''' entered, and btnSupprimer_Click then does nothing.
    ''' </summary>
    Private _fournisseurId As Integer = 0
    ''' <summary>
    ''' Chooses what Enregistrer runs: True sends an UPDATE on _fournisseurId, False sends an
    ''' INSERT. ChargerFournisseur and a successful insert set it to True; btnNouveau_Click sets it
    ''' back to False.
    ''' </summary>
    Private _modeEdition  As Boolean  = False

    Private Sub FrmFournisseurs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.AutoScroll = True
        ' Deleting stays off until ChargerFournisseur has confirmed that the loaded supplier has
        ' no active products.
        btnSupprimer.Enabled = False
        txtPays.Text = "Burkina Faso"
        ' The theme and the first grid load are queued on the message loop, so they run after Load
        ' has returned rather than inside it.
        Me.BeginInvoke(New Action(Sub()
            DgvHelper.AppliquerThemeClair(dgvFournisseurs)
            ChargerFournisseurs()
        End Sub))
    End Sub

    ''' <summary>
    ''' Rebinds the grid to active suppliers, optionally filtered, and shows the row count. An empty
    ''' or whitespace filter lists everything.
    ''' </summary>
    Private Sub ChargerFournisseurs(Optional filtre As String = "")
        Try
            Dim sql As String
            Dim ps As Microsoft.Data.Sqlite.SqliteParameter() = Nothing

            If String.IsNullOrWhiteSpace(filtre) Then
                ' The LEFT JOIN keeps suppliers with no products. COUNT skips the NULLs from the
                ' CASE, so only products with is_deleted = 0 are counted. Products flagged 0, 0
                ' and 1 give nb_produits 2; a supplier with no product rows gives 0.
                sql = "SELECT f.id_fournisseur, f.nom_fournisseur, " &
                      "       COALESCE(f.contact,'')   AS contact, " &
                      "       COALESCE(f.telephone,'') AS telephone, " &
                      "       COALESCE(f.email,'')     AS email, " &
                      "       COALESCE(f.ville,'')     AS ville, " &
                      "       COALESCE(f.pays,'')      AS pays, " &
                      "       COUNT(CASE WHEN p.is_deleted = 0 THEN 1 END) AS nb_produits " &
                      "FROM fournisseurs f " &
                      "LEFT JOIN produits p ON p.id_fournisseur = f.id_fournisseur " &
                      "WHERE f.is_deleted = 0 " &
                      "GROUP BY f.id_fournisseur " &
                      "ORDER BY f.nom_fournisseur"
            Else
                ' Same query as above, except for the LIKE test on name, contact and telephone.
                sql = "SELECT f.id_fournisseur, f.nom_fournisseur, " &
                      "       COALESCE(f.contact,'')   AS contact, " &
                      "       COALESCE(f.telephone,'') AS telephone, " &
                      "       COALESCE(f.email,'')     AS email, " &
                      "       COALESCE(f.ville,'')     AS ville, " &
                      "       COALESCE(f.pays,'')      AS pays, " &
                      "       COUNT(CASE WHEN p.is_deleted = 0 THEN 1 END) AS nb_produits " &
                      "FROM fournisseurs f " &
                      "LEFT JOIN produits p ON p.id_fournisseur = f.id_fournisseur " &
                      "WHERE f.is_deleted = 0 " &
                      "  AND (f.nom_fournisseur LIKE @f OR f.contact LIKE @f OR f.telephone LIKE @f) " &
                      "GROUP BY f.id_fournisseur " &
                      "ORDER BY f.nom_fournisseur"
                ' The filter is wrapped for a contains-match and passed as a parameter. "ab"
                ' becomes "%ab%", which matches "Sabou" or "Kaboré" in any of the three columns;
                ' SQLite LIKE ignores case for ASCII letters.
                ps = {DBConfig.P("@f", "%" & filtre & "%")}
            End If

            Dim dt = DBConfig.ExecDataTable(sql, ps)
            ' A Nothing result is treated as an empty table, so binding still works and the status
            ' shows 0.
            If dt Is Nothing Then dt = New DataTable()

            ' Unbinding and clearing the columns makes the grid regenerate its columns from the
            ' new table, so header and size settings are re-applied from scratch on every load.
            dgvFournisseurs.DataSource = Nothing
            dgvFournisseurs.Columns.Clear()
            dgvFournisseurs.DataSource = dt

            ' Renommage des colonnes
            If dgvFournisseurs.Columns.Contains("id_fournisseur") Then
                ' The id column is hidden, not removed, because the selection and double-click
                ' handlers read the id from its cells.
                dgvFournisseurs.Columns("id_fournisseur").Visible = False
            End If
            If dgvFournisseurs.Columns.Contains("nom_fournisseur") Then
                dgvFournisseurs.Columns("nom_fournisseur").HeaderText = "Nom du fournisseur"
            End If
            If dgvFournisseurs.Columns.Contains("contact") Then
                dgvFournisseurs.Columns("contact").HeaderText = "Contact"
            End If
            If dgvFournisseurs.Columns.Contains("telephone") Then
                dgvFournisseurs.Columns("telephone").HeaderText = "Téléphone"
            End If
            If dgvFournisseurs.Columns.Contains("email") Then
                dgvFournisseurs.Columns("email").HeaderText = "Email"
            End If
            If dgvFournisseurs.Columns.Contains("ville") Then
                dgvFournisseurs.Columns("ville").HeaderText = "Ville"
            End If
            If dgvFournisseurs.Columns.Contains("pays") Then
                dgvFournisseurs.Columns("pays").HeaderText = "Pays"
            End If
            If dgvFournisseurs.Columns.Contains("nb_produits") Then
                With dgvFournisseurs.Columns("nb_produits")
                    .HeaderText = "Produits"
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End With
            End If

            lblStatus.Text = $"{dt.Rows.Count} fournisseur(s)"
        Catch ex As Exception
            ' Load errors go to the status label rather than a dialog, so typing in the search box
            ' is never interrupted by a message box.
            lblStatus.Text = "Erreur chargement : " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Fills the edit panel from one supplier row, enters edit mode and enables deletion only when
    ''' no active product refers to that supplier.
    ''' </summary>
    Private Sub ChargerFournisseur(id As Integer)
        Try
            Dim dt = DBConfig.ExecDataTable(
                "SELECT * FROM fournisseurs WHERE id_fournisseur = @id",
                {DBConfig.P("@id", id)})
            ' An unknown id returns early and leaves the panel, _fournisseurId and _modeEdition
            ' unchanged.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return

            Dim r = dt.Rows(0)
            ' The id and mode are set before the text boxes are filled, so a later save updates
            ' this row.
            _fournisseurId = id
            _modeEdition   = True

            lblIdVal.Text     = "ID: " & id.ToString()
            txtNom.Text       = r("nom_fournisseur").ToString()
            txtContact.Text   = If(r.IsNull("contact"),   "", r("contact").ToString())
            txtTelephone.Text = If(r.IsNull("telephone"), "", r("telephone").ToString())
            txtEmail.Text     = If(r.IsNull("email"),     "", r("email").ToString())
            txtAdresse.Text   = If(r.IsNull("adresse"),   "", r("adresse").ToString())
            txtVille.Text     = If(r.IsNull("ville"),     "", r("ville").ToString())
            ' A NULL country falls back to the same default used by Load and btnNouveau_Click.
            txtPays.Text      = If(r.IsNull("pays"),      "Burkina Faso", r("pays").ToString())

            ' Vérifier produits liés pour suppression
            Dim dtCnt = DBConfig.ExecDataTable(
                "SELECT COUNT(*) AS n FROM produits WHERE id_fournisseur = @id AND is_deleted = 0",
                {DBConfig.P("@id", id)})
            Dim nb As Integer = 0
            If dtCnt IsNot Nothing AndAlso dtCnt.Rows.Count > 0 Then nb = CInt(dtCnt.Rows(0)("n"))
            ' The button reflects the count at load time only; btnSupprimer_Click counts again
            ' before deleting.
            btnSupprimer.Enabled = (nb = 0)

            lblStatus.Text = If(nb = 0,
                "✔  Fournisseur sélectionné : " & txtNom.Text,
                $"✔  {txtNom.Text}  —  {nb} produit(s) lié(s), suppression bloquée.")
        Catch ex As Exception
            lblStatus.Text = "Erreur : " & ex.Message
        End Try
    End Sub

    Private Sub dgvFournisseurs_SelectionChanged(sender As Object, e As EventArgs) Handles dgvFournisseurs.SelectionChanged
        If dgvFournisseurs.SelectedRows.Count = 0 Then Return
        Dim row = dgvFournisseurs.SelectedRows(0)
        ' The hidden id column supplies the key. A DBNull cell is skipped, so the panel keeps its
        ' previous content.
        If row.Cells("id_fournisseur").Value IsNot DBNull.Value Then
            ChargerFournisseur(CInt(row.Cells("id_fournisseur").Value))
        End If
    End Sub

    Private Sub dgvFournisseurs_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFournisseurs.CellDoubleClick
        ' A negative row index is a click on the column header, which carries no supplier.
        If e.RowIndex < 0 Then Return
        Dim row = dgvFournisseurs.Rows(e.RowIndex)
        If row.Cells("id_fournisseur").Value IsNot DBNull.Value Then
            ChargerFournisseur(CInt(row.Cells("id_fournisseur").Value))
            txtNom.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Returns the panel to insert mode with blank fields and the default country.
    ''' btnSupprimer_Click also calls it to clear the panel after a delete.
    ''' </summary>
    Private Sub btnNouveau_Click(sender As Object, e As EventArgs) Handles btnNouveau.Click
        _fournisseurId     = 0
        _modeEdition       = False
        lblIdVal.Text      = "ID: Nouveau"
        txtNom.Text        = ""
        txtContact.Text    = ""
        txtTelephone.Text  = ""
        txtEmail.Text      = ""
        txtAdresse.Text    = ""
        txtVille.Text      = ""
        txtPays.Text       = "Burkina Faso"
        btnSupprimer.Enabled = False
        lblStatus.Text     = "Prêt à saisir un nouveau fournisseur"
        txtNom.Focus()
    End Sub

    Private Sub btnEnregistrer_Click(sender As Object, e As EventArgs) Handles btnEnregistrer.Click
        ' The name is the only required field. Whitespace alone counts as empty.
        If String.IsNullOrWhiteSpace(txtNom.Text) Then
            MessageBox.Show("Le nom du fournisseur est obligatoire.", "Validation",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtNom.Focus()
            Return
        End If

        Try
            Dim nom = txtNom.Text.Trim()
            ' Turns a blank or whitespace field into DBNull so the column stores NULL. Other text
            ' is trimmed: "  Bobo " is stored as "Bobo". The list query turns these NULLs back
            ' into empty strings.
            Dim nz As Func(Of String, Object) = Function(s As String) As Object
                                                    If Not String.IsNullOrWhiteSpace(s) Then Return s.Trim()
                                                    Return DBNull.Value
                                                End Function
            If _modeEdition Then
                DBConfig.ExecNonQueryWithRetry(
                    "UPDATE fournisseurs SET   nom_fournisseur = @nom, contact   = @contact,   telephone       = @tel, email     = @email,     adresse         = @adr, ville     = @ville,     pays            = @pays WHERE id_fournisseur = @id",
                    {DBConfig.P("@id", _fournisseurId), DBConfig.P("@nom", nom), DBConfig.P("@contact", nz(txtContact.Text)), DBConfig.P("@tel", nz(txtTelephone.Text)), DBConfig.P("@email", nz(txtEmail.Text)), DBConfig.P("@adr",  nz(txtAdresse.Text)), DBConfig.P("@ville", nz(txtVille.Text)), DBConfig.P("@pays", nz(txtPays.Text))}, 3)
                lblStatus.Text = "✔  Fournisseur modifié : " & nom
            Else
                DBConfig.ExecNonQueryWithRetry(
                    "INSERT INTO fournisseurs   (nom_fournisseur, contact, telephone, email, adresse, ville, pays) VALUES (@nom, @contact, @tel, @email, @adr, @ville, @pays)",
                    {DBConfig.P("@nom", nom), DBConfig.P("@contact", nz(txtContact.Text)), DBConfig.P("@tel", nz(txtTelephone.Text)), DBConfig.P("@email", nz(txtEmail.Text)), DBConfig.P("@adr",  nz(txtAdresse.Text)), DBConfig.P("@ville", nz(txtVille.Text)), DBConfig.P("@pays", nz(txtPays.Text))}, 3)
                ' Asks SQLite for the rowid of the last insert. When a value comes back it becomes
                ' _fournisseurId, and _modeEdition turns True, so pressing Enregistrer again
                ' updates this row instead of inserting a second one.
                Dim rVal = LocalDB.ExecScalar("SELECT last_insert_rowid()", Nothing)
                If rVal IsNot Nothing AndAlso Not TypeOf rVal Is DBNull Then
                    _fournisseurId = CInt(rVal)
                End If
                _modeEdition = True
                lblIdVal.Text = "ID: " & _fournisseurId.ToString()
                lblStatus.Text = "✔  Fournisseur ajouté : " & nom
            End If

            ' Reloads with the current search text, so the saved row shows only if it matches that
            ' filter.
            Dim idEnregistre = _fournisseurId, statut = lblStatus.Text
            ChargerFournisseurs(txtRecherche.Text)
            ' Rebinding the grid selects its first row and loads that supplier; the saved one is
            ' loaded back so that the next save applies to it.
            ChargerFournisseur(idEnregistre) : lblStatus.Text = statut
        Catch ex As Exception
            ' Any error whose message contains "UNIQUE" is reported as a duplicate name and the
            ' name is selected for correction. Every other error gets a generic dialog.
            If ex.Message.Contains("UNIQUE") Then
                MessageBox.Show("Un fournisseur portant ce nom existe déjà.",
                    "Nom en doublon", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtNom.SelectAll() : txtNom.Focus()
            Else
                MessageBox.Show("Erreur enregistrement : " & ex.Message, "Erreur",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub

    Private Sub btnSupprimer_Click(sender As Object, e As EventArgs) Handles btnSupprimer.Click
        ' Nothing is loaded, or the panel is in new-supplier mode.
        If _fournisseurId = 0 Then Return

        ' Double vérification produits liés
        Try
            ' Counts active products again at click time, because products may have been assigned
            ' since the supplier was loaded.
            Dim dt = DBConfig.ExecDataTable(
                "SELECT COUNT(*) AS n FROM produits WHERE id_fournisseur = @id AND is_deleted = 0",
                {DBConfig.P("@id", _fournisseurId)})
            Dim nb As Integer = 0
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then nb = CInt(dt.Rows(0)("n"))
            If nb > 0 Then
                MessageBox.Show($"Impossible de supprimer « {txtNom.Text} »." & vbCrLf &
                    $"Ce fournisseur est associé à {nb} produit(s) actif(s)." & vbCrLf & vbCrLf &
                    "Réaffectez ou supprimez d'abord ces produits.",
                    "Suppression impossible", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
        Catch ex As Exception
            ' If the check itself fails, the delete does not go ahead.
            lblStatus.Text = "Erreur vérification : " & ex.Message : Return
        End Try

        ' Button2 (No) is the default, so pressing Enter on the dialog does not delete.
        If MessageBox.Show(
            $"Supprimer le fournisseur « {txtNom.Text} » ?" & vbCrLf &
            "(Marqué comme supprimé — non effacé définitivement.)",
            "Confirmation suppression",
            MessageBoxButtons.YesNo, MessageBoxIcon.Warning,
            MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Return

        Try
            ' Soft delete: is_deleted = 1 hides the supplier from ChargerFournisseurs, whose
            ' queries keep only is_deleted = 0.
            DBConfig.ExecNonQueryWithRetry(
                "UPDATE fournisseurs SET is_deleted = 1 WHERE id_fournisseur = @id",
                {DBConfig.P("@id", _fournisseurId)}, 3)
            lblStatus.Text = "✔  Fournisseur supprimé."
            ' Resets the panel to new mode, clearing _fournisseurId and disabling deletion, then
            ' reloads the grid without a filter.
            btnNouveau_Click(Nothing, EventArgs.Empty)
            ChargerFournisseurs()
        Catch ex As Exception
            MessageBox.Show("Erreur suppression : " & ex.Message, "Erreur",
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnFermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
        Me.Close()
    End Sub

    Private Sub txtRecherche_TextChanged(sender As Object, e As EventArgs) Handles txtRecherche.TextChanged
        ' Every edit of the search box runs the query again, so the grid narrows as the user
        ' types.
        ChargerFournisseurs(txtRecherche.Text)
    End Sub

    Private Sub btnRechercher_Click(sender As Object, e As EventArgs) Handles btnRechercher.Click
        ChargerFournisseurs(txtRecherche.Text)
    End Sub

    ''' <summary>
    ''' These shortcuts reach the form even when a text box has focus, because the designer sets
    ''' KeyPreview. F2 saves, F3 starts a new entry, F5 reloads with the current search and Escape
    ''' closes.
    ''' </summary>
    Private Sub Form_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F2 : btnEnregistrer_Click(Nothing, EventArgs.Empty)
            Case Keys.F3 : btnNouveau_Click(Nothing, EventArgs.Empty)
            Case Keys.F5 : ChargerFournisseurs(txtRecherche.Text)
            Case Keys.Escape : Me.Close()
            Case Keys.F4
        End Select
    End Sub

End Class
