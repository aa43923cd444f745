Imports Microsoft.Data.Sqlite
Imports System.Text
Imports System.ComponentModel

''' <summary>
''' Loads up to 200 non-deleted clients from SQLite through DBConfig.ExecDataTable, optionally
''' narrowed by a LIKE filter on the column group chosen in cmbTypeRecherche. Each row becomes a
''' ClientInfo that is stored as the Tag of its ListViewItem, and selection, editing and details all
''' read the selected item's Tag rather than querying again. Typing restarts a 500 ms timer whose
''' tick reloads the list, while Enter reloads at once. In selection mode, choosing a client sets
''' ClientSelectionne and closes with DialogResult.OK; otherwise double-click and Enter show
''' details. ModeSelection must be set before the form loads, because the button and titles are
''' adjusted only at Load.
''' </summary>
Public Class FrmRechercheClient

    ' ✅ MODE SELECTION: Booléen pour déterminer si on sélectionne ou gère
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ClientSelectionne As ClientInfo

    ''' <summary>
    ''' Defaults to True. Load reads it once to hide btnSelect and retitle the form, but the
    ''' double-click, Enter and F2 handlers read its current value each time.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ModeSelection As Boolean = True

    ''' <summary>
    ''' Holds the same ClientInfo objects as the list item Tags and is cleared and refilled on every
    ''' load.
    ''' </summary>
    Private clientsList As New List(Of ClientInfo)

    ''' <summary>
    ''' Used as a one-shot debounce: every tick stops it, so it only runs again after a new Start.
    ''' </summary>
    Private WithEvents TimerRecherche As New Timer

    Private Sub FrmRechercheClient_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' ✅ AutoScroll: permet de scroller si l'écran est trop petit
        Me.AutoScroll = True

        ' ✅ Temps de latence 500ms
        TimerRecherche.Interval = 500
        ' Enabling it here causes one extra reload with the current search text about 500 ms after
        ' the form opens. The tick then stops it.
        TimerRecherche.Enabled = True

        ' Runs before the first load, so the combo already has index 0 when later searches build
        ' their filter.
        ConfigurerInterface()
        ChargerClients()
    End Sub

    Private Sub ConfigurerInterface()
        If Not ModeSelection Then
            btnSelect.Visible = False
            Me.Text = "Gestion des Clients"
            Label2.Text = "Gestion des Clients"
        End If

        If cmbTypeRecherche.SelectedIndex < 0 AndAlso cmbTypeRecherche.Items.Count > 0 Then
            cmbTypeRecherche.SelectedIndex = 0
        End If

        lstClients.FullRowSelect = True
        lstClients.MultiSelect = False
    End Sub

    ''' <summary>
    ''' An empty filter skips the WHERE extension and the parameter, and returns every non-deleted
    ''' client.
    ''' </summary>
    Private Sub ChargerClients(Optional filtre As String = "")
        lstClients.Items.Clear()
        clientsList.Clear()

        Try
            Dim sql As String = "SELECT * FROM clients WHERE is_deleted = 0"

            If Not String.IsNullOrEmpty(filtre) Then
                ' If no search type is selected (index -1), no Case matches and no condition is
                ' added, so the typed text is ignored and all clients are returned. "Tous les
                ' champs" also searches societe, which has no entry of its own.
                Select Case cmbTypeRecherche.SelectedIndex
                    Case 0
                        sql &= " AND (nom LIKE @f OR prenom LIKE @f OR telephone LIKE @f OR email LIKE @f OR ville LIKE @f OR societe LIKE @f)"
                    Case 1 : sql &= " AND (nom LIKE @f OR prenom LIKE @f)"
                    Case 2 : sql &= " AND telephone LIKE @f"
                    Case 3 : sql &= " AND email LIKE @f"
                    Case 4 : sql &= " AND ville LIKE @f"
                End Select
            End If

            ' The cap applies after sorting, so only the first 200 clients by nom then prenom can
            ' ever be shown.
            sql &= " ORDER BY nom, prenom LIMIT 200"

            ' The typed text is wrapped in % for a substring match. For example, "ou" becomes
            ' "%ou%" and matches "Ouedraogo" and "Koulibaly". The single @f value is reused by
            ' every OR branch. A % or _ typed by the user also acts as a LIKE wildcard.
            Dim dtRes = DBConfig.ExecDataTable(sql,
                If(String.IsNullOrEmpty(filtre), Nothing, {DBConfig.P("@f", "%" & filtre & "%")}))
            If dtRes Is Nothing Then Exit Sub

            For Each row As DataRow In dtRes.Rows
                Dim client As New ClientInfo
                ' id_client and type_client are read without a null check. A DBNull there throws,
                ' the Catch shows the message, and the rows already added stay listed.
                client.Id = CInt(row("id_client"))
                client.Type = row("type_client").ToString()
                client.Nom = If(row.IsNull("nom"), "", row("nom").ToString())
                client.Prenom = If(row.IsNull("prenom"), "", row("prenom").ToString())
                client.Societe = If(row.IsNull("societe"), "", row("societe").ToString())
                client.Rccm = If(row.IsNull("rccm"), "", row("rccm").ToString())
                client.Ifu = If(row.IsNull("ifu"), "", row("ifu").ToString())
                client.ContactSociete = If(row.IsNull("contact_societe"), "", row("contact_societe").ToString())
                client.Telephone2 = If(row.IsNull("telephone2"), "", row("telephone2").ToString())
                client.RemiseHabituelle = If(row.IsNull("remise_habituelle"), 0D, CDec(row("remise_habituelle")))
                client.PlafondCredit = If(row.IsNull("plafond_credit"), 0D, CDec(row("plafond_credit")))
                client.Telephone = If(row.IsNull("telephone"), "", row("telephone").ToString())
                client.Email = If(row.IsNull("email"), "", row("email").ToString())
                client.Ville = If(row.IsNull("ville"), "", row("ville").ToString())
                client.Pays = If(row.IsNull("pays"), "Burkina Faso", row("pays").ToString())
                ' Builds the displayed address by appending the city. For example, adresse "Rue
                ' 12" and ville "Centre" give "Rue 12, Centre", and an empty adresse gives
                ' "Centre" alone.
                Dim rawAddr = If(row.IsNull("adresse"), "", row("adresse").ToString())
                If Not String.IsNullOrEmpty(client.Ville) Then
                    rawAddr = rawAddr & If(rawAddr <> "", ", ", "") & client.Ville
                End If
                client.Adresse = rawAddr

                clientsList.Add(client)

                ' Sub-items follow the designer's column order: ID, name, type, phone, email,
                ' address.
                Dim item As New ListViewItem(client.Id.ToString())
                item.SubItems.Add(client.LibelleClient)
                item.SubItems.Add(client.Type)
                item.SubItems.Add(client.Telephone)
                item.SubItems.Add(client.Email)
                item.SubItems.Add(client.Adresse)
                item.Tag = client

                lstClients.Items.Add(item)
            Next

            ' This counts the rows actually shown, so it never exceeds 200 even when more clients
            ' match.
            lblResultats.Text = lstClients.Items.Count & " client(s) trouvé(s)"

        Catch ex As Exception
            MessageBox.Show("Erreur: " & ex.Message, "Erreur",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Stop then Start resets the countdown, so only a 500 ms pause triggers a search. For example,
    ''' four keys typed 200 ms apart give one search, 500 ms after the fourth key.
    ''' </summary>
    Private Sub txtRecherche_TextChanged(sender As Object, e As EventArgs) Handles txtRecherche.TextChanged
        ' Temps de latence 500ms avant recherche auto
        TimerRecherche.Stop()
        TimerRecherche.Start()
    End Sub

    Private Sub TimerRecherche_Tick(sender As Object, e As EventArgs) Handles TimerRecherche.Tick
        ' Stopping before the search keeps a slow query from being followed by a second tick.
        TimerRecherche.Stop()
        ChargerClients(txtRecherche.Text)
    End Sub

    Private Sub txtRecherche_KeyDown(sender As Object, e As KeyEventArgs) Handles txtRecherche.KeyDown
        ' Entrée = lancer la recherche
        If e.KeyCode = Keys.Enter Then
            ' This does not stop a pending timer, so a search already counting down still reloads
            ' once more with the same text.
            ChargerClients(txtRecherche.Text)
        End If
    End Sub

    ' ═══════════════════════════════════════════
    '  SÉLECTION
    ' ═══════════════════════════════════════════

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        SelectionnerClient()
    End Sub

    Private Sub SelectionnerClient()
        If lstClients.SelectedItems.Count > 0 Then
            ' The caller reads ClientSelectionne after ShowDialog returns OK.
            ClientSelectionne = CType(lstClients.SelectedItems(0).Tag, ClientInfo)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show("Veuillez sélectionner un client", "Sélection",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' In management mode there is nothing to pick, so a double-click opens the details instead.
    ''' </summary>
    Private Sub lstClients_DoubleClick(sender As Object, e As EventArgs) Handles lstClients.DoubleClick
        If ModeSelection Then
            SelectionnerClient()
        Else
            VoirDetailsClient()
        End If
    End Sub

    Private Sub lstClients_KeyDown(sender As Object, e As KeyEventArgs) Handles lstClients.KeyDown
        If e.KeyCode = Keys.Enter Then
            If ModeSelection Then
                SelectionnerClient()
            Else
                VoirDetailsClient()
            End If
        ElseIf e.KeyCode = Keys.F2 AndAlso ModeSelection Then
            SelectionnerClient()
        End If
    End Sub

    ' ═══════════════════════════════════════════
    '  NOUVEAU CLIENT
    ' ═══════════════════════════════════════════

    Private Sub btnNouveau_Click(sender As Object, e As EventArgs) Handles btnNouveau.Click
        ' ClientId is set to 0 before showing the dialog. After OK, frm.ClientId is read back as
        ' the saved client's id.
        Dim frm As New FrmClient
        frm.ClientId = 0
        If frm.ShowDialog() = DialogResult.OK Then
            Dim id = frm.ClientId
            ' Reloads without a filter and auto-selects the new client: a selection dialog closes
            ' with OK, the management screen stays open on it. If the client falls outside the
            ' first 200 by name, the window stays open.
            ChargerClients()
            For Each item As ListViewItem In lstClients.Items
                Dim c As ClientInfo = CType(item.Tag, ClientInfo)
                If c.Id = id Then
                    ClientSelectionne = c
                    If ModeSelection Then
                        Me.DialogResult = DialogResult.OK
                        Me.Close()
                    Else
                        item.Selected = True
                        lstClients.Select()
                        item.EnsureVisible()
                    End If
                    Exit Sub
                End If
            Next
        End If
    End Sub
    Private Sub btnModifier_Click(sender As Object, e As EventArgs) Handles btnModifier.Click
        If lstClients.SelectedItems.Count = 0 Then
            MessageBox.Show("Veuillez d'abord sélectionner un client à modifier.",
                            "Aucune sélection", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' The id is captured before the reload, because ChargerClients replaces every item and
        ' Tag.
        Dim clientId = CType(lstClients.SelectedItems(0).Tag, ClientInfo).Id

        Dim frm As New FrmClient
        frm.ClientId = clientId
        If frm.ShowDialog() = DialogResult.OK Then
            ' The current filter is kept. If the edited client no longer matches it, nothing is
            ' reselected.
            ChargerClients(txtRecherche.Text)
            For Each item As ListViewItem In lstClients.Items
                If CType(item.Tag, ClientInfo).Id = clientId Then
                    item.Selected = True
                    ' Focus moves to the list so the highlighted row and keyboard shortcuts act on
                    ' it right away.
                    lstClients.Select()
                    item.EnsureVisible()
                    Exit Sub
                End If
            Next
        End If
    End Sub
    ' ═══════════════════════════════════════════
    '  VOIR DÉTAILS CLIENT
    ' ═══════════════════════════════════════════

    Private Sub btnVoirDetails_Click(sender As Object, e As EventArgs) Handles btnVoirDetails.Click
        VoirDetailsClient()
    End Sub

    Private Sub VoirDetailsClient()
        If lstClients.SelectedItems.Count = 0 Then
            MessageBox.Show("Veuillez sélectionner un client.", "Détails",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim c As ClientInfo = CType(lstClients.SelectedItems(0).Tag, ClientInfo)
        Dim sb As New StringBuilder
        sb.AppendLine("── DÉTAILS DU CLIENT ──────────────────")
        sb.AppendLine($"ID     : {c.Id}")
        sb.AppendLine($"Type   : {c.Type}")
        sb.AppendLine($"Libellé: {c.LibelleClient}")

        ' Lowercasing makes the match case-insensitive. Any other type value falls to the
        ' passing-client line.
        Select Case c.Type.ToLowerInvariant()
            Case "particulier"
                sb.AppendLine($"Nom    : {c.Nom}  {c.Prenom}")
            Case "société"
                sb.AppendLine($"Société: {c.Societe}")
                If Not String.IsNullOrEmpty(c.Rccm) Then sb.AppendLine($"RCCM   : {c.Rccm}")
                If Not String.IsNullOrEmpty(c.Ifu) Then sb.AppendLine($"IFU    : {c.Ifu}")
                If Not String.IsNullOrEmpty(c.ContactSociete) Then sb.AppendLine($"Contact: {c.ContactSociete}")
            Case Else
                sb.AppendLine("(Client de passage — aucune info)")
        End Select

        sb.AppendLine("──────────────────────────────────────")
        If Not String.IsNullOrEmpty(c.Telephone) Then sb.AppendLine($"Tél 1  : {c.Telephone}")
        If Not String.IsNullOrEmpty(c.Telephone2) Then sb.AppendLine($"Tél 2  : {c.Telephone2}")
        If Not String.IsNullOrEmpty(c.Email) Then sb.AppendLine($"Email  : {c.Email}")
        If Not String.IsNullOrEmpty(c.Adresse) Then sb.AppendLine($"Adresse: {c.Adresse}")
        ' N2 and N0 use the current culture's separators. Zero or negative values are left out.
        If c.RemiseHabituelle > 0 Then sb.AppendLine($"Remise : {c.RemiseHabituelle:N2} %")
        If c.PlafondCredit > 0 Then sb.AppendLine($"Crédit : {c.PlafondCredit:N0} FCFA")

        MessageBox.Show(sb.ToString(), "Détails Client",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ' ═══════════════════════════════════════════
    '  FERMETURE
    ' ═══════════════════════════════════════════

    Private Sub btnAnnuler_Click(sender As Object, e As EventArgs) Handles btnAnnuler.Click
        ' Cancel lets the caller tell closing apart from a choice. ClientSelectionne keeps
        ' whatever value it had.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ' ═══════════════════════════════════════════
    '  RACCOURCIS CLAVIER FONCTION
    '  F2=Sélectionner  F3=Nouveau  F4=Modifier  F5=Détails  Echap=Fermer
    ' ═══════════════════════════════════════════

    Private Sub FrmRechercheClient_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is set in the designer, so these keys arrive here whichever control has
        ' focus. F2 is gated on ModeSelection because btnSelect is hidden in management mode.
        Select Case e.KeyCode
            Case Keys.F2
                If ModeSelection Then SelectionnerClient()
            Case Keys.F3
                btnNouveau.PerformClick()
            Case Keys.F4
                btnModifier.PerformClick()
            Case Keys.F5
                btnVoirDetails.PerformClick()
            Case Keys.Escape
                btnAnnuler.PerformClick()
            Case Keys.F6
                ' Selecting all the text lets the next keystrokes replace the previous query.
                txtRecherche.Focus()
                txtRecherche.SelectAll()
        End Select
    End Sub

End Class
