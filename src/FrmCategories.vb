Imports Microsoft.Data.Sqlite

Partial Public Class FrmCategories

    ''' <summary>
    ''' Zero means no category is loaded, so the editor holds a new entry; btnSupprimer_Click
    ''' returns early on zero, and the value is set from the database only by ChargerCategorie or
    ''' after an insert.
    ''' </summary>
    Private _categorieId As Integer   = 0
    ''' <summary>
    ''' Chooses UPDATE over INSERT in btnEnregistrer_Click; it becomes True once a category is
    ''' loaded or just inserted, and btnNouveau_Click resets it.
    ''' </summary>
    Private _modeEdition As Boolean   = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FrmCategories_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.AutoScroll = True
        ' Delete stays off until ChargerCategorie finds a category with no active products.
        btnSupprimer.Enabled = False
        ' BeginInvoke queues the theme and first load on the message loop, so they run after Load
        ' returns rather than inside it.
        BeginInvoke(Sub()
                        DgvHelper.AppliquerThemeClair(dgvCategories)
                        ChargerCategories("")
                    End Sub)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch on each call; every search keystroke, F5, save and delete
    ''' ends here, and errors only reach lblStatus.
    ''' </summary>
    Private Sub ChargerCategories(Optional filtre As String = "")
        Try
            Dim sql As String
            Dim params() As SqliteParameter = Nothing

            If String.IsNullOrWhiteSpace(filtre) Then
                ' COUNT over a CASE with no ELSE counts only active products, because the CASE
                ' yields NULL otherwise; a category with three products, one deleted, shows 2, and
                ' the LEFT JOIN keeps a category with none at 0.
                sql = "SELECT c.id_categorie, " &
                      "       c.nom_categorie, " &
                      "       COALESCE(c.description, '') AS description, " &
                      "       COUNT(CASE WHEN p.is_deleted = 0 THEN 1 END) AS nb_produits, " &
                      "       strftime('%d/%m/%Y', c.date_creation) AS date_creation " &
                      "FROM categories c " &
                      "LEFT JOIN produits p ON p.id_categorie = c.id_categorie " &
                      "WHERE c.is_deleted = 0 " &
                      "GROUP BY c.id_categorie, c.nom_categorie, c.description, c.date_creation " &
                      "ORDER BY c.nom_categorie"
            Else
                ' Same query with a name filter; SQLite LIKE ignores case for ASCII letters, so
                ' "bo" matches "Boissons".
                sql = "SELECT c.id_categorie, " &
                      "       c.nom_categorie, " &
                      "       COALESCE(c.description, '') AS description, " &
                      "       COUNT(CASE WHEN p.is_deleted = 0 THEN 1 END) AS nb_produits, " &
                      "       strftime('%d/%m/%Y', c.date_creation) AS date_creation " &
                      "FROM categories c " &
                      "LEFT JOIN produits p ON p.id_categorie = c.id_categorie " &
                      "WHERE c.is_deleted = 0 " &
                      "  AND c.nom_categorie LIKE @f " &
                      "GROUP BY c.id_categorie, c.nom_categorie, c.description, c.date_creation " &
                      "ORDER BY c.nom_categorie"
                ' The filter is wrapped in % on both sides for a substring match and passed as a
                ' parameter, so any % or _ the user types acts as a wildcard.
                params = {DBConfig.P("@f", "%" & filtre & "%")}
            End If

            Dim dt As DataTable = DBConfig.ExecDataTable(sql, params)
            ' An empty table keeps the rebinding below working and yields "0 catégorie(s)".
            If dt Is Nothing Then dt = New DataTable()

            ' Effacer les colonnes AVANT d'assigner la DataSource
            dgvCategories.DataSource = Nothing
            ' Columns are cleared before rebinding so they are regenerated from the new table's
            ' schema rather than kept from the previous one.
            dgvCategories.Columns.Clear()
            dgvCategories.DataSource = dt

            ' Configuration des colonnes — vérification par Contains puis lecture locale
            If dgvCategories.Columns.Contains("id_categorie") Then
                ' The id stays in the grid, hidden, because the selection and double-click
                ' handlers read it from the row.
                dgvCategories.Columns("id_categorie").Visible = False
            End If

            If dgvCategories.Columns.Contains("nom_categorie") Then
                dgvCategories.Columns("nom_categorie").HeaderText = "Nom de la catégorie"
            End If

            If dgvCategories.Columns.Contains("description") Then
                dgvCategories.Columns("description").HeaderText = "Description"
            End If

            If dgvCategories.Columns.Contains("nb_produits") Then
                Dim colNb = dgvCategories.Columns("nb_produits")
                colNb.HeaderText = "Produits"
                colNb.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                colNb.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End If

            If dgvCategories.Columns.Contains("date_creation") Then
                Dim colDate = dgvCategories.Columns("date_creation")
                colDate.HeaderText = "Créée le"
                colDate.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            End If

            lblStatus.Text = dt.Rows.Count & " catégorie(s)"

        Catch ex As Exception
            lblStatus.Text = "Erreur chargement : " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Fills the editor for one category and switches to edit mode; if the id no longer returns a
    ''' row, it returns and leaves the previous editor state untouched.
    ''' </summary>
    Private Sub ChargerCategorie(id As Integer)
        Try
            Dim dt As DataTable = DBConfig.ExecDataTable(
                "SELECT * FROM categories WHERE id_categorie = @id",
                {DBConfig.P("@id", id)})
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return

            Dim row As DataRow = dt.Rows(0)
            _categorieId = id
            _modeEdition = True

            lblIdVal.Text = "ID: " & id.ToString()
            txtNom.Text = row("nom_categorie").ToString()
            ' Reads the raw column, so a NULL description becomes an empty box rather than text.
            txtDescription.Text = If(row.IsNull("description"), "", row("description").ToString())

            ' The product count is queried separately at selection time; it decides whether delete
            ' is offered and the label's color.
            Dim dtProd As DataTable = DBConfig.ExecDataTable(
                "SELECT COUNT(*) AS n FROM produits WHERE id_categorie = @id AND is_deleted = 0",
                {DBConfig.P("@id", id)})
            Dim nbProd As Integer = 0
            If dtProd IsNot Nothing AndAlso dtProd.Rows.Count > 0 Then nbProd = CInt(dtProd.Rows(0)("n"))

            lblNbProduits.Text = If(nbProd = 0,
                "ℹ  Aucun produit dans cette catégorie — suppression possible.",
                $"ℹ  {nbProd} produit(s) dans cette catégorie — suppression bloquée.")
            lblNbProduits.ForeColor = If(nbProd = 0, Color.FromArgb(34, 139, 34), Color.FromArgb(185, 50, 40))
            btnSupprimer.Enabled = (nbProd = 0)
            lblStatus.Text = "✔  Catégorie sélectionnée : " & txtNom.Text

        Catch ex As Exception
            lblStatus.Text = "Erreur chargement catégorie : " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Fires on any selection change, including keyboard moves, so each new row triggers two
    ''' queries in ChargerCategorie.
    ''' </summary>
    Private Sub dgvCategories_SelectionChanged(sender As Object, e As EventArgs) _
                                               Handles dgvCategories.SelectionChanged
        If dgvCategories.SelectedRows.Count = 0 Then Return
        Dim row = dgvCategories.SelectedRows(0)
        If row.Cells("id_categorie").Value IsNot DBNull.Value Then
            ChargerCategorie(CInt(row.Cells("id_categorie").Value))
        End If
    End Sub

    Private Sub dgvCategories_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) _
                                              Handles dgvCategories.CellDoubleClick
        ' A negative row index means the header was double-clicked.
        If e.RowIndex < 0 Then Return
        Dim row = dgvCategories.Rows(e.RowIndex)
        If row.Cells("id_categorie").Value IsNot DBNull.Value Then
            ChargerCategorie(CInt(row.Cells("id_categorie").Value))
            txtNom.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Resets to new-entry mode; btnSupprimer_Click also calls it after a delete to drop the
    ''' removed id.
    ''' </summary>
    Private Sub btnNouveau_Click(sender As Object, e As EventArgs) Handles btnNouveau.Click
        _categorieId = 0
        _modeEdition = False
        lblIdVal.Text = "ID: Nouveau"
        txtNom.Text = ""
        txtDescription.Text = ""
        lblNbProduits.Text = ""
        lblNbProduits.ForeColor = Color.FromArgb(90, 120, 180)
        btnSupprimer.Enabled = False
        lblStatus.Text = "Prêt à saisir une nouvelle catégorie"
        txtNom.Focus()
    End Sub

    Private Sub btnEnregistrer_Click(sender As Object, e As EventArgs) Handles btnEnregistrer.Click
        ' Whitespace-only names are rejected here, before the Trim below.
        If String.IsNullOrWhiteSpace(txtNom.Text) Then
            MessageBox.Show("Le nom de la catégorie est obligatoire.", "Validation",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtNom.Focus()
            Return
        End If

        Try
            Dim nom As String = txtNom.Text.Trim()
            ' A blank description is stored as NULL, not an empty string; the list query's
            ' COALESCE shows it as empty again.
            Dim desc As Object = If(Not String.IsNullOrWhiteSpace(txtDescription.Text),
                                     DirectCast(txtDescription.Text.Trim(), Object), DBNull.Value)

            If _modeEdition Then
                DBConfig.ExecNonQueryWithRetry(
                    "UPDATE categories SET nom_categorie = @nom, description = @desc WHERE id_categorie = @id",
                    {DBConfig.P("@nom", nom), DBConfig.P("@desc", desc), DBConfig.P("@id", _categorieId)}, 3)
                lblStatus.Text = "✔  Catégorie modifiée : " & nom
            Else
                DBConfig.ExecNonQueryWithRetry(
                    "INSERT INTO categories (nom_categorie, description) VALUES (@nom, @desc)",
                    {DBConfig.P("@nom", nom), DBConfig.P("@desc", desc)}, 3)
                ' The new id comes from LocalDB rather than DBConfig; if it returns nothing,
                ' _categorieId keeps its earlier value while the editor still switches to edit
                ' mode.
                Dim newId = LocalDB.ExecScalar("SELECT last_insert_rowid()", Nothing)
                If newId IsNot Nothing AndAlso newId IsNot DBNull.Value Then
                    _categorieId = CInt(newId)
                End If
                _modeEdition = True
                lblIdVal.Text = "ID: " & _categorieId.ToString()
                lblStatus.Text = "✔  Catégorie ajoutée : " & nom
            End If

            ' Reloads with the current search text so the saved row appears under the same filter.
            Dim idEnregistre = _categorieId, statut = lblStatus.Text
            ChargerCategories(txtRecherche.Text)
            ' Rebinding the grid selects its first row and loads that category; the saved one is
            ' loaded back so that the next save applies to it.
            ChargerCategorie(idEnregistre) : lblStatus.Text = statut

        Catch ex As Exception
            ' A duplicate name is detected by finding "UNIQUE" in the exception message, so the
            ' check depends on the database's error text.
            If ex.Message.Contains("UNIQUE") Then
                MessageBox.Show("Une catégorie portant ce nom existe déjà." & vbCrLf &
                                "Choisissez un nom différent.",
                                "Nom en doublon", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtNom.SelectAll()
                txtNom.Focus()
            Else
                MessageBox.Show("Erreur lors de l'enregistrement : " & ex.Message,
                                "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub

    Private Sub btnSupprimer_Click(sender As Object, e As EventArgs) Handles btnSupprimer.Click
        ' Nothing is deleted while the editor is in new-entry mode.
        If _categorieId = 0 Then Return

        Try
            ' The product count is queried again at click time, not read from the label, so
            ' products added since the category was selected still block the delete.
            Dim dtProd As DataTable = DBConfig.ExecDataTable(
                "SELECT COUNT(*) AS n FROM produits WHERE id_categorie = @id AND is_deleted = 0",
                {DBConfig.P("@id", _categorieId)})
            Dim nbProd As Integer = 0
            If dtProd IsNot Nothing AndAlso dtProd.Rows.Count > 0 Then nbProd = CInt(dtProd.Rows(0)("n"))

            If nbProd > 0 Then
                MessageBox.Show(
                    $"Impossible de supprimer « {txtNom.Text} »." & vbCrLf &
                    $"Cette catégorie est associée à {nbProd} produit(s) actif(s)." & vbCrLf & vbCrLf &
                    "Réaffectez ou supprimez d'abord ces produits.",
                    "Suppression impossible", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

        Catch ex As Exception
            ' A failed check stops the delete rather than going on without a count.
            lblStatus.Text = "Erreur vérification : " & ex.Message
            Return
        End Try

        ' Button2 makes No the default, so pressing Enter does not confirm.
        Dim rep = MessageBox.Show(
            $"Supprimer la catégorie « {txtNom.Text} » ?" & vbCrLf &
            "(Marquée comme supprimée — non effacée définitivement.)",
            "Confirmation suppression",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Warning,
            MessageBoxDefaultButton.Button2)

        If rep <> DialogResult.Yes Then Return

        Try
            ' Soft delete: the row stays in the table with is_deleted set, and the list query's
            ' c.is_deleted = 0 hides it.
            DBConfig.ExecNonQueryWithRetry(
                "UPDATE categories SET is_deleted = 1 WHERE id_categorie = @id",
                {DBConfig.P("@id", _categorieId)}, 3)
            lblStatus.Text = "✔  Catégorie supprimée."
            btnNouveau_Click(Nothing, EventArgs.Empty)
            ' Reloads with no filter, whatever text is still in the search box.
            ChargerCategories()
        Catch ex As Exception
            MessageBox.Show("Erreur lors de la suppression : " & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnFermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Queries the database on every keystroke; an emptied box takes the unfiltered branch.
    ''' </summary>
    Private Sub txtRecherche_TextChanged(sender As Object, e As EventArgs) _
                                         Handles txtRecherche.TextChanged
        ChargerCategories(txtRecherche.Text)
    End Sub

    Private Sub btnRechercher_Click(sender As Object, e As EventArgs) Handles btnRechercher.Click
        ChargerCategories(txtRecherche.Text)
    End Sub

    ''' <summary>
    ''' KeyPreview is set on the form, so these shortcuts fire even when a text box or the grid has
    ''' focus: F2 saves, F3 starts a new entry, F5 reloads and Escape closes.
    ''' </summary>
    Private Sub Form_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F2 : btnEnregistrer_Click(Nothing, EventArgs.Empty)
            Case Keys.F3 : btnNouveau_Click(Nothing, EventArgs.Empty)
            Case Keys.F5 : ChargerCategories(txtRecherche.Text)
            Case Keys.Escape : Me.Close()
        End Select
    End Sub

End Class
