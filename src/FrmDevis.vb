Imports Microsoft.Data.Sqlite

Partial Public Class FrmDevis : Inherits Form
    ''' <summary>
    ''' French culture used for every on-screen amount, quantity and dimension. With it, "N0" groups
    ''' thousands with a space and has no decimals, and "0.##" prints 1.5 as "1,5". Parsing in
    ''' LireRemise and in the payment dialog uses its own fr-FR lookup, not this field.
    ''' </summary>
    Private ReadOnly culture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CreateSpecificCulture("fr-FR")
    ''' <summary>
    ''' Shared tooltip provider. It waits 350 ms before showing a tip and keeps the tip visible for
    ''' 12 s, so the two-action hint on the client button can be read in full.
    ''' </summary>
    Private ReadOnly _tips As New ToolTip With {.AutoPopDelay = 12000, .InitialDelay = 350}

    ' ── État du devis en cours d'édition ──────────────────────────────────────
    Private _lignes As New List(Of LignePanier)
    ''' <summary>
    ''' Decides whether EnregistrerDevis inserts a new quote or updates an existing one. It becomes
    ''' the new row id after the first successful insert. Delete and convert compare against it to
    ''' reset the editor when they remove the quote being edited.
    ''' </summary>
    Private _idDevisCourant As Integer = 0          ' 0 = nouveau devis
    ''' <summary>
    ''' Status of the quote open in the editor. It is shown in the number label and in the "locked"
    ''' message. It never changes on save, because the UPDATE in EnregistrerDevis leaves statut
    ''' alone.
    ''' </summary>
    Private _statutCourant As String = "brouillon"
    ''' <summary>
    ''' A zero here is written as NULL in devis.id_client, and the list and print paths read that
    ''' NULL back as a walk-in customer.
    ''' </summary>
    Private _idClient As Integer = 0                ' 0 = Client de passage
    ''' <summary>
    ''' Display text only. It is refreshed from the database on load and from the search dialog on
    ''' selection, and it is never saved.
    ''' </summary>
    Private _libelleClient As String = "Client de passage"

#Region "CONSTRUCTEUR & FORMULAIRE"

    ''' <summary>
    ''' Builds the whole screen in code. The top half of a horizontal SplitContainer holds the
    ''' filter and action bar plus the quote list. The bottom half holds the editor: a header band,
    ''' the lines grid and a totals bar. Handlers are wired here. Data loading waits for
    ''' FrmDevis_Load.
    ''' </summary>
    Public Sub New()
        Me.Text = "Devis — BrasavanPrint" : Me.ClientSize = New Size(1200, 760)
        Me.BackColor = Color.FromArgb(232, 236, 252) : Me.Font = New Font("Segoe UI", 9)
        ' KeyPreview lets the form's KeyDown see F2 and F3 even while a text box or grid has
        ' focus.
        Me.KeyPreview = True

        ' ── EN-TÊTE ──
        Dim pnlTop As New Panel With {.Dock = DockStyle.Top, .Height = 50, .BackColor = Color.FromArgb(10, 20, 80)}
        pnlTop.Controls.Add(New Label With {.Text = "  📄  Devis — création, impression et conversion en facture",
                                            .Dock = DockStyle.Fill, .ForeColor = Color.White, .Font = New Font("Segoe UI", 12, FontStyle.Bold),
                                            .TextAlign = ContentAlignment.MiddleLeft})

        ' ── Conteneur divisé : liste des devis / édition du devis ──
        Dim _split As New SplitContainer With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal, .SplitterWidth = 6}

        ' ───────────────── PANEL HAUT : LISTE + FILTRES + ACTIONS ─────────────────
        Dim pnlListe As New Panel With {.Dock = DockStyle.Top, .Height = 46, .Padding = New Padding(8, 7, 8, 7), .BackColor = Color.White}

        ' Drop-down only, so the index always matches one of the fixed entries below.
        cmbFiltreStatut = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 170, .Location = New Point(8, 9)}
        ' The order of these entries is relied on by the Select Case in ChargerListeDevis: index 1
        ' is brouillon and index 5 is annulé. Reordering or inserting an item means updating that
        ' mapping too.
        cmbFiltreStatut.Items.AddRange(New Object() {"Tous les devis", "Brouillons", "Envoyés", "Acceptés", "Expirés", "Annulés"})
        ' The index is set before the handler is attached, so construction does not trigger a
        ' database query. The first load comes from FrmDevis_Load.
        cmbFiltreStatut.SelectedIndex = 0
        AddHandler cmbFiltreStatut.SelectedIndexChanged, Sub(s, e) ChargerListeDevis()

        ' Small factory for the flat action buttons. They all sit at y = 7 with a height of 32
        ' inside the 46-pixel bar, and only the x position, width and colours differ.
        Dim mkBtn = Function(texte As String, x As Integer, largeur As Integer, fond As Color, encre As Color) As Button
                        Dim b As New Button With {.Text = texte, .Location = New Point(x, 7), .Size = New Size(largeur, 32),
                                                  .BackColor = fond, .ForeColor = encre, .FlatStyle = FlatStyle.Flat}
                        b.FlatAppearance.BorderSize = 0 : Return b
                    End Function

        ' The x positions chain left to right: each button starts 4 pixels after the previous one
        ' ends. For example, 184 + 128 + 4 = 316 for Modifier. Resizing one button means shifting
        ' the ones after it.
        btnNouveau = mkBtn("➕ Nouveau (F3)", 184, 128, Color.FromArgb(67, 97, 238), Color.White)
        btnModifier = mkBtn("✏ Modifier", 316, 100, Color.FromArgb(230, 230, 240), Color.FromArgb(40, 40, 70))
        btnImprimer = mkBtn("🖨 Imprimer", 420, 100, Color.FromArgb(230, 230, 240), Color.FromArgb(40, 40, 70))
        btnEnvoye = mkBtn("📤 Envoyé", 524, 100, Color.FromArgb(230, 230, 240), Color.FromArgb(40, 40, 70))
        btnConvertir = mkBtn("✔ Convertir en facture", 628, 168, Color.FromArgb(40, 130, 76), Color.White)
        btnSupprimer = mkBtn("🗑 Supprimer", 800, 120, Color.FromArgb(230, 230, 240), Color.Firebrick)

        ' F3 in FrmDevis_KeyDown calls the same NouveauDevis, so the button and the shortcut
        ' behave the same way.
        AddHandler btnNouveau.Click, Sub(s, e) NouveauDevis()
        AddHandler btnModifier.Click, AddressOf BtnModifier_Click
        AddHandler btnImprimer.Click, AddressOf BtnImprimer_Click
        AddHandler btnEnvoye.Click, AddressOf BtnEnvoye_Click
        AddHandler btnConvertir.Click, AddressOf BtnConvertir_Click
        AddHandler btnSupprimer.Click, AddressOf BtnSupprimer_Click

        pnlListe.Controls.AddRange({cmbFiltreStatut, btnNouveau, btnModifier, btnImprimer,
                                    btnEnvoye, btnConvertir, btnSupprimer})

        ' Read-only, single full-row selection. IdDevisSelectionne reads only SelectedRows(0), and
        ' every list action works on that one quote.
        dgvDevis = New DataGridView With {
            .Dock = DockStyle.Fill,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False, .ReadOnly = True,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            .BackgroundColor = Color.White, .BorderStyle = BorderStyle.None
        }
        ' Shared grid styling helper, also applied to the lines grid.
        DgvHelper.AppliquerThemeClair(dgvDevis)
        ' A row index of -1 means the header was double-clicked. It is ignored so that clicking a
        ' column header does not load a quote.
        AddHandler dgvDevis.CellDoubleClick, Sub(s, e)
                                                 If e.RowIndex >= 0 Then ChargerDevisSelectionne()
                                             End Sub

        ' The Fill grid is added before the Top bar so the bar claims its strip first and the grid
        ' takes the remaining space.
        _split.Panel1.Controls.Add(dgvDevis)
        _split.Panel1.Controls.Add(pnlListe)

        ' ───────────────── PANEL BAS : EDITION DU DEVIS ─────────────────────────
        ' 3 bandes : titre/client/validité · recherche produit+lignes · totaux+enregistrer
        Dim pnlBandeHaut As New Panel With {.Dock = DockStyle.Top, .Height = 82,
                                            .Padding = New Padding(8, 4, 8, 2), .BackColor = Color.White}

        ' This label is rewritten by NouveauDevis, ChargerDevisSelectionne and EnregistrerDevis.
        ' It shows "Nouveau devis" or the quote number with its status in brackets.
        lblNumeroDevis = New Label With {.Text = "✏  Nouveau devis", .Location = New Point(8, 8),
                                         .Size = New Size(220, 24), .Font = New Font("Segoe UI", 10.5, FontStyle.Bold),
                                         .ForeColor = Color.FromArgb(30, 30, 80)}

        ' A left click opens the client search through Click. A right click is handled separately
        ' through MouseUp.
        btnClient = New Button With {.Text = "👤 Client…", .Location = New Point(232, 5), .Size = New Size(100, 28),
                                     .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(67, 97, 238),
                                     .ForeColor = Color.White, .Font = New Font("Segoe UI", 9, FontStyle.Bold)}
        btnClient.FlatAppearance.BorderSize = 0
        AddHandler btnClient.Click, AddressOf BtnClient_Click
        ' MouseUp is used because Click on a Button does not fire for the right mouse button.
        ' Client_ResetPassage filters on MouseButtons.Right itself.
        AddHandler btnClient.MouseUp, AddressOf Client_ResetPassage  ' clic droit
        _tips.SetToolTip(btnClient, "Clic : choisir un client.  Clic droit : remettre « Client de passage ».")

        ' The label gets the same right-click reset as the button, so either one returns the quote
        ' to a walk-in customer.
        lblClient = New Label With {.Text = "Client de passage", .Location = New Point(338, 8), .Size = New Size(330, 24),
                                    .Font = New Font("Segoe UI", 9.5), .ForeColor = Color.FromArgb(50, 70, 130)}
        AddHandler lblClient.MouseUp, AddressOf Client_ResetPassage

        Dim lblValidite As New Label With {.Text = "Validité :", .Location = New Point(676, 10), .AutoSize = True}
        ' Defaults to 30 days from today. The value is stored as yyyy-MM-dd and compared by
        ' ExpirerDevisEchus against the current date.
        dtpValidite = New DateTimePicker With {.Location = New Point(736, 6), .Size = New Size(130, 24),
                                               .Format = DateTimePickerFormat.Short, .Value = Date.Today.AddDays(30)}

        Dim lblRemise As New Label With {.Text = "Remise (FCFA) :", .Location = New Point(880, 10), .AutoSize = True}
        ' Holds a whole-quote discount in FCFA, not a percentage. LireRemise parses it, and both
        ' the display and the save cap it at the TTC total.
        txtRemise = New TextBox With {.Location = New Point(982, 6), .Size = New Size(100, 24),
                                      .TextAlign = HorizontalAlignment.Right, .Text = "0"}
        ' The key filter lets only digits, a comma and backspace be typed.
        AddHandler txtRemise.KeyPress, AddressOf FiltreNumerique
        ' Every edit of the discount recomputes the totals line. The handler also fires when
        ' NouveauDevis or ChargerDevisSelectionne set the text in code.
        AddHandler txtRemise.TextChanged, Sub(s, e) ActualiserLignes()

        ' — Bande de saisie produit —
        Dim lblProduit As New Label With {.Text = "Produit (code ou nom) :", .Location = New Point(8, 46), .AutoSize = True}
        txtProduit = New TextBox With {.Location = New Point(158, 42), .Size = New Size(320, 24)}
        ' Enter in the product box adds the line directly. SuppressKeyPress stops the key from
        ' reaching the text box and from triggering any other Enter handling on the form.
        AddHandler txtProduit.KeyDown, Sub(s, e)
                                           If e.KeyCode = Keys.Enter Then
                                               e.Handled = True : e.SuppressKeyPress = True
                                               AjouterLigneProduit()
                                           End If
                                       End Sub

        Dim lblQte As New Label With {.Text = "Qté :", .Location = New Point(488, 46), .AutoSize = True}
        ' The quantity here applies only to ordinary products. Lines of type service_m2 are built
        ' by VenteCommun.DemanderLigneServiceM2 and do not read this value.
        nudQte = New NumericUpDown With {.Location = New Point(524, 42), .Size = New Size(80, 24),
                                         .Minimum = 1, .Maximum = 1000000, .Value = 1}

        btnAjouterLigne = New Button With {.Text = "➕ Ajouter (Entrée)", .Location = New Point(614, 40),
                                           .Size = New Size(140, 28), .BackColor = Color.FromArgb(67, 97, 238),
                                           .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat}
        btnAjouterLigne.FlatAppearance.BorderSize = 0
        AddHandler btnAjouterLigne.Click, Sub(s, e) AjouterLigneProduit()

        ' This button removes the grid row that is currently selected. The matching _lignes entry
        ' is found by row index.
        btnRetirerLigne = New Button With {.Text = "➖ Retirer la ligne", .Location = New Point(762, 40),
                                           .Size = New Size(130, 28), .FlatStyle = FlatStyle.Flat}
        AddHandler btnRetirerLigne.Click, AddressOf BtnRetirerLigne_Click

        Dim lblNotes As New Label With {.Text = "Notes :", .Location = New Point(902, 46), .AutoSize = True}
        txtNotes = New TextBox With {.Location = New Point(952, 42), .Size = New Size(230, 24)}

        pnlBandeHaut.Controls.AddRange({lblNumeroDevis, btnClient, lblClient, lblValidite, dtpValidite,
                                        lblRemise, txtRemise, lblProduit, txtProduit, lblQte, nudQte,
                                        btnAjouterLigne, btnRetirerLigne, lblNotes, txtNotes})

        ' — Grille des lignes du devis —
        dgvLignes = New DataGridView With {
            .Dock = DockStyle.Fill, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False, .ReadOnly = True, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .RowHeadersVisible = False,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            .BackgroundColor = Color.White, .BorderStyle = BorderStyle.None
        }
        DgvHelper.AppliquerThemeClair(dgvLignes)
        ' Four display columns that ActualiserLignes fills positionally. Any column added here
        ' must also be added to the Rows.Add call in that method.
        dgvLignes.Columns.Add("colProduit", "Désignation")
        dgvLignes.Columns.Add("colQte", "Qté")
        dgvLignes.Columns.Add("colPU", "P.U.")
        dgvLignes.Columns.Add("colTTC", "Montant TTC")
        ' The fill weights add up to 100, so each value is roughly the percentage of grid width
        ' its column takes.
        dgvLignes.Columns("colProduit").FillWeight = 50
        dgvLignes.Columns("colQte").FillWeight = 14
        dgvLignes.Columns("colPU").FillWeight = 18
        dgvLignes.Columns("colTTC").FillWeight = 18

        ' — Bande basse : totaux + bouton d'enregistrement —
        Dim pnlBas As New Panel With {.Dock = DockStyle.Bottom, .Height = 48,
                                      .Padding = New Padding(8, 7, 8, 7), .BackColor = Color.White}
        ' Rewritten on every ActualiserLignes call with the HT, TVA, optional discount and net TTC
        ' totals.
        lblTotaux = New Label With {.Text = "Total : 0 FCFA", .Dock = DockStyle.Left, .Width = 560,
                                    .Font = New Font("Segoe UI", 11, FontStyle.Bold), .ForeColor = Color.FromArgb(30, 30, 80),
                                    .TextAlign = ContentAlignment.MiddleLeft}

        ' The Enabled state of this button is also the edit lock for the open quote.
        ' AjouterLigneProduit and EnregistrerDevis both refuse to act when it is disabled.
        btnEnregistrer = New Button With {.Text = "💾  Enregistrer le devis (F2)", .Dock = DockStyle.Right,
                                          .Width = 210, .BackColor = Color.FromArgb(67, 97, 238),
                                          .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat,
                                          .Font = New Font("Segoe UI", 9.5, FontStyle.Bold)}
        btnEnregistrer.FlatAppearance.BorderSize = 0
        AddHandler btnEnregistrer.Click, Sub(s, e) EnregistrerDevis()

        ' Status text for non-blocking confirmations such as "loaded", "saved" or "deleted".
        ' NouveauDevis clears it.
        lblStatus = New Label With {.Text = "", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleRight,
                                    .ForeColor = Color.FromArgb(40, 130, 76), .Padding = New Padding(0, 0, 12, 0)}

        pnlBas.Controls.AddRange({lblTotaux, lblStatus, btnEnregistrer})

        ' ── Assemblage du panneau bas ──
        _split.Panel2.Controls.Add(dgvLignes)        ' grille (Fill)
        _split.Panel2.Controls.Add(pnlBandeHaut)     ' en-tête de devis (Top du panneau bas)
        _split.Panel2.Controls.Add(pnlBas)           ' totaux + enregistrement (Bottom)

        ' The split container is added before the title panel so the title takes the top 50 pixels
        ' and the split fills the rest.
        Me.Controls.Add(_split)
        Me.Controls.Add(pnlTop)

        ' ── Répartition haut/bas du conteneur, ajustée au chargement ──
        Me._split = _split
    End Sub

    ''' <summary>
    ''' Runs once the form has real dimensions. The order matters: overdue quotes are expired first
    ''' so that the list then loads with current statuses, and only then does the editor start on a
    ''' blank quote.
    ''' </summary>
    Private Sub FrmDevis_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Keeps scrollbars available below 1050 × 590 so the fixed-position editor controls stay
        ' reachable on small windows.
        AutoScroll = True : AutoScrollMinSize = New Size(1050, 590)
        ' SplitterDistance throws when the value falls outside what the current height allows. The
        ' exception is swallowed so the form still opens with the default split.
        Try
            ' Réserver une hauteur confortable à l'édition du devis
            If _split IsNot Nothing AndAlso _split.Height > 340 Then
                _split.SplitterDistance = 300
            End If
        Catch
        End Try
        ExpirerDevisEchus()
        ChargerListeDevis()
        NouveauDevis()
    End Sub

    Private Sub FrmDevis_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Reached thanks to KeyPreview. F2 saves and F3 starts a new quote, whichever control has
        ' focus.
        Select Case e.KeyCode
            Case Keys.F2 : EnregistrerDevis()
            Case Keys.F3 : NouveauDevis()
        End Select
    End Sub

    ''' <summary>
    ''' Shared by the discount box and the deposit box of the payment dialog. Digits, the comma and
    ''' backspace pass; every other typed key is swallowed. Pasted text is not filtered, which is
    ''' why the parsers also strip spaces and convert dots.
    ''' </summary>
    Private Sub FiltreNumerique(sender As Object, e As KeyPressEventArgs)
        If Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> ","c AndAlso e.KeyChar <> ControlChars.Back Then e.Handled = True
    End Sub

    ''' <summary>Passe « expiré » tout devis en brouillon/envoyé dont la date de validité est dépassée.</summary>
    Private Sub ExpirerDevisEchus()
        ' Any failure here is ignored so that opening the screen never depends on this
        ' housekeeping update succeeding.
        Try
            ' SQLite's date('now') is the current UTC date. A draft or sent quote whose validity
            ' ended yesterday is set to expiré; one valid until today is left as it is. Accepted,
            ' cancelled and deleted quotes are never touched.
            LocalDB.ExecNonQuery(
                "UPDATE devis SET statut = 'expiré'
                 WHERE statut IN ('brouillon','envoyé')
                   AND date_validite IS NOT NULL
                   AND date(date_validite) < date('now')
                   AND is_deleted = 0", Nothing)
        Catch
        End Try
    End Sub

#End Region

#Region "LISTE DES DEVIS"

    ''' <summary>
    ''' Reloads the quote grid from the database. It is called after every action that changes
    ''' quotes so the list always reflects the stored state.
    ''' </summary>
    Private Sub ChargerListeDevis()
        ' Any failure is reported in a message box and the grid keeps whatever it showed before.
        Try
            ' An empty filter, for index 0 "Tous les devis", appends nothing to the WHERE clause.
            ' Only these fixed literals are ever concatenated into the SQL.
            Dim filtreStatut As String = ""
            Select Case cmbFiltreStatut.SelectedIndex
                Case 1 : filtreStatut = " AND d.statut = 'brouillon'"
                Case 2 : filtreStatut = " AND d.statut = 'envoyé'"
                Case 3 : filtreStatut = " AND d.statut = 'accepté'"
                Case 4 : filtreStatut = " AND d.statut = 'expiré'"
                Case 5 : filtreStatut = " AND d.statut = 'annulé'"
            End Select

            ' The client column repeats the same company or "nom prénom" rule as
            ' LibelleClientDepuisId. Besides the hidden id_devis, the grid reads the aliases [N°
            ' Devis] and Statut back by name, in BtnSupprimer_Click and in the colouring loop
            ' below. Renaming an alias breaks those lookups. Newest quotes come first because the
            ' sort is by descending id.
            Dim dt = DBConfig.ExecDataTable(
                "SELECT d.id_devis, d.numero_devis AS [N° Devis],
                       strftime('%d/%m/%Y', d.date_devis) AS [Date],
                       CASE WHEN d.id_client IS NULL THEN 'Client de passage'
                            WHEN c.type_client = 'société' THEN COALESCE(c.societe, c.nom, '—')
                            ELSE TRIM(COALESCE(c.nom,'') || ' ' || COALESCE(c.prenom,'')) END AS Client,
                       d.montant_ttc AS [Total TTC],
                       COALESCE(strftime('%d/%m/%Y', d.date_validite), '—') AS [Validité],
                       d.statut AS Statut,
                       COALESCE((SELECT f.numero_facture FROM factures f WHERE f.id_facture = d.id_facture), '') AS [Facture]
                FROM devis d
                LEFT JOIN clients c ON c.id_client = d.id_client
                WHERE d.is_deleted = 0" & filtreStatut & "
                ORDER BY d.id_devis DESC", Nothing)

            ' Binding the DataTable regenerates the columns. The id column has to be hidden again
            ' after each reload.
            dgvDevis.DataSource = dt
            If dgvDevis.Columns.Contains("id_devis") Then dgvDevis.Columns("id_devis").Visible = False

            ' Couleur du statut
            For Each row As DataGridViewRow In dgvDevis.Rows
                ' Colouring depends on the raw French status strings stored in devis.statut.
                ' Drafts and sent quotes keep the default text colour.
                Select Case row.Cells("Statut").Value?.ToString()
                    Case "accepté" : row.DefaultCellStyle.ForeColor = Color.FromArgb(30, 120, 60)
                    Case "expiré" : row.DefaultCellStyle.ForeColor = Color.FromArgb(180, 120, 20)
                    Case "annulé" : row.DefaultCellStyle.ForeColor = Color.Gray
                End Select
            Next
        Catch ex As Exception
            MessageBox.Show("Erreur chargement des devis : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the id of the single selected list row, or 0 when nothing is selected or the cell is
    ''' empty. Every caller treats 0 or less as "no quote selected".
    ''' </summary>
    Private Function IdDevisSelectionne() As Integer
        If dgvDevis.SelectedRows.Count = 0 Then Return 0
        Dim v = dgvDevis.SelectedRows(0).Cells("id_devis").Value
        If v Is Nothing OrElse v Is DBNull.Value Then Return 0
        Return CInt(v)
    End Function

#End Region

#Region "GESTION DU DEVIS EN COURS"

    ' ─── Nouveau devis ───────────────────────────────────────────────────────
    Private Sub NouveauDevis()
        _idDevisCourant = 0 : _statutCourant = "brouillon" : _idClient = 0 : _libelleClient = "Client de passage"
        _lignes.Clear()
        lblNumeroDevis.Text = "✏  Nouveau devis" : lblClient.Text = _libelleClient
        dtpValidite.Value = Date.Today.AddDays(30)
        txtRemise.Text = "0" : txtNotes.Text = "" : txtProduit.Text = "" : nudQte.Value = 1
        ' Unlocks editing, which ChargerDevisSelectionne may have disabled for a closed quote.
        btnEnregistrer.Enabled = True
        ActualiserLignes()
        lblStatus.Text = ""
        txtProduit.Focus()
    End Sub

    ' ─── Chargement d'un devis existant ──────────────────────────────────────
    Private Sub ChargerDevisSelectionne()
        Dim idD = IdDevisSelectionne()
        ' Double-click and the Modifier button both arrive here. With no selection nothing happens
        ' and the current editor content is kept.
        If idD <= 0 Then Exit Sub
        Try
            Dim dtD = DBConfig.ExecDataTable("SELECT * FROM devis WHERE id_devis = @id",
                                             {DBConfig.P("@id", idD)})
            If dtD Is Nothing OrElse dtD.Rows.Count = 0 Then Exit Sub
            Dim r = dtD.Rows(0)

            _idDevisCourant = idD
            ' Loaded before the lines so that the lock decision further down uses this quote's
            ' status.
            _statutCourant = r("statut").ToString()
            _idClient = If(r.IsNull("id_client"), 0, CInt(r("id_client")))
            ' The label is rebuilt from the clients table rather than from the list cell. A client
            ' that no longer exists therefore shows as "Client #id".
            _libelleClient = LibelleClientDepuisId(_idClient)

            lblNumeroDevis.Text = "✏  " & r("numero_devis").ToString() & "  [" & _statutCourant & "]"
            lblClient.Text = _libelleClient
            If Not r.IsNull("date_validite") Then
                ' The stored value is parsed with the current thread's culture. If parsing fails,
                ' the picker keeps its previous date instead of interrupting the load.
                Try : dtpValidite.Value = Date.Parse(r("date_validite").ToString()) : Catch : End Try
            End If
            ' Setting this text triggers ActualiserLignes while _lignes still holds the previous
            ' quote's lines. The call made after the lines are reloaded produces the correct
            ' totals.
            txtRemise.Text = CDec(r("remise")).ToString("0.##", culture)
            txtNotes.Text = If(r.IsNull("notes"), "", r("notes").ToString())

            _lignes.Clear()
            ' Same query and mapping as ChargerLignesDevis. The two must stay consistent.
            Dim dtL = DBConfig.ExecDataTable(
                "SELECT ld.*, COALESCE(p.nom_produit, 'Produit supprimé') AS nom_produit,
                       COALESCE(p.code_produit, '') AS code_produit,
                       COALESCE(p.type_produit, 'article') AS type_produit
                FROM lignes_devis ld
                LEFT JOIN produits p ON p.id_produit = ld.id_produit
                WHERE ld.id_devis = @id AND ld.is_deleted = 0
                ORDER BY ld.id_ligne_devis", {DBConfig.P("@id", idD)})
            If dtL IsNot Nothing Then
                For Each rw As DataRow In dtL.Rows
                    Dim lg As Decimal = If(rw.IsNull("largeur"), 0D, CDec(rw("largeur")))
                    Dim ht As Decimal = If(rw.IsNull("hauteur"), 0D, CDec(rw("hauteur")))
                    Dim nom = rw("nom_produit").ToString()
                    ' The dimension suffix is for display only. For example, largeur 2 and hauteur
                    ' 1.5 give "Bâche 2 m × 1,5 m". EnregistrerDevis never writes NomProduit back,
                    ' so the suffix does not pile up over repeated saves.
                    If lg > 0 AndAlso ht > 0 Then nom &= $" {lg.ToString("0.##", culture)} m × {ht.ToString("0.##", culture)} m"
                    _lignes.Add(New LignePanier With {
                        .IdProduit = CInt(rw("id_produit")), .CodeProduit = rw("code_produit").ToString(),
                        .NomProduit = nom, .TypeProduit = rw("type_produit").ToString(),
                        .Largeur = lg, .Hauteur = ht,
                        .Quantite = CDec(rw("quantite")), .PrixUnitaire = CDec(rw("prix_unitaire")),
                        .TauxTVA = CDec(rw("taux_tva")), .MontantHT = CDec(rw("montant_ht")),
                        .MontantTVA = CDec(rw("montant_tva")), .MontantTTC = CDec(rw("montant_ttc")),
                        .Remise = If(rw.IsNull("remise"), 0D, CDec(rw("remise")))
                    })
                Next
            End If

            ' Un devis accepté, expiré ou annulé n'est plus modifiable ici
            btnEnregistrer.Enabled = _statutCourant = "brouillon" OrElse _statutCourant = "envoyé"
            ' Redraws the grid and totals from the freshly loaded lines and the discount.
            ActualiserLignes()
            lblStatus.Text = "Devis chargé : " & r("numero_devis").ToString()
        Catch ex As Exception
            MessageBox.Show("Erreur chargement du devis : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ─── Client du devis ─────────────────────────────────────────────────────
    Private Function LibelleClientDepuisId(idClient As Integer) As String
        ' Zero or a negative id means a walk-in customer and skips the query.
        If idClient <= 0 Then Return "Client de passage"
        Try
            Dim dt = DBConfig.ExecDataTable(
                "SELECT CASE WHEN type_client = 'société' THEN COALESCE(societe, nom, '—')
                             ELSE TRIM(COALESCE(nom,'') || ' ' || COALESCE(prenom,'')) END AS lib
                 FROM clients WHERE id_client = @id", {DBConfig.P("@id", idClient)})
            ' Company clients show the company name, falling back to nom and then "—". Other
            ' clients show "nom prénom", trimmed. This matches the Client column of the list.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then Return dt.Rows(0)("lib").ToString()
        Catch : End Try
        ' Reached when no row matches or the query throws. The id still appears, so the quote
        ' stays identifiable.
        Return "Client #" & idClient
    End Function

    Private Sub BtnClient_Click(sender As Object, e As EventArgs)
        ' The search form is opened in selection mode. A selection is applied only on OK with a
        ' non-null result.
        Using dlg As New FrmRechercheClient With {.ModeSelection = True}
            If dlg.ShowDialog(Me) = DialogResult.OK AndAlso dlg.ClientSelectionne IsNot Nothing Then
                Dim cInfo = dlg.ClientSelectionne
                ' A selection whose Id is 0 or less is treated as choosing the walk-in customer.
                If cInfo.Id > 0 Then
                    _idClient = cInfo.Id : _libelleClient = cInfo.LibelleClient
                Else
                    _idClient = 0 : _libelleClient = "Client de passage"
                End If
                lblClient.Text = _libelleClient
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Shared right-click handler of the client button and label. Other mouse buttons are ignored,
    ''' which leaves the button's left click to BtnClient_Click.
    ''' </summary>
    Private Sub Client_ResetPassage(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Right Then
            _idClient = 0 : _libelleClient = "Client de passage" : lblClient.Text = _libelleClient
        End If
    End Sub

#End Region

#Region "LIGNES DU DEVIS"

    ''' <summary>
    ''' Adds one product line to the open quote from the search box. Ordinary products take the
    ''' quantity from nudQte and the catalogue price and TVA. Products of type service_m2 are
    ''' delegated to DemanderLigneServiceM2, which builds the complete line. Afterwards the inputs
    ''' are reset for the next entry.
    ''' </summary>
    Private Sub AjouterLigneProduit()
        ' The disabled save button marks a quote that is accepted, expired or cancelled. No line
        ' can be added to it.
        If Not btnEnregistrer.Enabled Then
            MessageBox.Show("Ce devis n'est plus modifiable (statut « " & _statutCourant & " »)." & vbCrLf &
                            "Créez un nouveau devis (F3).", "Devis verrouillé", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Returns the matched product row, or Nothing when the search is cancelled or finds
        ' nothing. In that case the input is kept so the user can correct it.
        Dim r = VenteCommun.RechercherProduitPourSaisie(Me, txtProduit.Text)
        If r Is Nothing Then Exit Sub

        Dim type As String = "article"
        ' A missing type column or a NULL type counts as an ordinary article.
        If r.Table.Columns.Contains("type_produit") AndAlso Not r.IsNull("type_produit") Then type = r("type_produit").ToString()

        If type = "service_m2" Then
            Dim ligneM2 = VenteCommun.DemanderLigneServiceM2(Me, r)
            If ligneM2 Is Nothing Then Exit Sub
            _lignes.Add(ligneM2)
        Else
            Dim Ligne As New LignePanier With {
                .IdProduit = CInt(r("id_produit")), .CodeProduit = r("code_produit").ToString(),
                .NomProduit = r("nom_produit").ToString(),
                .TypeProduit = type,
                .Quantite = nudQte.Value, .PrixUnitaire = CDec(r("prix_vente")), .TauxTVA = CDec(r("taux_tva"))
            }
            ' Worked example: price 1 500 and quantity 3 give HT 4 500. With 18 % TVA that gives
            ' 810, and TTC is 5 310. Math.Round uses banker's rounding, so an exact midpoint such
            ' as 0.125 becomes 0.12.
            Ligne.MontantHT = Math.Round(Ligne.PrixUnitaire * Ligne.Quantite, 2)
            Ligne.MontantTVA = Math.Round(Ligne.MontantHT * (Ligne.TauxTVA / 100D), 2)
            ' TTC is the sum of the two values already rounded, so HT + TVA = TTC holds exactly on
            ' every line and the summed totals agree too.
            Ligne.MontantTTC = Ligne.MontantHT + Ligne.MontantTVA
            _lignes.Add(Ligne)
        End If

        ' The product box and quantity are cleared after the line is added, so the next product
        ' can be typed straight away.
        txtProduit.Text = "" : nudQte.Value = 1
        ActualiserLignes()
        txtProduit.Focus()
    End Sub

    ''' <summary>
    ''' Removes the line matching the selected grid row. This relies on ActualiserLignes adding the
    ''' rows in the same order as _lignes. The bounds check ignores an index with no matching entry.
    ''' </summary>
    Private Sub BtnRetirerLigne_Click(sender As Object, e As EventArgs)
        If dgvLignes.SelectedRows.Count = 0 Then Exit Sub
        Dim idx = dgvLignes.SelectedRows(0).Index
        If idx >= 0 AndAlso idx < _lignes.Count Then _lignes.RemoveAt(idx) : ActualiserLignes()
    End Sub

    ''' <summary>
    ''' Rebuilds the lines grid and the totals label from _lignes and the discount. It never changes
    ''' the data; it is the single redraw point called after every change.
    ''' </summary>
    Private Sub ActualiserLignes()
        dgvLignes.Rows.Clear()
        For Each l In _lignes
            dgvLignes.Rows.Add(l.NomProduit, l.Quantite.ToString("N3", culture),
                               l.PrixUnitaire.ToString("N0", culture) & " F", l.MontantTTC.ToString("N0", culture) & " F")
        Next

        ' Totals are plain sums of the per-line amounts, which were already rounded, so no further
        ' rounding happens here.
        Dim totalHT = _lignes.Sum(Function(l) l.MontantHT)
        Dim totalTVA = _lignes.Sum(Function(l) l.MontantTVA)
        Dim totalTTC = _lignes.Sum(Function(l) l.MontantTTC)
        ' The discount is capped at the TTC total, so the net never goes negative. For example, a
        ' 6 000 discount on a 5 310 total shows a discount of 5 310 and a total of 0.
        Dim remise = Math.Min(LireRemise(), totalTTC)

        lblTotaux.Text = $"HT : {totalHT.ToString("N0", culture)} F   " &
                         $"TVA : {totalTVA.ToString("N0", culture)} F   " &
                         If(remise > 0, $"Remise : {remise.ToString("N0", culture)} F   ", "") &
                         $"TOTAL TTC : {(totalTTC - remise).ToString("N0", culture)} F"
    End Sub

    ''' <summary>
    ''' Parses the discount field and returns 0 for empty, unparsable or negative input. Spaces are
    ''' removed and dots become commas before fr-FR parsing, so "1 250.5" and "1250,5" both give
    ''' 1250.5.
    ''' </summary>
    Private Function LireRemise() As Decimal
        Dim remise As Decimal = 0D
        Decimal.TryParse(txtRemise.Text.Trim().Replace(" ", "").Replace(".", ","),
                         Globalization.NumberStyles.Any, Globalization.CultureInfo.GetCultureInfo("fr-FR"), remise)
        ' TryParse leaves the value at 0 when parsing fails. The Max call turns a negative result
        ' such as "-500" into 0.
        Return Math.Max(remise, 0D)
    End Function

#End Region

#Region "ENREGISTREMENT DU DEVIS"

    ''' <summary>
    ''' Saves the editor to devis and lignes_devis in one transaction. A new quote gets a generated
    ''' number and the status brouillon. An existing quote has its header updated and its old lines
    ''' soft-deleted before the current lines are inserted again. The stored montant_ttc is the net
    ''' amount after the discount.
    ''' </summary>
    Private Sub EnregistrerDevis()
        ' Also guards the F2 shortcut, which bypasses the disabled button.
        If Not btnEnregistrer.Enabled Then Exit Sub
        ' An empty quote is refused before any database work is done.
        If _lignes.Count = 0 Then
            MessageBox.Show("Ajoutez au moins un produit au devis.", "Devis", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtProduit.Focus() : Exit Sub
        End If

        Dim totalHT = _lignes.Sum(Function(l) l.MontantHT)
        Dim totalTVA = _lignes.Sum(Function(l) l.MontantTVA)
        Dim totalTTC = _lignes.Sum(Function(l) l.MontantTTC)
        ' Uses the same cap as ActualiserLignes, so the saved totals match what was on screen.
        ' Example: lines totalling 5 310 TTC with a 310 discount store montant_ttc 5 000 and
        ' remise 310.
        Dim remise = Math.Min(LireRemise(), totalTTC)
        Dim ttcNet = totalTTC - remise

        Try
            Dim numero As String = ""
            Dim idAvant As Integer = _idDevisCourant
            ' The connection and transaction are disposed by the Using blocks. The inner Catch
            ' rolls back and rethrows, so the outer Catch shows a single error and no partial
            ' quote remains in the database.
            Using cn As SqliteConnection = LocalDB.OpenConnection()
                Using tx As SqliteTransaction = cn.BeginTransaction()
                    Try
                        If _idDevisCourant = 0 Then
                            ' ───── Création ─────
                            numero = VenteCommun.GenererNumeroDevis(cn, tx)
                            Using cmd As New SqliteCommand(
                                "INSERT INTO devis (numero_devis, id_client, id_utilisateur, date_validite,
                                                   statut, montant_ht, montant_tva, montant_ttc, remise, notes, id_caisse)
                                 VALUES (@num, @client, @utilisateur, @validite, 'brouillon',
                                         @ht, @tva, @ttc, @remise, @notes, @caisse)", cn, tx)
                                cmd.Parameters.AddWithValue("@num", numero)
                                ' The client is boxed as Object so that the If can choose between
                                ' an Integer and DBNull. A walk-in customer is stored as NULL.
                                cmd.Parameters.AddWithValue("@client", If(_idClient > 0, CType(_idClient, Object), DBNull.Value))
                                cmd.Parameters.AddWithValue("@utilisateur", SessionMananger.CurrentUser.UserId)
                                cmd.Parameters.AddWithValue("@validite", dtpValidite.Value.ToString("yyyy-MM-dd"))
                                cmd.Parameters.AddWithValue("@ht", totalHT)
                                cmd.Parameters.AddWithValue("@tva", totalTVA)
                                cmd.Parameters.AddWithValue("@ttc", ttcNet)
                                cmd.Parameters.AddWithValue("@remise", remise)
                                ' Blank notes are stored as NULL rather than as an empty string.
                                ' ChargerDevisSelectionne and the print path test for NULL.
                                cmd.Parameters.AddWithValue("@notes", If(String.IsNullOrWhiteSpace(txtNotes.Text), CObj(DBNull.Value), txtNotes.Text.Trim()))
                                ' The cash register in force at creation is recorded on the quote.
                                ' BtnConvertir_Click later reuses it for the invoice.
                                cmd.Parameters.AddWithValue("@caisse", CaisseManager.IdCaissePourInsertion())
                                cmd.ExecuteNonQuery()
                            End Using
                            ' last_insert_rowid is per connection, so it must run on this same
                            ' connection right after the INSERT to return the new quote's id.
                            Using cmd As New SqliteCommand("SELECT last_insert_rowid()", cn, tx)
                                _idDevisCourant = CInt(cmd.ExecuteScalar())
                            End Using
                        Else
                            ' ───── Mise à jour de l'en-tête ─────
                            Using cmd As New SqliteCommand(
                                "UPDATE devis SET id_client = @client, date_validite = @validite,
                                                  montant_ht = @ht, montant_tva = @tva, montant_ttc = @ttc,
                                                  remise = @remise, notes = @notes
                                 WHERE id_devis = @id", cn, tx)
                                ' The header update leaves statut, numero_devis and the creating
                                ' user unchanged. An envoyé quote therefore stays envoyé after it
                                ' is edited.
                                cmd.Parameters.AddWithValue("@id", _idDevisCourant)
                                cmd.Parameters.AddWithValue("@client", If(_idClient > 0, CType(_idClient, Object), DBNull.Value))
                                cmd.Parameters.AddWithValue("@validite", dtpValidite.Value.ToString("yyyy-MM-dd"))
                                cmd.Parameters.AddWithValue("@ht", totalHT)
                                cmd.Parameters.AddWithValue("@tva", totalTVA)
                                cmd.Parameters.AddWithValue("@ttc", ttcNet)
                                cmd.Parameters.AddWithValue("@remise", remise)
                                cmd.Parameters.AddWithValue("@notes", If(String.IsNullOrWhiteSpace(txtNotes.Text), CObj(DBNull.Value), txtNotes.Text.Trim()))
                                cmd.ExecuteNonQuery()
                            End Using
                            ' On remplace le lot de lignes (soft delete)
                            Using cmd As New SqliteCommand(
                                "UPDATE lignes_devis SET is_deleted = 1,
                                                         last_modified = strftime('%Y-%m-%dT%H:%M:%f','now')
                                 WHERE id_devis = @id AND is_deleted = 0", cn, tx)
                                cmd.Parameters.AddWithValue("@id", _idDevisCourant)
                                cmd.ExecuteNonQuery()
                            End Using
                            ' Reads back the existing number so the label and status message can
                            ' show it after the commit.
                            Using cmd As New SqliteCommand("SELECT numero_devis FROM devis WHERE id_devis = @id", cn, tx)
                                cmd.Parameters.AddWithValue("@id", _idDevisCourant)
                                numero = cmd.ExecuteScalar().ToString()
                            End Using
                        End If

                        ' Runs for both creation and update. Every line in memory is written as a
                        ' new row linked to _idDevisCourant.
                        For Each Ligne In _lignes
                            Using cmd As New SqliteCommand(
                                "INSERT INTO lignes_devis (id_devis, id_produit, quantite, prix_unitaire, taux_tva,
                                                           montant_ht, montant_tva, montant_ttc, remise, largeur, hauteur)
                                 VALUES (@devis, @produit, @qte, @prix, @tva, @ht, @mtva, @ttc, @remise, @largeur, @hauteur)", cn, tx)
                                cmd.Parameters.AddWithValue("@devis", _idDevisCourant)
                                cmd.Parameters.AddWithValue("@produit", Ligne.IdProduit)
                                cmd.Parameters.AddWithValue("@qte", Ligne.Quantite)
                                cmd.Parameters.AddWithValue("@prix", Ligne.PrixUnitaire)
                                cmd.Parameters.AddWithValue("@tva", Ligne.TauxTVA)
                                cmd.Parameters.AddWithValue("@ht", Ligne.MontantHT)
                                cmd.Parameters.AddWithValue("@mtva", Ligne.MontantTVA)
                                cmd.Parameters.AddWithValue("@ttc", Ligne.MontantTTC)
                                cmd.Parameters.AddWithValue("@remise", Ligne.Remise)
                                ' A zero dimension is stored as NULL. When the lines are read
                                ' back, NULL becomes 0, and the dimension suffix is only added
                                ' when both values are greater than 0.
                                cmd.Parameters.AddWithValue("@largeur", If(Ligne.Largeur > 0, CObj(Ligne.Largeur), DBNull.Value))
                                cmd.Parameters.AddWithValue("@hauteur", If(Ligne.Hauteur > 0, CObj(Ligne.Hauteur), DBNull.Value))
                                cmd.ExecuteNonQuery()
                            End Using
                        Next
                        tx.Commit()
                    Catch
                        _idDevisCourant = idAvant
                        Try : tx.Rollback() : Catch : End Try : Throw
                    End Try
                End Using
            End Using

            ' Refreshes the header and the list only after a successful commit.
            lblNumeroDevis.Text = "✏  " & numero & "  [" & _statutCourant & "]"
            lblStatus.Text = "✔  Devis " & numero & " enregistré"
            ChargerListeDevis()
        Catch ex As Exception
            MessageBox.Show("Erreur enregistrement du devis : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "ACTIONS DE LA LISTE"

    ''' <summary>
    ''' Moves a selected draft to envoyé. The status test sits in the WHERE clause, so the update
    ''' does nothing for any other status. The affected row count tells which case happened.
    ''' </summary>
    Private Sub BtnEnvoye_Click(sender As Object, e As EventArgs)
        Dim idD = IdDevisSelectionne()
        If idD <= 0 Then MessageBox.Show("Sélectionnez un devis dans la liste.", "Devis", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
        Try
            Dim n = LocalDB.ExecNonQuery(
                "UPDATE devis SET statut = 'envoyé' WHERE id_devis = @id AND statut = 'brouillon'",
                {LocalDB.P("@id", idD)})
            ' Zero rows means the quote was not a draft, for example one already sent or accepted.
            ' The list is reloaded either way.
            If n = 0 Then MessageBox.Show("Seul un devis en brouillon peut être marqué « envoyé ».", "Devis", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ChargerListeDevis()
        Catch ex As Exception
            MessageBox.Show("Erreur : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected quote into the editor and puts focus on product entry. Unlike a
    ''' double-click, it warns when no quote is selected.
    ''' </summary>
    Private Sub BtnModifier_Click(sender As Object, e As EventArgs)
        If IdDevisSelectionne() <= 0 Then
            MessageBox.Show("Sélectionnez d'abord un devis dans la liste.", "Modifier", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ChargerDevisSelectionne()
        ' Focus sur la recherche produit pour poursuivre la saisie
        txtProduit.Focus()
    End Sub

    ''' <summary>
    ''' Removes the selected quote and its lines together, by setting is_deleted = 1 and stamping
    ''' last_modified in one transaction. A linked invoice is not touched.
    ''' </summary>
    Private Sub BtnSupprimer_Click(sender As Object, e As EventArgs)
        Dim idD = IdDevisSelectionne()
        If idD <= 0 Then
            MessageBox.Show("Sélectionnez un devis dans la liste.", "Devis", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The number and status come from the list row already displayed, so the confirmation
        ' needs no extra query.
        Dim numero = dgvDevis.SelectedRows(0).Cells("N° Devis").Value.ToString()
        ' A NULL status cell is replaced by an empty string before comparison, so the "accepté"
        ' check cannot throw.
        Dim statut = (If(dgvDevis.SelectedRows(0).Cells("Statut").Value, "")).ToString()

        Dim msg = "Supprimer définitivement le devis " & numero & " ?"
        If statut = "accepté" Then
            ' Le devis a été converti : la facture associée n'est pas touchée
            msg &= vbCrLf & vbCrLf & "⚠ Ce devis a été converti en facture — la facture, elle, restera intacte."
        End If

        ' "No" is the default button, so pressing Enter does not delete.
        If MessageBox.Show(msg, "Confirmation suppression", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        Try
            Using cn As SqliteConnection = LocalDB.OpenConnection()
                Using tx As SqliteTransaction = cn.BeginTransaction()
                    Try
                        Using cmd As New SqliteCommand("UPDATE devis SET is_deleted = 1,
                                                                         last_modified = strftime('%Y-%m-%dT%H:%M:%f','now')
                                                        WHERE id_devis = @id", cn, tx)
                            cmd.Parameters.AddWithValue("@id", idD) : cmd.ExecuteNonQuery()
                        End Using
                        Using cmd As New SqliteCommand("UPDATE lignes_devis SET is_deleted = 1,
                                                                                last_modified = strftime('%Y-%m-%dT%H:%M:%f','now')
                                                        WHERE id_devis = @id AND is_deleted = 0", cn, tx)
                            cmd.Parameters.AddWithValue("@id", idD) : cmd.ExecuteNonQuery()
                        End Using
                        tx.Commit()
                    Catch
                        Try : tx.Rollback() : Catch : End Try : Throw
                    End Try
                End Using
            End Using
            lblStatus.Text = "✔  Devis " & numero & " supprimé"
            ' If the deleted quote was open in the editor, the editor is reset. Otherwise saving
            ' it again would update a quote that is now hidden.
            ChargerListeDevis() : If _idDevisCourant = idD Then NouveauDevis()
        Catch ex As Exception
            MessageBox.Show("Erreur suppression : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>Réimpression à la demande du devis : réutilise FrmFactureA4 en mode ModeDevis.
    ''' Aucune facture n'est créée et le document reste un devis (aucun nouveau n° de facture).</summary>
    Private Sub BtnImprimer_Click(sender As Object, e As EventArgs)
        ' Prints the stored state of the selected quote, not the editor, so unsaved edits are not
        ' printed. The totals come from the devis row, where montant_ttc is already net and the
        ' discount is passed separately.
        Dim idD = IdDevisSelectionne()
        If idD <= 0 Then
            MessageBox.Show("Sélectionnez un devis dans la liste.", "Impression", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            Dim dtD = DBConfig.ExecDataTable("SELECT * FROM devis WHERE id_devis = @id",
                                             {DBConfig.P("@id", idD)})
            If dtD Is Nothing OrElse dtD.Rows.Count = 0 Then Exit Sub
            Dim r = dtD.Rows(0)

            Dim lignes = ChargerLignesDevis(idD)
            ' A quote with no remaining lines is not printed.
            If lignes.Count = 0 Then
                MessageBox.Show("Ce devis ne contient aucune ligne.", "Impression", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Infos boutique & client (mêmes sources que la facture originale)
            Dim infosBoutique As BoutiqueInfo = BoutiqueInfoModule.Charger()
            ' A walk-in quote gets an empty ClientInfo whose Type is "inconnu".
            Dim infosClient As ClientInfo = ChargerClientInfo(If(r.IsNull("id_client"), 0, CInt(r("id_client"))))

            Using frmFact As New FrmFactureA4
                frmFact.ModeDevis = True
                frmFact.InfosBoutique = infosBoutique
                frmFact.InfosClient = infosClient
                frmFact.LignesPanier = lignes
                frmFact.TotalHT = CDec(r("montant_ht"))
                frmFact.TotalTVA = CDec(r("montant_tva"))
                frmFact.TotalTTC = CDec(r("montant_ttc"))
                frmFact.Remise = CDec(r("remise"))
                ' The invoice layout's number field carries the quote number, and ModeDevis is set
                ' above.
                frmFact.NumeroFacture = r("numero_devis").ToString()
                If Not r.IsNull("date_validite") Then
                    ' A failed date parse leaves the print form's own default DateValidite.
                    Try : frmFact.DateValidite = Date.Parse(r("date_validite").ToString()) : Catch : End Try
                End If
                ' The quote's notes are printed as the document reference.
                If Not r.IsNull("notes") Then frmFact.Reference = r("notes").ToString()
                frmFact.ShowDialog(Me)
            End Using
        Catch ex As Exception
            MessageBox.Show("Erreur impression : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the non-deleted lines of a quote in insertion order as LignePanier objects. A product
    ''' that is no longer in produits keeps the line, named "Produit supprimé", of type article.
    ''' Printing and conversion both use this.
    ''' </summary>
    Private Function ChargerLignesDevis(idDevis As Integer) As List(Of LignePanier)
        Dim lignes As New List(Of LignePanier)
        Dim dtL = DBConfig.ExecDataTable(
            "SELECT ld.*, COALESCE(p.nom_produit, 'Produit supprimé') AS nom_produit,
                   COALESCE(p.code_produit, '') AS code_produit,
                   COALESCE(p.type_produit, 'article') AS type_produit
            FROM lignes_devis ld
            LEFT JOIN produits p ON p.id_produit = ld.id_produit
            WHERE ld.id_devis = @id AND ld.is_deleted = 0
            ORDER BY ld.id_ligne_devis", {DBConfig.P("@id", idDevis)})
        ' A null table gives an empty list. Callers treat that the same as a quote without lines.
        If dtL Is Nothing Then Return lignes
        For Each rw As DataRow In dtL.Rows
            Dim lg As Decimal = If(rw.IsNull("largeur"), 0D, CDec(rw("largeur")))
            Dim ht As Decimal = If(rw.IsNull("hauteur"), 0D, CDec(rw("hauteur")))
            Dim nom = rw("nom_produit").ToString()
            ' Display only: the dimensions are appended to the name when both are greater than 0,
            ' for example "2 m × 1,5 m".
            If lg > 0 AndAlso ht > 0 Then nom &= $" {lg.ToString("0.##", culture)} m × {ht.ToString("0.##", culture)} m"
            lignes.Add(New LignePanier With {
                .IdProduit = CInt(rw("id_produit")), .CodeProduit = rw("code_produit").ToString(),
                .NomProduit = nom, .TypeProduit = rw("type_produit").ToString(),
                .Largeur = lg, .Hauteur = ht,
                .Quantite = CDec(rw("quantite")), .PrixUnitaire = CDec(rw("prix_unitaire")),
                .TauxTVA = CDec(rw("taux_tva")), .MontantHT = CDec(rw("montant_ht")),
                .MontantTVA = CDec(rw("montant_tva")), .MontantTTC = CDec(rw("montant_ttc")),
                .Remise = If(rw.IsNull("remise"), 0D, CDec(rw("remise")))
            })
        Next
        Return lignes
    End Function

    ''' <summary>
    ''' Builds the customer block for printing. Each NULL column becomes an empty string, and a
    ''' missing type becomes particulier. Errors are swallowed, so the caller always gets an object,
    ''' filled in or not.
    ''' </summary>
    Private Function ChargerClientInfo(idClient As Integer) As ClientInfo
        Dim c As New ClientInfo
        ' For a walk-in customer the query is skipped. Id and the other fields stay at their
        ' defaults.
        If idClient <= 0 Then c.Type = "inconnu" : Return c
        Try
            Dim dt = DBConfig.ExecDataTable("SELECT * FROM clients WHERE id_client = @id", {DBConfig.P("@id", idClient)})
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim r = dt.Rows(0)
                c.Id = idClient
                c.Type = If(r.IsNull("type_client"), "particulier", r("type_client").ToString())
                c.Nom = If(r.IsNull("nom"), "", r("nom").ToString())
                c.Prenom = If(r.IsNull("prenom"), "", r("prenom").ToString())
                c.Societe = If(r.IsNull("societe"), "", r("societe").ToString())
                c.Rccm = If(r.IsNull("rccm"), "", r("rccm").ToString())
                c.Ifu = If(r.IsNull("ifu"), "", r("ifu").ToString())
                c.Telephone = If(r.IsNull("telephone"), "", r("telephone").ToString())
                c.Adresse = If(r.IsNull("adresse"), "", r("adresse").ToString())
                c.Ville = If(r.IsNull("ville"), "", r("ville").ToString())
                c.Pays = If(r.IsNull("pays"), "", r("pays").ToString())
            End If
        Catch : End Try
        Return c
    End Function

#End Region

#Region "CONVERSION EN FACTURE"

    ''' <summary>
    ''' Turns the selected quote into an invoice in one transaction. It checks the status and the
    ''' stock, asks for payment terms, writes the invoice, its lines and the discount, records any
    ''' payment, sets the paid status when due, and marks the quote accepté with a link to the
    ''' invoice. Any failure rolls everything back.
    ''' </summary>
    Private Sub BtnConvertir_Click(sender As Object, e As EventArgs)
        Dim idD = IdDevisSelectionne()
        If idD <= 0 Then MessageBox.Show("Sélectionnez un devis dans la liste.", "Conversion", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub

        Try
            ' ── Contrôles préalables ──
            Dim dtD = DBConfig.ExecDataTable("SELECT * FROM devis WHERE id_devis = @id", {DBConfig.P("@id", idD)})
            If dtD Is Nothing OrElse dtD.Rows.Count = 0 Then Exit Sub
            Dim row = dtD.Rows(0)
            Dim statut = row("statut").ToString(), numero = row("numero_devis").ToString()

            ' A non-null id_facture means an earlier conversion committed, so converting twice is
            ' refused. Only this and annulé block the conversion; brouillon, envoyé and expiré
            ' quotes all go through.
            If Not row.IsNull("id_facture") Then
                MessageBox.Show("Ce devis a déjà été converti en facture.", "Conversion", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
            End If
            If statut = "annulé" Then
                MessageBox.Show("Un devis annulé ne peut pas être converti.", "Conversion", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
            End If

            ' ── Stock disponible pour les articles (les services ne sont pas contrôlés) ──
            Dim lignes = ChargerLignesDevis(idD)
            If lignes.Count = 0 Then
                MessageBox.Show("Ce devis ne contient aucune ligne.", "Conversion", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Exit Sub
            End If
            ' Each article line is checked on its own against the current stock_actuel. The first
            ' shortfall stops the conversion before the payment dialog opens. Lines whose
            ' EstService is true are not checked.
            For Each Ligne In lignes
                If Not Ligne.EstService Then
                    Dim dtS = DBConfig.ExecDataTable("SELECT stock_actuel FROM produits WHERE id_produit = @id",
                                                     {DBConfig.P("@id", Ligne.IdProduit)})
                    Dim stock As Decimal = 0D
                    ' A product with no stock row counts as 0 available, so any article quantity
                    ' fails. For example, 5 requested against 3 in stock shows both numbers and
                    ' stops.
                    If dtS IsNot Nothing AndAlso dtS.Rows.Count > 0 Then stock = Convert.ToDecimal(dtS.Rows(0)("stock_actuel"))
                    If stock < Ligne.Quantite Then
                        MessageBox.Show($"Stock insuffisant pour « {Ligne.NomProduit} »." & vbCrLf &
                                        $"Demandé : {Ligne.Quantite:N3} — Disponible : {stock:N3}", "Stock insuffisant", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                End If
            Next

            Dim idClient As Integer = If(row.IsNull("id_client"), 0, CInt(row("id_client")))
            Dim remise As Decimal = CDec(row("remise"))
            ' This value is the net amount saved by EnregistrerDevis. It is the amount to pay in
            ' cash and the base for the credit balance.
            Dim totalTTC As Decimal = CDec(row("montant_ttc"))   ' déjà net de remise

            ' ── Paiement : comptant (par défaut) ou vente à crédit ──
            Dim paiement = DemanderPaiement(numero, totalTTC, idClient > 0)
            If Not paiement.OK Then Exit Sub
            ' Credit is checked again here as well as in the dialog: a walk-in quote cannot be
            ' converted on credit.
            If paiement.EstCredit AndAlso idClient <= 0 Then
                MessageBox.Show("Une vente à crédit exige un client identifié — modifiez le devis pour lui affecter un client.",
                                "Conversion", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Dim idFacture As Integer = 0, numeroFacture As String = ""
            Dim idUser As Integer = SessionMananger.CurrentUser.UserId

            Using cn As SqliteConnection = LocalDB.OpenConnection()
                Using tx As SqliteTransaction = cn.BeginTransaction()
                    Try
                        ' The invoice number is drawn inside the transaction so it is discarded if
                        ' the conversion rolls back.
                        numeroFacture = VenteCommun.GenererNumeroFacture(cn, tx)

                        ' En-tête de facture : statut « validée ».
                        ' Conversion comptant → payée / crédit → solde dû diminué de l'acompte.
                        Dim soldeDu As Decimal = If(paiement.EstCredit, Math.Max(0D, totalTTC - paiement.Acompte), 0D)
                        Using cmd As New SqliteCommand(
                            "INSERT INTO factures (numero_facture, id_client, id_utilisateur, mode_paiement,
                                                   statut, date_facture, est_credit, solde_du, date_echeance, notes,
                                                   statut_travail, date_livraison_prevue, id_caisse)
                             VALUES (@numero, @client, @utilisateur, @mode, 'validée', datetime('now'),
                                     @estCredit, @soldeDu, @echeance, @notes, @statutTravail, @dateLiv, @caisse)", cn, tx)
                            cmd.Parameters.AddWithValue("@numero", numeroFacture)
                            cmd.Parameters.AddWithValue("@client", If(idClient > 0, CType(idClient, Object), DBNull.Value))
                            cmd.Parameters.AddWithValue("@utilisateur", idUser)
                            cmd.Parameters.AddWithValue("@mode", paiement.Mode)
                            cmd.Parameters.AddWithValue("@estCredit", If(paiement.EstCredit, 1, 0))
                            cmd.Parameters.AddWithValue("@soldeDu", soldeDu)
                            ' A due date is written only for credit. In cash sales it stays NULL
                            ' even though the dialog always returns a value.
                            cmd.Parameters.AddWithValue("@echeance", If(paiement.EstCredit AndAlso paiement.Echeance.HasValue, CObj(paiement.Echeance.Value.ToString("yyyy-MM-dd")), DBNull.Value))
                            cmd.Parameters.AddWithValue("@notes", "Issue du devis " & numero)
                            ' Invoices containing at least one service line start with the work
                            ' status commande. Invoices made only of articles get NULL.
                            cmd.Parameters.AddWithValue("@statutTravail", If(lignes.Any(Function(l) l.EstService), CObj("commande"), DBNull.Value))
                            ' Conversion à la caisse d'origine du devis s'il en a une (sinon la caisse courante)
                            cmd.Parameters.AddWithValue("@caisse", If(row.Table.Columns.Contains("id_caisse") AndAlso Not row.IsNull("id_caisse"), CType(row("id_caisse"), Object), CaisseManager.IdCaissePourInsertion()))
                            ' The quote's validity date becomes the planned delivery date of the
                            ' invoice.
                            cmd.Parameters.AddWithValue("@dateLiv", If(Not row.IsNull("date_validite"), CObj(row("date_validite").ToString()), DBNull.Value))
                            cmd.ExecuteNonQuery()
                        End Using
                        ' Same connection and transaction as the INSERT, so this returns the id of
                        ' the new invoice.
                        Using cmd As New SqliteCommand("SELECT last_insert_rowid()", cn, tx)
                            idFacture = CInt(cmd.ExecuteScalar())
                        End Using

                        ' ── Lignes de la facture ──
                        For Each Ligne In lignes
                            ' Each line is written through the shared sale helper with the same
                            ' transaction, so a failure on any line rolls back the whole invoice.
                            VenteCommun.InsererLigneFacture(cn, tx, idFacture, Ligne, idUser)
                        Next

                        ' Report de la remise du devis sur la facture
                        If remise > 0 Then
                            ' The quote's discount is applied by reducing the invoice's
                            ' montant_ttc by that amount, relative to whatever the line inserts
                            ' left in it.
                            Using cmd As New SqliteCommand(
                                "UPDATE factures SET remise = @remise, montant_ttc = montant_ttc - @remise WHERE id_facture = @id", cn, tx)
                                cmd.Parameters.AddWithValue("@remise", remise) : cmd.Parameters.AddWithValue("@id", idFacture)
                                cmd.ExecuteNonQuery()
                            End Using
                        End If

                        ' Credit: only a positive deposit creates a payment row, and the invoice
                        ' stays validée while a balance remains.
                        If paiement.EstCredit Then
                            ' Vente à crédit : paiement d'un éventuel acompte, laisser la
                            ' facture validée (le solde dû est déjà positionné plus haut).
                            If paiement.Acompte > 0 Then
                                ' The deposit is recorded as received in full with no change
                                ' given, because @montant fills both montant and montant_percu.
                                Using cmd As New SqliteCommand(
                                    "INSERT INTO paiements (id_facture, montant, mode_paiement,
                                                           montant_percu, montant_rendu, date_paiement)
                                     VALUES (@facture, @montant, @mode, @montant, 0, datetime('now'))", cn, tx)
                                    cmd.Parameters.AddWithValue("@facture", idFacture)
                                    cmd.Parameters.AddWithValue("@montant", paiement.Acompte)
                                    cmd.Parameters.AddWithValue("@mode", paiement.Mode)
                                    cmd.ExecuteNonQuery()
                                End Using
                            End If
                            ' Facture soldée : statut payée.
                            If soldeDu <= 0 Then
                                Using cmd As New SqliteCommand("UPDATE factures SET statut = 'payée' WHERE id_facture = @id", cn, tx)
                                    cmd.Parameters.AddWithValue("@id", idFacture) : cmd.ExecuteNonQuery()
                                End Using
                            End If
                        Else
                            ' Vente au comptant : paiement du total, facture soldée.
                            Using cmd As New SqliteCommand(
                                "INSERT INTO paiements (id_facture, montant, mode_paiement,
                                                       montant_percu, montant_rendu, date_paiement)
                                 VALUES (@facture, @montant, @mode, @montant, 0, datetime('now'))", cn, tx)
                                cmd.Parameters.AddWithValue("@facture", idFacture) : cmd.Parameters.AddWithValue("@montant", totalTTC)
                                cmd.Parameters.AddWithValue("@mode", paiement.Mode)
                                cmd.ExecuteNonQuery()
                            End Using
                            Using cmd As New SqliteCommand("UPDATE factures SET statut = 'payée' WHERE id_facture = @id", cn, tx)
                                cmd.Parameters.AddWithValue("@id", idFacture) : cmd.ExecuteNonQuery()
                            End Using
                        End If

                        ' Lien devis → facture + statut accepté
                        Using cmd As New SqliteCommand("UPDATE devis SET statut = 'accepté', id_facture = @idf WHERE id_devis = @id", cn, tx)
                            cmd.Parameters.AddWithValue("@idf", idFacture) : cmd.Parameters.AddWithValue("@id", idD)
                            cmd.ExecuteNonQuery()
                        End Using

                        tx.Commit()
                    Catch
                        Try : tx.Rollback() : Catch : End Try : Throw
                    End Try
                End Using
            End Using

            ' Reloads the list and resets the editor if the converted quote was open, since it is
            ' now locked.
            ChargerListeDevis() : If _idDevisCourant = idD Then NouveauDevis()
            MessageBox.Show("Devis " & numero & " converti avec succès !" & vbCrLf & "Facture : " & numeroFacture,
                            "Conversion réussie", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("Erreur de conversion : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>Dialogue de paiement à la conversion : comptant (par défaut) ou vente à
    ''' crédit. Retourne OK/EstCredit/Mode/Acompte/Echeance.</summary>
    Private Function DemanderPaiement(numeroDevis As String, totalTTC As Decimal, clientIdentifie As Boolean) _
            As (OK As Boolean, EstCredit As Boolean, Mode As String, Acompte As Decimal, Echeance As Date?)

        ' The default result has OK = False. Closing the dialog or pressing Annuler therefore
        ' returns "not OK" and BtnConvertir_Click stops.
        Dim resultat As (OK As Boolean, EstCredit As Boolean, Mode As String, Acompte As Decimal, Echeance As Date?) _
            = (False, False, "espèces", 0D, Nothing)

        ' A dialog built in code for this one question. It is disposed on exit, and the only
        ' output is the captured resultat tuple.
        Using dlg As New Form
            dlg.Text = "Convertir " & numeroDevis & " en facture — BrasavanPrint"
            dlg.ClientSize = New Size(430, 320) : dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            dlg.StartPosition = FormStartPosition.CenterParent : dlg.MaximizeBox = False : dlg.MinimizeBox = False
            dlg.Font = New Font("Segoe UI", 9)

            Dim lblTitre As New Label With {.Text = "Montant à facturer : " & totalTTC.ToString("N0", culture) & " FCFA",
                                            .Location = New Point(16, 14), .Size = New Size(398, 24),
                                            .Font = New Font("Segoe UI", 10.5, FontStyle.Bold), .ForeColor = Color.FromArgb(30, 30, 80)}

            Dim rbComptant As New RadioButton With {.Text = "Paiement comptant (soldé immédiatement)",
                                                    .Location = New Point(16, 50), .AutoSize = True, .Checked = True}
            ' Credit is selectable only when the quote has a client. Without one, the option is
            ' greyed and labelled "client requis".
            Dim rbCredit As New RadioButton With {.Text = "Vente à crédit (acompte + solde à échéance)",
                                                  .Location = New Point(16, 76), .AutoSize = True, .Enabled = clientIdentifie}
            If Not clientIdentifie Then rbCredit.Text &= "  — client requis"

            Dim lblMode As New Label With {.Text = "Mode de paiement :", .Location = New Point(16, 112), .AutoSize = True}
            Dim cmbMode As New ComboBox With {.Location = New Point(16, 134), .Size = New Size(200, 24),
                                              .DropDownStyle = ComboBoxStyle.DropDownList}
            ' The visible labels are mapped to stored codes in the OK handler. Adding a mode means
            ' checking that mapping.
            cmbMode.Items.AddRange({"Espèces", "Carte", "Chèque", "Virement", "Mobile Money"}) : cmbMode.SelectedIndex = 0

            ' ── Champs du crédit (grisés tant que le comptant est choisi) ──
            Dim lblAcompte As New Label With {.Text = "Acompte versé (FCFA) :", .Location = New Point(16, 172),
                                              .AutoSize = True, .Enabled = False}
            Dim txtAcompte As New TextBox With {.Location = New Point(16, 194), .Size = New Size(200, 24),
                                                .TextAlign = HorizontalAlignment.Right, .Text = "0", .Enabled = False}
            ' The deposit field uses the same keystroke filter as the discount.
            AddHandler txtAcompte.KeyPress, AddressOf FiltreNumerique

            Dim lblEcheance As New Label With {.Text = "Échéance du solde :", .Location = New Point(236, 172),
                                               .AutoSize = True, .Enabled = False}
            Dim dtpEcheance As New DateTimePicker With {.Location = New Point(236, 194), .Size = New Size(178, 24),
                                                        .Format = DateTimePickerFormat.Short, .Value = Date.Today.AddDays(30),
                                                        .Enabled = False}

            ' Le bloc crédit n'est actif que si « Vente à crédit » est cochée
            Dim basculerCredit As EventHandler = Sub(s, ev)
                                                     Dim credit = rbCredit.Checked
                                                     lblAcompte.Enabled = credit : txtAcompte.Enabled = credit
                                                     lblEcheance.Enabled = credit : dtpEcheance.Enabled = credit
                                                 End Sub
            AddHandler rbComptant.CheckedChanged, basculerCredit
            AddHandler rbCredit.CheckedChanged, basculerCredit

            Dim lblErreur As New Label With {.Text = "", .Location = New Point(16, 232), .Size = New Size(398, 20),
                                             .ForeColor = Color.Firebrick}
            ' btnOk has no DialogResult of its own. The dialog closes only when the handler sets
            ' one after validation, so an invalid deposit or date keeps it open with an error
            ' shown.
            Dim btnOk As New Button With {.Text = "✔  Créer la facture", .Location = New Point(196, 268), .Size = New Size(140, 34),
                                          .BackColor = Color.FromArgb(40, 130, 76), .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat}
            btnOk.FlatAppearance.BorderSize = 0
            Dim btnAnn As New Button With {.Text = "Annuler", .Location = New Point(342, 268), .Size = New Size(72, 34),
                                           .DialogResult = DialogResult.Cancel, .FlatStyle = FlatStyle.Flat}
            AddHandler btnOk.Click, Sub(s, ev)
                                        ' The stored mode is the lower-cased label, except "Mobile
                                        ' Money", which becomes mobile_money. For example,
                                        ' "Chèque" gives chèque.
                                        Dim modeDb = If(cmbMode.Text = "Mobile Money", "mobile_money", cmbMode.Text.ToLower())
                                        If rbCredit.Checked Then
                                            ' Validation de l'acompte et de l'échéance saisis
                                            Dim acompte As Decimal = 0D
                                            ' Parsed like the discount. Unparsable text gives 0,
                                            ' which is a valid deposit meaning credit with nothing
                                            ' paid.
                                            Decimal.TryParse(txtAcompte.Text.Trim().Replace(" ", "").Replace(".", ","),
                                                             Globalization.NumberStyles.Any, Globalization.CultureInfo.GetCultureInfo("fr-FR"), acompte)
                                            ' The deposit must be at least 0 and strictly below
                                            ' the total. For a 50 000 total, 49 999 is accepted
                                            ' and 50 000 is refused. A credit balance is therefore
                                            ' always positive.
                                            If acompte < 0 OrElse acompte >= totalTTC Then
                                                lblErreur.Text = "L'acompte doit être compris entre 0 et le total (exclu)."
                                                Exit Sub
                                            End If
                                            ' The due date must be at least tomorrow. Today or an
                                            ' earlier date is refused.
                                            If dtpEcheance.Value.Date <= Date.Today Then
                                                lblErreur.Text = "L'échéance doit être postérieure à aujourd'hui."
                                                Exit Sub
                                            End If
                                            resultat = (True, True, modeDb, acompte, dtpEcheance.Value.Date)
                                        Else
                                            resultat = (True, False, modeDb, 0D, Nothing)
                                        End If
                                        ' Setting DialogResult closes the modal dialog after
                                        ' resultat has been filled in.
                                        dlg.DialogResult = DialogResult.OK
                                    End Sub
            ' Enter triggers the same validation through btnOk, and Escape cancels.
            dlg.AcceptButton = btnOk : dlg.CancelButton = btnAnn

            dlg.Controls.AddRange({lblTitre, rbComptant, rbCredit, lblMode, cmbMode,
                                   lblAcompte, txtAcompte, lblEcheance, dtpEcheance, lblErreur, btnOk, btnAnn})

            dlg.ShowDialog(Me)
        End Using
        ' Returned after disposal. Tuples are value types, so the result does not depend on the
        ' disposed controls.
        Return resultat
    End Function

#End Region

End Class
