Imports Microsoft.Data.Sqlite
Partial Public Class FrmRetours

    ' ═══════════════════════════════════════════════════════════════════════════
    '  Palette unifiée Brasavan
    ' ═══════════════════════════════════════════════════════════════════════════
    Private ReadOnly CouleurAccent As Color = Color.FromArgb(67, 97, 238)
    ''' <summary>
    ''' Header blue, used for the title bar, the section headings, the row numbers and the label
    ''' text of the return form.
    ''' </summary>
    Private ReadOnly CouleurEntete As Color = Color.FromArgb(10, 20, 80)
    ''' <summary>
    ''' Light tint behind the selected-invoice banner and the strip that holds the reason, the
    ''' refund mode and the confirm button.
    ''' </summary>
    Private ReadOnly CouleurFondClair As Color = Color.FromArgb(246, 248, 255)
    Private ReadOnly CouleurFond As Color = Color.FromArgb(232, 236, 252)

    ''' <summary>
    ''' Used only for the refunded amount in the success message, so that amount gets French digit
    ''' grouping; the grids and the HTML credit note format numbers with the current culture.
    ''' </summary>
    Private culture As Globalization.CultureInfo = Globalization.CultureInfo.CreateSpecificCulture("fr-FR")

    ' ── État ──────────────────────────────────────────────────────────────
    Private _lignesTable As New DataTable()
    ''' <summary>
    ''' Zero means no invoice is selected; the confirm handler refuses to save while it is zero or
    ''' less. Only the invoice-grid selection handler and an empty search result set it.
    ''' </summary>
    Private _idFactureSelectionnee As Integer = 0
    ''' <summary>
    ''' Shown in the confirmation prompt and printed as the originating invoice on the HTML credit
    ''' note.
    ''' </summary>
    Private _numeroFactureSelectionnee As String = ""
    ''' <summary>
    ''' Holds 0 for walk-in invoices, because the invoice query turns a missing customer id into 0
    ''' with COALESCE.
    ''' </summary>
    Private _idClientSelectionne As Integer = 0
    ''' <summary>
    ''' Read again on each invoice selection to decide whether the credit-balance reduction mode is
    ''' offered in the refund list.
    ''' </summary>
    Private _soldeDuFactureSelectionnee As Decimal = 0D

    ' ═══════════════════════════════════════════════════════════════════════════
    '  CONSTRUCTEUR
    ' ═══════════════════════════════════════════════════════════════════════════
    Public Sub New()
        ' The whole screen is built here in code; the partial designer method has an empty body
        ' and is not called.
        Text = "Retours / Avoirs — ZalriVel"
        Size = New Size(1200, 720)
        StartPosition = FormStartPosition.CenterScreen
        ' Because the form opens maximized, the size and centred position only take effect once
        ' the user restores the window.
        WindowState = FormWindowState.Maximized
        BackColor = CouleurFond
        Font = New Font("Segoe UI", 9)

        ' ── Barre de titre ────────────────────────────────────────────────
        Dim pnlTitre As New Panel With {
            .Dock = DockStyle.Top, .Height = 60, .BackColor = CouleurEntete
        }
        Dim lblCopyright As New Label With {
            .Text = "ZalriVel © 2026",
            .Dock = DockStyle.Right, .Width = 160,
            .Font = New Font("Segoe UI", 8),
            .ForeColor = Color.FromArgb(130, 155, 215),
            .TextAlign = ContentAlignment.MiddleRight,
            .Padding = New Padding(0, 0, 14, 0)
        }
        lblTitre = New Label With {
            .Text = "  🔄  Retours / Avoirs",
            .Dock = DockStyle.Fill,
            .Font = New Font("Segoe UI", 14, FontStyle.Bold),
            .ForeColor = Color.White,
            .TextAlign = ContentAlignment.MiddleLeft
        }
        pnlTitre.Controls.Add(lblTitre)
        pnlTitre.Controls.Add(lblCopyright)

        ' ── Barre recherche ──────────────────────────────────────────────
        Dim pnlRecherche As New Panel With {
            .Dock = DockStyle.Top, .Height = 52,
            .BackColor = Color.FromArgb(245, 247, 254), .Padding = New Padding(8)
        }
        ' The query runs only on the button click or the Enter key, never while the user is
        ' typing.
        txtRecherche = New TextBox With {
            .Dock = DockStyle.Fill, .Font = New Font("Segoe UI", 10),
            .AccessibleDescription = "N° de facture ou nom du client…"
        }
        btnRechercher = New Button With {
            .Text = "🔍  Chercher", .Dock = DockStyle.Right, .Width = 130,
            .BackColor = CouleurAccent, .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat, .Font = New Font("Segoe UI", 9, FontStyle.Bold),
            .Cursor = Cursors.Hand
        }
        btnRechercher.FlatAppearance.BorderSize = 0
        pnlRecherche.Controls.Add(txtRecherche)
        pnlRecherche.Controls.Add(btnRechercher)

        ' ── SplitContainer vertical ───────────────────────────────────────
        splitMain = New SplitContainer With {
            .Dock = DockStyle.Fill,
            .Orientation = Orientation.Horizontal,
            .BackColor = Color.FromArgb(180, 195, 232)
        }

        ' ── Panneau Factures (haut) ───────────────────────────────────────
        lblFacturesTitre = New Label With {
            .Text = "  📄  Factures", .Dock = DockStyle.Top, .Height = 30,
            .Font = New Font("Segoe UI", 11, FontStyle.Bold),
            .ForeColor = CouleurEntete, .BackColor = Color.White,
            .TextAlign = ContentAlignment.MiddleLeft
        }

        ' Full-row selection with a single row is required, because the selection handler reads
        ' SelectedRows(0); in cell-select mode SelectedRows would stay empty and no invoice could
        ' be picked.
        dgvFactures = New DataGridView With {
            .Dock = DockStyle.Fill,
            .ReadOnly = True,
            .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            .Font = New Font("Segoe UI", 9.5F),
            .RowTemplate = New DataGridViewRow With {.Height = 30},
            .BorderStyle = BorderStyle.None,
            .BackgroundColor = Color.White
        }

        Dim pnlFactures As New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.White, .Padding = New Padding(0, 0, 0, 4)}
        pnlFactures.Controls.Add(dgvFactures)
        pnlFactures.Controls.Add(lblFacturesTitre)
        ' ── Label info facture (au-dessus du header des lignes) ──────────
        lblInfoFacture = New Label With {
            .Text = "", .Dock = DockStyle.Top, .Height = 36,
            .Font = New Font("Segoe UI", 10, FontStyle.Bold),
            .ForeColor = CouleurEntete, .BackColor = CouleurFondClair,
            .TextAlign = ContentAlignment.MiddleLeft,
            .Padding = New Padding(12, 0, 0, 0)
        }

        ' ── Panneau Lignes + Formulaire (bas) ─────────────────────────────
        lblLignes = New Label With {
            .Text = "  Articles de la facture (saisir la quantité à retourner)",
            .Dock = DockStyle.Top, .Height = 30,
            .Font = New Font("Segoe UI", 11, FontStyle.Bold),
            .ForeColor = CouleurEntete, .BackColor = Color.White,
            .TextAlign = ContentAlignment.MiddleLeft
        }

        ' The grid itself is editable and starts editing as soon as a cell is entered. Per-column
        ' ReadOnly flags, set after each load, then leave only the quantity-to-return column open
        ' to input.
        dgvLignes = New DataGridView With {
            .Dock = DockStyle.Fill,
            .ReadOnly = False,
            .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False,
            .SelectionMode = DataGridViewSelectionMode.CellSelect,
            .EditMode = DataGridViewEditMode.EditOnEnter,
            .MultiSelect = False,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            .Font = New Font("Segoe UI", 9.5F),
            .RowTemplate = New DataGridViewRow With {.Height = 30},
            .BorderStyle = BorderStyle.None,
            .BackgroundColor = Color.White
        }

        ' ── Zone du formulaire de retour (bas du panneau lignes) ──────────
        Dim pnlRetour As New Panel With {
            .Dock = DockStyle.Bottom, .Height = 96, .BackColor = CouleurFondClair
        }

        Dim pnlChamps As New Panel With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(12, 10, 0, 10)
        }

        lblMotif = New Label With {
            .Text = "Motif du retour :", .Location = New Point(0, 2),
            .AutoSize = True,
            .Font = New Font("Segoe UI", 9, FontStyle.Bold),
            .ForeColor = CouleurEntete
        }
        txtMotif = New TextBox With {
            .Location = New Point(0, 22), .Size = New Size(420, 26),
            .Font = New Font("Segoe UI", 9.5F),
            .BackColor = Color.White, .BorderStyle = BorderStyle.FixedSingle
        }

        lblMode = New Label With {
            .Text = "Mode de remboursement :", .Location = New Point(440, 2),
            .AutoSize = True,
            .Font = New Font("Segoe UI", 9, FontStyle.Bold),
            .ForeColor = CouleurEntete
        }
        ' A drop-down list accepts only its own items. cmbMode.Text is therefore always one of the
        ' labels that the refund-mode conversion knows.
        cmbMode = New ComboBox With {
            .Location = New Point(440, 22), .Size = New Size(280, 26),
            .Font = New Font("Segoe UI", 9.5F),
            .DropDownStyle = ComboBoxStyle.DropDownList
        }

        pnlChamps.Controls.AddRange({lblMotif, txtMotif, lblMode, cmbMode})

        ' Bouton valider à droite du formulaire
        Dim pnlBouton As New Panel With {
            .Dock = DockStyle.Right, .Width = 220, .Padding = New Padding(10)
        }
        ' Docked Fill inside a 220-pixel right panel with 10 pixels of padding, so the button
        ' keeps a fixed width at the right of the return strip.
        btnValider = New Button With {
            .Text = "✔  Valider le retour", .Dock = DockStyle.Fill,
            .BackColor = CouleurAccent, .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat, .Font = New Font("Segoe UI", 10, FontStyle.Bold),
            .Cursor = Cursors.Hand
        }
        btnValider.FlatAppearance.BorderSize = 0
        pnlBouton.Controls.Add(btnValider)

        ' The Fill field panel is added before the Right-docked button panel, so the fields get
        ' whatever width the button leaves.
        pnlRetour.Controls.Add(pnlChamps)
        pnlRetour.Controls.Add(pnlBouton)

        Dim pnlLignesContainer As New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.White, .Padding = New Padding(0, 4, 0, 0)}
        ' Order matters for docking. The lines grid fills what is left after the bottom return
        ' strip and the two top labels. The info banner is added last, so it is docked first and
        ' appears above the lines heading.
        pnlLignesContainer.Controls.Add(dgvLignes)
        pnlLignesContainer.Controls.Add(pnlRetour)
        pnlLignesContainer.Controls.Add(lblLignes)
        pnlLignesContainer.Controls.Add(lblInfoFacture)

        splitMain.Panel1.Controls.Add(pnlFactures)
        splitMain.Panel2.Controls.Add(pnlLignesContainer)

        ' The split container is added first so it fills the space under the two Top bars. The
        ' title panel, added last, is docked first and so ends up above the search bar.
        Controls.Add(splitMain)
        Controls.Add(pnlRecherche)
        Controls.Add(pnlTitre)

        ' ── Événements ────────────────────────────────────────────────────
        AddHandler Load, AddressOf FrmRetours_Load
        AddHandler btnRechercher.Click, AddressOf BtnRechercher_Click
        ' Enter in the search box runs the same search as the button. SuppressKeyPress stops the
        ' key from reaching the single-line TextBox, which would otherwise beep.
        AddHandler txtRecherche.KeyDown, Sub(s, e)
                                             If e.KeyCode = Keys.Enter Then
                                                 e.SuppressKeyPress = True
                                                 BtnRechercher_Click(s, e)
                                             End If
                                         End Sub
        ' Also fires when the grid is rebound and when the search selects its first row, so the
        ' lines below always follow the highlighted invoice.
        AddHandler dgvFactures.SelectionChanged, AddressOf DgvFactures_SelectionChanged
        AddHandler btnValider.Click, AddressOf BtnValider_Click
    End Sub

    ' ═══════════════════════════════════════════════════════════════════════════
    '  CHARGEMENT
    ' ═══════════════════════════════════════════════════════════════════════════
    Private Sub FrmRetours_Load(sender As Object, e As EventArgs)
        ' Must run before any invoice is loaded, because selecting an invoice fills _lignesTable
        ' and reconfigures the grid columns that this binding creates.
        InitLignesTable()
        ' Set in Load rather than in the constructor, once the container has its docked size; a
        ' SplitContainer rejects minimum sizes or a splitter distance that do not fit its current
        ' height. The 230-pixel distance lies between the 160-pixel top minimum and the 280-pixel
        ' bottom minimum.
        splitMain.Panel1MinSize = 160
        splitMain.Panel2MinSize = 280
        splitMain.SplitterDistance = 230
        ' BeginInvoke : le handle doit être créé avant d'appliquer
        ' les styles DataGridView (évite ArgumentNullException)
        BeginInvoke(New Action(Sub()
                                   DgvHelper.AppliquerThemeClair(dgvFactures)
                                   DgvHelper.AppliquerThemeClair(dgvLignes)
                                   StyleEntete(dgvFactures)
                                   StyleEntete(dgvLignes)
                                   AfficherNumerosLigne(dgvFactures)
                                   AfficherNumerosLigne(dgvLignes)
                                   ' Without this handler, text the grid cannot convert, such as
                                   ' letters typed into the Decimal quantity column, raises the
                                   ' grid's default error dialog.
                                   AddHandler dgvFactures.DataError, AddressOf DgvSupprimerErreurFormatage
                                   AddHandler dgvLignes.DataError, AddressOf DgvSupprimerErreurFormatage
                                   ' An empty filter lists the 200 most recent non-deleted
                                   ' invoices and selects the first one.
                                   ChargerFactures("")
                               End Sub))
    End Sub

    Private Sub StyleEntete(dgv As DataGridView)
        ' Header colours set below are ignored while visual styles are enabled for headers.
        dgv.EnableHeadersVisualStyles = False
        dgv.ColumnHeadersDefaultCellStyle.BackColor = CouleurAccent
        dgv.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
        dgv.ColumnHeadersDefaultCellStyle.Font = New Font("Segoe UI", 9.5F, FontStyle.Bold)
        dgv.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        dgv.ColumnHeadersHeight = 36
        dgv.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
        dgv.CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal
        dgv.GridColor = Color.FromArgb(215, 224, 245)
    End Sub

    Private Sub DgvSupprimerErreurFormatage(sender As Object, e As DataGridViewDataErrorEventArgs)
        ' Stops the grid from throwing or showing its own dialog for conversion and formatting
        ' errors.
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' Turns on the row-header column and paints a 1-based row number in it after each row is
    ''' drawn.
    ''' </summary>
    Private Sub AfficherNumerosLigne(dgv As DataGridView)
        dgv.RowHeadersVisible = True
        dgv.RowHeadersWidth = 40
        dgv.RowHeadersDefaultCellStyle.BackColor = Color.FromArgb(245, 247, 254)
        dgv.RowHeadersDefaultCellStyle.SelectionBackColor = Color.FromArgb(245, 247, 254)
        dgv.RowHeadersDefaultCellStyle.ForeColor = CouleurEntete
        dgv.RowHeadersDefaultCellStyle.SelectionForeColor = CouleurEntete
        AddHandler dgv.RowPostPaint, AddressOf Dgv_RowPostPaint
    End Sub

    ''' <summary>
    ''' Runs after the grid has painted each row. Row index 0 is drawn as "1".
    ''' </summary>
    Private Sub Dgv_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim rowIndex As String = (e.RowIndex + 1).ToString()
        Using centerFormat As New StringFormat With {
            .Alignment = StringAlignment.Center,
            .LineAlignment = StringAlignment.Center
        }
        ' The header strip is the left 40 pixels of the row. It is filled with the header
        ' background first, which covers anything the grid drew there, such as the current-row
        ' marker, before the number is centred on it.
        Dim headerBounds As New Rectangle(e.RowBounds.Left, e.RowBounds.Top, dgv.RowHeadersWidth, e.RowBounds.Height)
        Using fondBrush As New SolidBrush(Color.FromArgb(245, 247, 254)), texteBrush As New SolidBrush(CouleurEntete)
            e.Graphics.FillRectangle(fondBrush, headerBounds)
            e.Graphics.DrawString(rowIndex, dgv.Font, texteBrush, headerBounds, centerFormat)
        End Using
        End Using
    End Sub

    ''' <summary>
    ''' Defines the editing table that the lines grid is bound to. Row values are later added by
    ''' position, so the column order here must match the order of the values in ChargerLignes.
    ''' </summary>
    Private Sub InitLignesTable()
        ' Clearing first lets a repeat call rebuild the columns instead of adding duplicate names.
        _lignesTable.Columns.Clear()
        _lignesTable.Columns.Add("IdLigne", GetType(Integer))
        _lignesTable.Columns.Add("IdProduit", GetType(Integer))
        _lignesTable.Columns.Add("Produit", GetType(String))
        _lignesTable.Columns.Add("QtéVendue", GetType(Decimal))
        _lignesTable.Columns.Add("QtéRetournée", GetType(Decimal))
        _lignesTable.Columns.Add("QtéRestante", GetType(Decimal))
        _lignesTable.Columns.Add("PrixUnitaire", GetType(Decimal))
        _lignesTable.Columns.Add("TauxTVA", GetType(Decimal))
        ' The only column the user edits; every row starts it at 0, and only rows with a positive
        ' value are returned.
        _lignesTable.Columns.Add("QtéÀRetourner", GetType(Decimal))
        dgvLignes.DataSource = _lignesTable
    End Sub

    ''' <summary>
    ''' Called after each line load. It returns early while the grid has no generated columns, hides
    ''' the id and VAT-rate columns, and locks every visible column except the quantity to return.
    ''' </summary>
    Private Sub ConfigurerColonnesLignes()
        If dgvLignes.Columns.Count = 0 Then Return

        Dim colsCache() = {"IdLigne", "IdProduit", "TauxTVA"}
        For Each nom In colsCache
            If dgvLignes.Columns.Contains(nom) Then
                dgvLignes.Columns(nom).Visible = False
            End If
        Next

        If dgvLignes.Columns.Contains("Produit") Then
            dgvLignes.Columns("Produit").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgvLignes.Columns("Produit").ReadOnly = True
        End If

        Dim colsNum() = {"QtéVendue", "QtéRetournée", "QtéRestante"}
        For Each nom In colsNum
            If dgvLignes.Columns.Contains(nom) Then
                With dgvLignes.Columns(nom)
                    .Width = 100
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' Three decimals, because quantities are Decimal and can be fractional, for
                    ' example 2.5 shown as 2.500 in an invariant-style culture.
                    .DefaultCellStyle.Format = "N3"
                    .ReadOnly = True
                End With
            End If
        Next

        If dgvLignes.Columns.Contains("PrixUnitaire") Then
            With dgvLignes.Columns("PrixUnitaire")
                .HeaderText = "P.U. (FCFA)"
                .Width = 110
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' Unit prices are shown without decimals; the stored value keeps its decimals for
                ' the refund calculation.
                .DefaultCellStyle.Format = "N0"
                .ReadOnly = True
            End With
        End If

        If dgvLignes.Columns.Contains("QtéÀRetourner") Then
            With dgvLignes.Columns("QtéÀRetourner")
                .HeaderText = "Qté à retourner"
                .FillWeight = 140
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .DefaultCellStyle.Format = "N3"
                .ReadOnly = False
                .DefaultCellStyle.BackColor = Color.FromArgb(255, 250, 220)
                .DefaultCellStyle.SelectionBackColor = Color.FromArgb(255, 240, 170)
                .DefaultCellStyle.SelectionForeColor = Color.FromArgb(30, 40, 60)
            End With
        End If

        ' Clears the current cell, so that after a reload no cell is selected or open in the
        ' editor.
        dgvLignes.CurrentCell = Nothing
    End Sub

    ' ═══════════════════════════════════════════════════════════════════════════
    '  CHARGEMENT DES FACTURES
    ' ═══════════════════════════════════════════════════════════════════════════
    Private Sub BtnRechercher_Click(sender As Object, e As EventArgs)
        ' Uses the trimmed box text; an empty box lists all invoices.
        ChargerFactures(txtRecherche.Text.Trim())
    End Sub

    ''' <summary>
    ''' Loads the invoice list, optionally filtered, and selects the first row, which in turn loads
    ''' that invoice's lines.
    ''' </summary>
    Private Sub ChargerFactures(filtre As String)
        Try
            ' The left join keeps invoices without a customer. For them, and also when a first
            ' name is NULL, the || concatenation yields NULL and COALESCE shows "Client de
            ' passage". The customer id falls back to 0.
            Dim sql = "SELECT f.id_facture AS IdFacture, f.numero_facture AS Numéro, " &
                      "       date(f.date_facture) AS Date, " &
                      "       COALESCE(c.nom || ' ' || c.prenom, 'Client de passage') AS Client, " &
                      "       f.montant_ttc AS Total, f.solde_du AS [Solde dû], f.statut AS Statut, " &
                      "       COALESCE(c.id_client, 0) AS IdClient " &
                      "FROM factures f " &
                      "LEFT JOIN clients c ON c.id_client = f.id_client " &
                      "WHERE f.is_deleted = 0 "

            Dim params As New List(Of SqliteParameter)
            If Not String.IsNullOrWhiteSpace(filtre) Then
                ' One parameter serves all three LIKE tests. For example, the filter "DIA" becomes
                ' "%DIA%" and matches anywhere in the invoice number, last name or first name.
                ' SQLite LIKE ignores case only for ASCII letters, and walk-in invoices can match
                ' only by number.
                sql &= "AND (f.numero_facture LIKE @f OR c.nom LIKE @f OR c.prenom LIKE @f) "
                params.Add(DBConfig.P("@f", "%" & filtre & "%"))
            End If
            ' Newest first, capped at 200 rows, so older invoices are reachable only through a
            ' narrower search.
            sql &= "ORDER BY f.date_facture DESC LIMIT 200"

            ' The grid columns are generated from the query aliases. The selection handler reads
            ' cells by these alias names, so renaming an alias breaks it.
            Dim dt = DBConfig.ExecDataTable(sql, params.ToArray())
            dgvFactures.DataSource = dt

            If dgvFactures.Columns.Count > 0 Then
                If dgvFactures.Columns.Contains("IdFacture") Then dgvFactures.Columns("IdFacture").Visible = False
                If dgvFactures.Columns.Contains("IdClient") Then dgvFactures.Columns("IdClient").Visible = False
                If dgvFactures.Columns.Contains("Total") Then dgvFactures.Columns("Total").DefaultCellStyle.Format = "N0"
                If dgvFactures.Columns.Contains("Solde dû") Then dgvFactures.Columns("Solde dû").DefaultCellStyle.Format = "N0"
                For Each col As DataGridViewColumn In dgvFactures.Columns
                    ' Only columns whose DataTable type came back as Decimal are right-aligned;
                    ' the type depends on the values that the query returned.
                    If col.ValueType Is GetType(Decimal) Then
                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End If
                Next
            End If

            If dt.Rows.Count > 0 Then
                ' Selecting the row does not always raise SelectionChanged, for example when that
                ' row was already selected. The handler is therefore called directly to make sure
                ' the lines are reloaded.
                dgvFactures.Rows(0).Selected = True
                DgvFactures_SelectionChanged(Nothing, EventArgs.Empty)
            Else
                ' With no results, the lines are emptied and the id reset to 0, so a return cannot
                ' be confirmed against an invoice that is no longer listed.
                _lignesTable.Rows.Clear()
                _idFactureSelectionnee = 0
                lblInfoFacture.Text = ""
            End If

        Catch ex As Exception
            ' On failure the grids keep what they showed before the search.
            MessageBox.Show("Erreur lors de la recherche : " & ex.Message, "Erreur",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ═══════════════════════════════════════════════════════════════════════════
    '  CHARGEMENT DES LIGNES DE LA FACTURE SÉLECTIONNÉE
    ' ═══════════════════════════════════════════════════════════════════════════
    Private Sub DgvFactures_SelectionChanged(sender As Object, e As EventArgs)
        ' When no row is selected, the state is reset, which disables confirmation.
        If dgvFactures.SelectedRows.Count = 0 Then
            _idFactureSelectionnee = 0
            _lignesTable.Rows.Clear()
            lblInfoFacture.Text = ""
            Return
        End If

        Dim row = dgvFactures.SelectedRows(0)
        ' Reads the hidden id columns and the balance due; these values drive the refund-mode list
        ' and every write made on confirmation.
        _idFactureSelectionnee = Convert.ToInt32(row.Cells("IdFacture").Value)
        _numeroFactureSelectionnee = row.Cells("Numéro").Value.ToString()
        _idClientSelectionne = Convert.ToInt32(row.Cells("IdClient").Value)
        _soldeDuFactureSelectionnee = Convert.ToDecimal(row.Cells("Solde dû").Value)

        lblInfoFacture.Text = "Facture " & _numeroFactureSelectionnee & "  —  Client : " & row.Cells("Client").Value.ToString() & "  —  Statut : " & row.Cells("Statut").Value.ToString()

        ' Mise à jour des modes de remboursement
        cmbMode.Items.Clear()
        ' The mode list is rebuilt for each invoice, so the credit-reduction entry appears or
        ' disappears with that invoice's balance.
        cmbMode.Items.AddRange({"Espèces", "Carte bancaire", "Chèque", "Virement", "Mobile Money", "Avoir client"})

        ' Ajouter la réduction de solde seulement si le client a un solde dû
        If _soldeDuFactureSelectionnee > 0D Then
            cmbMode.Items.Add("Réduction du solde crédit")
        End If

        ' Defaults to the first label, cash, so a mode is always selected after an invoice is
        ' picked.
        cmbMode.SelectedIndex = 0
        ChargerLignes(_idFactureSelectionnee)
    End Sub

    ''' <summary>
    ''' Loads the invoice's non-deleted lines with the quantity already taken back. The subquery
    ''' sums non-deleted return lines per invoice line, and COALESCE turns "never returned" into 0.
    ''' Lines whose product row is missing are dropped by the inner join.
    ''' </summary>
    Private Sub ChargerLignes(idFacture As Integer)
        ' Cleared before the query, so a failed load leaves an empty grid rather than the previous
        ' invoice's lines.
        _lignesTable.Rows.Clear()
        Try
            Dim lignes = DBConfig.ExecDataTable(
                "SELECT lf.id_ligne AS IdLigne, lf.id_produit AS IdProduit, " &
                "       p.nom_produit AS Produit, lf.quantite AS QtéVendue, " &
                "       lf.prix_unitaire AS PrixUnitaire, lf.taux_tva AS TauxTVA, " &
                "       COALESCE((SELECT SUM(lr.quantite_retournee) FROM lignes_retour lr " &
                "                 WHERE lr.id_ligne_facture = lf.id_ligne AND lr.is_deleted = 0), 0) AS QtéRetournée " &
                "FROM lignes_facture lf " &
                "JOIN produits p ON p.id_produit = lf.id_produit " &
                "WHERE lf.id_facture = @id AND lf.is_deleted = 0",
                DBConfig.P("@id", idFacture))

            For Each ligne As DataRow In lignes.Rows
                Dim qteVendue = Convert.ToDecimal(ligne("QtéVendue"))
                Dim qteRetournee = Convert.ToDecimal(ligne("QtéRetournée"))
                ' Remaining quantity is the upper limit checked on confirmation. For example, 10
                ' sold with earlier returns of 3 and 2 leaves 5, and entering 6 is refused.
                Dim qteRestante = qteVendue - qteRetournee
                _lignesTable.Rows.Add(
                    Convert.ToInt32(ligne("IdLigne")),
                    Convert.ToInt32(ligne("IdProduit")),
                    ligne("Produit").ToString(),
                    qteVendue, qteRetournee, qteRestante,
                    Convert.ToDecimal(ligne("PrixUnitaire")),
                    Convert.ToDecimal(ligne("TauxTVA")),
                    0D
                )
            Next

            ' Reapplied after each load, because the column settings belong to the grid's
            ' generated columns.
            ConfigurerColonnesLignes()
        Catch ex As Exception
            MessageBox.Show("Erreur lors du chargement des articles : " & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ═══════════════════════════════════════════════════════════════════════════
    '  VALIDATION DU RETOUR
    ' ═══════════════════════════════════════════════════════════════════════════
    Private Sub BtnValider_Click(sender As Object, e As EventArgs)
        If _idFactureSelectionnee <= 0 Then
            MessageBox.Show("Sélectionnez une facture.", "Retour",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' Pushes the value still open in the cell editor into the bound row before the loop reads
        ' _lignesTable; otherwise the last quantity typed could be missed.
        dgvLignes.EndEdit()

        ' Every row is checked before anything is written. The first negative or excessive
        ' quantity aborts the whole confirmation, and rows left at 0 are skipped.
        Dim lignesRetour As New List(Of DataRow)
        For Each ligne As DataRow In _lignesTable.Rows
            Dim qte = If(ligne.IsNull("QtéÀRetourner"), 0D, Convert.ToDecimal(ligne("QtéÀRetourner")))
            If qte < 0D Then
                MessageBox.Show("La quantité à retourner ne peut pas être négative (" &
                                ligne("Produit").ToString() & ").",
                                "Retour", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Dim qteRestante = Convert.ToDecimal(ligne("QtéRestante"))
            If qte > qteRestante Then
                MessageBox.Show("La quantité à retourner pour « " & ligne("Produit").ToString() &
                                " » dépasse la quantité restante (" & qteRestante.ToString("N3") & ").",
                                "Retour", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            If qte > 0 Then lignesRetour.Add(ligne)
        Next

        If lignesRetour.Count = 0 Then
            MessageBox.Show("Veuillez saisir au moins une quantité à retourner.",
                            "Retour", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        If String.IsNullOrWhiteSpace(txtMotif.Text) Then
            MessageBox.Show("Veuillez indiquer le motif du retour.",
                            "Retour", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtMotif.Focus()
            Return
        End If

        ' With a drop-down list this can only be -1 when the list is empty.
        If cmbMode.SelectedIndex = -1 Then
            MessageBox.Show("Veuillez sélectionner un mode de remboursement.",
                            "Retour", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' The display label is kept for the credit note, and the stored code is derived from it.
        Dim modeRemboursement = cmbMode.Text
        Dim modeDb = ConvertirModeRemboursement(modeRemboursement)

        ' The count is of invoice lines being returned, not of units.
        If MessageBox.Show("Confirmer le retour de " & lignesRetour.Count & " article(s)" &
                           " pour la facture " & _numeroFactureSelectionnee & " ?",
                           "Confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
            Return
        End If

        ' These values are declared outside the connection block so that the success message and
        ' the HTML export can use them after the commit.
        Try
            Dim idRetour As Integer = 0
            Dim numeroRetour As String = ""
            Dim montantRembourse As Decimal = 0D
            ' Captures what the credit note needs, because the grid is reloaded as soon as the
            ' return is saved.
            Dim lignesExport As New List(Of (Produit As String, Qte As Decimal, PU As Decimal, Montant As Decimal))

            ' Every write below shares one connection and one transaction, so the return, its
            ' lines, stock movements, payment and invoice updates are all saved or none are.
            Using conn = LocalDB.OpenConnection()
                Using tx = conn.BeginTransaction()
                    Try
                        ' 1) Créer le retour_vente
                        Using cmdRetour As New SqliteCommand(
                            "INSERT INTO retours_vente (id_facture, id_utilisateur, date_retour, motif, mode_remboursement, montant_total) " &
                            "VALUES (@facture, @utilisateur, datetime('now'), @motif, @mode, 0)", conn, tx)
                            ' The total is inserted as 0 and rewritten in step 3, once the line
                            ' amounts are known. SQLite's datetime('now') stores UTC.
                            cmdRetour.Parameters.AddWithValue("@facture", _idFactureSelectionnee)
                            cmdRetour.Parameters.AddWithValue("@utilisateur", SessionMananger.CurrentUser.UserId)
                            cmdRetour.Parameters.AddWithValue("@motif", txtMotif.Text.Trim())
                            cmdRetour.Parameters.AddWithValue("@mode", modeDb)
                            cmdRetour.ExecuteNonQuery()
                        End Using

                        ' last_insert_rowid reports the last row inserted on this connection, so
                        ' it must run right after the retours_vente insert and before any other
                        ' insert.
                        Using cmdId As New SqliteCommand("SELECT last_insert_rowid()", conn, tx)
                            idRetour = CInt(cmdId.ExecuteScalar())
                        End Using

                        ' D6 pads with zeros: id 42 gives "RET-000042"; ids over six digits keep
                        ' all their digits.
                        numeroRetour = "RET-" & idRetour.ToString("D6")

                        ' The number depends on the generated id, so it can only be written after
                        ' the insert.
                        Using cmdUpdNum As New SqliteCommand("UPDATE retours_vente SET numero_retour = @num WHERE id_retour = @id", conn, tx)
                            cmdUpdNum.Parameters.AddWithValue("@num", numeroRetour)
                            cmdUpdNum.Parameters.AddWithValue("@id", idRetour)
                            cmdUpdNum.ExecuteNonQuery()
                        End Using

                        ' 2) Insérer chaque ligne de retour + remise en stock
                        For Each ligne As DataRow In lignesRetour
                            Dim idLigne = Convert.ToInt32(ligne("IdLigne"))
                            Dim idProduit = Convert.ToInt32(ligne("IdProduit"))
                            Dim qteRetour = Convert.ToDecimal(ligne("QtéÀRetourner"))
                            Dim prixUnitaire = Convert.ToDecimal(ligne("PrixUnitaire"))
                            Dim tauxTVA = Convert.ToDecimal(ligne("TauxTVA"))

                            ' Each line is rounded to 2 decimals before summing, and Math.Round
                            ' rounds halves to even by default. For example, unit price 1500,
                            ' quantity 2.5 and 18% VAT give HT 3750.00, VAT 675.00 and TTC
                            ' 4425.00, which is added to the refund.
                            Dim montantHT = Math.Round(prixUnitaire * qteRetour, 2)
                            Dim montantTVA = Math.Round(montantHT * (tauxTVA / 100D), 2)
                            Dim montantTTC = montantHT + montantTVA
                            montantRembourse += montantTTC

                            ' The credit note shows the unit price before tax next to the amount
                            ' including tax, so quantity times unit price (3750) differs from the
                            ' amount (4425) whenever VAT applies.
                            lignesExport.Add((ligne("Produit").ToString(), qteRetour, prixUnitaire, montantTTC))

                            ' Déterminer si le produit gère le stock
                            Dim estService = False
                            ' If the product row is not found, the stock stays 0 and the product
                            ' is treated as a stocked article. A NULL product type counts as
                            ' 'article', and any other type counts as a service that is not
                            ' restocked.
                            Dim stockAvant As Decimal = 0D
                            Using cmdProd As New SqliteCommand("SELECT stock_actuel, COALESCE(type_produit, 'article') FROM produits WHERE id_produit = @id", conn, tx)
                                cmdProd.Parameters.AddWithValue("@id", idProduit)
                                Using reader = cmdProd.ExecuteReader()
                                    If reader.Read() Then
                                        ' The stock is read as a double and converted to Decimal
                                        ' for the movement record.
                                        If Not reader.IsDBNull(0) Then stockAvant = CDec(reader.GetDouble(0))
                                        estService = (reader.GetString(1) <> "article")
                                    End If
                                End Using
                            End Using

                            ' Insérer ligne de retour
                            Using cmdLigne As New SqliteCommand(
                                "INSERT INTO lignes_retour (id_retour, id_ligne_facture, id_produit, " &
                                "quantite_retournee, montant_ht, montant_tva, montant_ttc) " &
                                "VALUES (@retour, @ligne, @produit, @qte, @ht, @tva, @ttc)", conn, tx)
                                ' Each return line points to the invoice line it reverses. Its
                                ' quantity feeds the returned sum that ChargerLignes and the next
                                ' validation use.
                                cmdLigne.Parameters.AddWithValue("@retour", idRetour)
                                cmdLigne.Parameters.AddWithValue("@ligne", idLigne)
                                cmdLigne.Parameters.AddWithValue("@produit", idProduit)
                                cmdLigne.Parameters.AddWithValue("@qte", qteRetour)
                                cmdLigne.Parameters.AddWithValue("@ht", montantHT)
                                cmdLigne.Parameters.AddWithValue("@tva", montantTVA)
                                cmdLigne.Parameters.AddWithValue("@ttc", montantTTC)
                                cmdLigne.ExecuteNonQuery()
                            End Using

                            ' Remise en stock (uniquement produits avec stock)
                            If Not estService Then
                                ' Records an incoming movement from the stock read above. For
                                ' example, 12 in stock plus 2.5 returned logs before 12 and after
                                ' 14.5, tagged with the invoice id and "Retour RET-000042".
                                Dim stockApres = stockAvant + qteRetour
                                Using cmdStock As New SqliteCommand(
                                    "INSERT INTO mouvements_stock " &
                                    "  (id_produit, type_mouvement, quantite, quantite_avant, " &
                                    "   quantite_apres, id_facture, id_utilisateur, raison) " &
                                    "VALUES (@idp, 'entree', @qte, @avant, @apres, @idf, @idu, @raison)",
                                    conn, tx)
                                    cmdStock.Parameters.AddWithValue("@idp", idProduit)
                                    cmdStock.Parameters.AddWithValue("@qte", qteRetour)
                                    cmdStock.Parameters.AddWithValue("@avant", stockAvant)
                                    cmdStock.Parameters.AddWithValue("@apres", stockApres)
                                    cmdStock.Parameters.AddWithValue("@idf", _idFactureSelectionnee)
                                    cmdStock.Parameters.AddWithValue("@idu", SessionMananger.CurrentUser.UserId)
                                    cmdStock.Parameters.AddWithValue("@raison", "Retour " & numeroRetour)
                                    cmdStock.ExecuteNonQuery()
                                End Using
                            End If
                        Next

                        ' 3) Mise à jour du montant total du retour
                        Using cmdUpd As New SqliteCommand("UPDATE retours_vente SET montant_total = @montant WHERE id_retour = @id", conn, tx)
                            ' The sum of the line amounts including tax; this same figure becomes
                            ' the refund, the payment and the credit reduction.
                            cmdUpd.Parameters.AddWithValue("@montant", montantRembourse)
                            cmdUpd.Parameters.AddWithValue("@id", idRetour)
                            cmdUpd.ExecuteNonQuery()
                        End Using

                        ' 4) Si remboursement en espèces (ou mode normal de caisse), créer un paiement négatif
                        '    c.-à-d. pas avoir client, pas de réduction de solde crédit
                        If montantRembourse > 0D AndAlso EstRemboursementEnCaisse(modeDb) Then
                            ' The refund is stored as a negative payment on the invoice (for
                            ' example -4425) with the return number as its reference. Only the
                            ' five till modes reach here, never 'avoir' or 'reduction_credit'.
                            Using cmdPaie As New SqliteCommand(
                                "INSERT INTO paiements (id_facture, montant, mode_paiement, date_paiement, reference, notes) " &
                                "VALUES (@facture, @montant, @mode, datetime('now'), @ref, @notes)", conn, tx)
                                cmdPaie.Parameters.AddWithValue("@facture", _idFactureSelectionnee)
                                cmdPaie.Parameters.AddWithValue("@montant", -montantRembourse)
                                cmdPaie.Parameters.AddWithValue("@mode", modeDb)
                                cmdPaie.Parameters.AddWithValue("@ref", numeroRetour)
                                cmdPaie.Parameters.AddWithValue("@notes", "Remboursement retour " & numeroRetour)
                                cmdPaie.ExecuteNonQuery()
                            End Using
                        End If

                        ' 5) Si réduction du solde crédit → réduire le solde_du de la facture
                        If modeDb = "reduction_credit" Then
                            ' SQLite's two-argument MAX stops the balance at zero. For example, a
                            ' balance of 3000 minus a refund of 4425 becomes 0, not -1425.
                            Using cmdCredit As New SqliteCommand("UPDATE factures SET solde_du = MAX(0, solde_du - @montant) WHERE id_facture = @id", conn, tx)
                                cmdCredit.Parameters.AddWithValue("@montant", montantRembourse)
                                cmdCredit.Parameters.AddWithValue("@id", _idFactureSelectionnee)
                                cmdCredit.ExecuteNonQuery()
                            End Using
                        End If

                        ' 6) Si tout est retourné → passer la facture en annulée
                        Using cmdCheck As New SqliteCommand(
                            "SELECT f.montant_ttc, " &
                            "       (SELECT COALESCE(SUM(lr.montant_ttc), 0) FROM lignes_retour lr " &
                            "        JOIN retours_vente rv ON rv.id_retour = lr.id_retour " &
                            "        WHERE rv.id_facture = f.id_facture AND lr.is_deleted = 0) AS total_retourne " &
                            "FROM factures f WHERE f.id_facture = @id", conn, tx)
                            ' Compares the invoice total with the sum of all its non-deleted
                            ' return lines, including those just written, which this transaction
                            ' already sees. For example, an invoice of 10000 with 6000 returned
                            ' earlier plus 4425 now reaches 10425, and the invoice is marked
                            ' 'annulée'.
                            cmdCheck.Parameters.AddWithValue("@id", _idFactureSelectionnee)
                            Using reader = cmdCheck.ExecuteReader()
                                If reader.Read() Then
                                    Dim montantFacture = Convert.ToDecimal(reader("montant_ttc"))
                                    If Convert.ToDecimal(reader("total_retourne")) >= montantFacture Then
                                        ' The reader is closed before the UPDATE runs on the same
                                        ' connection, so the read statement has finished before
                                        ' the write. The Using block still disposes it afterwards.
                                        reader.Close()
                                        Using cmdUpdFacture As New SqliteCommand("UPDATE factures SET statut = 'annulée' WHERE id_facture = @id", conn, tx)
                                            cmdUpdFacture.Parameters.AddWithValue("@id", _idFactureSelectionnee)
                                            cmdUpdFacture.ExecuteNonQuery()
                                        End Using
                                    End If
                                End If
                            End Using
                        End Using

                        tx.Commit()
                    Catch
                        ' A failing rollback is ignored so that it cannot replace the original
                        ' error, and Throw passes that error on to the outer handler with its
                        ' stack intact.
                        Try : tx.Rollback() : Catch
                        End Try
                        Throw
                    End Try
                End Using
            End Using

            ' Reached only after the commit, so the message always refers to a saved return.
            MessageBox.Show("Retour " & numeroRetour & " enregistré avec succès." & vbCrLf &
                            "Montant remboursé : " & montantRembourse.ToString("N0", culture) & " FCFA",
                            "Succès", MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' Proposer l'export HTML
            If MessageBox.Show("Voulez-vous exporter un avoir au format HTML ?",
                               "Avoir", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' The export receives the display label, not the stored code, so the credit note
                ' shows the mode as the user picked it.
                ExporterAvoirHTML(numeroRetour, modeRemboursement, montantRembourse, lignesExport)
            End If

            ' Rerunning the current search refreshes the returned and remaining quantities. It
            ' also selects the first result, which may be a different invoice, and that selection
            ' resets the mode list.
            ChargerFactures(txtRecherche.Text.Trim())
            txtMotif.Text = ""

        Catch ex As Exception
            ' Any error inside the transaction lands here after the rollback, so nothing is
            ' refreshed and the typed quantities stay on screen.
            MessageBox.Show("Erreur lors de l'enregistrement du retour : " & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a display label to the stored code. Labels not listed are lowercased, so "Espèces"
    ''' becomes "espèces", "Chèque" becomes "chèque" and "Virement" becomes "virement". These
    ''' results must match the till-mode list below.
    ''' </summary>
    Private Function ConvertirModeRemboursement(libelle As String) As String
        Select Case libelle
            Case "Carte bancaire" : Return "carte"
            Case "Mobile Money" : Return "mobile_money"
            Case "Avoir client" : Return "avoir"
            Case "Réduction du solde crédit" : Return "reduction_credit"
            Case Else : Return libelle.ToLower()
        End Select
    End Function

    ' Vérifie si le remboursement implique une sortie de caisse
    Private Function EstRemboursementEnCaisse(modeDb As String) As Boolean
        ' "avoir" and "reduction_credit" are absent, so a return by credit note or by balance
        ' reduction never creates a payment row.
        Return {"espèces", "carte", "chèque", "virement", "mobile_money"}.Contains(modeDb)
    End Function

    ' ═══════════════════════════════════════════════════════════════════════════
    '  EXPORT HTML DE L'AVOIR
    ' ═══════════════════════════════════════════════════════════════════════════
    Private Sub ExporterAvoirHTML(numeroRetour As String, modeRemboursement As String,
                                  montantTotal As Decimal,
                                  lignes As List(Of (Produit As String, Qte As Decimal, PU As Decimal, Montant As Decimal)))
        ' Runs after the commit, so a cancelled dialog or a failed write leaves the saved return
        ' untouched. The page is a single file with inline CSS and a print style that removes the
        ' shadow and background.
        Try
            ' Suggests a file name from the return number, for example "avoir_RET-000042".
            Dim sfd As New SaveFileDialog With {
                .FileName = "avoir_" & numeroRetour,
                .Filter = "Page HTML (*.html)|*.html|Tous les fichiers (*.*)|*.*",
                .FilterIndex = 1,
                .Title = "Enregistrer l'avoir — ZalriVel"
            }
            If sfd.ShowDialog() <> DialogResult.OK Then Return

            ' The shop details are loaded for each export. Only the shop name is used, in upper
            ' case, in the header.
            Dim boutique = BoutiqueInfoModule.Charger()
            Dim sb As New Text.StringBuilder()

            sb.AppendLine("<!DOCTYPE html>")
            sb.AppendLine("<html lang=""fr""><head><meta charset=""UTF-8"">")
            ' Text values pass through He, so characters such as < or & in names and numbers
            ' appear literally instead of being read as markup.
            sb.AppendLine($"<title>Avoir {He(numeroRetour)} — ZalriVel</title>")
            sb.AppendLine("<style>")
            sb.AppendLine("*{box-sizing:border-box;margin:0;padding:0;}")
            sb.AppendLine("body{font-family:'Segoe UI',Arial,sans-serif;font-size:12px;background:#dde0ea;padding:24px;}")
            sb.AppendLine(".page{background:#fff;max-width:794px;margin:0 auto;padding:40px;box-shadow:0 3px 14px rgba(0,0,0,.22);}")
            sb.AppendLine(".header{background:#7a1e1e;color:#fff;padding:18px 20px;display:flex;justify-content:space-between;align-items:center;margin-bottom:20px;}")
            sb.AppendLine(".header h1,.header .mot{margin:0;font-size:22px;font-weight:700;}")
            sb.AppendLine(".info{margin-bottom:16px;font-size:12px;line-height:1.8;}")
            sb.AppendLine("table{width:100%;border-collapse:collapse;margin-bottom:18px;font-size:12px;}")
            sb.AppendLine("thead tr{background:#7a1e1e;color:#fff;}")
            sb.AppendLine("thead th{padding:8px;font-size:11px;text-align:right;}")
            sb.AppendLine("thead th:first-child{text-align:left;}")
            sb.AppendLine("tbody td{padding:7px 8px;border-bottom:1px solid #e0e0ec;text-align:right;}")
            sb.AppendLine("tbody td:first-child{text-align:left;}")
            sb.AppendLine(".total{text-align:right;font-size:15px;font-weight:700;color:#7a1e1e;margin-top:8px;}")
            sb.AppendLine("@media print{body{background:none;padding:0;}.page{box-shadow:none;padding:20px;max-width:none;}}")
            sb.AppendLine("</style></head><body><div class=""page"">")

            ' En-tête
            sb.AppendLine($"<div class=""header""><h1>{He(boutique.NomBoutique.ToUpper())}</h1><span class=""mot"">AVOIR</span></div>")
            sb.AppendLine("<div class=""info"">")
            sb.AppendLine($"<div><b>N° Avoir :</b> {He(numeroRetour)}</div>")
            sb.AppendLine($"<div><b>Facture d'origine :</b> {He(_numeroFactureSelectionnee)}</div>")
            ' The date is the export time on the local clock, not the stored return date, which
            ' SQLite recorded in UTC.
            sb.AppendLine($"<div><b>Date :</b> {Date.Now:dd/MM/yyyy HH:mm}</div>")
            sb.AppendLine($"<div><b>Mode de remboursement :</b> {He(modeRemboursement)}</div>")
            sb.AppendLine("</div>")

            ' Lignes
            sb.AppendLine("<table><thead><tr><th>Article</th><th>Qté</th><th>P.U.</th><th>Montant</th></tr></thead><tbody>")
            For Each l In lignes
                ' Quantities get three decimals, and prices and amounts get none, in the current
                ' culture; numbers are not HTML-encoded.
                sb.AppendLine($"<tr><td>{He(l.Produit)}</td><td>{l.Qte:N3}</td><td>{l.PU:N0} F</td><td>{l.Montant:N0} F</td></tr>")
            Next
            sb.AppendLine("</tbody></table>")

            sb.AppendLine($"<div class=""total"">TOTAL REMBOURSÉ : {montantTotal:N0} F</div>")
            sb.AppendLine("</div></body></html>")

            ' Encoding.UTF8 writes a byte-order mark, which matches the page's UTF-8 meta tag.
            System.IO.File.WriteAllText(sfd.FileName, sb.ToString(), System.Text.Encoding.UTF8)
            MessageBox.Show("Avoir enregistré : " & sfd.FileName,
                            "Succès", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show("Erreur lors de l'export : " & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps WebUtility.HtmlEncode for the text inserted into the credit note's markup.
    ''' </summary>
    Private Shared Function He(s As String) As String
        Return Net.WebUtility.HtmlEncode(s)
    End Function

End Class
