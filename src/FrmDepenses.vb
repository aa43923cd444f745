Imports Microsoft.Data.Sqlite

''' <summary>
''' The fields declared in the designer partial are all created and wired in this constructor, so
''' nothing reads them before New has run.
''' </summary>
Public Class FrmDepenses

    ' ── Palette couleurs ────────────────────────────────────────────────────
    Private ReadOnly CouleurAccent As Color = Color.FromArgb(67, 97, 238)
    Private ReadOnly CouleurEntete As Color = Color.FromArgb(10, 20, 80)
    Private ReadOnly CouleurFondClair As Color = Color.FromArgb(246, 248, 255)
    Private ReadOnly CouleurFond As Color = Color.FromArgb(232, 236, 252)
    Private ReadOnly CouleurDanger As Color = Color.FromArgb(220, 53, 69)
    Private ReadOnly CouleurSucces As Color = Color.FromArgb(40, 167, 69)

    ''' <summary>
    ''' Used only to format the period total label, so that figure always gets fr-FR digit grouping
    ''' whatever the machine's culture, while the grid's Montant column formats with the grid's own
    ''' culture.
    ''' </summary>
    Private culture As Globalization.CultureInfo =
        Globalization.CultureInfo.CreateSpecificCulture("fr-FR")

    ' Catégories proposées manuellement (hors approvisionnements / commandes spéciales)
    Private Shared ReadOnly CategoriesManuelles As String() = {
        "Loyer",
        "Électricité / Eau",
        "Salaires",
        "Transport",
        "Fournitures de bureau",
        "Entretien / Réparation",
        "Marketing / Publicité",
        "Impôts / Taxes",
        "Autre"
    }

    ' ════════════════════════════════════════════════════════════════════════
    '  CONSTRUCTEUR
    ' ════════════════════════════════════════════════════════════════════════
    Public Sub New()
        ' Size and CenterScreen only apply if the window is restored, because the form opens
        ' maximized.
        Me.Text = "Dépenses — BrasavanPrint"
        Me.Size = New Size(1200, 720)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.WindowState = FormWindowState.Maximized
        Me.BackColor = CouleurFond
        Me.Font = New Font("Segoe UI", 9)

        ' ── En-tête ──────────────────────────────────────────────────────────
        Dim headerPanel As New Panel With {
            .Dock = DockStyle.Top,
            .Height = 60,
            .BackColor = CouleurEntete
        }
        Dim lblCopyright As New Label With {
            .Text = "BrasavanPrint © 2026",
            .Dock = DockStyle.Right,
            .Width = 160,
            .Font = New Font("Segoe UI", 8),
            .ForeColor = Color.FromArgb(130, 155, 215),
            .TextAlign = ContentAlignment.MiddleRight,
            .Padding = New Padding(0, 0, 14, 0)
        }
        Dim lblTitre As New Label With {
            .Text = "  💸  Dépenses",
            .Dock = DockStyle.Fill,
            .Font = New Font("Segoe UI", 14, FontStyle.Bold),
            .ForeColor = Color.White,
            .TextAlign = ContentAlignment.MiddleLeft
        }
        ' Docking follows reverse add order, so lblCopyright is docked first against the right
        ' edge and lblTitre then fills what is left.
        headerPanel.Controls.Add(lblTitre)
        headerPanel.Controls.Add(lblCopyright)

        ' ── Panneau filtres ──────────────────────────────────────────────────
        Dim filterPanel As New Panel With {
            .Dock = DockStyle.Top,
            .Height = 64,
            .BackColor = Color.White,
            .Padding = New Padding(16, 14, 16, 14)
        }

        Dim lblPeriode As New Label With {
            .Text = "Période :",
            .Location = New Point(0, 12),
            .AutoSize = True,
            .Font = New Font("Segoe UI", 9.5, FontStyle.Bold),
            .ForeColor = CouleurEntete
        }
        ' The default range is the last 30 days ending today, so the first load shows roughly a
        ' month of expenses without any user action.
        dtDebut = New DateTimePicker With {
            .Format = DateTimePickerFormat.Short,
            .Location = New Point(70, 8),
            .Size = New Size(110, 26),
            .Value = Date.Today.AddDays(-30)
        }
        Dim lblAu As New Label With {
            .Text = "au",
            .Location = New Point(188, 12),
            .AutoSize = True,
            .Font = New Font("Segoe UI", 9.5)
        }
        ' No check keeps dtFin after dtDebut; if the start is later than the end, the BETWEEN in
        ' ChargerDepenses matches nothing and the total shows 0 FCFA.
        dtFin = New DateTimePicker With {
            .Format = DateTimePickerFormat.Short,
            .Location = New Point(214, 8),
            .Size = New Size(110, 26),
            .Value = Date.Today
        }
        btnFiltrer = New Button With {
            .Text = "Filtrer",
            .Location = New Point(336, 6),
            .Size = New Size(90, 30),
            .BackColor = CouleurAccent,
            .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat
        }
        btnFiltrer.FlatAppearance.BorderSize = 0

        btnNouvelle = New Button With {
            .Text = "+ Nouvelle dépense",
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right,
            .Size = New Size(170, 32),
            .Location = New Point(0, 4),
            .BackColor = CouleurSucces,
            .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat,
            .Font = New Font("Segoe UI", 9.5, FontStyle.Bold)
        }
        btnNouvelle.FlatAppearance.BorderSize = 0

        btnSupprimer = New Button With {
            .Text = "Supprimer",
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right,
            .Size = New Size(110, 32),
            .Location = New Point(0, 4),
            .BackColor = CouleurDanger,
            .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat,
            .Font = New Font("Segoe UI", 9.5, FontStyle.Bold)
        }
        btnSupprimer.FlatAppearance.BorderSize = 0

        ' The container is docked right inside filterPanel, so the panel's 16 px right padding
        ' moves it, while the labels, pickers and Filtrer button use absolute locations that
        ' ignore padding.
        Dim containerBtns As New Panel With {
            .Dock = DockStyle.Right,
            .Width = 300
        }
        ' These locations override the ones set in the initializers: Supprimer spans 0 to 110 and
        ' Nouvelle spans 130 to 300, which exactly fills the 300 px container with a 20 px gap
        ' between them.
        btnNouvelle.Location = New Point(130, 4)
        btnSupprimer.Location = New Point(0, 4)
        containerBtns.Controls.Add(btnNouvelle)
        containerBtns.Controls.Add(btnSupprimer)

        filterPanel.Controls.Add(lblPeriode)
        filterPanel.Controls.Add(dtDebut)
        filterPanel.Controls.Add(lblAu)
        filterPanel.Controls.Add(dtFin)
        filterPanel.Controls.Add(btnFiltrer)
        filterPanel.Controls.Add(containerBtns)

        ' ── Bandeau total ────────────────────────────────────────────────────
        Dim totalBar As New Panel With {
            .Dock = DockStyle.Top,
            .Height = 64,
            .BackColor = CouleurFondClair,
            .Padding = New Padding(16, 10, 16, 10)
        }
        Dim lblTotalLabel As New Label With {
            .Text = "TOTAL DES DÉPENSES SUR LA PÉRIODE",
            .Font = New Font("Segoe UI", 8, FontStyle.Bold),
            .ForeColor = Color.FromArgb(120, 130, 150),
            .Location = New Point(16, 6),
            .AutoSize = True
        }
        ' Holds the placeholder until ChargerDepenses writes the real sum after the first load.
        lblTotalVal = New Label With {
            .Text = "0 FCFA",
            .Font = New Font("Segoe UI", 16, FontStyle.Bold),
            .ForeColor = CouleurDanger,
            .Location = New Point(16, 24),
            .AutoSize = True
        }
        totalBar.Controls.Add(lblTotalLabel)
        totalBar.Controls.Add(lblTotalVal)

        ' ── DataGridView ─────────────────────────────────────────────────────
        dgvDepenses = New DataGridView With {
            .Dock = DockStyle.Fill,
            .ReadOnly = True,
            .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            .Font = New Font("Segoe UI", 9.5),
            .RowTemplate = New DataGridViewRow With {.Height = 32},
            .BorderStyle = BorderStyle.None,
            .BackgroundColor = Color.White
        }
        Dim containerGrid As New Panel With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(12)
        }
        containerGrid.Controls.Add(dgvDepenses)

        ' ── Assemblage ───────────────────────────────────────────────────────
        Me.Controls.Add(containerGrid)
        ' Docked controls are laid out in reverse add order: headerPanel, added last, takes the
        ' very top, then filterPanel, then totalBar, and containerGrid, added first, fills the
        ' remaining space.
        Me.Controls.Add(totalBar)
        Me.Controls.Add(filterPanel)
        Me.Controls.Add(headerPanel)

        ' ── Événements ──────────────────────────────────────────────────────
        AddHandler Me.Load, AddressOf FrmDepenses_Load
        ' The lambda drops the sender and event arguments, so the same reload runs for a filter
        ' click as for a load, insert or delete.
        AddHandler btnFiltrer.Click, Sub() ChargerDepenses()
        AddHandler btnNouvelle.Click, AddressOf BtnNouvelle_Click
        AddHandler btnSupprimer.Click, AddressOf BtnSupprimer_Click
        AddHandler dgvDepenses.SelectionChanged, AddressOf DgvDepenses_SelectionChanged
    End Sub

    ' ════════════════════════════════════════════════════════════════════════
    '  LOAD
    ' ════════════════════════════════════════════════════════════════════════
    Private Sub FrmDepenses_Load(sender As Object, e As EventArgs)
        ' BeginInvoke queues this work until after Load returns, so the grid has its handle and
        ' layout before styling and the first data binding run.
        BeginInvoke(Sub()
                        DgvHelper.AppliquerThemeClair(dgvDepenses)
                        StyleEntete(dgvDepenses)
                        AfficherNumerosLigne(dgvDepenses)
                        AddHandler dgvDepenses.DataError, AddressOf DgvSupprimerErreurFormatage
                        ChargerDepenses()
                        ' Called by hand so the Supprimer button starts in the right enabled state
                        ' even if binding the data raised no SelectionChanged, for example with an
                        ' empty result.
                        DgvDepenses_SelectionChanged(Nothing, EventArgs.Empty)
                    End Sub)
    End Sub

    Private Sub StyleEntete(dgv As DataGridView)
        ' Header colours set below only take effect once visual styles are turned off for headers.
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

    Private Sub DgvSupprimerErreurFormatage(sender As Object, e As DataGridViewDataErrorEventArgs)
        ' Tells the grid not to rethrow a cell formatting or parsing error, so a bad value is
        ' skipped silently instead of raising an exception.
        e.ThrowException = False
    End Sub

    Private Sub AfficherNumerosLigne(dgv As DataGridView)
        dgv.RowHeadersVisible = True
        dgv.RowHeadersWidth = 40
        dgv.RowHeadersDefaultCellStyle.BackColor = Color.FromArgb(245, 247, 254)
        dgv.RowHeadersDefaultCellStyle.SelectionBackColor = Color.FromArgb(245, 247, 254)
        dgv.RowHeadersDefaultCellStyle.ForeColor = CouleurEntete
        dgv.RowHeadersDefaultCellStyle.SelectionForeColor = CouleurEntete
        ' Row numbers come from custom painting after each row is drawn, not from data, so they
        ' always follow the current display order.
        AddHandler dgv.RowPostPaint, AddressOf Dgv_RowPostPaint
    End Sub

    Private Sub Dgv_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs)
        Dim grd = DirectCast(sender, DataGridView)
        ' RowIndex is zero-based, so the first row shows 1 and the tenth shows 10.
        Dim index As String = (e.RowIndex + 1).ToString()
        Using sf As New StringFormat With {
        .Alignment = StringAlignment.Center,
        .LineAlignment = StringAlignment.Center
    },
              fondBrush As New SolidBrush(Color.FromArgb(245, 247, 254)),
              texteBrush As New SolidBrush(CouleurEntete)
        Dim headerBounds As New Rectangle(
        e.RowBounds.Left, e.RowBounds.Top,
        grd.RowHeadersWidth, e.RowBounds.Height
    )
        ' The header cell is filled with the same colour as the row-header style before drawing,
        ' which hides any default glyph under the number.
        e.Graphics.FillRectangle(fondBrush, headerBounds)
        e.Graphics.DrawString(index, grd.Font, texteBrush, headerBounds, sf)
        End Using
    End Sub

    ' ════════════════════════════════════════════════════════════════════════
    '  CHARGEMENT DES DÉPENSES
    ' ════════════════════════════════════════════════════════════════════════
    Private Sub ChargerDepenses()
        Try
            ' The aliases become the grid column names, and later code looks up "IdDepense",
            ' "Montant" and "Catégorie" by those exact names, so renaming an alias means changing
            ' every lookup. Soft-deleted rows are excluded, and date() strips the time part, so a
            ' row stamped in the evening of the end day still matches the yyyy-MM-dd bound.
            Dim sql As String =
                "SELECT d.id_depense AS IdDepense, " &
                "       date(d.date_depense) AS Date, " &
                "       d.categorie AS Catégorie, " &
                "       d.description AS Description, " &
                "       d.montant AS Montant, " &
                "       COALESCE(u.username, '—') AS [Saisi par] " &
                "FROM depenses d " &
                "LEFT JOIN utilisateurs u ON u.user_id = d.id_utilisateur " &
                "WHERE d.is_deleted = 0 " &
                "  AND date(d.date_depense) BETWEEN @debut AND @fin " &
                "ORDER BY d.date_depense DESC"

            ' Both bounds are sent as yyyy-MM-dd text, the same shape date() returns, so BETWEEN
            ' compares equal-length strings in calendar order and includes both end days.
            Dim dt As DataTable = DBConfig.ExecDataTable(sql,
                DBConfig.P("@debut", dtDebut.Value.ToString("yyyy-MM-dd")),
                DBConfig.P("@fin", dtFin.Value.ToString("yyyy-MM-dd")))

            ' Binding a new table replaces the previous result, and the columns are rebuilt, so
            ' the formatting below has to be applied again on every reload.
            dgvDepenses.DataSource = dt

            If dgvDepenses.Columns.Count > 0 Then
                ' The id stays in the hidden column so BtnSupprimer_Click can read the key of the
                ' selected row without showing it.
                If dgvDepenses.Columns.Contains("IdDepense") Then
                    dgvDepenses.Columns("IdDepense").Visible = False
                End If
                If dgvDepenses.Columns.Contains("Montant") Then
                    dgvDepenses.Columns("Montant").DefaultCellStyle.Format = "N0"
                    dgvDepenses.Columns("Montant").DefaultCellStyle.ForeColor = CouleurDanger
                    dgvDepenses.Columns("Montant").DefaultCellStyle.Font = New Font("Segoe UI", 9.5, FontStyle.Bold)
                    dgvDepenses.Columns("Montant").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End If
            End If

            ' Total
            Dim total As Decimal = 0
            ' The total is summed from the DataTable, not the grid, so it covers every returned
            ' row in the range. Amounts of 15000 and 2500 give 17500, shown as "17 500 FCFA" with
            ' the fr-FR group separator.
            For Each row As DataRow In dt.Rows
                total += Convert.ToDecimal(row("Montant"))
            Next
            lblTotalVal.Text = total.ToString("N0", culture) & " FCFA"

        Catch ex As Exception
            MessageBox.Show("Erreur lors du chargement des dépenses : " & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ════════════════════════════════════════════════════════════════════════
    '  SUPPRESSION — seules les dépenses manuelles pour admin uniquement
    ' ════════════════════════════════════════════════════════════════════════
    Private Sub DgvDepenses_SelectionChanged(sender As Object, e As EventArgs)
        ' With no selected row there is nothing to delete, so the button is disabled before any
        ' cell is read.
        If dgvDepenses.SelectedRows.Count = 0 Then
            btnSupprimer.Enabled = False
            Return
        End If

        ' Les approvisionnements ne peuvent jamais être supprimés manuellement
        Dim categorie As String = dgvDepenses.SelectedRows(0).Cells("Catégorie").Value?.ToString()
        ' These two categories are never offered by the new-expense dialog's list, so rows
        ' carrying them come from elsewhere and stay undeletable here even for an admin.
        Dim estAuto = (categorie = "Approvisionnement" OrElse
                       categorie = "Commande spéciale")

        ' The role comparison is case-insensitive through ToLower, and a missing session user
        ' counts as not admin.
        Dim isAdmin = SessionMananger.CurrentUser IsNot Nothing AndAlso
                      SessionMananger.CurrentUser.Role.ToLower() = "admin"

        ' Deletion needs both a non-automatic category and an admin user; estAuto wins, so an
        ' automatic row stays locked whatever the role.
        btnSupprimer.Enabled = If(estAuto, False, isAdmin)
    End Sub

    Private Sub BtnSupprimer_Click(sender As Object, e As EventArgs)
        If dgvDepenses.SelectedRows.Count = 0 Then
            ' btnSupprimer devrait déjà être désactivé — sécurité supplémentaire
            Return
        End If

        ' The id comes from the hidden IdDepense column of the single selected row; MultiSelect is
        ' off, so there is at most one.
        Dim idDepense As Integer = Convert.ToInt32(dgvDepenses.SelectedRows(0).Cells("IdDepense").Value)

        Dim confirm As DialogResult = MessageBox.Show(
            "Supprimer cette dépense ?", "Confirmation",
            MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If confirm <> DialogResult.Yes Then Return

        Try
            ' The delete is logical: is_deleted is set to 1 and last_modified gets a millisecond
            ' ISO timestamp, so the row stays in the table and the is_deleted = 0 filter hides it.
            ' The helper is called with a retry count of 3.
            DBConfig.ExecNonQueryWithRetry(
                "UPDATE depenses SET is_deleted = 1, last_modified = strftime('%Y-%m-%dT%H:%M:%f','now') WHERE id_depense = @id",
                {DBConfig.P("@id", idDepense)}, 3)
            ' Reloading removes the row from view, refreshes the total, and through the new
            ' selection recomputes the Supprimer button state.
            ChargerDepenses()
        Catch ex As Exception
            MessageBox.Show("Erreur lors de la suppression : " & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ════════════════════════════════════════════════════════════════════════
    '  AJOUT DE DÉPENSE
    ' ════════════════════════════════════════════════════════════════════════
    Private Sub BtnNouvelle_Click(sender As Object, e As EventArgs)
        ' The tuple holds (saved flag, category, amount, description, date). The Save lambda
        ' writes into it, and after the dialog closes only a True first item lets the insert go
        ' ahead, so a cancel or a closed window never touches the database.
        Dim data As (Boolean, String, Decimal, String, Date) = (False, "", 0D, "", Date.Today)

        Using dialog As New Form
            dialog.Text = "Nouvelle dépense — BrasavanPrint"
            dialog.ClientSize = New Size(372, 320)
            dialog.FormBorderStyle = FormBorderStyle.FixedDialog
            dialog.StartPosition = FormStartPosition.CenterParent
            dialog.MaximizeBox = False
            dialog.MinimizeBox = False
            dialog.BackColor = Color.White

            Dim fontGen As New Font("Segoe UI", 9)

            Dim lblCategorie As New Label With {.Text = "Catégorie :", .Location = New Point(16, 14), .AutoSize = True, .Font = fontGen}
            Dim cbCategorie As New ComboBox With {
                .Location = New Point(16, 36),
                .Size = New Size(330, 26),
                .Font = fontGen,
                .DropDownStyle = ComboBoxStyle.DropDownList
            }
            cbCategorie.Items.AddRange(CategoriesManuelles)
            ' Selecting index 0 happens before the SelectedIndexChanged handler is attached, so
            ' the initial layout comes from the explicit repositionner call near the end.
            cbCategorie.SelectedIndex = 0

            Dim lblAutre As New Label With {.Text = "Précisez la dépense :", .AutoSize = True, .Font = fontGen, .Visible = False}
            Dim txtAutre As New TextBox With {.Size = New Size(330, 26), .Font = fontGen, .Visible = False}

            Dim lblMontant As New Label With {.Text = "Montant (FCFA) :", .AutoSize = True, .Font = fontGen}
            Dim txtMontant As New TextBox With {.Size = New Size(330, 26), .Font = fontGen, .TextAlign = HorizontalAlignment.Right}

            Dim lblDate As New Label With {.Text = "Date :", .AutoSize = True, .Font = fontGen}
            Dim dtpDate As New DateTimePicker With {.Size = New Size(330, 26), .Font = fontGen, .Format = DateTimePickerFormat.Short, .Value = Date.Today}

            Dim lblDesc As New Label With {.Text = "Description :", .AutoSize = True, .Font = fontGen}
            Dim txtDesc As New TextBox With {.Size = New Size(330, 26), .Font = fontGen}

            Dim lblErreur As New Label With {.Text = "", .Size = New Size(330, 20), .Font = fontGen, .ForeColor = Color.Firebrick}

            Dim pnlBoutons As New Panel With {.Dock = DockStyle.Bottom, .Height = 56, .BackColor = Color.FromArgb(246, 248, 255)}
            Dim btnSave As New Button With {.Text = "Enregistrer", .Size = New Size(100, 34), .BackColor = CouleurAccent, .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat}
            btnSave.FlatAppearance.BorderSize = 0
            Dim btnCancel As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel, .Size = New Size(92, 34), .FlatStyle = FlatStyle.Flat, .BackColor = Color.White}
            btnCancel.FlatAppearance.BorderColor = Color.FromArgb(200, 208, 230)
            pnlBoutons.Controls.AddRange({btnSave, btnCancel})
            ' The panel is docked to the bottom, so each dialog resize reflows the buttons:
            ' Annuler sits 16 px from the right edge and Enregistrer 8 px to its left.
            AddHandler pnlBoutons.Resize, Sub()
                                              btnCancel.Location = New Point(pnlBoutons.ClientSize.Width - 16 - btnCancel.Width, 11)
                                              btnSave.Location = New Point(btnCancel.Left - 8 - btnSave.Width, 11)
                                          End Sub

            Dim repositionner As Action =
                Sub()
                    ' The free-text field appears only for the "Autre" category, and every control
                    ' below it is moved down to make room.
                    Dim avecAutre As Boolean = String.Equals(cbCategorie.Text.Trim(), "Autre", StringComparison.OrdinalIgnoreCase)
                    lblAutre.Visible = avecAutre
                    txtAutre.Visible = avecAutre
                    ' Without Autre the fields stack to y = 282, giving a client height of 282 +
                    ' 56 = 338. With Autre two more rows add 60 px, for 398.
                    Dim y As Integer = 74

                    If avecAutre Then
                        lblAutre.Location = New Point(16, y) : y += 22
                        txtAutre.Location = New Point(16, y) : y += 38
                    End If
                    lblMontant.Location = New Point(16, y) : y += 22
                    txtMontant.Location = New Point(16, y) : y += 38
                    lblDate.Location = New Point(16, y) : y += 22
                    dtpDate.Location = New Point(16, y) : y += 38
                    lblDesc.Location = New Point(16, y) : y += 22
                    txtDesc.Location = New Point(16, y) : y += 38
                    lblErreur.Location = New Point(16, y) : y += 28
                    ' The dialog height follows the stacked controls plus the docked button panel,
                    ' and that change fires the panel's Resize, which places the buttons.
                    dialog.ClientSize = New Size(372, y + pnlBoutons.Height)
                End Sub

            AddHandler cbCategorie.SelectedIndexChanged, Sub() repositionner()
            AddHandler txtMontant.KeyPress, Sub(s2 As Object, e2 As KeyPressEventArgs)
                                                ' Only digits, the comma and backspace (Chr(8)) get
                                                ' through, so the period key is blocked and the
                                                ' comma is the only decimal mark that can be typed.
                                                If Not Char.IsDigit(e2.KeyChar) AndAlso e2.KeyChar <> ","c AndAlso e2.KeyChar <> Chr(8) Then e2.Handled = True
                                            End Sub
            ' Validation failures write to lblErreur and return without setting DialogResult, so
            ' the dialog stays open for correction.
            AddHandler btnSave.Click, Sub(s2 As Object, e2 As EventArgs)
                                          Dim categorie As String = cbCategorie.Text.Trim()
                                          If String.IsNullOrWhiteSpace(categorie) Then
                                              lblErreur.Text = "La catégorie est obligatoire."
                                              Return
                                          End If
                                          ' For Autre, the typed description of the nature
                                          ' replaces the word "Autre" and becomes the stored
                                          ' category.
                                          If String.Equals(categorie, "Autre", StringComparison.OrdinalIgnoreCase) Then
                                              Dim nature As String = txtAutre.Text.Trim()
                                              If String.IsNullOrWhiteSpace(nature) Then
                                                  lblErreur.Text = "Veuillez préciser la nature de la dépense."
                                                  txtAutre.Focus()
                                                  Return
                                              End If
                                              categorie = nature
                                          End If
                                          Dim montant As Decimal = 0
                                          ' The comma is turned into a period and parsed with the
                                          ' invariant culture, so "1500,5" becomes 1500.5. Text
                                          ' with two commas, such as "1,2,3", fails to parse and
                                          ' leaves montant at 0.
                                          Decimal.TryParse(txtMontant.Text.Replace(",", "."), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, montant)
                                          ' Zero, an empty box and unparsable text all end up
                                          ' here, because TryParse leaves montant at 0 on failure.
                                          If montant <= 0 Then
                                              lblErreur.Text = "Le montant doit être supérieur à 0."
                                              Return
                                          End If
                                          ' The flag is set last, so the tuple only counts as
                                          ' saved once every other value has passed validation.
                                          data.Item1 = True
                                          data.Item2 = categorie
                                          data.Item3 = montant
                                          data.Item4 = txtDesc.Text.Trim()
                                          ' Only the date part is kept, so the stored timestamp
                                          ' always has a midnight time.
                                          data.Item5 = dtpDate.Value.Date
                                          dialog.DialogResult = DialogResult.OK
                                          dialog.Close()
                                      End Sub

            ' Enter triggers the Save handler, so it goes through the same validation, and Escape
            ' closes through btnCancel's Cancel result.
            dialog.AcceptButton = btnSave
            dialog.CancelButton = btnCancel
            dialog.Controls.AddRange({lblCategorie, cbCategorie, lblAutre, txtAutre, lblMontant, txtMontant, lblDate, dtpDate, lblDesc, txtDesc, lblErreur})
            dialog.Controls.Add(pnlBoutons)
            repositionner()

            dialog.ShowDialog()
        End Using

        ' The insert runs after the Using block has disposed the dialog, using only the values
        ' copied into the tuple.
        If Not data.Item1 Then Return

        Try
            Dim userId As Integer = 1
            ' Any error reading the session user is swallowed, and the expense is then recorded
            ' under user id 1.
            Try
                If SessionMananger.CurrentUser IsNot Nothing Then userId = SessionMananger.CurrentUser.UserId
            Catch
            End Try

            Dim sql As String = "INSERT INTO depenses (categorie, montant, description, date_depense, id_utilisateur) VALUES (@cat, @montant, @desc, @date, @idu)"
            ' An empty description is stored as NULL instead of an empty string, and the date is
            ' written in ISO form with a T separator, which date() in the listing query can read
            ' back.
            DBConfig.ExecNonQueryWithRetry(sql,
             {DBConfig.P("@cat", data.Item2),
              DBConfig.P("@montant", data.Item3),
              DBConfig.P("@desc", If(Not String.IsNullOrEmpty(data.Item4), CObj(data.Item4), DBNull.Value)),
              DBConfig.P("@date", data.Item5.ToString("yyyy-MM-dd'T'HH:mm:ss")),
              DBConfig.P("@idu", userId)}, 3)

            MessageBox.Show("Dépense enregistrée avec succès.", "Succès", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The reload keeps the current filter range, so an expense dated outside it is saved
            ' but does not appear in the grid or the total.
            ChargerDepenses()
        Catch ex As Exception
            MessageBox.Show("Erreur lors de l'enregistrement de la dépense : " & ex.Message,
                        "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
