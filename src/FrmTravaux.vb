Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms

''' <summary>
''' Suivi des travaux imprimerie — « centre de contrôle » production.
''' Liste toutes les commandes (filtre par statut / en retard / à livrer
''' aujourd'hui) et permet de changer leur statut et de fixer une date de
''' livraison. Un travail marqué livré sort de la liste des travaux en cours.
''' </summary>
Public Class FrmTravaux
    Inherits Form

    ''' <summary>
    ''' Not read anywhere in this form; dates are shown through SQL strftime and explicit format
    ''' strings instead.
    ''' </summary>
    Private ReadOnly culture As CultureInfo = CultureInfo.CreateSpecificCulture("fr-FR")
    Private ReadOnly _tips As New ToolTip With {.AutoPopDelay = 12000, .InitialDelay = 350}

    Private dgvTravaux As DataGridView
    Private cmbFiltre As ComboBox
    Private lblResume As Label
    Private lblStatus As Label

    ' Droits propres au compte connecté
    Private _peutProduction As Boolean = True  ' passage de statut (production)
    ''' <summary>
    ''' Both flags start as True but the constructor always recomputes them from the connected
    ''' user's role before any handler can run.
    ''' </summary>
    Private _peutLivraison As Boolean = True   ' livraison / date / re-commande

    ''' <summary>
    ''' Builds the whole UI in code. The grid is filled only later, by the Load handler.
    ''' </summary>
    Public Sub New()
        Text = "Travaux en cours — BrasavanPrint"
        ClientSize = New Size(1150, 720)
        BackColor = Color.FromArgb(232, 236, 252)
        Font = New Font("Segoe UI", 9.0F)
        KeyPreview = True

        ' === Entête ===
        Dim header As New Panel With {
            .Dock = DockStyle.Top, .Height = 50,
            .BackColor = Color.FromArgb(10, 20, 80)
        }
        ' Docks with Fill inside the 50-pixel header panel, so the title is vertically centred.
        header.Controls.Add(New Label With {
            .Text = "  🛠️  Suivi des travaux — production imprimerie",
            .Dock = DockStyle.Fill, .ForeColor = Color.White,
            .Font = New Font("Segoe UI", 12.0F, FontStyle.Bold),
            .TextAlign = ContentAlignment.MiddleLeft})

        ' === Barre de filtres / actions ===
        Dim barre As New Panel With {
            .Dock = DockStyle.Top, .Height = 48,
            .Padding = New Padding(8, 8, 8, 6),
            .BackColor = Color.White
        }
        cmbFiltre = New ComboBox With {
            .DropDownStyle = ComboBoxStyle.DropDownList,
            .Width = 190, .Location = New Point(8, 9)}
        ' The item order matters: Charger maps each SelectedIndex to a status filter, so inserting
        ' or reordering entries changes which jobs each choice shows.
        cmbFiltre.Items.AddRange(New Object() {
            "Travaux en cours", "Commande reçue", "En production",
            "Prêt à livrer", "Livrés", "Tous"})
        ' Set before the SelectedIndexChanged handler is attached, so no load runs while
        ' dgvTravaux and the labels are still unassigned.
        cmbFiltre.SelectedIndex = 0
        AddHandler cmbFiltre.SelectedIndexChanged, Sub(s, e) Charger()

        ' Local factory for the flat, borderless action buttons. They all sit at y=7 in the filter
        ' bar and only their x position, width and colours differ.
        Dim mkBtn = Function(texte As String, x As Integer, w As Integer, fond As Color, encre As Color) As Button
                        Dim btn As New Button With {.Text = texte, .Location = New Point(x, 7), .Size = New Size(w, 32), .BackColor = fond, .ForeColor = encre, .FlatStyle = FlatStyle.Flat}
                        btn.FlatAppearance.BorderSize = 0
                        Return btn
                    End Function

        Dim btnProd As Button = mkBtn("▶ En production", 210, 130, Color.FromArgb(230, 230, 240), Color.FromArgb(40, 40, 70))
        Dim btnPret As Button = mkBtn("✓ Prêt à livrer", 346, 130, Color.FromArgb(230, 230, 240), Color.FromArgb(40, 40, 70))
        Dim btnLivre As Button = mkBtn("📦 Marquer livré", 482, 140, Color.FromArgb(40, 130, 76), Color.White)
        Dim btnDate As Button = mkBtn("📅 Date de livraison", 628, 150, Color.FromArgb(67, 97, 238), Color.White)
        Dim btnRecommander As Button = mkBtn("↩ Revenir en commande", 784, 170, Color.FromArgb(230, 230, 240), Color.FromArgb(40, 40, 70))

        ' Each button passes the raw statut_travail value that ChangerStatut writes to the
        ' database; LibelleStatut turns it back into a label.
        AddHandler btnProd.Click, Sub(s, e) ChangerStatut("en_production")
        AddHandler btnPret.Click, Sub(s, e) ChangerStatut("pret")
        AddHandler btnLivre.Click, Sub(s, e) ChangerStatut("livre")
        ' « Revenir en commande » re-ramène le travail en cours.
        AddHandler btnRecommander.Click, Sub(s, e) ChangerStatut("commande")
        ' Uses AddressOf because DefinirDateLivraison already has the event-handler signature; it
        ' ignores both arguments.
        AddHandler btnDate.Click, AddressOf DefinirDateLivraison
        _tips.SetToolTip(btnLivre, "Marque le travail comme livré/retiré par le client (il sort de la liste « en cours »).")
        _tips.SetToolTip(btnDate, "Fixe ou change la date à laquelle le travail doit être prêt/livré.")

        ' === Droits par rôle ===
        ' Les actions non autorisées pour le rôle connecté sont désactivées.
        Dim role As String = ""
        ' With no logged-in user, or a null Role, role stays empty and every action below ends up
        ' disabled.
        If SessionMananger.CurrentUser IsNot Nothing Then
            role = If(SessionMananger.CurrentUser.Role, "").ToLower()
        End If
        ' The role comparison is case-insensitive because of ToLower. For example, "Gerant" grants
        ' both rights, "imprimeur" gets only production, "caissier" only delivery, and any other
        ' value gets neither.
        Dim estDirection As Boolean = (role = "admin" OrElse role = "gerant")
        _peutProduction = estDirection OrElse role = "imprimeur"
        _peutLivraison = estDirection OrElse role = "caissier"

        btnProd.Enabled = _peutProduction
        btnPret.Enabled = _peutProduction
        btnLivre.Enabled = _peutLivraison
        btnDate.Enabled = _peutLivraison
        btnRecommander.Enabled = _peutLivraison

        ' Buttons are never hidden, only disabled, so the layout is the same for every role.
        barre.Controls.AddRange(New Control() {cmbFiltre, btnProd, btnPret, btnLivre, btnDate, btnRecommander})

        ' === Tableau ===
        dgvTravaux = New DataGridView With {
            .Dock = DockStyle.Fill,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False, .ReadOnly = True,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .RowHeadersVisible = False,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            .BackgroundColor = Color.White,
            .BorderStyle = BorderStyle.None}
        ' Theme helper applied once; row colours set in Charger override it per row.
        DgvHelper.AppliquerThemeClair(dgvTravaux)
        ' Double-clicking a row opens the date dialog. It must check _peutLivraison itself because
        ' the disabled date button does not guard this path. RowIndex -1 (the header) is ignored.
        AddHandler dgvTravaux.CellDoubleClick, Sub(s, e)
                                                   If e.RowIndex >= 0 AndAlso _peutLivraison Then DefinirDateLivraison(Nothing, EventArgs.Empty)
                                               End Sub

        ' === Pied ===
        Dim footer As New Panel With {
            .Dock = DockStyle.Bottom, .Height = 40,
            .Padding = New Padding(10, 8, 10, 8),
            .BackColor = Color.White
        }
        ' Shows the counts Charger computes; lblStatus on the right reports the last action or a
        ' load error.
        lblResume = New Label With {
            .Dock = DockStyle.Left, .Width = 600,
            .TextAlign = ContentAlignment.MiddleLeft,
            .Font = New Font("Segoe UI", 9.5F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(30, 30, 80)}
        lblStatus = New Label With {
            .Dock = DockStyle.Fill,
            .TextAlign = ContentAlignment.MiddleRight,
            .ForeColor = Color.FromArgb(40, 130, 76)}
        footer.Controls.AddRange(New Control() {lblResume, lblStatus})

        ' The Fill grid is added first and the header last, so docking stacks the header above the
        ' filter bar, the footer at the bottom and gives the grid the remaining space.
        Controls.Add(dgvTravaux)
        Controls.Add(barre)
        Controls.Add(footer)
        Controls.Add(header)
    End Sub

    Private Sub FrmTravaux_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Scrollbars appear only when the window is shrunk below 1000×560.
        AutoScroll = True
        AutoScrollMinSize = New Size(1000, 560)
        Charger()
    End Sub

    ' ==== Charge les travaux (filtre + résumé) ====
    ' Colore la ligne selon l'échéance : rouge = en retard, ambre = à livrer aujourd'hui.
    Private Sub Charger()
        ' Any failure, such as a query error, is reported in lblStatus instead of a dialog, and
        ' the grid keeps whatever it showed before.
        Try
            Dim filtrStatut As String
            ' Index 0 ("Travaux en cours") falls to Case Else and keeps the three open statuses.
            ' Index 5 adds no condition, so it shows every job that has a statut_travail.
            Select Case cmbFiltre.SelectedIndex
                Case 1 : filtrStatut = " AND f.statut_travail = 'commande'"
                Case 2 : filtrStatut = " AND f.statut_travail = 'en_production'"
                Case 3 : filtrStatut = " AND f.statut_travail = 'pret'"
                Case 4 : filtrStatut = " AND f.statut_travail = 'livre'"
                Case 5 : filtrStatut = ""
                Case Else : filtrStatut = " AND f.statut_travail IN ('commande','en_production','pret')"
            End Select

            ' The CASE for Échéance yields 'EN RETARD' for an undelivered job whose date is before
            ' today, 'À LIVRER' when it is exactly today, and '' otherwise. A NULL date makes both
            ' comparisons NULL, so it gives ''. The ORDER BY puts dated jobs first, since (IS
            ' NULL) sorts 0 before 1, soonest date first, then newest id. For example, jobs due
            ' yesterday and today come before any job with no date.
            Dim sql As String =
                "SELECT f.id_facture, f.numero_facture AS [N° Facture], " &
                "  strftime('%d/%m/%Y', f.date_facture) AS Date, " &
                "  CASE WHEN f.id_client IS NULL THEN 'Client de passage' " &
                "       WHEN c.type_client = 'société' THEN COALESCE(c.societe, c.nom, '—') " &
                "       ELSE TRIM(COALESCE(c.nom,'') || ' ' || COALESCE(c.prenom,'')) END AS Client, " &
                "  f.montant_ttc AS [Montant TTC], " &
                "  CASE f.statut_travail " &
                "       WHEN 'commande'      THEN '📥 Commande reçue' " &
                "       WHEN 'en_production' THEN '⚙️ En production' " &
                "       WHEN 'pret'          THEN '✓ Prêt à livrer' " &
                "       WHEN 'livre'         THEN '📦 Livré' " &
                "       ELSE f.statut_travail END AS Statut, " &
                "  COALESCE(strftime('%d/%m/%Y', f.date_livraison_prevue), '—') AS [Livraison prévue], " &
                "  CASE WHEN f.statut_travail <> 'livre' AND f.date_livraison_prevue IS NOT NULL " &
                "            AND date(f.date_livraison_prevue) < date('now','localtime') " &
                "       THEN 'EN RETARD' " &
                "       WHEN f.statut_travail <> 'livre' AND date(f.date_livraison_prevue) = date('now','localtime') " &
                "       THEN 'À LIVRER' ELSE '' END AS Échéance, " &
                "  f.statut_travail AS st, f.date_livraison_prevue AS dlp " &
                "FROM factures f LEFT JOIN clients c ON c.id_client = f.id_client " &
                "WHERE f.is_deleted = 0 AND f.statut_travail IS NOT NULL" & filtrStatut &
                " ORDER BY (f.date_livraison_prevue IS NULL), date(f.date_livraison_prevue) ASC, f.id_facture DESC"

            ' No parameters are needed because filtrStatut is chosen only from fixed literals
            ' above.
            Dim dt = DBConfig.ExecDataTable(sql, Nothing)
            dgvTravaux.DataSource = dt
            ' These columns stay hidden but are still readable: id_facture by IdSelectionne and
            ' dlp (the raw stored date) by DefinirDateLivraison.
            For Each c In New String() {"id_facture", "st", "dlp"}
                If dgvTravaux.Columns.Contains(c) Then dgvTravaux.Columns(c).Visible = False
            Next

            ' Coloration ligne selon l'échéance
            Dim nbRetard = 0, nbAAujourdhui = 0
            ' Runs after DataSource is set, so the rows exist; colours are reapplied on every
            ' reload because the rows are rebuilt.
            For Each r As DataGridViewRow In dgvTravaux.Rows
                ' Reads the SQL-computed label instead of recomputing dates in .NET, so colouring
                ' always matches the Échéance column. A missing value becomes "" and the row keeps
                ' the default colours.
                Select Case If(r.Cells("Échéance").Value, "").ToString()
                    Case "EN RETARD"
                        r.DefaultCellStyle.BackColor = Color.FromArgb(255, 228, 225)
                        r.DefaultCellStyle.ForeColor = Color.FromArgb(150, 40, 30)
                        nbRetard += 1
                    Case "À LIVRER"
                        r.DefaultCellStyle.BackColor = Color.FromArgb(255, 247, 214)
                        r.DefaultCellStyle.ForeColor = Color.FromArgb(140, 100, 10)
                        nbAAujourdhui += 1
                End Select
            Next

            ' Counts every returned row, not just the highlighted ones, and falls back to 0 if no
            ' table came back.
            Dim total As Integer = If(dt Is Nothing, 0, dt.Rows.Count)
            lblResume.Text = $"{total} travail(aux)   ·   ⚠ {nbRetard} en retard   ·   📅 {nbAAujourdhui} à livrer aujourd'hui"
        Catch ex As Exception
            lblStatus.ForeColor = Color.Firebrick
            lblStatus.Text = "Erreur : " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 when no row is selected or the id cell is empty. Callers treat any value ≤ 0 as
    ''' "nothing selected".
    ''' </summary>
    Private Function IdSelectionne() As Integer
        If dgvTravaux.SelectedRows.Count = 0 Then Return 0
        Dim v = dgvTravaux.SelectedRows(0).Cells("id_facture").Value
        If v Is Nothing OrElse v Is DBNull.Value Then Return 0
        Return CInt(v)
    End Function

    ''' <summary>
    ''' Writes the new status for the selected invoice, then reloads. Under the default filter a job
    ''' set to "livre" drops out of the list after the reload.
    ''' </summary>
    Private Sub ChangerStatut(nouveau As String)
        Dim id As Integer = IdSelectionne()
        If id <= 0 Then
            MessageBox.Show("Sélectionnez un travail dans la liste.", "Travaux", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' Read before any update because Charger rebinds the grid and the selection is lost.
        Dim facNo As String = dgvTravaux.SelectedRows(0).Cells("N° Facture").Value.ToString()
        ' Only the move to "livre" asks for confirmation. Any other answer than Yes aborts. The
        ' other statuses are applied immediately.
        If nouveau = "livre" AndAlso
           MessageBox.Show($"Marquer le travail {facNo} comme LIVRÉ ?" & vbCrLf &
                           "Il sortira de la liste des travaux en cours.", "Livraison",
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        Try
            ' Also stamps last_modified with an ISO-8601 timestamp to the fractional second, in
            ' the same format as the date update below.
            LocalDB.ExecNonQuery(
                "UPDATE factures SET statut_travail = @st, " &
                "  last_modified = strftime('%Y-%m-%dT%H:%M:%f','now') WHERE id_facture = @id",
                LocalDB.P("@st", nouveau), LocalDB.P("@id", id))
            lblStatus.ForeColor = Color.FromArgb(40, 130, 76)
            lblStatus.Text = $"✔  {facNo} → {LibelleStatut(nouveau)}"
            Charger()
        Catch ex As Exception
            MessageBox.Show("Erreur : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shared and pure. An unknown code is returned unchanged, matching the ELSE branch of the SQL
    ''' CASE.
    ''' </summary>
    Private Shared Function LibelleStatut(st As String) As String
        Select Case st
            Case "commande" : Return "Commande reçue"
            Case "en_production" : Return "En production"
            Case "pret" : Return "Prêt à livrer"
            Case "livre" : Return "Livré"
            Case Else : Return st
        End Select
    End Function

    ' ==== Fixe la date de livraison prévue ====
    Private Sub DefinirDateLivraison(sender As Object, e As EventArgs)
        Dim id As Integer = IdSelectionne()
        If id <= 0 Then
            MessageBox.Show("Sélectionnez un travail dans la liste.", "Travaux", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' facNo is used for the dialog title and the status message.
        Dim facNo As String = dgvTravaux.SelectedRows(0).Cells("N° Facture").Value.ToString()
        ' Defaults the picker to today when the job has no stored date or it cannot be parsed.
        Dim dateActuelle As DateTime = DateTime.Today
        ' Uses the hidden raw column because the visible "Livraison prévue" is formatted
        ' dd/MM/yyyy or '—'.
        Dim dlpVal = dgvTravaux.SelectedRows(0).Cells("dlp").Value
        If dlpVal IsNot Nothing AndAlso dlpVal IsNot DBNull.Value Then
            Dim d As DateTime
            If DateTime.TryParse(dlpVal.ToString(), d) Then dateActuelle = d
        End If

        ' Built on each call and disposed by Using, including on the early Return after cancel.
        Using dlg As New Form
            dlg.Text = "Date de livraison — " & facNo
            dlg.ClientSize = New Size(320, 130)
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.MaximizeBox = False : dlg.MinimizeBox = False
            Dim lbl As New Label With {.Text = "Le travail doit être prêt/livré le :", .Location = New Point(16, 16), .AutoSize = True}
            Dim dtp As New DateTimePicker With {.Location = New Point(16, 42), .Size = New Size(288, 24), .Format = DateTimePickerFormat.Short, .Value = dateActuelle}
            Dim btnOk As New Button With {.Text = "Enregistrer", .Location = New Point(100, 84), .Size = New Size(120, 32), .DialogResult = DialogResult.OK, .BackColor = Color.FromArgb(67, 97, 238), .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat}
            btnOk.FlatAppearance.BorderSize = 0
            Dim btnCancel As New Button With {.Text = "Annuler", .Location = New Point(228, 84), .Size = New Size(76, 32), .DialogResult = DialogResult.Cancel, .FlatStyle = FlatStyle.Flat}
            dlg.Controls.AddRange(New Control() {lbl, dtp, btnOk, btnCancel})
            ' Enter triggers Enregistrer and Escape triggers Annuler; their DialogResult values
            ' close the dialog.
            dlg.AcceptButton = btnOk : dlg.CancelButton = btnCancel
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                ' Stores only the date part as yyyy-MM-dd, so SQLite's date() in Charger compares
                ' it directly with date('now','localtime').
                LocalDB.ExecNonQuery(
                    "UPDATE factures SET date_livraison_prevue = @d, " &
                    "  last_modified = strftime('%Y-%m-%dT%H:%M:%f','now') WHERE id_facture = @id",
                    LocalDB.P("@d", dtp.Value.ToString("yyyy-MM-dd")), LocalDB.P("@id", id))
                lblStatus.ForeColor = Color.FromArgb(40, 130, 76)
                ' Shown as dd/MM/yyyy, the same format as the grid column.
                lblStatus.Text = $"✔  Livraison de {facNo} : {dtp.Value:dd/MM/yyyy}"
                Charger()
            Catch ex As Exception
                MessageBox.Show("Erreur : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

End Class
