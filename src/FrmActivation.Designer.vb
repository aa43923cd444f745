Partial Class FrmActivation
    Inherits System.Windows.Forms.Form

    Private pnlHeader As Panel
    Private lblAppName As Label
    Private lblSubtitle As Label
    Private lblStatus As Label
    Private grpKey As GroupBox
    Private lblKeyHint As Label
    Private txtKey As TextBox
    Private btnPaste As Button
    Private grpCustomer As GroupBox
    Private lblNameHint As Label
    Private txtCustomerName As TextBox
    Private lblInfo As Label
    Private btnActivate As Button
    Private btnRefreshOnline As Button
    Private btnClose As Button
    Private pnlFooter As Panel
    Private lblMachineId As Label

    Private Sub InitializeComponent()

        Text        = "Activation de licence — BrasavanPrint"
        Size        = New Size(560, 570)
        MinimumSize = Size
        MaximumSize = Size
        StartPosition = FormStartPosition.CenterScreen
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        BackColor   = Color.FromArgb(245, 247, 250)
        Font        = New Font("Segoe UI", 9.5F)

        ' ── En-tête ──────────────────────────────────────────────────────
        pnlHeader           = New Panel()
        pnlHeader.Dock      = DockStyle.Top
        pnlHeader.Height    = 90
        pnlHeader.BackColor = Color.FromArgb(30, 58, 95)

        lblAppName          = New Label()
        lblAppName.Text     = "BrasavanPrint"
        lblAppName.Font     = New Font("Segoe UI", 18, FontStyle.Bold)
        lblAppName.ForeColor = Color.White
        lblAppName.AutoSize = True
        lblAppName.Location = New Point(24, 12)

        lblSubtitle               = New Label()
        lblSubtitle.Text          = "Activation de la licence logicielle"
        lblSubtitle.Font          = New Font("Segoe UI", 10)
        lblSubtitle.ForeColor     = Color.FromArgb(180, 210, 240)
        lblSubtitle.AutoSize      = True
        lblSubtitle.Location      = New Point(26, 52)

        pnlHeader.Controls.AddRange({lblAppName, lblSubtitle})
        Controls.Add(pnlHeader)

        ' ── Statut ───────────────────────────────────────────────────────
        lblStatus          = New Label()
        lblStatus.Text     = "Vérification du statut…"
        lblStatus.Font     = New Font("Segoe UI", 10, FontStyle.Bold)
        lblStatus.AutoSize = False
        lblStatus.Size     = New Size(510, 26)
        lblStatus.Location = New Point(22, 104)
        Controls.Add(lblStatus)

        ' ── Groupe Clé ───────────────────────────────────────────────────
        grpKey          = New GroupBox()
        grpKey.Text     = "Clé de licence"
        grpKey.Font     = New Font("Segoe UI", 9, FontStyle.Bold)
        grpKey.Location = New Point(20, 140)
        grpKey.Size     = New Size(510, 100)
        grpKey.ForeColor = Color.FromArgb(30, 58, 95)

        lblKeyHint           = New Label()
        lblKeyHint.Text      = "Format : GBTQ-XXXXX-XXXXX-XXXXX-XXXXX  ou  AM-XXXXX-XXXXX-XXXXX-XXXXX"
        lblKeyHint.Font      = New Font("Segoe UI", 8.5F)
        lblKeyHint.ForeColor = Color.Gray
        lblKeyHint.AutoSize  = True
        lblKeyHint.Location  = New Point(12, 24)

        txtKey               = New TextBox()
        txtKey.Location      = New Point(12, 46)
        txtKey.Size          = New Size(386, 28)
        txtKey.Font          = New Font("Courier New", 11, FontStyle.Bold)
        txtKey.CharacterCasing = CharacterCasing.Upper
        txtKey.MaxLength     = 32
        txtKey.AccessibleDescription = "GBTQ-XXXXX-XXXXX-XXXXX-XXXXX  /  AM-XXXXX-XXXXX-XXXXX-XXXXX"
        AddHandler txtKey.TextChanged, AddressOf TxtKey_TextChanged

        btnPaste             = New Button()
        btnPaste.Text        = "Coller"
        btnPaste.Location    = New Point(406, 45)
        btnPaste.Size        = New Size(90, 30)
        btnPaste.FlatStyle   = FlatStyle.Flat
        btnPaste.ForeColor   = Color.FromArgb(30, 58, 95)
        btnPaste.Cursor      = Cursors.Hand
        btnPaste.FlatAppearance.BorderColor = Color.FromArgb(30, 58, 95)
        AddHandler btnPaste.Click, AddressOf BtnPaste_Click

        grpKey.Controls.AddRange({lblKeyHint, txtKey, btnPaste})
        Controls.Add(grpKey)

        ' ── Groupe Infos client ──────────────────────────────────────────
        grpCustomer          = New GroupBox()
        grpCustomer.Text     = "Informations client"
        grpCustomer.Font     = New Font("Segoe UI", 9, FontStyle.Bold)
        grpCustomer.Location = New Point(20, 254)
        grpCustomer.Size     = New Size(510, 80)
        grpCustomer.ForeColor = Color.FromArgb(30, 58, 95)

        lblNameHint          = New Label()
        lblNameHint.Text     = "Nom / Raison sociale :"
        lblNameHint.Font     = New Font("Segoe UI", 9)
        lblNameHint.AutoSize = True
        lblNameHint.Location = New Point(12, 28)

        txtCustomerName              = New TextBox()
        txtCustomerName.Location     = New Point(164, 25)
        txtCustomerName.Size         = New Size(332, 26)
        txtCustomerName.AccessibleDescription = "Ex : SARL Ma Boutique"

        grpCustomer.Controls.AddRange({lblNameHint, txtCustomerName})
        Controls.Add(grpCustomer)

        ' ── Info bas de groupe ───────────────────────────────────────────
        lblInfo           = New Label()
        lblInfo.Text      = "Une connexion Internet est recommandée pour l'activation en ligne." & vbCrLf &
                            "En l'absence de connexion, l'activation hors-ligne sera utilisée."
        lblInfo.Font      = New Font("Segoe UI", 8.5F)
        lblInfo.ForeColor = Color.FromArgb(110, 110, 110)
        lblInfo.Location  = New Point(22, 346)
        lblInfo.Size      = New Size(510, 40)
        Controls.Add(lblInfo)

        ' ── Boutons ──────────────────────────────────────────────────────
        btnActivate             = New Button()
        btnActivate.Text        = "Activer la licence"
        btnActivate.Location    = New Point(20, 400)
        btnActivate.Size        = New Size(200, 44)
        btnActivate.Font        = New Font("Segoe UI", 10, FontStyle.Bold)
        btnActivate.BackColor   = Color.FromArgb(30, 58, 95)
        btnActivate.ForeColor   = Color.White
        btnActivate.FlatStyle   = FlatStyle.Flat
        btnActivate.Cursor      = Cursors.Hand
        btnActivate.FlatAppearance.BorderSize = 0
        AddHandler btnActivate.Click, AddressOf BtnActivate_Click

        btnClose                = New Button()
        btnClose.Text           = "Quitter"
        btnClose.Location       = New Point(232, 400)
        btnClose.Size           = New Size(120, 44)
        btnClose.Font           = New Font("Segoe UI", 10)
        btnClose.FlatStyle      = FlatStyle.Flat
        btnClose.BackColor      = Color.White
        btnClose.ForeColor      = Color.FromArgb(80, 80, 80)
        btnClose.Cursor         = Cursors.Hand
        btnClose.FlatAppearance.BorderColor = Color.LightGray

        AddHandler btnClose.Click, Sub(s, ev) DialogResult = DialogResult.Cancel

        btnRefreshOnline                = New Button()
        btnRefreshOnline.Text           = "Vérifier / réactiver en ligne"
        btnRefreshOnline.Location       = New Point(360, 400)
        btnRefreshOnline.Size           = New Size(170, 44)
        btnRefreshOnline.Font           = New Font("Segoe UI", 9)
        btnRefreshOnline.FlatStyle      = FlatStyle.Flat
        btnRefreshOnline.BackColor      = Color.White
        btnRefreshOnline.ForeColor      = Color.FromArgb(30, 58, 95)
        btnRefreshOnline.Cursor         = Cursors.Hand
        btnRefreshOnline.Visible        = False
        btnRefreshOnline.FlatAppearance.BorderColor = Color.FromArgb(30, 58, 95)
        AddHandler btnRefreshOnline.Click, AddressOf BtnRefreshOnline_Click

        Controls.AddRange({btnActivate, btnRefreshOnline, btnClose})

        ' ── Footer machine ID ────────────────────────────────────────────
        pnlFooter           = New Panel()
        pnlFooter.Dock      = DockStyle.Bottom
        pnlFooter.Height    = 50
        pnlFooter.BackColor = Color.FromArgb(230, 235, 242)
        pnlFooter.BorderStyle = BorderStyle.FixedSingle

        ' Affichage du fingerprint machine (aide au support/début debug)
        Dim machineId As String = HardwareFingerprint.GetMachineId()
        lblMachineId          = New Label()
        lblMachineId.Font     = New Font("Courier New", 8)
        lblMachineId.ForeColor = Color.Gray
        lblMachineId.AutoSize = True
        lblMachineId.Location = New Point(10, 16)
        lblMachineId.Text     = "ID Machine : " & machineId.Substring(0, 32) & "…"
        pnlFooter.Controls.Add(lblMachineId)
        Controls.Add(pnlFooter)

        AcceptButton = btnActivate

    End Sub

End Class
