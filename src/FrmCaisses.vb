Imports System.Collections.Generic
Imports System.Data
Imports Microsoft.Data.Sqlite
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Gestion des caisses (points de vente).
''' </summary>
''' <remarks>
'''   <para>
'''   Une caisse relie une équipe réduite d'utilisateurs à un sous-ensemble
'''   du catalogue. Cet écran pose donc, sur une fiche, trois réglages :
'''   </para>
'''   <list type="bullet">
'''     <item><term>l'identité</term> <description>nom, description, caisse active ou non (par défaut la caisse est
'''       créée active — un oubli de coche ne doit pas la rendre invisible à la vente) ;</description></item>
'''     <item><term>les utilisateurs affectés</term> <description>qui peut utiliser cette caisse.
'''       Admin et gérant y accèdent sans affectation : rien à cocher pour eux.</description></item>
'''     <item><term>les catégories vendables</term> <description>ce qui peut être sorti via cette caisse.
'''       <b>Aucune coche = la caisse vend tout le catalogue.</b></description></item>
'''   </list>
'''   <para>
'''   Chaque liste de cases correspond à une table de liaison :
'''   <c>caisses_utilisateurs</c> (id_caisse / id_utilisateur / is_deleted) et
'''   <c>caisses_categories</c> (id_caisse / id_categorie / is_deleted). La
'''   synchronisation marque d'abord toutes les liaisons de la caisse comme
'''   supprimées, réveille celles qui sont cochées et crée celles qui manquent.
'''   </para>
'''   <para>
'''   <b>is_deleted, jamais DELETE dur :</b> une caisse avec des ventes ne
'''   disparaît pas (les factures gardent leur <c>id_caisse</c> pour les
'''   rapports). Décider la suppression, c'est d'abord vérifier qu'aucune
'''   facture ne la réclame ; sinon le message explique qu'il faut la désactiver.
'''   </para>
''' </remarks>
Public Class FrmCaisses

    ''' <summary>
    ''' Id of the till shown on the form: 0 means a new till not yet saved, a positive value means
    ''' an existing row. EnregistrerClick picks INSERT or UPDATE from it, SynchroniserLiaison writes
    ''' links under it, and SupprimerClick refuses to act while it is 0.
    ''' </summary>
    Private _idCaisse As Integer = 0
    ''' <summary>
    ''' Set to True only around the grid clear in Reinitialiser, so that ListeSelectionChanged
    ''' ignores the SelectionChanged event and does not reload a record over the blank form.
    ''' </summary>
    Private _majListe As Boolean = False

    ''' <summary>
    ''' AutoPopDelay is in milliseconds, so tooltips stay up for 15 seconds, long enough to read the
    ''' longer hints on the name and active box.
    ''' </summary>
    Private ReadOnly _tips As New ToolTip With {.AutoPopDelay = 15000, .InitialDelay = 350, .ReshowDelay = 100}

    ''' <summary>
    ''' The whole screen is built here in code. The partial class only declares the control fields
    ''' that the rest of the form uses.
    ''' </summary>
    Public Sub New()
        Text = "Caisses (points de vente) — BrasavanPrint"
        ClientSize = New Size(1060, 620)
        MinimumSize = New Size(880, 560)
        StartPosition = FormStartPosition.CenterParent
        BackColor = Color.FromArgb(245, 247, 254)
        Font = New Font("Segoe UI", 9.0F)
        KeyPreview = True

        ' Read-only grid with single, full-row selection, so CurrentRow always names exactly one
        ' till for ListeSelectionChanged.
        dgvListe = New DataGridView With {
            .Dock = DockStyle.Fill,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False,
            .ReadOnly = True,
            .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False,
            .RowHeadersVisible = False,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            .BackgroundColor = Color.White,
            .BorderStyle = BorderStyle.None
        }
        DgvHelper.AppliquerThemeClair(dgvListe)
        AddHandler dgvListe.SelectionChanged, AddressOf ListeSelectionChanged

        Dim pGauche As New Panel With {.Dock = DockStyle.Left, .Width = 440, .Padding = New Padding(10, 8, 6, 8)}
        Dim lblL As New Label With {.Text = "Caisses", .Dock = DockStyle.Top, .Height = 26, .Font = New Font("Segoe UI", 10.5F, FontStyle.Bold), .ForeColor = Color.FromArgb(50, 70, 130)}
        ' The grid (Fill) is added before its title label (Top). WinForms docks later-added
        ' controls first, so the label takes the top 26 pixels and the grid fills what is left.
        pGauche.Controls.Add(dgvListe)
        pGauche.Controls.Add(lblL)

        ' Controls on the right are placed at fixed coordinates down to about y 504. AutoScroll
        ' adds scrollbars when the form is shrunk toward its minimum size.
        Dim pDroit As New Panel With {.Dock = DockStyle.Fill, .Padding = New Padding(6, 8, 10, 8), .AutoScroll = True}
        Dim lblF As New Label With {.Text = "Fiche caisse", .Location = New Point(4, 0), .Size = New Size(300, 26), .Font = New Font("Segoe UI", 10.5F, FontStyle.Bold), .ForeColor = Color.FromArgb(50, 70, 130)}

        Dim lblN As New Label With {.Text = "Nom de la caisse *", .Location = New Point(4, 34), .Size = New Size(150, 18)}
        txtNom = New TextBox With {.Location = New Point(4, 54), .Size = New Size(300, 24)}
        _tips.SetToolTip(txtNom, "Ex. « Grand format », « Secrétariat / petit format ».")
        Dim lblD As New Label With {.Text = "Description", .Location = New Point(4, 86), .Size = New Size(150, 18)}
        txtDescription = New TextBox With {.Location = New Point(4, 106), .Size = New Size(560, 46), .Multiline = True}
        ' Checked by default so a new till is active unless the user unchecks it on purpose.
        chkActif = New CheckBox With {.Text = "Caisse active", .Location = New Point(4, 160), .Size = New Size(200, 22), .Checked = True}
        _tips.SetToolTip(chkActif, "Une caisse inactive n'est plus proposée à la vente, mais ses ventes passées restent dans les rapports.")

        Dim lblUsers As New Label With {.Text = "Utilisateurs affectés", .Location = New Point(4, 192), .Size = New Size(260, 18), .Font = New Font("Segoe UI", 9.0F, FontStyle.Bold), .ForeColor = Color.FromArgb(50, 70, 130)}
        Dim lblUsers2 As New Label With {.Text = "Admin et gérant accèdent à toutes les caisses sans affectation.", .Location = New Point(4, 212), .Size = New Size(280, 32), .ForeColor = Color.FromArgb(80, 80, 110)}
        ' CheckOnClick toggles a box on a single click instead of requiring a select click first.
        ' The same applies to the category list.
        clbUtilisateurs = New CheckedListBox With {.Location = New Point(4, 248), .Size = New Size(276, 180), .CheckOnClick = True, .BackColor = Color.White}

        Dim lblCat As New Label With {.Text = "Catégories vendables", .Location = New Point(292, 192), .Size = New Size(260, 18), .Font = New Font("Segoe UI", 9.0F, FontStyle.Bold), .ForeColor = Color.FromArgb(50, 70, 130)}
        lblInfoCategories = New Label With {.Text = "Aucune coche = la caisse vend tout le catalogue.", .Location = New Point(292, 212), .Size = New Size(280, 32), .ForeColor = Color.FromArgb(80, 80, 110)}
        clbCategories = New CheckedListBox With {.Location = New Point(292, 248), .Size = New Size(276, 180), .CheckOnClick = True, .BackColor = Color.White}

        lblStatus = New Label With {.Location = New Point(4, 438), .Size = New Size(564, 22), .ForeColor = Color.FromArgb(80, 80, 110)}

        ' Buttons sit 140 pixels apart: 132 wide plus an 8-pixel gap, at x 4, 144, 284 and 424.
        btnNouveau = Bouton("＋  Nouvelle", New Point(4, 468), Color.FromArgb(108, 117, 125))
        btnEnregistrer = Bouton("✔  Enregistrer", New Point(144, 468), Color.FromArgb(40, 130, 76))
        btnSupprimer = Bouton("🗑  Supprimer", New Point(284, 468), Color.FromArgb(192, 57, 43))
        btnFermer = Bouton("Fermer", New Point(424, 468), Color.FromArgb(90, 98, 120))

        AddHandler btnNouveau.Click, AddressOf NouveauClick
        AddHandler btnEnregistrer.Click, AddressOf EnregistrerClick
        AddHandler btnSupprimer.Click, AddressOf SupprimerClick
        AddHandler btnFermer.Click, Sub() Close()

        pDroit.Controls.AddRange({lblF, lblN, txtNom, lblD, txtDescription, chkActif,
                                  lblUsers, lblUsers2, clbUtilisateurs,
                                  lblCat, lblInfoCategories, clbCategories,
                                  lblStatus, btnNouveau, btnEnregistrer, btnSupprimer, btnFermer})
        ' The Fill panel is added before the Left panel. Because later-added controls dock first,
        ' pGauche claims its 440 pixels and pDroit fills the rest.
        Controls.Add(pDroit)
        Controls.Add(pGauche)

        ' Data loading waits for Load, when all controls exist and the form is about to show.
        AddHandler Load, AddressOf FrmCaisses_Load
    End Sub

    Private Function Bouton(texte As String, pos As Point, couleur As Color) As Button
        Dim b As New Button With {
            .Text = texte, .Location = pos, .Size = New Size(132, 36),
            .BackColor = couleur, .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat, .Cursor = Cursors.Hand,
            .Font = New Font("Segoe UI", 9.5F, FontStyle.Bold)
        }
        b.FlatAppearance.BorderSize = 0
        Return b
    End Function

    Private Sub FrmCaisses_Load(sender As Object, e As EventArgs)
        ' Both checklists are filled before ChargerListe. Binding the grid can raise
        ' SelectionChanged and call ChargerFiche, whose CocherSelon needs the items to already be
        ' present. Reinitialiser runs last to drop that selection and open a blank new-till form.
        ChargerUtilisateurs()
        ChargerCategories()
        ChargerListe()
        Reinitialiser()
    End Sub

    ' ======== CHARGEMENT ========

    ''' <summary>Remplit la liste des utilisateurs affectables (non supprimés,
    ''' tous rôles confondus).</summary>
    Private Sub ChargerUtilisateurs()
        Try
            Dim t = DBConfig.ExecDataTable(
                "SELECT user_id, username, role FROM utilisateurs WHERE is_deleted = 0 ORDER BY username", Nothing)
            ' A null table leaves the current items untouched instead of clearing them.
            If t Is Nothing Then Return
            clbUtilisateurs.Items.Clear()
            For Each r As DataRow In t.Rows
                ' Each item keeps the user_id and displays the username followed by the role label
                ' in parentheses. Only the id is used when saving.
                Dim libelle = $"{r("username")}  ({FrmUtilisateurs.LibelleRole(r("role").ToString())})"
                clbUtilisateurs.Items.Add(New ItemCoche(CInt(r("user_id")), libelle))
            Next
        Catch ex As Exception
            ' Read errors are shown in the status label rather than thrown, so the form still
            ' opens with an empty list.
            lblStatus.Text = "Utilisateurs illisibles : " & ex.Message
        End Try
    End Sub

    ''' <summary>Remplit la liste des catégories vendables (cases décochées par
    ''' défaut — la coche revient à « cette catégorie est VENDUE par cette
    ''' caisse » ; aucune coche = tout passe).</summary>
    Private Sub ChargerCategories()
        Try
            Dim t = DBConfig.ExecDataTable(
                "SELECT id_categorie, nom_categorie FROM categories WHERE is_deleted = 0 ORDER BY nom_categorie", Nothing)
            ' As with users, a null result keeps the previous category items.
            If t Is Nothing Then Return
            clbCategories.Items.Clear()
            For Each r As DataRow In t.Rows
                clbCategories.Items.Add(New ItemCoche(CInt(r("id_categorie")), r("nom_categorie").ToString()))
            Next
        Catch ex As Exception
            lblStatus.Text = "Catégories illisibles : " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Builds one grid row per non-deleted till with two summary columns. Each summary joins only
    ''' live link rows to live users or categories. DISTINCT collapses repeated links, and the inner
    ''' ORDER BY feeds names to GROUP_CONCAT alphabetically. With no live links GROUP_CONCAT yields
    ''' NULL, so COALESCE shows '— aucun —' for users and 'Tout le catalogue' for categories,
    ''' matching the no-check-means-everything rule. A NULL actif is shown as 'Oui'. The SQL aliases
    ''' become the column headers.
    ''' </summary>
    Private Sub ChargerListe()
        Try
            Dim t = DBConfig.ExecDataTable(
                "SELECT c.id_caisse, c.nom_caisse AS Caisse, " &
                "  COALESCE((SELECT GROUP_CONCAT(nom, ', ') FROM " &
                "     (SELECT DISTINCT u.username AS nom FROM caisses_utilisateurs cu " &
                "        JOIN utilisateurs u ON u.user_id = cu.id_utilisateur " &
                "      WHERE cu.id_caisse = c.id_caisse AND cu.is_deleted = 0 " &
                "        AND u.is_deleted = 0 ORDER BY u.username)), " &
                "   '— aucun —') AS Utilisateurs, " &
                "  COALESCE((SELECT GROUP_CONCAT(nom, ', ') FROM " &
                "     (SELECT DISTINCT cat.nom_categorie AS nom FROM caisses_categories cc " &
                "        JOIN categories cat ON cat.id_categorie = cc.id_categorie " &
                "      WHERE cc.id_caisse = c.id_caisse AND cc.is_deleted = 0 " &
                "        AND cat.is_deleted = 0 ORDER BY cat.nom_categorie)), " &
                "   'Tout le catalogue') AS Catégories, " &
                "  CASE WHEN COALESCE(c.actif, 1) = 1 THEN 'Oui' ELSE 'Non' END AS Active " &
                "FROM caisses c WHERE c.is_deleted = 0 ORDER BY c.nom_caisse", Nothing)
            ' Setting DataSource can raise SelectionChanged and load the first row into the form.
            dgvListe.DataSource = t
            ' id_caisse is hidden but kept in the grid, because selection handling and
            ' SelectionnerDansListe read the id from it.
            If dgvListe.Columns.Contains("id_caisse") Then dgvListe.Columns("id_caisse").Visible = False
        Catch ex As Exception
            lblStatus.Text = "Liste illisible : " & ex.Message
        End Try
    End Sub

    Private Sub ListeSelectionChanged(sender As Object, e As EventArgs)
        ' Skips events raised while Reinitialiser clears the grid, and events that leave nothing
        ' selected, such as ClearSelection in NouveauClick.
        If _majListe OrElse dgvListe.SelectedRows.Count = 0 OrElse dgvListe.CurrentRow Is Nothing Then Return
        Dim cell = dgvListe.CurrentRow.Cells("id_caisse")
        ' A missing or NULL id leaves the form as it is instead of failing on CInt.
        If cell Is Nothing OrElse cell.Value Is Nothing OrElse cell.Value Is DBNull.Value Then Return
        _idCaisse = CInt(cell.Value)
        ChargerFiche(_idCaisse)
    End Sub

    Private Sub SelectionnerDansListe(id As Integer)
        For Each row As DataGridViewRow In dgvListe.Rows
            Dim c = row.Cells("id_caisse")
            If c?.Value IsNot Nothing AndAlso c.Value IsNot DBNull.Value AndAlso CInt(c.Value) = id Then
                row.Selected = True
                dgvListe.CurrentCell = row.Cells("Caisse")
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the identity from the database rather than the grid so the description is available.
    ''' If no row is found it returns and leaves the form unchanged.
    ''' </summary>
    Private Sub ChargerFiche(id As Integer)
        Try
            Dim t = DBConfig.ExecDataTable(
                "SELECT nom_caisse, description, actif FROM caisses WHERE id_caisse = @id",
                {DBConfig.P("@id", id)})
            If t Is Nothing OrElse t.Rows.Count = 0 Then Return
            Dim r = t.Rows(0)
            txtNom.Text = r("nom_caisse").ToString()
            txtDescription.Text = If(r.IsNull("description"), "", r("description").ToString())
            ' NULL actif counts as active, the same rule the list query uses for its Active
            ' column.
            chkActif.Checked = r.IsNull("actif") OrElse CInt(r("actif")) = 1

            ' Coche les utilisateurs et catégories déjà affectés (actifs au sens table de liaison).
            CocherSelon(clbUtilisateurs, IdsAffectes("caisses_utilisateurs", "id_utilisateur", id))
            ' Links whose user or category is no longer in the checklists are ignored, because
            ' CocherSelon only walks the items that were loaded.
            CocherSelon(clbCategories, IdsAffectes("caisses_categories", "id_categorie", id))
            lblStatus.ForeColor = Color.FromArgb(80, 80, 110)
            lblStatus.Text = $"Caisse « {txtNom.Text} » chargée."
            btnEnregistrer.Enabled = True
        Catch ex As Exception
            lblStatus.ForeColor = Color.FromArgb(192, 57, 43)
            lblStatus.Text = "Lecture impossible : " & ex.Message
            btnEnregistrer.Enabled = False
        End Try
    End Sub

    ''' <summary>Renvoie les identifiants encore affectés (is_deleted = 0) via
    ''' la table de liaison <paramref name="table"/>.</summary>
    Private Function IdsAffectes(table As String, colonne As String, idCaisse As Integer) As List(Of Integer)
        Dim liste As New List(Of Integer)
        Dim t = DBConfig.ExecDataTable(
            $"SELECT DISTINCT {colonne} FROM {table} WHERE id_caisse = @c AND is_deleted = 0",
            {DBConfig.P("@c", idCaisse)})
        If t IsNot Nothing Then
            For Each r As DataRow In t.Rows
                ' NULL values in the link column are skipped so CInt never sees DBNull.
                If Not r.IsNull(colonne) Then liste.Add(CInt(r(colonne)))
            Next
        End If
        Return liste
    End Function

    ''' <summary>
    ''' Every item is set explicitly to checked or unchecked, so the checks of the previously shown
    ''' till never carry over. Items that are not ItemCoche are left alone.
    ''' </summary>
    Private Shared Sub CocherSelon(clb As CheckedListBox, ids As List(Of Integer))
        For i As Integer = 0 To clb.Items.Count - 1
            Dim it = TryCast(clb.Items(i), ItemCoche)
            If it IsNot Nothing Then clb.SetItemChecked(i, ids.Contains(it.Id))
        Next
    End Sub

    Private Sub Reinitialiser()
        ' The flag wraps ClearSelection so the resulting SelectionChanged does not reload a till.
        ' _idCaisse is then reset to 0, which makes the next save an INSERT.
        _majListe = True : dgvListe.ClearSelection() : _majListe = False
        _idCaisse = 0
        txtNom.Text = "" : txtDescription.Text = ""
        btnEnregistrer.Enabled = True
        chkActif.Checked = True
        ' Both lists end fully unchecked: no users assigned and, by the category rule, the whole
        ' catalogue sellable.
        For i As Integer = 0 To clbUtilisateurs.Items.Count - 1 : clbUtilisateurs.SetItemChecked(i, False) : Next
        For i As Integer = 0 To clbCategories.Items.Count - 1 : clbCategories.SetItemChecked(i, False) : Next
        lblStatus.ForeColor = Color.FromArgb(80, 80, 110)
        lblStatus.Text = "Nouvelle caisse — saisissez un nom puis Enregistrer."
    End Sub

    Private Sub NouveauClick(sender As Object, e As EventArgs)
        ' This first clear runs without the flag. ListeSelectionChanged still returns, because no
        ' rows remain selected.
        dgvListe.ClearSelection()
        Reinitialiser()
        txtNom.Focus()
    End Sub

    ' ======== ENREGISTREMENT ========

    Private Sub EnregistrerClick(sender As Object, e As EventArgs)
        ' Whitespace-only names are trimmed to empty and rejected before any database work.
        Dim nom = txtNom.Text.Trim()
        If String.IsNullOrEmpty(nom) Then
            MessageBox.Show("Le nom de la caisse est obligatoire.", "Caisse",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtNom.Focus() : Return
        End If
        Try
            Dim idEnregistre As Integer
            Dim idAvant As Integer = _idCaisse
            ' The identity row and both link tables are written in one transaction. A failure at
            ' any step rolls back all of them, so no till is saved with only part of its settings.
            Using cn = LocalDB.OpenConnection()
                Using tx = cn.BeginTransaction()
                    Try
                        ' 1) fiche d'identité
                        If _idCaisse <= 0 Then
                            Using cmd As New SqliteCommand(
                                "INSERT INTO caisses (nom_caisse, description, actif) " &
                                "VALUES (@n, @d, @a)", cn, tx)
                                cmd.Parameters.AddWithValue("@n", nom)
                                cmd.Parameters.AddWithValue("@d", txtDescription.Text.Trim())
                                cmd.Parameters.AddWithValue("@a", If(chkActif.Checked, 1, 0))
                                cmd.ExecuteNonQuery()
                            End Using
                            ' last_insert_rowid() on the same connection returns the id of the row
                            ' just inserted. It must be stored in _idCaisse before
                            ' SynchroniserLiaison runs, because the link rows are written under
                            ' that field.
                            Using idc As New SqliteCommand("SELECT last_insert_rowid()", cn, tx)
                                _idCaisse = Convert.ToInt32(idc.ExecuteScalar())
                            End Using
                        Else
                            Using cmd As New SqliteCommand(
                                "UPDATE caisses SET nom_caisse = @n, description = @d, actif = @a " &
                                "WHERE id_caisse = @id", cn, tx)
                                cmd.Parameters.AddWithValue("@n", nom)
                                cmd.Parameters.AddWithValue("@d", txtDescription.Text.Trim())
                                cmd.Parameters.AddWithValue("@a", If(chkActif.Checked, 1, 0))
                                cmd.Parameters.AddWithValue("@id", _idCaisse)
                                cmd.ExecuteNonQuery()
                            End Using
                        End If

                        ' 2) liaisons utilisateurs et catégories : le toggle is_deleted
                        '    conserve un historique propre et reste idempotent si on
                        '    rejoue l'opération.
                        SynchroniserLiaison(cn, tx, "caisses_utilisateurs", "id_utilisateur",
                                            IdsCoches(clbUtilisateurs))
                        SynchroniserLiaison(cn, tx, "caisses_categories", "id_categorie",
                                            IdsCoches(clbCategories))

                        tx.Commit()
                    Catch
                        ' Restores the previous id, rolls back, then rethrows to the outer Catch,
                        ' which shows the error in the status label and in a message box.
                        _idCaisse = idAvant : tx.Rollback() : Throw
                    End Try
                End Using
            End Using
            ' The saved id is copied first because ChargerListe rebinds the grid, and the
            ' selection events that follow can overwrite _idCaisse with another row's id. It is
            ' restored afterwards so the form stays on the till just saved.
            idEnregistre = _idCaisse
            ChargerListe()
            ' Making the saved row current triggers ListeSelectionChanged, which reloads the form
            ' from the database. If the id is not in the list, nothing is selected.
            SelectionnerDansListe(idEnregistre)
            _idCaisse = idEnregistre
            lblStatus.ForeColor = Color.FromArgb(40, 130, 76)
            lblStatus.Text = $"✔  Caisse « {nom} » enregistrée."
        Catch ex As Exception
            lblStatus.ForeColor = Color.FromArgb(192, 57, 43)
            lblStatus.Text = "Enregistrement impossible : " & ex.Message
            MessageBox.Show("Enregistrement impossible :" & vbCrLf & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the ids in display order, alphabetical by label. Items that are not ItemCoche are
    ''' skipped.
    ''' </summary>
    Private Shared Function IdsCoches(clb As CheckedListBox) As List(Of Integer)
        Dim liste As New List(Of Integer)
        For Each it In clb.CheckedItems
            Dim c = TryCast(it, ItemCoche)
            If c IsNot Nothing Then liste.Add(c.Id)
        Next
        Return liste
    End Function

    ''' <summary>Amène la table de liaison <paramref name="table"/> de la caisse
    ''' courante à l'état « liée exactement aux ids fournis ».</summary>
    Private Sub SynchroniserLiaison(cn As SqliteConnection, tx As SqliteTransaction, table As String,
                                    colonne As String, ids As List(Of Integer))
        ' Toutes les liaisons existantes repassent à « non affecté » ; on
        ' réveille ensuite uniquement celles (ou crée si absentes) qui sont
        ' encore voulues. Le toggle is_deleted évite de dupliquer une liaison
        ' supprimée par le passé lorsqu'on la coche à nouveau.
        Using cmd As New SqliteCommand(
            $"UPDATE {table} SET is_deleted = 1 WHERE id_caisse = @c AND is_deleted = 0", cn, tx)
            cmd.Parameters.AddWithValue("@c", _idCaisse)
            cmd.ExecuteNonQuery()
        End Using
        For Each idV In ids
            Dim maj As Integer
            ' No is_deleted filter here, so every existing row for this pair is revived, including
            ' earlier duplicates.
            Using u As New SqliteCommand(
                $"UPDATE {table} SET is_deleted = 0 WHERE id_caisse = @c AND {colonne} = @i",
                cn, tx)
                u.Parameters.AddWithValue("@c", _idCaisse)
                u.Parameters.AddWithValue("@i", idV)
                maj = u.ExecuteNonQuery()
            End Using
            ' A count of zero means this till never had this link, so a new row is created instead
            ' of revived.
            If maj = 0 Then
                Using i As New SqliteCommand(
                    $"INSERT INTO {table} (id_caisse, {colonne}) VALUES (@c, @i)", cn, tx)
                    i.Parameters.AddWithValue("@c", _idCaisse)
                    i.Parameters.AddWithValue("@i", idV)
                    i.ExecuteNonQuery()
                End Using
            End If
        Next
    End Sub

    ' ======== SUPPRESSION LOGIQUE ========

    Private Sub SupprimerClick(sender As Object, e As EventArgs)
        ' Deletion needs a till loaded from the list. A new, unsaved form has id 0.
        If _idCaisse <= 0 Then
            MessageBox.Show("Sélectionnez d'abord une caisse.", "Caisse",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim nom = txtNom.Text.Trim()

        ' Garde-fou : la suppression ne doit pas rendre muets les rapports
        ' de ventes déjà faites via cette caisse.
        Dim nbFactures As Integer = 0
        Try
            Dim v = LocalDB.ExecScalar(
                "SELECT COUNT(*) FROM factures WHERE id_caisse = @c AND is_deleted = 0",
                {LocalDB.P("@c", _idCaisse)})
            ' COUNT(*) returns a number. The Nothing and DBNull checks only protect Convert from
            ' an empty result, and a failed query stops the deletion.
            If v IsNot Nothing AndAlso Not TypeOf v Is DBNull Then nbFactures = Convert.ToInt32(v)
        Catch ex As Exception
            lblStatus.ForeColor = Color.FromArgb(192, 57, 43)
            lblStatus.Text = "Suppression impossible : " & ex.Message
            Return
        End Try
        ' Tills with live invoices are never flagged as deleted. The message points the user to
        ' unchecking active and saving instead.
        If nbFactures > 0 Then
            MessageBox.Show(
                $"La caisse « {nom} » a déjà enregistré {nbFactures} vente(s)." & vbCrLf & vbCrLf &
                "Elle ne peut pas être supprimée sans fausser les rapports." & vbCrLf &
                "Décochez « Caisse active » puis Enregistrer pour la retirer de la vente.",
                "Suppression impossible", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' The default button is No, so pressing Enter does not delete.
        If MessageBox.Show($"Supprimer la caisse « {nom} » ?", "Confirmer",
                           MessageBoxButtons.YesNo, MessageBoxIcon.Warning,
                           MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Return
        Try
            ' The till and all of its user and category links are flagged, not removed. The rows
            ' stay in place for anything that still references id_caisse.
            LocalDB.ExecNonQuery("UPDATE caisses SET is_deleted = 1 WHERE id_caisse = @id",
                                 {LocalDB.P("@id", _idCaisse)})
            LocalDB.ExecNonQuery("UPDATE caisses_utilisateurs SET is_deleted = 1 WHERE id_caisse = @id",
                                 {LocalDB.P("@id", _idCaisse)})
            LocalDB.ExecNonQuery("UPDATE caisses_categories SET is_deleted = 1 WHERE id_caisse = @id",
                                 {LocalDB.P("@id", _idCaisse)})
            ' The list is reloaded without the deleted till, then the form returns to new-till
            ' mode with _idCaisse at 0.
            ChargerListe() : Reinitialiser()
            lblStatus.ForeColor = Color.FromArgb(40, 130, 76)
            lblStatus.Text = $"✔  Caisse « {nom} » supprimée."
        Catch ex As Exception
            lblStatus.ForeColor = Color.FromArgb(192, 57, 43)
            lblStatus.Text = "Suppression impossible : " & ex.Message
        End Try
    End Sub

    ''' <summary>Enrobe un couple id / libellé pour alimenter un CheckedListBox
    ''' sans perdre la valeur.</summary>
    Private NotInheritable Class ItemCoche
        ''' <summary>
        ''' The database id that CocherSelon matches against and IdsCoches collects when saving.
        ''' </summary>
        Public ReadOnly Property Id As Integer
        Private ReadOnly _libelle As String
        Public Sub New(identifiant As Integer, libelle As String)
            Id = identifiant : _libelle = libelle
        End Sub
        ''' <summary>
        ''' CheckedListBox displays an item by calling ToString, so the label is shown while the id
        ''' stays attached to the item.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _libelle
        End Function
    End Class

End Class
