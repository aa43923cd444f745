Imports Microsoft.Data.Sqlite

Partial Public Class FrmCreditClients

    ''' <summary>
    ''' Shared palette for headers, buttons and the info cards; CouleurDanger marks money owed and a
    ''' negative available credit, and CouleurSucces marks payments and a non-negative available
    ''' credit.
    ''' </summary>
    Private ReadOnly CouleurAccent      As Color = Color.FromArgb(67, 97, 238)
    Private ReadOnly CouleurEntete      As Color = Color.FromArgb(10, 20, 80)
    Private ReadOnly CouleurFondClair   As Color = Color.FromArgb(246, 248, 255)
    Private ReadOnly CouleurFond        As Color = Color.FromArgb(232, 236, 252)
    Private ReadOnly CouleurDanger      As Color = Color.FromArgb(220, 53, 69)
    Private ReadOnly CouleurSucces      As Color = Color.FromArgb(40, 167, 69)

    ''' <summary>
    ''' Search debounce: each keystroke restarts this 500 ms timer, so the client query runs once,
    ''' half a second after the user stops typing.
    ''' </summary>
    Private WithEvents _timerRecherche As New Timer With {.Interval = 500}

    ''' <summary>
    ''' Keys of the current client and invoice rows; 0 means nothing is selected, and
    ''' BtnVersement_Click refuses to open its dialog while the invoice key is 0.
    ''' </summary>
    Private _idClientSelectionne   As Integer = 0
    Private _idFactureSelectionnee As Integer = 0
    ''' <summary>
    ''' French culture for the amounts shown in the cards and the dialog, so N0 groups thousands
    ''' with spaces: 1250000 shows as 1 250 000.
    ''' </summary>
    Private culture As Globalization.CultureInfo = Globalization.CultureInfo.CreateSpecificCulture("fr-FR")

    Public Sub New()
        Me.Text            = "Carnet de crédit — BrasavanPrint"
        Me.Size            = New Size(1200, 720)
        Me.StartPosition   = FormStartPosition.CenterScreen
        Me.WindowState     = FormWindowState.Maximized
        Me.BackColor       = CouleurFond
        Me.Font            = New Font("Segoe UI", 9)

        ' Docked controls are laid out from the last one added to the first, so each container
        ' adds its Fill control first and its Top, Left or Bottom strips afterwards.
        Dim pnlTop As New Panel With {.Dock = DockStyle.Top, .Height = 60, .BackColor = CouleurEntete}
        lblTitre = New Label With {.Text = "  💳  Carnet de crédit", .Dock = DockStyle.Fill,
                                   .Font = New Font("Segoe UI", 14, FontStyle.Bold),
                                   .ForeColor = Color.White, .TextAlign = ContentAlignment.MiddleLeft}
        Dim lblCopy As New Label With {.Text = "BrasavanPrint © 2026", .Dock = DockStyle.Right,
                                       .Width = 160,
                                       .Font = New Font("Segoe UI", 8),
                                       .ForeColor = Color.FromArgb(130, 155, 215),
                                       .TextAlign = ContentAlignment.MiddleRight,
                                       .Padding = New Padding(0, 0, 14, 0)}
        pnlTop.Controls.Add(lblTitre)
        pnlTop.Controls.Add(lblCopy)

        ' Left column: client list with its search box.
        Dim pnlGauche As New Panel With {.Dock = DockStyle.Left, .Width = 320,
                                         .Padding = New Padding(12, 12, 6, 12),
                                         .BackColor = Color.White}

        Dim lblGauche As New Label With {
            .Text = "Clients ayant un encours",
            .Font = New Font("Segoe UI", 11, FontStyle.Bold),
            .ForeColor = CouleurEntete,
            .Dock = DockStyle.Top,
            .Height = 28,
            .TextAlign = ContentAlignment.MiddleLeft
        }

        txtRecherche = New TextBox With {.Dock = DockStyle.Top, .Height = 30,
                                          .Font = New Font("Segoe UI", 10),
                                          .AccessibleDescription = "Rechercher un client (nom, téléphone)…"}

        Dim pnlEspace As New Panel With {.Dock = DockStyle.Top, .Height = 8}
        dgvClients = New DataGridView With {
            .Dock = DockStyle.Fill, .ReadOnly = True,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            .Font = New Font("Segoe UI", 9.5),
            .RowTemplate = New DataGridViewRow With {.Height = 30},
            .BorderStyle = BorderStyle.None, .BackgroundColor = Color.White
        }

        ' Added in this order, the label takes the top edge, then the search box, then the 8-pixel
        ' spacer, and the grid fills what is left.
        Dim pnlContGauche As New Panel With {.Dock = DockStyle.Fill}
        pnlContGauche.Controls.Add(dgvClients)
        pnlContGauche.Controls.Add(pnlEspace)
        pnlContGauche.Controls.Add(txtRecherche)
        pnlContGauche.Controls.Add(lblGauche)
        pnlGauche.Controls.Add(pnlContGauche)


        ' Right column: the four info cards above a horizontal split, with open invoices on top
        ' and payments below.
        Dim pnlDroite As New Panel With {.Dock = DockStyle.Fill, .Padding = New Padding(6, 12, 12, 12),
                                         .BackColor = Color.White}
        Dim tlpInfos As New TableLayoutPanel With {
            .Dock = DockStyle.Top, .Height = 86,
            .ColumnCount = 4, .RowCount = 1,
            .BackColor = CouleurFondClair,
            .Margin = New Padding(0, 0, 0, 10)
        }

        ' Four equal 25 % columns, one per info card.
        For i As Integer = 0 To 3
            tlpInfos.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 25))
        Next
        tlpInfos.RowStyles.Add(New RowStyle(SizeType.Percent, 100))

        ' CreerCarteInfo receives the value label fields ByRef, so these fields are set here; the
        ' selection handlers write into them later.
        tlpInfos.Controls.Add(CreerCarteInfo("CLIENT", lblInfoClientVal, CouleurEntete), 0, 0)
        tlpInfos.Controls.Add(CreerCarteInfo("ENCOURS ACTUEL", lblInfoEncoursVal, CouleurDanger), 1, 0)
        tlpInfos.Controls.Add(CreerCarteInfo("PLAFOND DE CRÉDIT", lblInfoPlafondVal, CouleurEntete), 2, 0)
        tlpInfos.Controls.Add(CreerCarteInfo("DISPONIBLE", lblInfoDispoVal, CouleurSucces), 3, 0)
        ' The cards table is kept in pnlInfos and added to pnlDroite after splitMain, so it docks
        ' to the top and the split fills the rest.
        pnlInfos = tlpInfos

        splitMain = New SplitContainer With {
            .Dock = DockStyle.Fill,
            .Orientation = Orientation.Horizontal,
            .BackColor = Color.White
        }

        lblFactures = New Label With {
            .Text = "📄  Factures impayées",
            .Font = New Font("Segoe UI", 11, FontStyle.Bold),
            .ForeColor = CouleurEntete, .Dock = DockStyle.Top, .Height = 30,
            .TextAlign = ContentAlignment.MiddleLeft
        }
        dgvFactures = New DataGridView With {
            .Dock = DockStyle.Fill, .ReadOnly = True,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            .Font = New Font("Segoe UI", 9.5),
            .RowTemplate = New DataGridViewRow With {.Height = 32},
            .BorderStyle = BorderStyle.None, .BackgroundColor = Color.White
        }

        lblVersements = New Label With {
            .Text = "💰  Versements de la facture sélectionnée",
            .Font = New Font("Segoe UI", 11, FontStyle.Bold),
            .ForeColor = CouleurEntete, .Dock = DockStyle.Top, .Height = 30,
            .TextAlign = ContentAlignment.MiddleLeft
        }
        dgvVersements = New DataGridView With {
            .Dock = DockStyle.Fill, .ReadOnly = True,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            .Font = New Font("Segoe UI", 9.5),
            .RowTemplate = New DataGridViewRow With {.Height = 30},
            .BorderStyle = BorderStyle.None, .BackgroundColor = Color.White
        }


        ' The payment button sits in a bottom strip below the payments grid. Only its Click
        ' handler decides whether a payment can be recorded.
        btnVersement = New Button With {.Text = "+ Enregistrer un versement",
                                        .Dock = DockStyle.Bottom, .Height = 44,
                                        .Font = New Font("Segoe UI", 10, FontStyle.Bold),
                                        .BackColor = CouleurAccent, .ForeColor = Color.White,
                                        .FlatStyle = FlatStyle.Flat, .Cursor = Cursors.Hand}
        btnVersement.FlatAppearance.BorderSize = 0
        Dim pnlHautFact As New Panel With {.Dock = DockStyle.Fill, .Padding = New Padding(0, 0, 0, 6)}
        pnlHautFact.Controls.Add(dgvFactures)
        pnlHautFact.Controls.Add(lblFactures)

        ' Added in this order, the label docks top, the button strip docks bottom, and the
        ' payments grid fills between them.
        Dim pnlVersHaut As New Panel With {.Dock = DockStyle.Fill, .Padding = New Padding(0, 6, 0, 0)}
        Dim pnlBoutonsVers As New Panel With {.Dock = DockStyle.Bottom, .Height = 54,
                                              .Padding = New Padding(0, 10, 0, 0)}
        pnlBoutonsVers.Controls.Add(btnVersement)
        pnlVersHaut.Controls.Add(dgvVersements)
        pnlVersHaut.Controls.Add(pnlBoutonsVers)
        pnlVersHaut.Controls.Add(lblVersements)

        splitMain.Panel1.Controls.Add(pnlHautFact)
        splitMain.Panel2.Controls.Add(pnlVersHaut)

        pnlDroite.Controls.Add(splitMain)
        pnlDroite.Controls.Add(pnlInfos)

        ' pnlTop is added last so it docks first across the full width. pnlGauche then takes the
        ' left edge, and pnlDroite fills the remaining area.
        Me.Controls.Add(pnlDroite)
        Me.Controls.Add(pnlGauche)
        Me.Controls.Add(pnlTop)

        ' All handlers are attached in code except the timer, which uses Handles through its
        ' WithEvents field.
        AddHandler Me.Load, AddressOf FrmCreditClients_Load

        AddHandler txtRecherche.TextChanged,     AddressOf TxtRecherche_TextChanged
        AddHandler dgvClients.SelectionChanged,  AddressOf DgvClients_SelectionChanged
        AddHandler dgvFactures.SelectionChanged, AddressOf DgvFactures_SelectionChanged
        AddHandler btnVersement.Click,           AddressOf BtnVersement_Click

    End Sub

    ''' <summary>
    ''' Builds one info card: a small grey title and a large value label that starts at "—". The
    ''' value label is handed back through lblValeur so the caller's field points at the label that
    ''' is actually shown.
    ''' </summary>
    Private Function CreerCarteInfo(titre As String, ByRef lblValeur As Label, couleurValeur As Color) As Panel
        Dim pnl As New Panel With {.Dock = DockStyle.Fill,
                                   .Padding = New Padding(16, 14, 8, 14),
                                   .BackColor = Color.Transparent}
        Dim lblTitreCarte As New Label With {.Text = titre,
                                             .Font = New Font("Segoe UI", 8, FontStyle.Bold),
                                             .ForeColor = Color.FromArgb(120, 130, 150),
                                             .Location = New Point(16, 14), .AutoSize = True}
        Dim lblVal As New Label With {.Text = "—",
                                      .Font = New Font("Segoe UI", 14, FontStyle.Bold),
                                      .ForeColor = couleurValeur,
                                      .Location = New Point(16, 36), .AutoSize = True}
        ' Without this ByRef assignment the lblInfo… fields would stay Nothing, and
        ' DgvClients_SelectionChanged and ReinitialiserCarteInfo would fail.
        lblValeur = lblVal
        pnl.Controls.Add(lblTitreCarte)
        pnl.Controls.Add(lblVal)
        Return pnl
    End Function

    ''' <summary>
    ''' The splitter limits are set here rather than in the constructor because SplitterDistance
    ''' must fit between the two minimum sizes within the container's height, which is only final
    ''' once the form is laid out.
    ''' </summary>
    Private Sub FrmCreditClients_Load(sender As Object, e As EventArgs)
        splitMain.Panel1MinSize = 220
        splitMain.Panel2MinSize = 180
        splitMain.SplitterDistance = 320
        ' BeginInvoke queues the grid styling and the first client load until after Load returns,
        ' so they run on the form once it has been created and sized.
        Me.BeginInvoke(Sub()
                           DgvHelper.AppliquerThemeClair(dgvClients)
                           DgvHelper.AppliquerThemeClair(dgvFactures)
                           DgvHelper.AppliquerThemeClair(dgvVersements)

                           StyleEntete(dgvClients)
                           StyleEntete(dgvFactures)
                           StyleEntete(dgvVersements)

                           AfficherNumerosLigne(dgvClients)
                           AfficherNumerosLigne(dgvFactures)
                           AfficherNumerosLigne(dgvVersements)

                           ' The DataError handler is attached to all three grids, so a cell value
                           ' the grid cannot format or parse does not raise an exception.
                           AddHandler dgvClients.DataError, AddressOf DgvSupprimerErreurFormatage
                           AddHandler dgvFactures.DataError, AddressOf DgvSupprimerErreurFormatage
                           AddHandler dgvVersements.DataError, AddressOf DgvSupprimerErreurFormatage

                           ' First load with an empty filter lists every client who has an unpaid
                           ' invoice.
                           ChargerClients("")
                       End Sub)
    End Sub

    ''' <summary>
    ''' Turns off visual styles for the headers; otherwise the header colours and font set below are
    ''' not drawn.
    ''' </summary>
    Private Sub StyleEntete(dgv As DataGridView)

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

    ''' <summary>
    ''' Setting ThrowException to False keeps the grid from throwing on a bad cell value; the cell
    ''' is left as the grid has it.
    ''' </summary>
    Private Sub DgvSupprimerErreurFormatage(sender As Object, e As DataGridViewDataErrorEventArgs)

        e.ThrowException = False

    End Sub

    ''' <summary>
    ''' Shows the row header column and hooks Dgv_RowPostPaint, which draws a row number in it on
    ''' every repaint.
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
    ''' Paints over the row header after each row is drawn and writes a 1-based number: row index 0
    ''' shows "1" and index 9 shows "10". The number follows display order, so it changes after
    ''' sorting.
    ''' </summary>
    Private Sub Dgv_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs)

        Dim dgv = DirectCast(sender, DataGridView)
        Dim numero = (e.RowIndex + 1).ToString()
        Using alignement = New StringFormat(), brosseFond = New SolidBrush(Color.FromArgb(245, 247, 254)), brosseTexte = New SolidBrush(CouleurEntete)
            alignement.Alignment = StringAlignment.Center
            alignement.LineAlignment = StringAlignment.Center
            Dim rectEntete = New Rectangle(e.RowBounds.Left, e.RowBounds.Top, dgv.RowHeadersWidth, e.RowBounds.Height)
            e.Graphics.FillRectangle(brosseFond, rectEntete)
            e.Graphics.DrawString(numero, dgv.Font, brosseTexte, rectEntete, alignement)
        End Using

    End Sub

    ''' <summary>
    ''' Stop then Start resets the countdown, so typing "Dia" quickly gives one query, not three.
    ''' </summary>
    Private Sub TxtRecherche_TextChanged(sender As Object, e As EventArgs)
        _timerRecherche.Stop()
        _timerRecherche.Start()
    End Sub

    ''' <summary>
    ''' Stopped first so the timer fires only once per pause in typing. The trimmed text is then
    ''' used as the filter.
    ''' </summary>
    Private Sub _timerRecherche_Tick(sender As Object, e As EventArgs) Handles _timerRecherche.Tick
        _timerRecherche.Stop()
        ChargerClients(txtRecherche.Text.Trim())

    End Sub

    ''' <summary>
    ''' Fills the client grid and then drives the chain of loads: selecting the first client loads
    ''' its invoices, and selecting the first invoice loads its payments. It is called at startup,
    ''' after each search pause, and after a payment is saved.
    ''' </summary>
    Private Sub ChargerClients(filtre As String)

        Try
            ' The inner JOIN with solde_du > 0 keeps only clients with at least one open,
            ' non-deleted invoice, and Encours sums only those balances. A client whose invoices
            ' are all paid does not appear.
            Dim sqlClients As String =
                "SELECT c.id_client AS IdClient, " &
                "       (c.nom || ' ' || c.prenom) AS Client, " &
                "       c.telephone AS Téléphone, " &
                "       COALESCE(SUM(f.solde_du), 0) AS Encours, " &
                "       c.plafond_credit AS Plafond " &
                "FROM clients c " &
                "JOIN factures f ON f.id_client = c.id_client " &
                "WHERE f.is_deleted = 0 AND f.solde_du > 0 "

            Dim lstParams As New List(Of SqliteParameter)

            ' One parameter wrapped in wildcards is reused for name, first name, phone and
            ' company, so "77" matches any of them containing "77". A blank filter adds no
            ' condition.
            If Not String.IsNullOrWhiteSpace(filtre) Then
                sqlClients &= "AND (c.nom LIKE @f OR c.prenom LIKE @f OR c.telephone LIKE @f OR c.societe LIKE @f) "
                lstParams.Add(DBConfig.P("@f", "%" & filtre & "%"))

            End If
            ' One row per client, with the largest outstanding balance first.
            sqlClients &= "GROUP BY c.id_client ORDER BY Encours DESC"

            Dim dt As DataTable = DBConfig.ExecDataTable(sqlClients, lstParams.ToArray())
            ' Binding auto-generates the columns from the aliases. The aliases IdClient, Client,
            ' Encours and Plafond are the names DgvClients_SelectionChanged reads, so they must
            ' stay in step.
            dgvClients.DataSource = dt

            If dgvClients.Columns.Count > 0 Then
                ' IdClient is hidden but stays in the row, and the selection handler reads the
                ' client key from it.
                If dgvClients.Columns.Contains("IdClient") Then
                    dgvClients.Columns("IdClient").Visible = False
                End If
                If dgvClients.Columns.Contains("Encours") Then
                    dgvClients.Columns("Encours").DefaultCellStyle.Format = "N0"
                End If
                If dgvClients.Columns.Contains("Plafond") Then
                    dgvClients.Columns("Plafond").DefaultCellStyle.Format = "N0"

                End If
                For Each col As DataGridViewColumn In dgvClients.Columns
                    If col.ValueType Is GetType(Decimal) Then

                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                    End If
                Next
            End If
            ' Selects the top client and calls the handler directly, so the cards and invoices
            ' refresh for that row whether or not the grid raised SelectionChanged. The handler
            ' ignores its arguments, so Nothing is passed.
            If dt.Rows.Count > 0 Then
                dgvClients.Rows(0).Selected = True
                DgvClients_SelectionChanged(Nothing, EventArgs.Empty)
            Else
                ' No matching client: clears both detail grids and resets both keys and the cards,
                ' so the payment button has no invoice to act on.
                dgvFactures.DataSource = Nothing
                dgvVersements.DataSource = Nothing
                _idClientSelectionne = 0
                _idFactureSelectionnee = 0
                ReinitialiserCarteInfo()
            End If

        Catch ex As Exception
            MessageBox.Show("Erreur lors du chargement des clients : " & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the selected client row, fills the four cards and loads that client's invoices. It
    ''' runs on user selection and from ChargerClients.
    ''' </summary>
    Private Sub DgvClients_SelectionChanged(sender As Object, e As EventArgs)

        ' An empty selection clears everything below the client, including the cards.
        If dgvClients.SelectedRows.Count = 0 Then

            _idClientSelectionne = 0

            dgvFactures.DataSource = Nothing
            dgvVersements.DataSource = Nothing
            ReinitialiserCarteInfo()

            Return

        End If
        Dim row As DataGridViewRow = dgvClients.SelectedRows(0)
        _idClientSelectionne = Convert.ToInt32(row.Cells("IdClient").Value)
        Dim nomClient As String = row.Cells("Client").Value?.ToString()
        ' Encours and Plafond come from the grid row, that is, from the last ChargerClients query,
        ' and are not re-read from the database.
        Dim encours As Decimal = Convert.ToDecimal(row.Cells("Encours").Value)
        Dim plafond As Decimal = Convert.ToDecimal(row.Cells("Plafond").Value)
        ' Available credit is the limit minus the outstanding balance and can be negative.
        ' Example: limit 500000 and balance 620000 give -120000, shown in the danger colour.
        Dim dispo As Decimal = plafond - encours
        lblInfoClientVal.Text = nomClient
        lblInfoEncoursVal.Text = encours.ToString("N0", culture) & " F"
        lblInfoPlafondVal.Text = plafond.ToString("N0", culture) & " F"
        lblInfoDispoVal.Text = dispo.ToString("N0", culture) & " F"
        lblInfoDispoVal.ForeColor = If(dispo >= 0, CouleurSucces, CouleurDanger)
        ' Loading the invoices cascades to the payments through the selection of the first
        ' invoice.
        ChargerFactures(_idClientSelectionne)

    End Sub

    ''' <summary>
    ''' Puts every card back to the "—" placeholder and resets the available-credit colour, which
    ''' may have been turned red by a negative value.
    ''' </summary>
    Private Sub ReinitialiserCarteInfo()

        lblInfoClientVal.Text = "—"
        lblInfoEncoursVal.Text = "—"
        lblInfoPlafondVal.Text = "—"
        lblInfoDispoVal.Text = "—"
        lblInfoDispoVal.ForeColor = CouleurSucces

    End Sub

    ''' <summary>
    ''' Lists the client's open invoices, oldest first, and selects the first one so its payments
    ''' load at once.
    ''' </summary>
    Private Sub ChargerFactures(idClient As Integer)

        Try
            ' Same filter as the client query (not deleted and balance above zero), so the
            ' invoices listed here are the ones counted in the client's Encours. date() drops the
            ' time part of the invoice date.
            Dim dt As DataTable = DBConfig.ExecDataTable(
                "SELECT id_facture AS IdFacture, numero_facture AS Numéro, " &
                "       date(date_facture) AS Date, montant_ttc AS Total, " &
                "       solde_du AS [Solde dû], date_echeance AS Échéance, statut AS Statut " &
                "FROM factures " &
                "WHERE id_client = @id AND is_deleted = 0 AND solde_du > 0 " &
                "ORDER BY date_facture",
                DBConfig.P("@id", idClient))

            dgvFactures.DataSource = dt

            If dgvFactures.Columns.Count > 0 Then
                If dgvFactures.Columns.Contains("IdFacture") Then
                    ' Hidden key column; DgvFactures_SelectionChanged reads the invoice key from
                    ' it.
                    dgvFactures.Columns("IdFacture").Visible = False

                End If
                If dgvFactures.Columns.Contains("Total") Then
                    dgvFactures.Columns("Total").DefaultCellStyle.Format = "N0"
                End If
                ' The column name must match the bracketed alias "Solde dû" exactly, accent and
                ' space included, or the style is skipped.
                If dgvFactures.Columns.Contains("Solde dû") Then
                    dgvFactures.Columns("Solde dû").DefaultCellStyle.Format = "N0"
                    dgvFactures.Columns("Solde dû").DefaultCellStyle.ForeColor = CouleurDanger
                    dgvFactures.Columns("Solde dû").DefaultCellStyle.Font = New Font("Segoe UI", 9.5, FontStyle.Bold)
                End If
                For Each col As DataGridViewColumn In dgvFactures.Columns
                    If col.ValueType Is GetType(Decimal) Then
                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End If

                Next

            End If

            ' Same pattern as for clients: select the first row and call the handler, or clear the
            ' payments and the invoice key when the client has no open invoice.
            If dt.Rows.Count > 0 Then
                dgvFactures.Rows(0).Selected = True
                DgvFactures_SelectionChanged(Nothing, EventArgs.Empty)

            Else
                dgvVersements.DataSource = Nothing

                _idFactureSelectionnee = 0

            End If
        Catch ex As Exception

            MessageBox.Show("Erreur lors du chargement des factures : " & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Keeps _idFactureSelectionnee on the selected invoice, which is the invoice the payment
    ''' button acts on, and shows its payments.
    ''' </summary>
    Private Sub DgvFactures_SelectionChanged(sender As Object, e As EventArgs)
        If dgvFactures.SelectedRows.Count = 0 Then
            _idFactureSelectionnee = 0
            dgvVersements.DataSource = Nothing

            Return
        End If

        _idFactureSelectionnee = Convert.ToInt32(dgvFactures.SelectedRows(0).Cells("IdFacture").Value)
        ChargerVersements(_idFactureSelectionnee)
    End Sub

    ''' <summary>
    ''' Shows the non-deleted payments of one invoice in date order. It only fills the grid and
    ''' leaves both keys unchanged.
    ''' </summary>
    Private Sub ChargerVersements(idFacture As Integer)
        Try

            Dim dt As DataTable = DBConfig.ExecDataTable(
                "SELECT date(date_versement) AS Date, montant AS Montant, " &
                "       mode_paiement AS [Mode], notes AS Notes " &
                "FROM versements_credit " &
                "WHERE id_facture = @id AND is_deleted = 0 " &
                "ORDER BY date_versement",
                DBConfig.P("@id", idFacture))

            dgvVersements.DataSource = dt

            If dgvVersements.Columns.Count > 0 Then
                If dgvVersements.Columns.Contains("Montant") Then
                    dgvVersements.Columns("Montant").DefaultCellStyle.Format = "N0"
                    dgvVersements.Columns("Montant").DefaultCellStyle.ForeColor = CouleurSucces
                    dgvVersements.Columns("Montant").DefaultCellStyle.Font = New Font("Segoe UI", 9.5, FontStyle.Bold)

                End If

                For Each col As DataGridViewColumn In dgvVersements.Columns

                    If col.ValueType Is GetType(Decimal) Then
                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                    End If
                Next

            End If

        Catch ex As Exception

            MessageBox.Show("Erreur lors du chargement des versements : " & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Records a partial or full payment on the selected invoice: it checks the balance, asks for
    ''' the amount in a modal dialog, writes the payment and the reduced balance in one transaction,
    ''' then reloads the screen.
    ''' </summary>
    Private Sub BtnVersement_Click(sender As Object, e As EventArgs)

        ' The precondition is a selected invoice; the key is 0 whenever the grids were cleared.
        If _idFactureSelectionnee <= 0 Then

            MessageBox.Show("Sélectionnez une facture impayée.", "Versement",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return

        End If

        ' The balance is re-read from the database rather than from the grid, so the dialog limit
        ' uses the stored value. If the query fails, an error is shown and the click ends; if it
        ' finds no row, solde stays 0 and the click ends with the already-paid message.
        Dim solde As Decimal = 0
        Try
            Dim dtS As DataTable = DBConfig.ExecDataTable(
                "SELECT solde_du FROM factures WHERE id_facture = @id",
                DBConfig.P("@id", _idFactureSelectionnee))
            If dtS.Rows.Count > 0 Then solde = Convert.ToDecimal(dtS.Rows(0)("solde_du"))
        Catch ex As Exception
            MessageBox.Show("Erreur lors de la lecture du solde : " & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        If solde <= 0 Then

            MessageBox.Show("Cette facture est déjà soldée.", "Versement",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return

        End If

        ' The lambdas below capture this tuple. Valide becomes True only once the amount has
        ' passed validation, and the code after the dialog depends on that flag.
        Dim resultat As (Valide As Boolean, Montant As Decimal, Mode As String, Notes As String) = (False, 0D, "espèces", "")

        Using dlg As New Form()
            With dlg
                .Text = "Enregistrer un versement — BrasavanPrint"
                .ClientSize = New Size(372, 290)
                .FormBorderStyle = FormBorderStyle.FixedDialog
                .StartPosition = FormStartPosition.CenterParent
                .MaximizeBox = False : .MinimizeBox = False
                ' Controls are stacked by hand; yPos moves down after each label and field.
                Dim fb As New Font("Segoe UI", 9) : Dim yPos = 14

                Dim lblSolde As New Label With {.Text = "Solde dû actuel : " & solde.ToString("N0", culture) & " FCFA",
                    .Location = New Point(16, yPos), .AutoSize = True, .Font = New Font("Segoe UI", 10, FontStyle.Bold)}
                yPos += 42
                Dim lblMontant As New Label With {.Text = "Montant du versement (FCFA) :",
                    .Location = New Point(16, yPos), .AutoSize = True, .Font = fb}
                yPos += 22
                Dim txtMontant As New TextBox With {
                    .Location = New Point(16, yPos), .Size = New Size(330, 26), .Font = fb,
                    .TextAlign = HorizontalAlignment.Right}
                yPos += 38
                Dim lblMode As New Label With {.Text = "Mode de paiement :",
                    .Location = New Point(16, yPos), .AutoSize = True, .Font = fb}
                yPos += 22
                Dim cmbMode As New ComboBox With {.Location = New Point(16, yPos), .Size = New Size(330, 26),
                    .Font = fb, .DropDownStyle = ComboBoxStyle.DropDownList}
                cmbMode.Items.AddRange({"Espèces", "Carte bancaire", "Chèque", "Virement"})
                cmbMode.SelectedIndex = 0 : yPos += 38
                Dim lblNotes As New Label With {.Text = "Notes (optionnel) :",
                    .Location = New Point(16, yPos), .AutoSize = True, .Font = fb}
                yPos += 22
                Dim txtNotes As New TextBox With {.Location = New Point(16, yPos),
                    .Size = New Size(330, 26), .Font = fb} : yPos += 30
                Dim lblErreur As New Label With {.Text = "", .Location = New Point(16, yPos),
                    .Size = New Size(330, 20), .Font = fb, .ForeColor = Color.Firebrick}

                ' Only digits, the comma and backspace (ChrW(8)) can be typed; every other key
                ' press is discarded.
                AddHandler txtMontant.KeyPress, Sub(s2, e2) If Not Char.IsDigit(e2.KeyChar) AndAlso e2.KeyChar <> ","c AndAlso e2.KeyChar <> ChrW(8) Then e2.Handled = True
                Dim btnOK As New Button With {.Text = "Enregistrer", .Location = New Point(166, 16),
                    .Size = New Size(90, 34), .BackColor = CouleurAccent,
                    .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat}
                btnOK.FlatAppearance.BorderSize = 0
                ' With DialogResult Cancel, and as CancelButton, this button and the Escape key
                ' close the dialog with Valide still False.
                Dim btnAnnul As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel,
                    .Location = New Point(264, 16), .Size = New Size(92, 34)}
                Dim pnlB As New Panel With {.Dock = DockStyle.Bottom, .Height = 64}
                pnlB.Controls.AddRange({btnOK, btnAnnul})
                AddHandler btnOK.Click, Sub(s2, e2)
                                            Dim mn As Decimal = 0
                                            ' The comma is turned into a dot and parsed with the
                                            ' invariant culture, so "1500,50" gives 1500.50. If
                                            ' parsing fails, mn stays 0 and the positive check
                                            ' rejects it.
                                            Decimal.TryParse(txtMontant.Text.Replace(",", "."), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, mn)
                                            If mn <= 0 Then lblErreur.Text = "Le montant doit être supérieur à 0." : Return
                                            ' The amount may not exceed the balance read before
                                            ' the dialog. With a balance of 20000, 25000 is
                                            ' refused, while 20000 is accepted and fully settles
                                            ' the invoice.
                                            If mn > solde Then lblErreur.Text = "Le montant ne peut pas dépasser le solde dû (" & solde.ToString("N0", culture) & " FCFA)." : Return
                                            ' The payment mode is stored in lower case ("Carte
                                            ' bancaire" becomes "carte"), and the notes
                                            ' are trimmed.
                                            resultat.Valide = True : resultat.Montant = mn : resultat.Mode = cmbMode.Text.ToLower().Replace("carte bancaire", "carte") : resultat.Notes = txtNotes.Text.Trim()
                                            dlg.DialogResult = DialogResult.OK : dlg.Close()
                                        End Sub
                .CancelButton = btnAnnul
                .Controls.AddRange({lblSolde, lblMontant, txtMontant, lblMode, cmbMode, lblNotes, txtNotes, lblErreur})
                .Controls.Add(pnlB) : .ShowDialog()
            End With
        End Using

        ' Cancel, Escape or closing the window leaves Valide False, and nothing is written.
        If Not resultat.Valide Then Return

        Try
            ' The payment row and the balance update share one transaction, so either both are
            ' saved or neither is.
            Using conn As SqliteConnection = LocalDB.OpenConnection()
                Using tx As SqliteTransaction = conn.BeginTransaction()
                    Try
                        Using cmdIns As New SqliteCommand(
                            "INSERT INTO versements_credit (id_facture, montant, mode_paiement, date_versement, id_utilisateur, notes) " &
                            "VALUES (@facture, @montant, @mode, datetime('now'), @utilisateur, @notes)", conn, tx)
                            cmdIns.Parameters.AddWithValue("@facture", _idFactureSelectionnee)
                            cmdIns.Parameters.AddWithValue("@montant", resultat.Montant)
                            cmdIns.Parameters.AddWithValue("@mode", resultat.Mode)
                            cmdIns.Parameters.AddWithValue("@utilisateur", SessionMananger.CurrentUser.UserId)
                            ' Empty notes are stored as NULL rather than an empty string.
                            cmdIns.Parameters.AddWithValue("@notes", If(Not String.IsNullOrEmpty(resultat.Notes), CObj(resultat.Notes), DBNull.Value))
                            cmdIns.ExecuteNonQuery()
                        End Using

                        ' SQLite evaluates the SET expressions against the row as it was before
                        ' the update, so the CASE tests the old balance minus the amount. Example:
                        ' a balance of 20000 and a payment of 20000 give 0 and status 'payée'; a
                        ' payment of 5000 gives 15000 and the status is unchanged. MAX keeps the
                        ' balance from going below 0.
                        Using cmdUpd As New SqliteCommand(
                            "UPDATE factures SET solde_du = MAX(0, solde_du - @montant), " &
                            "       statut = CASE WHEN solde_du - @montant <= 0 THEN 'payée' ELSE statut END " &
                            "WHERE id_facture = @id", conn, tx)
                            cmdUpd.Parameters.AddWithValue("@montant", resultat.Montant)
                            cmdUpd.Parameters.AddWithValue("@id", _idFactureSelectionnee)
                            cmdUpd.ExecuteNonQuery()
                        End Using
                        tx.Commit()
                    Catch
                        Try
                            tx.Rollback()
                        Catch
                        End Try
                        Throw
                    End Try
                End Using
            End Using
            MessageBox.Show("Versement enregistré avec succès.", "Succès",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Reloads with the current search text. A client whose invoices are now all paid drops
            ' out of the list, and the selection returns to the first row, the client with the
            ' largest balance.
            ChargerClients(txtRecherche.Text.Trim())
        Catch ex As Exception
            MessageBox.Show("Erreur lors de l'enregistrement du versement : " & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
