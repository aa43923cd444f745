Partial Class FrmAdminLicense
    Inherits Form

    Private pnlHeader As Panel
    Private pnlConnection As Panel
    Private tabMain As TabControl
    Private tabGenerate As TabPage
    Private tabManage As TabPage
    Private statusBar As StatusStrip
    Private lblStatusMsg As ToolStripStatusLabel
    Private lblStatsCounts As ToolStripStatusLabel
    Private txtServerUrl As TextBox
    Private txtAdminToken As TextBox
    Private btnTestConnect As Button
    Private picConnStatus As PictureBox
    Private lblConnStatus As Label
    Private txtGenName As TextBox
    Private txtGenEmail As TextBox
    Private nudGenId As NumericUpDown
    Private cboGenType As ComboBox
    Private cboDuration As ComboBox
    Private txtNotes As TextBox
    Private btnGenerate As Button
    Private pnlKeyResult As Panel
    Private lblKeyValue As Label
    Private btnCopyKey As Button
    Private lblKeyInfo As Label
    Private txtSearch As TextBox
    Private cboFilter As ComboBox
    Private btnSearch As Button
    Private btnRefresh As Button
    Private dgvLicenses As DataGridView
    Private btnRevoke As Button
    Private btnReactivate As Button
    Private btnDelete As Button
    Private lblPaging As Label
    Private btnPrevPage As Button
    Private btnNextPage As Button

    Private Sub InitializeComponent()
        Me.Text          = "BrasavanPrint — Gestionnaire de Licences (Admin)"
        Me.Size          = New Size(1020, 720)
        Me.MinimumSize   = New Size(900, 650)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.BackColor     = CLR_BG
        Me.Font          = New Font("Segoe UI", 9.5F)

        ' ── Header ────────────────────────────────────────────────
        pnlHeader = New Panel With {.Dock = DockStyle.Top, .Height = 64, .BackColor = CLR_NAVY}
        Dim lblTitle = New Label With {
            .Text = "BrasavanPrint  ·  Administration des Licences",
            .Font = New Font("Segoe UI", 14F, FontStyle.Bold),
            .ForeColor = CLR_WHITE, .AutoSize = True, .Location = New Point(20, 18)
        }
        Dim lblBadge = New Label With {
            .Text = "  ADMIN  ", .Font = New Font("Segoe UI", 9F, FontStyle.Bold),
            .ForeColor = CLR_NAVY, .BackColor = Color.FromArgb(96, 165, 250),
            .AutoSize = True, .Location = New Point(410, 22), .BorderStyle = BorderStyle.None
        }
        pnlHeader.Controls.AddRange({lblTitle, lblBadge})
        Me.Controls.Add(pnlHeader)

        BuildConnectionPanel()

        tabMain = New TabControl With {
            .Dock = DockStyle.Fill,
            .Font = New Font("Segoe UI", 10F, FontStyle.Bold),
            .Padding = New Point(12, 6)
        }
        tabGenerate = New TabPage With {.Text = "🔑  Générer une licence", .BackColor = CLR_BG}
        tabManage   = New TabPage With {.Text = "📋  Gérer les licences",   .BackColor = CLR_BG}
        tabMain.TabPages.AddRange({tabGenerate, tabManage})

        Dim pnlMain As New Panel With {.Dock = DockStyle.Fill, .Padding = New Padding(0)}
        pnlMain.Controls.Add(tabMain)
        Me.Controls.Add(pnlMain)

        BuildGenerateTab()
        BuildManageTab()

        statusBar = New StatusStrip With {.BackColor = CLR_NAVY}
        lblStatusMsg   = New ToolStripStatusLabel With {.Text = "Non connecté — configurez l'URL et le token, puis cliquez Tester.", .ForeColor = Color.FromArgb(180, 210, 240), .Spring = False}
        lblStatsCounts = New ToolStripStatusLabel With {.Text = "", .ForeColor = Color.FromArgb(180, 210, 240), .Alignment = ToolStripItemAlignment.Right}
        statusBar.Items.AddRange({lblStatusMsg, New ToolStripStatusLabel With {.Spring = True}, lblStatsCounts})
        Me.Controls.Add(statusBar)

        Me.Controls.SetChildIndex(pnlHeader,     2)
        Me.Controls.SetChildIndex(pnlConnection, 1)
        Me.Controls.SetChildIndex(pnlMain,       0)
        Me.Controls.SetChildIndex(statusBar,     3)
    End Sub

End Class
