Partial Public Class FrmUtilisateurs
    Inherits System.Windows.Forms.Form

    Private ReadOnly CouleurAccent As Color = Color.FromArgb(67, 97, 238)
    Private ReadOnly CouleurEntete As Color = Color.FromArgb(10, 20, 80)
    Private ReadOnly CouleurFondClair As Color = Color.FromArgb(246, 248, 255)
    Private ReadOnly CouleurFond As Color = Color.FromArgb(232, 236, 252)
    Private ReadOnly CouleurDanger As Color = Color.FromArgb(220, 53, 69)
    Private ReadOnly CouleurSucces As Color = Color.FromArgb(40, 167, 69)

    ''' <summary>
    ''' Builds the whole layout in code. Because the form opens maximized, the 1200 x 720 size only
    ''' applies when the window is restored.
    ''' </summary>
    Public Sub New()
        Text = "Utilisateurs — BrasavanPrint"
        Size = New Size(1200, 720)
        StartPosition = FormStartPosition.CenterScreen
        WindowState = FormWindowState.Maximized
        BackColor = CouleurFond
        Font = New Font("Segoe UI", 9)

        ' En-tête
        Dim pnlHeader As New Panel()
        pnlHeader.Dock = DockStyle.Top
        pnlHeader.Height = 60
        pnlHeader.BackColor = CouleurEntete
        Dim lblTitre As New Label() With {.Text = "  👤  Utilisateurs", .Dock = DockStyle.Fill, .Font = New Font("Segoe UI", 14, FontStyle.Bold), .ForeColor = Color.White, .TextAlign = ContentAlignment.MiddleLeft}
        Dim lblCopyright As New Label() With {.Text = "BrasavanPrint © 2026", .Dock = DockStyle.Right, .Width = 160, .Font = New Font("Segoe UI", 8), .ForeColor = Color.FromArgb(130, 155, 215), .TextAlign = ContentAlignment.MiddleRight, .Padding = New Padding(0, 0, 14, 0)}
        pnlHeader.Controls.Add(lblTitre)
        pnlHeader.Controls.Add(lblCopyright)

        ' Barre des boutons
        Dim pnlBtns As New Panel()
        pnlBtns.Dock = DockStyle.Top
        pnlBtns.Height = 64
        pnlBtns.BackColor = Color.White
        pnlBtns.Padding = New Padding(16, 14, 16, 14)

        Me.btnNouveau = New Button With {
            .Text = "+ Nouvel utilisateur",
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right,
            .Size = New Size(170, 32),
            .Location = New Point(0, 4),
            .BackColor = CouleurSucces, .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat, .Font = New Font("Segoe UI", 9.5, FontStyle.Bold)
        }
        btnNouveau.FlatAppearance.BorderSize = 0

        Me.btnActiver = New Button With {
            .Text = "Réactiver",
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right,
            .Size = New Size(110, 32),
            .Location = New Point(0, 4),
            .BackColor = CouleurAccent, .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat, .Font = New Font("Segoe UI", 9.5, FontStyle.Bold)
        }
        btnActiver.FlatAppearance.BorderSize = 0

        Me.btnDesactiver = New Button With {
            .Text = "Désactiver",
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right,
            .Size = New Size(110, 32),
            .Location = New Point(0, 4),
            .BackColor = CouleurDanger, .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat, .Font = New Font("Segoe UI", 9.5, FontStyle.Bold)
        }
        btnDesactiver.FlatAppearance.BorderSize = 0

        ' All three buttons' initial locations are overwritten just below. Désactiver sits at x 0,
        ' Réactiver at x 110 right after its 110 px width, and Nouvel utilisateur at x 300.
        Dim pnlBtnsRight As New Panel() With {.Dock = DockStyle.Right, .Width = 410}
        btnNouveau.Location = New Point(300, 4)
        btnActiver.Location = New Point(110, 4)
        btnDesactiver.Location = New Point(0, 4)
        pnlBtnsRight.Controls.Add(btnNouveau)
        pnlBtnsRight.Controls.Add(btnActiver)
        pnlBtnsRight.Controls.Add(btnDesactiver)
        pnlBtns.Controls.Add(pnlBtnsRight)

        ' Grille
        dgvUtilisateurs = New DataGridView With {
            .Dock = DockStyle.Fill,
            .ReadOnly = True,
            .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            .Font = New Font("Segoe UI", 9.5),
            .RowTemplate = New DataGridViewRow() With {.Height = 32},
            .BorderStyle = BorderStyle.None,
            .BackgroundColor = Color.White
        }

        Dim pnlGrid As New Panel() With {.Dock = DockStyle.Fill, .Padding = New Padding(12)}
        pnlGrid.Controls.Add(dgvUtilisateurs)

        ' WinForms docks controls starting from the last one added. The header therefore takes the
        ' top first, the button bar goes under it, and the grid, added first, fills what remains.
        Controls.Add(pnlGrid)
        Controls.Add(pnlBtns)
        Controls.Add(pnlHeader)

        AddHandler Load, AddressOf FrmUtilisateurs_Load
        AddHandler btnNouveau.Click, AddressOf BtnNouveau_Click
        ' Both buttons share ChangerStatut: True means reactivate (is_deleted = 0) and False means
        ' deactivate.
        AddHandler btnActiver.Click, Sub(s, e) ChangerStatut(True)
        AddHandler btnDesactiver.Click, Sub(s, e) ChangerStatut(False)
        AddHandler dgvUtilisateurs.SelectionChanged, AddressOf DgvUtilisateurs_SelectionChanged
    End Sub

    Private Sub FrmUtilisateurs_Load(sender As Object, e As EventArgs)
        ' BeginInvoke queues the styling and the first load so they run after Load returns. The
        ' explicit SelectionChanged call then sets the button states for whatever row the binding
        ' selected.
        BeginInvoke(New Action(Sub()
                                   DgvHelper.AppliquerThemeClair(dgvUtilisateurs)
                                   StyleEntete(dgvUtilisateurs)
                                   AfficherNumerosLigne(dgvUtilisateurs)
                                   ChargerUtilisateurs()
                                   DgvUtilisateurs_SelectionChanged(Nothing, EventArgs.Empty)
                               End Sub))
    End Sub

    Private Sub StyleEntete(dgv As DataGridView)
        ' Without this, the system visual style overrides the custom header colours set below.
        dgv.EnableHeadersVisualStyles = False
        dgv.ColumnHeadersDefaultCellStyle.BackColor = CouleurAccent
        dgv.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
        dgv.ColumnHeadersDefaultCellStyle.Font = New Font("Segoe UI", 9.5, FontStyle.Bold)
        dgv.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        dgv.ColumnHeadersHeight = 36
        dgv.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
        dgv.CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal
        dgv.GridColor = Color.FromArgb(215, 224, 245)
    End Sub

    Private Sub AfficherNumerosLigne(dgv As DataGridView)
        dgv.RowHeadersVisible = True
        dgv.RowHeadersWidth = 40
        dgv.RowHeadersDefaultCellStyle.BackColor = Color.FromArgb(245, 247, 254)
        dgv.RowHeadersDefaultCellStyle.SelectionBackColor = Color.FromArgb(245, 247, 254)
        dgv.RowHeadersDefaultCellStyle.ForeColor = CouleurEntete
        dgv.RowHeadersDefaultCellStyle.SelectionForeColor = CouleurEntete
        ' Attaches the handler once per call, so this must run only once per grid or the numbers
        ' are painted twice.
        AddHandler dgv.RowPostPaint, AddressOf Dgv_RowPostPaint
    End Sub

    ''' <summary>
    ''' Paints over each row header with the row's 1-based display position. Row index 0 shows "1".
    ''' The number follows the on-screen order, not user_id. The fill colour matches the row-header
    ''' style so the default header content is hidden.
    ''' </summary>
    Private Sub Dgv_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs)
        Dim dgv = DirectCast(sender, DataGridView)
        Dim idx = (e.RowIndex + 1).ToString()
        Using fmt As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center},
              fondBrush As New SolidBrush(Color.FromArgb(245, 247, 254)),
              texteBrush As New SolidBrush(CouleurEntete)
            Dim rect As New Rectangle(e.RowBounds.Left, e.RowBounds.Top, dgv.RowHeadersWidth, e.RowBounds.Height)
            e.Graphics.FillRectangle(fondBrush, rect)
            e.Graphics.DrawString(idx, dgv.Font, texteBrush, rect, fmt)
        End Using
    End Sub

    ''' <summary>
    ''' Matches role codes case-insensitively. "GERANT" gives "Gérant", an unknown code such as
    ''' "stagiaire" is returned unchanged, and a null role falls to Case Else and returns Nothing.
    ''' </summary>
    Friend Shared Function LibelleRole(role As String) As String
        Select Case (If(role, "")).ToLower()
            Case "admin" : Return "Admin"
            Case "gerant" : Return "Gérant"
            Case "caissier" : Return "Secrétaire / Caisse"
            Case "imprimeur" : Return "Imprimeur"
            Case Else : Return role
        End Select
    End Function

    ''' <summary>
    ''' The SQL aliases become the grid column names. IdUtilisateur, Nom d'utilisateur and Statut
    ''' are read back by name in SelectionChanged and ChangerStatut, so renaming an alias breaks
    ''' them. A null email or poste shows as a dash. Any nonzero is_deleted reads as Désactivé.
    ''' NOCASE only folds ASCII letters.
    ''' </summary>
    Private Sub ChargerUtilisateurs()
        Try
            Dim dt = DBConfig.ExecDataTable(
                "SELECT user_id AS IdUtilisateur, username AS [Nom d'utilisateur],        COALESCE(email, '—') AS [E-mail], role AS Rôle,        COALESCE(poste, '—') AS Poste,        CASE WHEN is_deleted = 0 THEN 'Actif' ELSE 'Désactivé' END AS Statut FROM utilisateurs ORDER BY username COLLATE NOCASE",
                Nothing)

            ' Swaps each raw role code for its label before binding, so the grid never holds the
            ' code itself.
            For Each ligne As DataRow In dt.Rows
                ligne("Rôle") = LibelleRole(ligne("Rôle").ToString())
            Next

            dgvUtilisateurs.DataSource = dt

            ' The id column stays in the bound table so ChangerStatut can still read the hidden
            ' cell.
            If dgvUtilisateurs.Columns.Contains("IdUtilisateur") Then
                dgvUtilisateurs.Columns("IdUtilisateur").Visible = False
            End If
            If dgvUtilisateurs.Columns.Contains("Statut") Then
                dgvUtilisateurs.Columns("Statut").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End If
        Catch ex As Exception
            ' On failure the grid keeps whatever it showed before.
            MessageBox.Show("Erreur lors du chargement des utilisateurs : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Button states depend on the exact Statut strings produced by the SQL CASE. An empty
    ''' selection or any other text disables both buttons, while Nouvel utilisateur is never
    ''' disabled here.
    ''' </summary>
    Private Sub DgvUtilisateurs_SelectionChanged(sender As Object, e As EventArgs)
        If dgvUtilisateurs.SelectedRows.Count = 0 Then
            btnActiver.Enabled = False
            btnDesactiver.Enabled = False
            Return
        End If
        Dim statut As String = dgvUtilisateurs.SelectedRows(0).Cells("Statut").Value?.ToString()
        btnActiver.Enabled = (statut = "Désactivé")
        btnDesactiver.Enabled = (statut = "Actif")
    End Sub

    Private Sub ChangerStatut(estActif As Boolean)
        If dgvUtilisateurs.SelectedRows.Count = 0 Then Return
        Dim userId As Integer = Convert.ToInt32(dgvUtilisateurs.SelectedRows(0).Cells("IdUtilisateur").Value)
        Dim userName As String = dgvUtilisateurs.SelectedRows(0).Cells("Nom d'utilisateur").Value?.ToString()

        ' Only deactivation of the logged-in account is refused. Reactivating it is allowed, and
        ' the check is skipped entirely when no session user is set.
        If Not estActif AndAlso SessionMananger.CurrentUser IsNot Nothing _
           AndAlso userId = SessionMananger.CurrentUser.UserId Then
            MessageBox.Show("Vous ne pouvez pas désactiver votre propre compte.", "Action refusée", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Dim action As String = If(estActif, "réactiver", "désactiver")
        ' For example, deactivating "marie" asks to "désactiver le compte « marie »". Anything but
        ' Yes leaves the database untouched.
        Dim rep = MessageBox.Show($"Confirmez-vous vouloir {action} le compte « {userName} » ?", "Confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If rep <> DialogResult.Yes Then Return

        Try
            ' Soft delete: the row is kept and only the flag and timestamp change. SQLite's 'now'
            ' is UTC, and %f gives seconds with milliseconds, as in 2026-…T14:05:09.123.
            DBConfig.ExecNonQueryWithRetry(
                "UPDATE utilisateurs SET is_deleted = @del, last_modified = strftime('%Y-%m-%dT%H:%M:%f','now') WHERE user_id = @id",
                {DBConfig.P("@del", If(estActif, 0, 1)), DBConfig.P("@id", userId)}, 3)
            ' Reloading refreshes the Statut text, which in turn drives the enabled buttons.
            ChargerUtilisateurs()
        Catch ex As Exception
            MessageBox.Show("Erreur lors de la mise à jour du compte : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnNouveau_Click(sender As Object, e As EventArgs)
        ' The dialog is modal and disposed on close. The list is reloaded afterwards whatever the
        ' dialog's result, including a cancel.
        Using frm As New Register() With {.ModeCreationInitiale = False}
            frm.ShowDialog()
        End Using
        ChargerUtilisateurs()
    End Sub

End Class
