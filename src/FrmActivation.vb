Imports System.ComponentModel

''' <summary>
''' Shows the current licence status on construction, then activates a typed key or re-checks the
''' stored licence online, and closes with OK only once a Valid licence is in hand.
''' </summary>
Public Class FrmActivation

    ''' <summary>
    ''' Kept out of the designer and its serialization; it stays Nothing unless a Valid licence was
    ''' obtained, and it is set just before DialogResult becomes OK.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ActivatedLicense As LicenseInfo = Nothing

    Public Sub New()
        InitializeComponent()
        ' Must follow InitializeComponent, because the status load writes into controls it
        ' creates.
        LoadCurrentLicenseStatus()
    End Sub

    Private Sub LoadCurrentLicenseStatus()
        Dim info As LicenseInfo = LicenseManager.GetCurrentLicense()
        ' Reset first because this also runs after an online re-check; only Valid, GracePeriod and
        ' ClockFraud show the button again, since those cases have a stored key to re-check.
        btnRefreshOnline.Visible = False

        Select Case info.Status
            Case LicenseStatus.Valid
                lblStatus.Text      = $"✓  Licence active : {info.TypeLabel} — {info.ExpiryLabel}"
                lblStatus.ForeColor = Color.FromArgb(34, 139, 34)
                ' Pre-remplir les champs pour faciliter le renouvellement manuel
                txtKey.Text        = info.LicenseKey
                txtCustomerName.Text = info.CustomerName
                btnRefreshOnline.Visible = True
            Case LicenseStatus.Expired
                lblStatus.Text      = $"✗  Licence expirée ({info.ExpiryDate:dd/MM/yyyy}) — Saisissez une nouvelle clé."
                lblStatus.ForeColor = Color.OrangeRed
            Case LicenseStatus.GracePeriod
                lblStatus.Text      = "⚠  Licence active (mode hors-ligne) — vérification en ligne recommandée."
                lblStatus.ForeColor = Color.DarkOrange
                txtKey.Text        = info.LicenseKey
                txtCustomerName.Text = info.CustomerName
                btnRefreshOnline.Visible = True
            Case LicenseStatus.Revoked
                lblStatus.Text      = "✗  Licence révoquée — Contactez votre revendeur."
                lblStatus.ForeColor = Color.Red
            Case LicenseStatus.ClockFraud
                lblStatus.Text      = "⚠  Horloge système incohérente — corrigez la date, connectez-vous puis vérifiez en ligne."
                lblStatus.ForeColor = Color.OrangeRed
                txtKey.Text          = info.LicenseKey
                txtCustomerName.Text = info.CustomerName
                btnRefreshOnline.Visible = True
            Case Else
                lblStatus.Text      = "Aucune licence active — Saisissez votre clé ci-dessous."
                lblStatus.ForeColor = Color.FromArgb(80, 80, 80)
        End Select
    End Sub

    Private Sub BtnRefreshOnline_Click(sender As Object, e As EventArgs)
        btnRefreshOnline.Enabled = False
        btnRefreshOnline.Text    = "Vérification…"
        lblStatus.Text           = "Vérification en ligne en cours…"
        lblStatus.ForeColor      = Color.Gray
        ' DoEvents lets the disabled button, wait cursor and status text repaint before the call
        ' below blocks the UI thread.
        Cursor = Cursors.WaitCursor
        Application.DoEvents()

        Dim message As String = String.Empty
        Dim _st As LicenseStatus = LicenseStatus.NotActivated
        Dim ok As Boolean = LicenseManager.ValidateOnlineMandatory(message, _st)

        Cursor = Cursors.Default
        btnRefreshOnline.Enabled = True
        btnRefreshOnline.Text    = "Vérifier / réactiver en ligne"

        If ok Then
            ' The manager's own message wins; the generic text appears only when it left the
            ' message empty.
            MessageBox.Show(If(String.IsNullOrEmpty(message), "Licence vérifiée et à jour.", message),
                            "Vérification en ligne", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' A successful online call is not enough to close: the licence is re-read and only a
            ' Valid status returns OK, otherwise the status display is reloaded below.
            Dim info = LicenseManager.GetCurrentLicense()
            If info.Status = LicenseStatus.Valid Then
                ActivatedLicense = info
                DialogResult = DialogResult.OK
                Return
            End If
        Else
            MessageBox.Show(If(String.IsNullOrEmpty(message), "Échec de la vérification en ligne.", message),
                            "Vérification en ligne", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        ' Rafraichir l'affichage du statut
        LoadCurrentLicenseStatus()
    End Sub

    Private Sub TxtKey_TextChanged(sender As Object, e As EventArgs)
        ' Formatage automatique : insère des tirets entre les groupes
        ' GBTQ-XXXXX-XXXXX-XXXXX-XXXXX ou AM-XXXXX-XXXXX-XXXXX-XXXXX
        Dim raw As String = txtKey.Text.ToUpperInvariant().Replace("-", "").Replace(" ", "")
        Dim isAM   As Boolean = raw.StartsWith("AM", StringComparison.Ordinal)
        ' The prefix picks the length: AM keys keep 22 raw characters, others 24, which is 26 or
        ' 28 once the four dashes are added, both within the box's MaxLength of 32.
        Dim maxLen As Integer = If(isAM, 22, 24)

        If raw.Length > maxLen Then raw = raw.Substring(0, maxLen)

        ' Positions des tirets selon le format
        Dim dashPos As Integer() = If(isAM, {2, 7, 12, 17}, {4, 9, 14, 19})

        Dim sb As New System.Text.StringBuilder()
        ' A dash goes before each raw index in dashPos, e.g. GBTQ12345 gives a dash before index
        ' 4, becoming GBTQ-12345, and AM12345ABCDE becomes AM-12345-ABCDE.
        For i As Integer = 0 To raw.Length - 1
            If Array.IndexOf(dashPos, i) >= 0 Then sb.Append("-"c)
            sb.Append(raw(i))
        Next

        ' Detached while assigning Text so the assignment does not re-enter this handler.
        RemoveHandler txtKey.TextChanged, AddressOf TxtKey_TextChanged
        ' A caret at the end (typing) stays at the end; elsewhere it keeps its previous index,
        ' clamped to the new length so it never points past the reformatted text.
        Dim caretPos As Integer = If(txtKey.SelectionStart >= txtKey.Text.Length, sb.Length, Math.Min(sb.Length, txtKey.SelectionStart))
        txtKey.Text = sb.ToString()
        txtKey.SelectionStart = Math.Min(caretPos, txtKey.Text.Length)
        AddHandler txtKey.TextChanged, AddressOf TxtKey_TextChanged
    End Sub

    Private Sub BtnPaste_Click(sender As Object, e As EventArgs)
        If Clipboard.ContainsText() Then
            ' Assigning Text fires TxtKey_TextChanged, so a pasted key is normalised and re-dashed
            ' like typed input.
            txtKey.Text = Clipboard.GetText().Trim()
        End If
    End Sub

    Private Sub BtnActivate_Click(sender As Object, e As EventArgs)
        Dim key  As String = txtKey.Text.Trim()
        Dim name As String = txtCustomerName.Text.Trim()

        ' Only the key is required; an empty customer name is passed to Activate as is.
        If String.IsNullOrEmpty(key) Then
            MessageBox.Show("Veuillez saisir une clé de licence.", "Champ requis", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtKey.Focus()
            Return
        End If

        btnActivate.Enabled = False
        btnActivate.Text    = "Activation…"
        lblStatus.Text      = "Vérification en cours…"
        lblStatus.ForeColor = Color.Gray
        Cursor = Cursors.WaitCursor
        Application.DoEvents()

        Dim errorMessage As String = String.Empty
        Dim result = LicenseManager.Activate(key, name, errorMessage)

        Cursor = Cursors.Default
        btnActivate.Enabled = True
        btnActivate.Text    = "Activer la licence"

        ' Success needs both a returned licence and a Valid status; a Nothing result or any other
        ' status takes the failure branch.
        If result IsNot Nothing AndAlso result.Status = LicenseStatus.Valid Then
            lblStatus.Text      = $"✓  Licence activée avec succès — {result.TypeLabel}"
            lblStatus.ForeColor = Color.FromArgb(34, 139, 34)
            MessageBox.Show(
                $"Licence activée avec succès !{vbCrLf}{vbCrLf}" &
                $"Type       : {result.TypeLabel}{vbCrLf}" &
                $"Expiration : {result.ExpiryLabel}{vbCrLf}" &
                $"Client     : {result.CustomerName}",
                "Activation réussie", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ActivatedLicense = result
            DialogResult = DialogResult.OK
        Else
            ' Without a message from Activate, the failure is reported as an invalid key or one
            ' already activated on another machine.
            Dim msg As String = If(String.IsNullOrEmpty(errorMessage),
                "Clé invalide ou déjà activée sur une autre machine.", errorMessage)
            lblStatus.Text      = $"✗  {msg}"
            lblStatus.ForeColor = Color.OrangeRed
            MessageBox.Show(msg, "Activation échouée", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

End Class
