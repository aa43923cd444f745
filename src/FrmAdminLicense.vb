Imports System.Drawing.Drawing2D
Imports System.Text.Json

''' <summary>
''' Windows Forms window that drives a licence server over HTTP form posts. A successful ping sets
''' _isConnected, which the create and row-action paths require. After that, the generate tab posts
''' create requests, and the manage tab pages through a list call whose rows carry the licence id
''' used by revoke, reactivate and delete. Every request passes through CallApi and is read back as
''' a JsonElement.
''' </summary>
Public Class FrmAdminLicense

    ' ================================================================
    ' FrmAdminLicense.vb
    ' Interface admin pour gérer les licences via le serveur LWS
    '
    ' Communication API : HTTP POST → https://votre-domaine.com/licenses/api/admin.php
    ' Authentification : Bearer ADMIN_TOKEN
    ' ================================================================

    ' ── Palette ───────────────────────────────────────────────────
    Private ReadOnly CLR_NAVY   As Color = Color.FromArgb(30, 58, 95)
    Private ReadOnly CLR_BG     As Color = Color.FromArgb(241, 245, 249)
    Private ReadOnly CLR_WHITE  As Color = Color.White
    ''' <summary>
    ''' Green marks success: the connected dot, success messages and the reactivate and copy
    ''' buttons. Red marks failures and revoked rows, and amber marks the revoke button and expired
    ''' rows.
    ''' </summary>
    Private ReadOnly CLR_GREEN  As Color = Color.FromArgb(5,  150, 105)
    Private ReadOnly CLR_RED    As Color = Color.FromArgb(220, 38,  38)
    Private ReadOnly CLR_AMBER  As Color = Color.FromArgb(217, 119, 6)

    ' ── Pagination ────────────────────────────────────────────────
    Private _currentPage   As Integer = 1
    ''' <summary>
    ''' Replaced by the server's "pages" value on each successful list call. The previous and next
    ''' handlers clamp _currentPage to the range 1.._totalPages.
    ''' </summary>
    Private _totalPages    As Integer = 1
    ''' <summary>
    ''' Zero means no usable selection. Otherwise it holds the licence id read from the selected
    ''' row's Tag, and the action buttons are enabled only while it is positive and _isConnected is
    ''' true.
    ''' </summary>
    Private _selectedId    As Integer = 0
    ''' <summary>
    ''' Only a successful ping sets this to true, and ShowConnError sets it back to false. Editing
    ''' the URL or token does not reset it. The status dot's Paint handler reads it, so every change
    ''' must be followed by picConnStatus.Invalidate().
    ''' </summary>
    Private _isConnected   As Boolean = False

    ' ================================================================
    ' CONSTRUCTOR
    ' ================================================================
    Public Sub New()
        InitializeComponent()
        ' Must run after InitializeComponent, because it writes into txtServerUrl and
        ' txtAdminToken, which that call creates. It only prefills the boxes and does not connect;
        ' the user still has to press the test button.
        LoadSettings()
    End Sub

    ' ================================================================
    ' CONNECTION PANEL
    ' ================================================================
    Private Sub BuildConnectionPanel()
        ' Docked to the top. Its place in the form's stacking order is set afterwards by
        ' SetChildIndex in InitializeComponent.
        pnlConnection = New Panel With {
            .Dock = DockStyle.Top, .Height = 68,
            .BackColor = Color.FromArgb(255, 255, 255), .Padding = New Padding(0)
        }
        ' A one-pixel panel docked to the bottom, which draws the separator line under the
        ' connection bar.
        pnlConnection.Controls.Add(New Panel With {
            .Dock = DockStyle.Bottom, .Height = 1,
            .BackColor = Color.FromArgb(226, 232, 240)
        })

        Dim lblUrl = New Label With {.Text = "URL Serveur LWS :", .Font = New Font("Segoe UI", 8.5F, FontStyle.Bold), .AutoSize = True, .Location = New Point(14, 14), .ForeColor = CLR_NAVY}
        txtServerUrl = New TextBox With {.Location = New Point(130, 10), .Size = New Size(380, 26), .Font = New Font("Segoe UI", 9F), .AccessibleDescription = "https://votre-domaine.com/licenses/api/admin.php"}

        Dim lblTok = New Label With {.Text = "Token Admin :", .Font = New Font("Segoe UI", 8.5F, FontStyle.Bold), .AutoSize = True, .Location = New Point(524, 14), .ForeColor = CLR_NAVY}
        ' Masked by default. The "Voir" checkbox below toggles the masking.
        txtAdminToken = New TextBox With {.Location = New Point(618, 10), .Size = New Size(220, 26), .Font = New Font("Courier New", 9F), .UseSystemPasswordChar = True, .AccessibleDescription = "Votre token admin"}

        picConnStatus = New PictureBox With {.Size = New Size(14, 14), .Location = New Point(852, 14), .BackColor = Color.LightGray, .BorderStyle = BorderStyle.None}
        ' The dot is painted from _isConnected rather than stored as an image. A state change only
        ' shows after Invalidate triggers this handler again.
        AddHandler picConnStatus.Paint, Sub(s, e)
                                            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                                            Dim c = If(_isConnected, CLR_GREEN, Color.LightGray)
                                            e.Graphics.FillEllipse(New SolidBrush(c), 0, 0, 13, 13)
                                        End Sub

        lblConnStatus = New Label With {.Text = "Déconnecté", .Font = New Font("Segoe UI", 8.5F), .AutoSize = True, .Location = New Point(870, 14), .ForeColor = Color.Gray}
        btnTestConnect = New Button With {.Text = "🔗 Tester", .Location = New Point(846, 36), .Size = New Size(110, 24), .FlatStyle = FlatStyle.Flat, .BackColor = CLR_NAVY, .ForeColor = CLR_WHITE, .Font = New Font("Segoe UI", 8.5F, FontStyle.Bold), .Cursor = Cursors.Hand}
        btnTestConnect.FlatAppearance.BorderSize = 0
        AddHandler btnTestConnect.Click, AddressOf BtnTestConnect_Click

        Dim chk As New CheckBox With {.Text = "Voir", .Location = New Point(842, 11), .AutoSize = True, .Font = New Font("Segoe UI", 8F), .ForeColor = Color.Gray}
        ' Checked shows the token in clear text, and unchecked masks it again.
        AddHandler chk.CheckedChanged, Sub(s, e) txtAdminToken.UseSystemPasswordChar = Not chk.Checked

        pnlConnection.Controls.AddRange({lblUrl, txtServerUrl, lblTok, txtAdminToken, chk, picConnStatus, lblConnStatus, btnTestConnect})
        Me.Controls.Add(pnlConnection)
    End Sub

    ' ================================================================
    ' TAB 1 : GÉNÉRER UNE LICENCE
    ' ================================================================
    Private Sub BuildGenerateTab()
        ' Two side-by-side cards: the input form on the left, and the generated key with the
        ' session history on the right.
        Dim pnlForm As Panel = MakeCard(New Point(20, 16), New Size(460, 380))
        Dim pnlHist As Panel = MakeCard(New Point(496, 16), New Size(440, 380))

        Dim lbl = New Label With {.Text = "Nouvelle licence", .Font = New Font("Segoe UI", 12F, FontStyle.Bold), .ForeColor = CLR_NAVY, .AutoSize = True, .Location = New Point(16, 14)}
        txtGenName = MakeField(pnlForm, "Nom du client *", New Point(16, 48), 390, "")
        txtGenEmail = MakeField(pnlForm, "Email du client", New Point(16, 106), 390, "client@exemple.com")

        Dim lblId = New Label With {.Text = "ID client (auto si 0) :", .AutoSize = True, .Location = New Point(16, 162), .ForeColor = Color.FromArgb(55, 65, 81), .Font = New Font("Segoe UI", 8.5F, FontStyle.Bold)}
        ' The value is sent unchanged as customer_id, for example "0" at its default. The ID shown
        ' in the result is the customer_id returned by the server, not this value.
        nudGenId = New NumericUpDown With {.Location = New Point(16, 182), .Size = New Size(140, 28), .Minimum = 0, .Maximum = 16777215, .Value = 0, .Font = New Font("Segoe UI", 10F)}

        Dim lblTyp = New Label With {.Text = "Type de licence :", .AutoSize = True, .Location = New Point(168, 162), .ForeColor = Color.FromArgb(55, 65, 81), .Font = New Font("Segoe UI", 8.5F, FontStyle.Bold)}
        cboGenType = New ComboBox With {.Location = New Point(168, 182), .Size = New Size(240, 28), .DropDownStyle = ComboBoxStyle.DropDownList, .Font = New Font("Segoe UI", 10F)}
        cboGenType.Items.AddRange({"Périodique (durée limitée)", "Définitive (permanente)"})
        cboGenType.SelectedIndex = 0
        ' Duration only applies to index 0, the periodic type. When it is disabled, its selected
        ' index still feeds duration_days in the create request.
        AddHandler cboGenType.SelectedIndexChanged, Sub(s, e) cboDuration.Enabled = (cboGenType.SelectedIndex = 0)

        Dim lblDur = New Label With {.Text = "Durée :", .AutoSize = True, .Location = New Point(16, 222), .ForeColor = Color.FromArgb(55, 65, 81), .Font = New Font("Segoe UI", 8.5F, FontStyle.Bold)}
        cboDuration = New ComboBox With {.Location = New Point(16, 242), .Size = New Size(200, 28), .DropDownStyle = ComboBoxStyle.DropDownList, .Font = New Font("Segoe UI", 10F)}
        ' Item order must match the durations array in BtnGenerate_Click, which maps index to
        ' days. For example, index 2 gives 180.
        cboDuration.Items.AddRange({"30 jours — 1 mois", "90 jours — 3 mois", "180 jours — 6 mois",
                                    "365 jours — 1 an", "730 jours — 2 ans", "1095 jours — 3 ans"})
        ' Index 3 maps to 365 days in the durations array.
        cboDuration.SelectedIndex = 3

        Dim lblNotes = New Label With {.Text = "Notes internes :", .AutoSize = True, .Location = New Point(16, 282), .ForeColor = Color.FromArgb(55, 65, 81), .Font = New Font("Segoe UI", 8.5F, FontStyle.Bold)}
        txtNotes = New TextBox With {.Location = New Point(16, 302), .Size = New Size(390, 28), .AccessibleDescription = "Optionnel — note interne…", .Font = New Font("Segoe UI", 9F)}

        btnGenerate = New Button With {.Text = "🔑  GÉNÉRER LA LICENCE", .Location = New Point(16, 340), .Size = New Size(390, 44), .Font = New Font("Segoe UI", 11F, FontStyle.Bold), .BackColor = CLR_NAVY, .ForeColor = CLR_WHITE, .FlatStyle = FlatStyle.Flat, .Cursor = Cursors.Hand}
        btnGenerate.FlatAppearance.BorderSize = 0
        AddHandler btnGenerate.Click, AddressOf BtnGenerate_Click

        ' The name and email fields are missing from this list because MakeField already added
        ' their label and box to pnlForm.
        pnlForm.Controls.AddRange({lbl, lblId, nudGenId, lblTyp, cboGenType, lblDur, cboDuration, lblNotes, txtNotes, btnGenerate})
        tabGenerate.Controls.Add(pnlForm)

        Dim lblKeyTitle = New Label With {.Text = "Clé générée", .Font = New Font("Segoe UI", 12F, FontStyle.Bold), .ForeColor = CLR_NAVY, .AutoSize = True, .Location = New Point(16, 14)}
        ' Hidden until the first successful creation makes it visible. It then stays visible and
        ' shows the latest key.
        pnlKeyResult = New Panel With {.Location = New Point(16, 50), .Size = New Size(410, 160), .BackColor = Color.FromArgb(239, 246, 255), .BorderStyle = BorderStyle.FixedSingle, .Visible = False}
        lblKeyValue = New Label With {.Text = "", .Font = New Font("Courier New", 16F, FontStyle.Bold), .ForeColor = CLR_NAVY, .TextAlign = ContentAlignment.MiddleCenter, .Dock = DockStyle.None, .AutoSize = False, .Location = New Point(0, 36), .Size = New Size(408, 40)}
        lblKeyInfo = New Label With {.Text = "", .Font = New Font("Segoe UI", 9F), .ForeColor = Color.FromArgb(75, 85, 99), .TextAlign = ContentAlignment.MiddleCenter, .AutoSize = False, .Location = New Point(0, 80), .Size = New Size(408, 52)}
        btnCopyKey = New Button With {.Text = "📋  Copier la clé", .Location = New Point(120, 126), .Size = New Size(170, 28), .FlatStyle = FlatStyle.Flat, .BackColor = CLR_GREEN, .ForeColor = CLR_WHITE, .Font = New Font("Segoe UI", 9F, FontStyle.Bold), .Cursor = Cursors.Hand}
        btnCopyKey.FlatAppearance.BorderSize = 0
        ' Copies the key currently shown. Each click creates its own two-second timer, which
        ' restores the caption and stops itself on its first tick.
        AddHandler btnCopyKey.Click, Sub(s, e)
                                         Clipboard.SetText(lblKeyValue.Text)
                                         btnCopyKey.Text = "✅ Copié !"
                                         Dim t = New System.Windows.Forms.Timer With {.Interval = 2000}
                                         AddHandler t.Tick, Sub(ts, te)
                                                                btnCopyKey.Text = "📋  Copier la clé"
                                                                CType(ts, System.Windows.Forms.Timer).Stop()
                                                            End Sub
                                         t.Start()
                                     End Sub
        pnlKeyResult.Controls.AddRange({lblKeyValue, lblKeyInfo, btnCopyKey})

        Dim lblHist = New Label With {.Text = "Historique session :", .Font = New Font("Segoe UI", 8.5F, FontStyle.Bold), .ForeColor = Color.Gray, .AutoSize = True, .Location = New Point(16, 226)}
        ' Kept only as a local variable. BtnGenerate_Click finds it again by the name
        ' "lstHistory", so the name is the only link between them.
        Dim lstHist = New ListBox With {.Name = "lstHistory", .Location = New Point(16, 246), .Size = New Size(410, 130), .Font = New Font("Courier New", 9F), .ForeColor = CLR_NAVY, .BorderStyle = BorderStyle.FixedSingle}
        pnlHist.Controls.AddRange({lblKeyTitle, pnlKeyResult, lblHist, lstHist})
        tabGenerate.Controls.Add(pnlHist)
    End Sub

    ' ================================================================
    ' TAB 2 : GÉRER LES LICENCES
    ' ================================================================
    Private Sub BuildManageTab()
        Dim pnlTool = New Panel With {.Height = 52, .Dock = DockStyle.Top,
                                      .BackColor = CLR_BG, .Padding = New Padding(0)}

        txtSearch = New TextBox With {.Location = New Point(16, 14), .Size = New Size(280, 28), .Font = New Font("Segoe UI", 10F), .AccessibleDescription = "🔍  Rechercher clé, client, email…"}
        ' Enter runs the same path as the search button, which resets paging to page 1 before
        ' loading.
        AddHandler txtSearch.KeyDown, Sub(s, e)
                                          If e.KeyCode = Keys.Enter Then BtnSearch_Click(s, EventArgs.Empty)
                                      End Sub

        Dim lblF = New Label With {.Text = "Filtre :", .AutoSize = True, .Location = New Point(310, 18), .Font = New Font("Segoe UI", 9F, FontStyle.Bold), .ForeColor = CLR_NAVY}
        cboFilter = New ComboBox With {.Location = New Point(358, 14), .Size = New Size(160, 28), .DropDownStyle = ComboBoxStyle.DropDownList, .Font = New Font("Segoe UI", 9F)}
        ' Item order must match the filters array in LoadLicensesAsync, which maps index to the
        ' API value. For example, index 3 gives "expired".
        cboFilter.Items.AddRange({"Toutes", "Actives", "Révoquées", "Expirées", "Non activées"})
        cboFilter.SelectedIndex = 0

        btnSearch = New Button With {.Text = "Chercher", .Location = New Point(530, 13), .Size = New Size(90, 28), .BackColor = CLR_NAVY, .ForeColor = CLR_WHITE, .FlatStyle = FlatStyle.Flat, .Font = New Font("Segoe UI", 9F, FontStyle.Bold), .Cursor = Cursors.Hand}
        btnSearch.FlatAppearance.BorderSize = 0
        AddHandler btnSearch.Click, AddressOf BtnSearch_Click

        btnRefresh = New Button With {.Text = "↻ Actualiser", .Location = New Point(630, 13), .Size = New Size(100, 28), .BackColor = CLR_WHITE, .ForeColor = CLR_NAVY, .FlatStyle = FlatStyle.Flat, .Font = New Font("Segoe UI", 9F), .Cursor = Cursors.Hand}
        btnRefresh.FlatAppearance.BorderColor = Color.LightGray
        ' Unlike a search, a refresh keeps the current page, filter and search text. The load runs
        ' on a thread-pool thread through LoadLicenses.
        AddHandler btnRefresh.Click, Sub(s, e) LoadLicenses()

        pnlTool.Controls.AddRange({txtSearch, lblF, cboFilter, btnSearch, btnRefresh})
        tabManage.Controls.Add(pnlTool)

        ' DataGridView
        dgvLicenses = New DataGridView With {
            .Dock = DockStyle.Fill, .BackgroundColor = CLR_WHITE, .BorderStyle = BorderStyle.None,
            .RowHeadersVisible = False, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .ReadOnly = True, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None,
            .Font = New Font("Segoe UI", 9F), .GridColor = Color.FromArgb(226, 232, 240),
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing,
            .ColumnHeadersHeight = 36
        }
        dgvLicenses.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(248, 250, 252)
        dgvLicenses.ColumnHeadersDefaultCellStyle.ForeColor = Color.FromArgb(100, 116, 139)
        dgvLicenses.ColumnHeadersDefaultCellStyle.Font = New Font("Segoe UI", 8.5F, FontStyle.Bold)
        dgvLicenses.DefaultCellStyle.SelectionBackColor = Color.FromArgb(219, 234, 254)
        dgvLicenses.DefaultCellStyle.SelectionForeColor = CLR_NAVY
        dgvLicenses.DefaultCellStyle.Padding = New Padding(4, 0, 4, 0)
        dgvLicenses.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(249, 250, 251)

        ' Column order must match the argument order of Rows.Add in LoadLicensesAsync. "colKey" is
        ' also looked up by name in the double-click handler.
        AddDgvColumn(dgvLicenses, "colId", "#", 44, True)
        AddDgvColumn(dgvLicenses, "colKey", "Clé de licence", 218, False)
        AddDgvColumn(dgvLicenses, "colType", "Type", 100, True)
        AddDgvColumn(dgvLicenses, "colClient", "Client", 160, False)
        AddDgvColumn(dgvLicenses, "colExpiry", "Expiration", 108, True)
        AddDgvColumn(dgvLicenses, "colDays", "Jours rest.", 86, True)
        AddDgvColumn(dgvLicenses, "colStatus", "Statut", 100, True)
        AddDgvColumn(dgvLicenses, "colActive", "Machine", 80, True)
        AddDgvColumn(dgvLicenses, "colDate", "Créée le", 90, True)

        AddHandler dgvLicenses.SelectionChanged, AddressOf DgvLicenses_SelectionChanged
        AddHandler dgvLicenses.CellDoubleClick, AddressOf DgvLicenses_CellDoubleClick

        ' Actions
        Dim pnlAct = New Panel With {.Height = 52, .Dock = DockStyle.Bottom, .BackColor = Color.White, .Padding = New Padding(0)}
        pnlAct.Controls.Add(New Panel With {.Dock = DockStyle.Top, .Height = 1, .BackColor = Color.FromArgb(226, 232, 240)})

        ' MakeActionBtn creates these disabled. Only UpdateActionButtons enables them, once a row
        ' is selected and the connection is up.
        btnRevoke = MakeActionBtn("🚫  Révoquer", CLR_AMBER, New Point(16, 12))
        btnReactivate = MakeActionBtn("✅  Réactiver", CLR_GREEN, New Point(134, 12))
        btnDelete = MakeActionBtn("🗑  Supprimer", CLR_RED, New Point(252, 12))
        AddHandler btnRevoke.Click, AddressOf BtnRevoke_Click
        AddHandler btnReactivate.Click, AddressOf BtnReactivate_Click
        AddHandler btnDelete.Click, AddressOf BtnDelete_Click

        ' The paging buttons also start disabled. Only a successful list load sets their Enabled
        ' state, from _currentPage and _totalPages.
        btnPrevPage = MakeActionBtn("◀ Préc.", CLR_NAVY, New Point(390, 12)) : btnPrevPage.Size = New Size(80, 28)
        lblPaging = New Label With {.Text = "Page 1/1", .Location = New Point(476, 16), .AutoSize = True, .Font = New Font("Segoe UI", 9F, FontStyle.Bold), .ForeColor = CLR_NAVY}
        btnNextPage = MakeActionBtn("Suiv. ▶", CLR_NAVY, New Point(554, 12)) : btnNextPage.Size = New Size(80, 28)

        ' The lower bound of 1 stops the request from asking for page 0.
        AddHandler btnPrevPage.Click, Sub(s, e)
                                          If _currentPage > 1 Then
                                              _currentPage -= 1
                                              LoadLicenses()
                                          End If
                                      End Sub
        AddHandler btnNextPage.Click, Sub(s, e)
                                          ' The upper bound comes from the last "pages" value the
                                          ' server returned.
                                          If _currentPage < _totalPages Then
                                              _currentPage += 1
                                              LoadLicenses()
                                          End If
                                      End Sub

        pnlAct.Controls.AddRange({btnRevoke, btnReactivate, btnDelete, btnPrevPage, lblPaging, btnNextPage})
        tabManage.Controls.Add(pnlAct)
        tabManage.Controls.Add(dgvLicenses)
        ' Sets the z-order of the three children, which WinForms uses to decide the order in which
        ' Dock layout is applied.
        tabManage.Controls.SetChildIndex(pnlTool, 0)
        tabManage.Controls.SetChildIndex(dgvLicenses, 1)
        tabManage.Controls.SetChildIndex(pnlAct, 2)

        ' Applies the initial state. No row is selected and the form is not connected, so all
        ' three action buttons stay disabled.
        UpdateActionButtons()
    End Sub

    ' ================================================================
    ' FONCTION : Message d'erreur de connexion
    ' ================================================================
    Private Sub ShowConnError(msg As String)
        ' Reverts to the disconnected state and repaints the dot grey. This leaves create, reload
        ' and CheckConnected blocked until the next successful ping.
        _isConnected = False
        picConnStatus.Invalidate()
        lblConnStatus.Text = "Déconnecté"
        lblConnStatus.ForeColor = CLR_RED
        SetStatus("❌ Connexion échouée : " & msg, CLR_RED)
    End Sub

    ' ================================================================
    ' EVENTS : GRILLE
    ' ================================================================
    Private Sub DgvLicenses_SelectionChanged(sender As Object, e As EventArgs)
        ' Reset first, so an empty selection or a row without a Tag leaves the id at 0.
        _selectedId = 0
        If dgvLicenses.SelectedRows.Count > 0 Then
            Dim tag = dgvLicenses.SelectedRows(0).Tag
            ' The Tag is the licence id that LoadLicensesAsync stored when it added the row.
            If tag IsNot Nothing Then _selectedId = CInt(tag)
        End If
        UpdateActionButtons()
    End Sub

    ''' <summary>
    ''' Double-clicking any cell of a data row copies that row's licence key, not the clicked cell's
    ''' value.
    ''' </summary>
    Private Sub DgvLicenses_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs)
        ' A double-click on the column header reports RowIndex -1, which is ignored here.
        If e.RowIndex < 0 Then Return
        Dim row = dgvLicenses.Rows(e.RowIndex)
        Dim key = If(row.Cells("colKey").Value?.ToString(), "")
        If Not String.IsNullOrEmpty(key) Then
            Clipboard.SetText(key)
            SetStatus($"✅ Clé copiée dans le presse-papier : {key}", CLR_GREEN)
        End If
    End Sub

    ' ================================================================
    ' CONFIGURATION
    ' ================================================================
    Private Sub SaveSettings()
        Try
            ' CreateSubKey opens the key under HKCU, or creates it if missing. Only a successful
            ' ping calls this, so a URL and token are stored only after the server has accepted
            ' them. Any registry failure is ignored.
            Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\BrasavanPrint\Admin")
                key.SetValue("ServerUrl", txtServerUrl.Text.Trim())
                key.SetValue("AdminToken", txtAdminToken.Text.Trim())
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads the URL and token stored by SaveSettings. A missing key or missing value leaves the
    ''' matching box empty, and registry errors are ignored.
    ''' </summary>
    Private Sub LoadSettings()
        Try
            Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\BrasavanPrint\Admin")
                If key IsNot Nothing Then
                    Dim url = key.GetValue("ServerUrl")
                    Dim tok = key.GetValue("AdminToken")
                    If url IsNot Nothing Then txtServerUrl.Text = url.ToString()
                    If tok IsNot Nothing Then txtAdminToken.Text = tok.ToString()
                End If
            End Using
        Catch
        End Try
        ' Sans URL enregistrée, on part de l'adresse du serveur de licence (My.Settings).
        If txtServerUrl.Text = "" Then txtServerUrl.Text = My.Settings.LicenseServerUrl & "admin.php"
    End Sub

    ' ================================================================
    ' HELPERS UI
    ' ================================================================
    Private Function MakeCard(loc As Point, sz As Size) As Panel
        ' The card itself has no border. The Paint handler draws a one-pixel frame around the
        ' client area on every repaint.
        Dim p As New Panel With {.Location = loc, .Size = sz, .BackColor = CLR_WHITE, .BorderStyle = BorderStyle.None}
        AddHandler p.Paint, Sub(s, ev)
                                ControlPaint.DrawBorder(ev.Graphics, CType(s, Panel).ClientRectangle,
                                                        Color.FromArgb(226, 232, 240), ButtonBorderStyle.Solid)
                            End Sub
        Return p
    End Function

    ''' <summary>
    ''' Adds a label at loc and a text box 20 px below it to parent, then returns the box so the
    ''' caller can keep a reference. For example, loc (16,48) puts the box at (16,68).
    ''' </summary>
    Private Function MakeField(parent As Panel, label As String, loc As Point, w As Integer,
                                Optional placeholder As String = "") As TextBox
        Dim lbl = New Label With {.Text = label, .AutoSize = True, .Location = New Point(loc.X, loc.Y),
                                  .Font = New Font("Segoe UI", 8.5F, FontStyle.Bold),
                                  .ForeColor = Color.FromArgb(55, 65, 81)}
        Dim txt = New TextBox With {.Location = New Point(loc.X, loc.Y + 20), .Size = New Size(w, 28),
                                    .Font = New Font("Segoe UI", 10F), .AccessibleDescription = placeholder}
        parent.Controls.AddRange({lbl, txt})
        Return txt
    End Function

    ''' <summary>
    ''' Action buttons start disabled at 110x28. The paging buttons are resized to 80 px wide
    ''' afterwards.
    ''' </summary>
    Private Function MakeActionBtn(text As String, bg As Color, loc As Point) As Button
        Dim b = New Button With {.Text = text, .Location = loc, .Size = New Size(110, 28),
                                 .BackColor = bg, .ForeColor = CLR_WHITE, .FlatStyle = FlatStyle.Flat,
                                 .Font = New Font("Segoe UI", 8.5F, FontStyle.Bold),
                                 .Cursor = Cursors.Hand, .Enabled = False}
        b.FlatAppearance.BorderSize = 0
        Return b
    End Function

    ''' <summary>
    ''' Writes to the status bar. Calls from LoadLicensesAsync are wrapped in Invoke because that
    ''' method can run off the UI thread.
    ''' </summary>
    Private Sub SetStatus(msg As String, c As Color)
        lblStatusMsg.Text = msg : lblStatusMsg.ForeColor = c
    End Sub

    ''' <summary>
    ''' Revoke, reactivate and delete share one rule: a positive selected id and an active
    ''' connection.
    ''' </summary>
    Private Sub UpdateActionButtons()
        Dim [on] = _selectedId > 0 AndAlso _isConnected
        btnRevoke.Enabled = [on] : btnReactivate.Enabled = [on] : btnDelete.Enabled = [on]
    End Sub

    ''' <summary>
    ''' Shows a warning and returns False when no ping has succeeded yet. Only BtnGenerate_Click
    ''' uses this check.
    ''' </summary>
    Private Function CheckConnected() As Boolean
        If Not _isConnected Then
            MessageBox.Show("Connectez-vous d'abord au serveur (bouton 🔗 Tester).",
                            "Non connecté", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Creates a read-only text column. When center is True, its cells are centred.
    ''' </summary>
    Private Shared Sub AddDgvColumn(dgv As DataGridView, name As String, header As String, w As Integer, center As Boolean)
        Dim col = New DataGridViewTextBoxColumn With {.Name = name, .HeaderText = header, .Width = w, .ReadOnly = True}
        If center Then col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgv.Columns.Add(col)
    End Sub

    ''' <summary>
    ''' Returns an empty string when the property is missing or is not a JSON string, JSON null
    ''' included. A null expiry_date therefore becomes "" and is later shown as permanent.
    ''' </summary>
    Private Shared Function GetStr(el As JsonElement, prop As String) As String
        Dim v As JsonElement = Nothing
        If el.TryGetProperty(prop, v) AndAlso v.ValueKind = JsonValueKind.String Then
            Return v.GetString()
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns 0 when the property is missing or is not a JSON number. GetInt32 throws for numbers
    ''' that do not fit an Int32, and callers' Catch blocks handle that.
    ''' </summary>
    Private Shared Function GetInt(el As JsonElement, prop As String) As Integer
        Dim v As JsonElement = Nothing
        If el.TryGetProperty(prop, v) AndAlso v.ValueKind = JsonValueKind.Number Then
            Return v.GetInt32()
        End If
        Return 0
    End Function

    ' ================================================================
    ' LOGIQUE : TEST DE CONNEXION
    ' ================================================================
    Private Async Sub BtnTestConnect_Click(sender As Object, e As EventArgs)
        ' Disabled during the await, so a second click cannot start another ping while the first
        ' is in flight.
        btnTestConnect.Enabled = False
        btnTestConnect.Text = "…"
        SetStatus("Test de connexion en cours…", Color.Gray)

        Try
            ' The parameter dictionary is empty, so CallApi adds "ping" as the action field.
            Dim resp = Await CallApi("ping", New Dictionary(Of String, String))
            Dim success As Boolean = False
            Dim tmp As JsonElement = Nothing
            ' A missing "success" property counts as failure. A non-boolean value makes GetBoolean
            ' throw, which the Catch turns into a connection error.
            If resp.TryGetProperty("success", tmp) Then success = tmp.GetBoolean()

            If success Then
                _isConnected = True
                picConnStatus.Invalidate()
                lblConnStatus.Text = "Connecté"
                lblConnStatus.ForeColor = CLR_GREEN
                Dim ver As String = ""
                ' Version and licence count are optional fields; when absent, they fall back to an
                ' empty string and 0 in the message.
                If resp.TryGetProperty("mysql_version", tmp) Then ver = tmp.GetString()
                Dim cnt As Integer = 0
                If resp.TryGetProperty("total_licenses", tmp) Then cnt = tmp.GetInt32()
                SetStatus($"✅ Connecté — MySQL {ver} — {cnt} licence(s) en base", CLR_GREEN)
                lblStatsCounts.Text = $"Licences en base : {cnt}"
                ' Settings are saved only after a successful ping. The grid is then filled on a
                ' background thread.
                SaveSettings()
                LoadLicenses()
            Else
                Dim msg As String = "Échec"
                If resp.TryGetProperty("message", tmp) Then msg = tmp.GetString()
                ShowConnError(msg)
            End If

        Catch ex As Exception
            ShowConnError(ex.Message)
        End Try

        ' Reached on both success and failure, because the Catch does not rethrow. The button
        ' therefore always comes back.
        btnTestConnect.Enabled = True
        btnTestConnect.Text = "🔗 Tester"
    End Sub

    ' ================================================================
    ' LOGIQUE : GÉNÉRER UNE LICENCE
    ' ================================================================
    Private Async Sub BtnGenerate_Click(sender As Object, e As EventArgs)
        ' The one creation precondition besides the name: a successful ping must have happened in
        ' this session.
        If Not CheckConnected() Then Return

        Dim custName As String = txtGenName.Text.Trim()
        If String.IsNullOrEmpty(custName) Then
            MessageBox.Show("Le nom du client est obligatoire.", "Champ requis",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtGenName.Focus()
            Return
        End If

        btnGenerate.Enabled = False
        btnGenerate.Text = "⏳ Génération en cours…"
        SetStatus("Génération de la licence sur le serveur LWS…", Color.Gray)

        ' The order must match the cboDuration items. SelectedIndex is clamped, so 3 gives 365 and
        ' -1 falls back to index 0, which is 30.
        Dim durations() As Integer = {30, 90, 180, 365, 730, 1095}
        Dim days As Integer = durations(Math.Max(0, Math.Min(cboDuration.SelectedIndex, durations.Length - 1)))
        ' Index 1 sends "definitive". Every other index, including -1, sends "periodic".
        Dim licType = If(cboGenType.SelectedIndex = 1, "definitive", "periodic")

        ' "action" is included here, so CallApi keeps it as is and only adds the admin token.
        Dim p As New Dictionary(Of String, String) From {
            {"action", "create"},
            {"customer_name", custName},
            {"customer_email", txtGenEmail.Text.Trim()},
            {"customer_id", nudGenId.Value.ToString()},
            {"license_type", licType},
            {"duration_days", days.ToString()},
            {"notes", txtNotes.Text.Trim()}
        }

        Try
            Dim resp = Await CallApi("create", p)
            Dim success As Boolean = False
            Dim tmp As JsonElement = Nothing
            If resp.TryGetProperty("success", tmp) Then success = tmp.GetBoolean()

            If success Then
                Dim licKey As String = ""
                ' A missing key leaves licKey empty. Success is still reported and an empty key is
                ' shown.
                If resp.TryGetProperty("license_key", tmp) Then licKey = tmp.GetString()
                Dim expStr As String = "Permanente"
                ' A missing or null expiry_date leaves "Permanente". A string is parsed with the
                ' current culture and redisplayed as day/month/year; an unparseable string also
                ' leaves "Permanente".
                If resp.TryGetProperty("expiry_date", tmp) AndAlso tmp.ValueKind <> JsonValueKind.Null Then
                    Dim dt As DateTime = DateTime.MinValue
                    If DateTime.TryParse(tmp.GetString(), dt) Then expStr = dt.ToString("dd/MM/yyyy")
                End If
                Dim cid As Integer = 0
                If resp.TryGetProperty("customer_id", tmp) Then cid = tmp.GetInt32()

                lblKeyValue.Text = licKey
                lblKeyInfo.Text = $"Client : {custName}   |   Type : {If(licType = "definitive", "Définitive", "Périodique")}" & vbCrLf &
                                  $"Expiration : {expStr}   |   ID client : {cid}"
                pnlKeyResult.Visible = True

                tabGenerate.Controls.Find("lstHistory", True)
                ' Looks one level into each panel of the tab for the ListBox named "lstHistory".
                ' Insert(0) keeps the newest key at the top.
                For Each ctrl As Control In tabGenerate.Controls
                    If TypeOf ctrl Is Panel Then
                        For Each h As Control In ctrl.Controls
                            If TypeOf h Is ListBox AndAlso h.Name = "lstHistory" Then
                                CType(h, ListBox).Items.Insert(0, $"{licKey}  ({custName})")
                            End If
                        Next
                    End If
                Next

                SetStatus($"✅ Licence créée : {licKey}", CLR_GREEN)
                ' Input is cleared only on success. Type and duration stay selected for the next
                ' key, and a failure leaves everything in place for a retry.
                txtGenName.Clear() : txtGenEmail.Clear() : nudGenId.Value = 0 : txtNotes.Clear()
            Else
                Dim msg As String = "Erreur inconnue"
                If resp.TryGetProperty("message", tmp) Then msg = tmp.GetString()
                SetStatus("❌ " & msg, CLR_RED)
                MessageBox.Show(msg, "Erreur génération", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            ' Network and parse errors reach only the status bar, with no dialog. The form keeps
            ' its input.
            SetStatus("❌ Erreur réseau : " & ex.Message, CLR_RED)
        End Try

        btnGenerate.Enabled = True
        btnGenerate.Text = "🔑  GÉNÉRER LA LICENCE"
    End Sub

    ' ================================================================
    ' LOGIQUE : CHARGER LES LICENCES
    ' ================================================================
    Private Async Sub BtnSearch_Click(sender As Object, e As EventArgs)
        ' A new search always starts from page 1. Otherwise a higher page left over from an
        ' earlier result could fall past the end of the new one.
        _currentPage = 1
        Await LoadLicensesAsync()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread when called from search or DoAction, and on a thread-pool thread when
    ''' called through LoadLicenses. Every control access therefore goes through Invoke. It returns
    ''' without doing anything while not connected.
    ''' </summary>
    Private Async Function LoadLicensesAsync() As Task
        If Not _isConnected Then Return

        ' The order must match cboFilter's items. An index of -1 is clamped to 0, which sends
        ' "all".
        Dim filters() As String = {"all", "active", "revoked", "expired", "not_activated"}
        Dim filterIdx As Integer = 0
        Invoke(Sub() filterIdx = Math.Max(0, cboFilter.SelectedIndex))

        ' Page size is fixed at 25. The search value is a placeholder that is overwritten on the
        ' UI thread on the next line.
        Dim params = New Dictionary(Of String, String) From {
            {"action", "list"},
            {"page", _currentPage.ToString()},
            {"per_page", "25"},
            {"search", ""},
            {"filter", filters(filterIdx)}
        }
        Invoke(Sub() params("search") = txtSearch.Text.Trim())

        Try
            Dim resp = Await CallApi("list", params)
            Dim success As Boolean = False
            Dim el As JsonElement = Nothing
            If resp.TryGetProperty("success", el) Then success = el.GetBoolean()

            ' On failure, the old rows and the paging labels stay as they were.
            If Not success Then
                Dim msg As String = "Erreur"
                If resp.TryGetProperty("message", el) Then msg = el.GetString()
                Invoke(Sub() SetStatus("❌ " & msg, CLR_RED))
                Return
            End If

            ' If "pages" is missing, the previous page count is kept.
            If resp.TryGetProperty("pages", el) Then _totalPages = el.GetInt32()

            Dim total As Integer = 0
            If resp.TryGetProperty("total", el) Then total = el.GetInt32()

            ' The grid is cleared only after a successful response, just before the new rows are
            ' added.
            Invoke(Sub()
                       dgvLicenses.Rows.Clear()
                       lblPaging.Text = $"Page {_currentPage}/{_totalPages}"
                       btnPrevPage.Enabled = (_currentPage > 1)
                       btnNextPage.Enabled = (_currentPage < _totalPages)
                       lblStatsCounts.Text = $"Total : {total} licence(s)"
                       SetStatus($"✅ {total} licence(s) chargée(s).", CLR_GREEN)
                   End Sub)

            Dim licences As JsonElement = Nothing
            If resp.TryGetProperty("licenses", licences) Then
                ' EnumerateArray throws if "licenses" is not an array. The outer Catch reports
                ' that as a loading error.
                For Each lic In licences.EnumerateArray()
                    Dim id = GetInt(lic, "id")
                    Dim licKey = GetStr(lic, "license_key")
                    Dim licTyp = GetStr(lic, "license_type")
                    Dim clientN = GetStr(lic, "customer_name")
                    Dim expDate = GetStr(lic, "expiry_date")
                    Dim status = GetStr(lic, "status")
                    Dim daysRem As String = ""
                    Dim isActive As Boolean = False
                    Dim tmp As JsonElement = Nothing

                    ' A numeric value becomes "Nj", or "Nj exp." once the licence has passed its
                    ' expiry: -5 shows "5j exp." and 12 shows "12j". Without a number, a
                    ' definitive licence shows "∞" and any other licence stays blank.
                    If lic.TryGetProperty("days_remaining", tmp) AndAlso tmp.ValueKind = JsonValueKind.Number Then
                        Dim n = tmp.GetInt32()
                        daysRem = If(n < 0, $"{Math.Abs(n)}j exp.", $"{n}j")
                    ElseIf licTyp = "definitive" Then
                        daysRem = "∞"
                    End If

                    If lic.TryGetProperty("is_active", tmp) Then isActive = tmp.GetBoolean()

                    ' An unrecognised status keeps its raw server text.
                    Dim statusLbl As String = status
                    Select Case status
                        Case "active" : statusLbl = "✅ Active"
                        Case "revoked" : statusLbl = "🚫 Révoquée"
                        Case "expired" : statusLbl = "⌛ Expirée"
                        Case "expiring_soon" : statusLbl = "⚠ Expire bientôt"
                        Case "not_activated" : statusLbl = "⏳ En attente"
                    End Select

                    Dim lt = If(licTyp = "definitive", "Définitive", "Périodique")
                    ' An empty or null expiry date displays as permanent.
                    Dim expD = If(String.IsNullOrEmpty(expDate), "♾ Permanente", expDate)

                    ' Shows "✓ Liée" only when "is_activated" is true; a missing field leaves "—
                    ' Libre".
                    Dim actL = "— Libre"
                    If lic.TryGetProperty("is_activated", tmp) Then
                        If tmp.GetBoolean() Then actL = "✓ Liée"
                    End If

                    Dim dateC = GetStr(lic, "created_at")
                    ' Keeps the first ten characters, which is the date part of the timestamp. A
                    ' shorter value is shown unchanged.
                    Dim dateCs = If(dateC.Length >= 10, dateC.Substring(0, 10), dateC)

                    ' Each row is added through its own Invoke. The Tag stores the id that the
                    ' selection handler reads back into _selectedId.
                    Invoke(Sub()
                               Dim rIdx = dgvLicenses.Rows.Add(
                                   id, licKey, lt, clientN,
                                   expD, daysRem, statusLbl, actL, dateCs)
                               dgvLicenses.Rows(rIdx).Tag = id

                               ' Only revoked, expired and expiring-soon rows are coloured. Other
                               ' statuses keep the default text colour.
                               Select Case status
                                   Case "revoked" : dgvLicenses.Rows(rIdx).DefaultCellStyle.ForeColor = CLR_RED
                                   Case "expired" : dgvLicenses.Rows(rIdx).DefaultCellStyle.ForeColor = CLR_AMBER
                                   Case "expiring_soon" : dgvLicenses.Rows(rIdx).DefaultCellStyle.ForeColor = Color.FromArgb(161, 98, 7)
                               End Select
                           End Sub)
                Next
            End If

        Catch ex As Exception
            ' Errors go only to the status bar. If the failure happens during row filling, the
            ' rows added so far stay in the grid.
            Invoke(Sub() SetStatus("❌ Erreur chargement : " & ex.Message, CLR_RED))
        End Try
    End Function

    ' ================================================================
    ' LOGIQUE : ACTIONS (Révoquer, Réactiver, Supprimer)
    ' ================================================================
    Private Async Sub BtnRevoke_Click(sender As Object, e As EventArgs)
        ' The guard repeats the button-enabled rule in case the click arrives with no selection.
        If _selectedId <= 0 Then Return
        If MessageBox.Show("Révoquer cette licence ?", "Confirmation",
            MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        Await DoAction("revoke", _selectedId, "Licence révoquée.")
    End Sub

    ''' <summary>
    ''' Unlike revoke and delete, reactivation goes straight to the server without a confirmation
    ''' dialog.
    ''' </summary>
    Private Async Sub BtnReactivate_Click(sender As Object, e As EventArgs)
        If _selectedId <= 0 Then Return
        Await DoAction("reactivate", _selectedId, "Licence réactivée.")
    End Sub

    ''' <summary>
    ''' Asks for confirmation with a warning icon before calling the server's "delete" action.
    ''' </summary>
    Private Async Sub BtnDelete_Click(sender As Object, e As EventArgs)
        If _selectedId <= 0 Then Return
        If MessageBox.Show("⚠ Supprimer DÉFINITIVEMENT cette licence ?", "Confirmation",
            MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return
        Await DoAction("delete", _selectedId, "Licence supprimée.")
    End Sub

    ''' <summary>
    ''' Runs on the UI thread from the action buttons. On success it clears the selection and awaits
    ''' a reload of the current page with the same filter, so the grid shows the changed row.
    ''' </summary>
    Private Async Function DoAction(action As String, licId As Integer, successMsg As String) As Task
        Dim p As New Dictionary(Of String, String) From {
            {"action", action},
            {"license_id", licId.ToString()}
        }

        Try
            Dim resp = Await CallApi(action, p)
            Dim success As Boolean = False
            Dim tmp As JsonElement = Nothing
            If resp.TryGetProperty("success", tmp) Then success = tmp.GetBoolean()

            If success Then
                SetStatus("✅ " & successMsg, CLR_GREEN)
                ' Cleared before the reload, so the buttons are not left pointing at an id that a
                ' deletion may have removed.
                _selectedId = 0
                Await LoadLicensesAsync()
            Else
                Dim msg As String = "Erreur"
                If resp.TryGetProperty("message", tmp) Then msg = tmp.GetString()
                SetStatus("❌ " & msg, CLR_RED)
            End If

        Catch ex As Exception
            SetStatus("❌ Erreur : " & ex.Message, CLR_RED)
        End Try
    End Function

    ' ================================================================
    ' API CALL — Communication avec admin.php sur LWS
    ' ================================================================
    Private Async Function CallApi(action As String,
                                   params As Dictionary(Of String, String)) As Task(Of JsonElement)
        ' Reads the URL fresh on every call. An empty URL throws here, and every caller's Catch
        ' turns that into a status message.
        Dim serverUrl As String = txtServerUrl.Text.Trim()
        If String.IsNullOrEmpty(serverUrl) Then
            Throw New InvalidOperationException("URL du serveur non configurée.")
        End If

        ' A new client is created for each request and disposed after it. The 15-second timeout
        ' surfaces as an exception in the caller's Catch.
        Using client As New Net.Http.HttpClient()
            client.Timeout = TimeSpan.FromSeconds(15)
            client.DefaultRequestHeaders.Authorization =
                New Net.Http.Headers.AuthenticationHeaderValue("Bearer", txtAdminToken.Text.Trim())

            ' Copies the parameters so the caller's dictionary is left untouched. "action" is
            ' added only when absent, which in this form is just the ping.
            Dim finalParams As New Dictionary(Of String, String)(params)
            If Not finalParams.ContainsKey("action") Then finalParams("action") = action
            ' The token is sent twice: as a Bearer header and as the "admin_token" form field.
            finalParams("admin_token") = txtAdminToken.Text.Trim()

            Dim content As New Net.Http.FormUrlEncodedContent(finalParams)
            ' The HTTP status code is not checked. Any body is parsed as JSON, and a non-JSON body
            ' makes Parse throw.
            Dim resp = Await client.PostAsync(serverUrl, content)
            Dim jsonStr = Await resp.Content.ReadAsStringAsync()
            Dim doc = JsonDocument.Parse(jsonStr)
            ' Returns the root element. Callers read "success", "message" and action-specific
            ' fields from it.
            Return doc.RootElement
        End Using
    End Function

    ''' <summary>
    ''' Starts a load on a thread-pool thread and returns at once. Ping success, refresh and paging
    ''' call it, and any errors are handled inside LoadLicensesAsync.
    ''' </summary>
    Private Sub LoadLicenses()
        Task.Run(Async Function()
                     Await LoadLicensesAsync()
                 End Function)
    End Sub

End Class
