<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmSync
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        PnlHeader = New Panel()
        lblTitre = New Label()
        lblSousTitre = New Label()
        lblCloudInfo = New Label()
        PnlStatut = New Panel()
        PnlConnexion = New Panel()
        picStatut = New PictureBox()
        lblStatutConnexion = New Label()
        lblDernierSync = New Label()
        PnlCompteurs = New Panel()
        PnlPush = New Panel()
        lblPushVal = New Label()
        lblPushLib = New Label()
        PnlPull = New Panel()
        lblPullVal = New Label()
        lblPullLib = New Label()
        PnlTotal = New Panel()
        lblTotalVal = New Label()
        lblTotalLib = New Label()
        PnlActions = New Panel()
        btnSyncNow = New Button()
        btnResetFromMySQL = New Button()
        btnForcePushAll = New Button()
        chkAutoSync = New CheckBox()
        PnlHistorique = New Panel()
        lblHistTitre = New Label()
        dgvHistorique = New DataGridView()
        PnlLog = New Panel()
        lblLogTitre = New Label()
        txtLog = New RichTextBox()
        btnEffacerLog = New Button()
        PnlHeader.SuspendLayout()
        PnlStatut.SuspendLayout()
        PnlConnexion.SuspendLayout()
        CType(picStatut, ComponentModel.ISupportInitialize).BeginInit()
        PnlCompteurs.SuspendLayout()
        PnlPush.SuspendLayout()
        PnlPull.SuspendLayout()
        PnlTotal.SuspendLayout()
        PnlActions.SuspendLayout()
        PnlHistorique.SuspendLayout()
        CType(dgvHistorique, ComponentModel.ISupportInitialize).BeginInit()
        PnlLog.SuspendLayout()
        SuspendLayout()
        ' 
        ' PnlHeader
        ' 
        PnlHeader.BackColor = Color.FromArgb(CByte(20), CByte(30), CByte(55))
        PnlHeader.Controls.Add(lblTitre)
        PnlHeader.Controls.Add(lblSousTitre)
        PnlHeader.Controls.Add(lblCloudInfo)
        PnlHeader.Dock = DockStyle.Top
        PnlHeader.Height = 100
        PnlHeader.Padding = New Padding(20, 8, 20, 6)
        ' 
        ' lblTitre
        ' 
        lblTitre.AutoSize = False
        lblTitre.Dock = DockStyle.Top
        lblTitre.Font = New Font("Segoe UI", 16F, FontStyle.Bold)
        lblTitre.ForeColor = Color.White
        lblTitre.Height = 34
        lblTitre.Padding = New Padding(0, 6, 0, 0)
        lblTitre.Text = "☁  Synchronisation Cloud"
        ' 
        ' lblSousTitre
        ' 
        lblSousTitre.AutoSize = False
        lblSousTitre.Dock = DockStyle.Top
        lblSousTitre.Font = New Font("Segoe UI", 9F)
        lblSousTitre.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        lblSousTitre.Height = 20
        lblSousTitre.Text = "Sauvegarde bidirectionnelle SQLite ↔ MySQL"
        ' 
        ' lblCloudInfo
        ' 
        lblCloudInfo.AutoSize = False
        lblCloudInfo.Dock = DockStyle.Top
        lblCloudInfo.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblCloudInfo.ForeColor = Color.FromArgb(CByte(100), CByte(120), CByte(160))
        lblCloudInfo.Height = 22
        lblCloudInfo.Name = "lblCloudInfo"
        lblCloudInfo.Text = "Serveur : non configuré"
        ' 
        ' PnlStatut
        ' 
        PnlStatut.BackColor = Color.FromArgb(CByte(22), CByte(33), CByte(62))
        PnlStatut.Controls.Add(PnlConnexion)
        PnlStatut.Controls.Add(lblDernierSync)
        PnlStatut.Dock = DockStyle.Top
        PnlStatut.Height = 60
        PnlStatut.Padding = New Padding(20, 0, 20, 0)
        ' 
        ' PnlConnexion
        ' 
        PnlConnexion.BackColor = Color.Transparent
        PnlConnexion.Controls.Add(picStatut)
        PnlConnexion.Controls.Add(lblStatutConnexion)
        PnlConnexion.Dock = DockStyle.Left
        PnlConnexion.Width = 280
        ' 
        ' picStatut
        ' 
        picStatut.BackColor = Color.Transparent
        picStatut.Location = New Point(0, 22)
        picStatut.Size = New Size(16, 16)
        ' 
        ' lblStatutConnexion
        ' 
        lblStatutConnexion.AutoSize = False
        lblStatutConnexion.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        lblStatutConnexion.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        lblStatutConnexion.Location = New Point(22, 16)
        lblStatutConnexion.Size = New Size(250, 28)
        lblStatutConnexion.Text = "Vérification..."
        ' 
        ' lblDernierSync
        ' 
        lblDernierSync.AutoSize = False
        lblDernierSync.Dock = DockStyle.Fill
        lblDernierSync.Font = New Font("Segoe UI", 9F)
        lblDernierSync.ForeColor = Color.FromArgb(CByte(100), CByte(120), CByte(160))
        lblDernierSync.TextAlign = ContentAlignment.MiddleRight
        lblDernierSync.Text = "Dernier sync : —"
        ' 
        ' PnlCompteurs
        ' 
        PnlCompteurs.BackColor = Color.FromArgb(CByte(15), CByte(23), CByte(42))
        PnlCompteurs.Controls.Add(PnlPush)
        PnlCompteurs.Controls.Add(PnlPull)
        PnlCompteurs.Controls.Add(PnlTotal)
        PnlCompteurs.Dock = DockStyle.Top
        PnlCompteurs.Height = 90
        PnlCompteurs.Padding = New Padding(16, 12, 16, 8)
        ' 
        ' PnlPush
        ' 
        PnlPush.BackColor = Color.FromArgb(CByte(22), CByte(40), CByte(70))
        PnlPush.Controls.Add(lblPushVal)
        PnlPush.Controls.Add(lblPushLib)
        PnlPush.Dock = DockStyle.Left
        PnlPush.Width = 160
        PnlPush.Padding = New Padding(12, 8, 8, 8)
        ' 
        ' lblPushVal
        ' 
        lblPushVal.AutoSize = False
        lblPushVal.Dock = DockStyle.Top
        lblPushVal.Font = New Font("Segoe UI", 18F, FontStyle.Bold)
        lblPushVal.ForeColor = Color.FromArgb(CByte(99), CByte(179), CByte(237))
        lblPushVal.Height = 30
        lblPushVal.Text = "0"
        ' 
        ' lblPushLib
        ' 
        lblPushLib.AutoSize = False
        lblPushLib.Dock = DockStyle.Fill
        lblPushLib.Font = New Font("Segoe UI", 8.5F)
        lblPushLib.ForeColor = Color.FromArgb(CByte(100), CByte(130), CByte(170))
        lblPushLib.Text = "↑ Envoyés (local→cloud)"
        ' 
        ' PnlPull
        ' 
        PnlPull.BackColor = Color.FromArgb(CByte(22), CByte(50), CByte(40))
        PnlPull.Controls.Add(lblPullVal)
        PnlPull.Controls.Add(lblPullLib)
        PnlPull.Dock = DockStyle.Left
        PnlPull.Width = 160
        PnlPull.Padding = New Padding(12, 8, 8, 8)
        ' 
        ' lblPullVal
        ' 
        lblPullVal.AutoSize = False
        lblPullVal.Dock = DockStyle.Top
        lblPullVal.Font = New Font("Segoe UI", 18F, FontStyle.Bold)
        lblPullVal.ForeColor = Color.FromArgb(CByte(104), CByte(211), CByte(145))
        lblPullVal.Height = 30
        lblPullVal.Text = "0"
        ' 
        ' lblPullLib
        ' 
        lblPullLib.AutoSize = False
        lblPullLib.Dock = DockStyle.Fill
        lblPullLib.Font = New Font("Segoe UI", 8.5F)
        lblPullLib.ForeColor = Color.FromArgb(CByte(80), CByte(130), CByte(100))
        lblPullLib.Text = "↓ Reçus (cloud→local)"
        ' 
        ' PnlTotal
        ' 
        PnlTotal.BackColor = Color.FromArgb(CByte(35), CByte(30), CByte(60))
        PnlTotal.Controls.Add(lblTotalVal)
        PnlTotal.Controls.Add(lblTotalLib)
        PnlTotal.Dock = DockStyle.Left
        PnlTotal.Width = 160
        PnlTotal.Padding = New Padding(12, 8, 8, 8)
        ' 
        ' lblTotalVal
        ' 
        lblTotalVal.AutoSize = False
        lblTotalVal.Dock = DockStyle.Top
        lblTotalVal.Font = New Font("Segoe UI", 18F, FontStyle.Bold)
        lblTotalVal.ForeColor = Color.FromArgb(CByte(214), CByte(158), CByte(46))
        lblTotalVal.Height = 30
        lblTotalVal.Text = "—"
        ' 
        ' lblTotalLib
        ' 
        lblTotalLib.AutoSize = False
        lblTotalLib.Dock = DockStyle.Fill
        lblTotalLib.Font = New Font("Segoe UI", 8.5F)
        lblTotalLib.ForeColor = Color.FromArgb(CByte(120), CByte(100), CByte(60))
        lblTotalLib.Text = "Dernier sync total"
        ' 
        ' PnlActions
        ' 
        PnlActions.BackColor = Color.FromArgb(CByte(18), CByte(27), CByte(50))
        PnlActions.Controls.Add(btnSyncNow)
        PnlActions.Controls.Add(btnResetFromMySQL)
        PnlActions.Controls.Add(btnForcePushAll)
        PnlActions.Controls.Add(chkAutoSync)
        PnlActions.Dock = DockStyle.Top
        PnlActions.Height = 65
        PnlActions.Padding = New Padding(16, 12, 16, 8)
        ' 
        ' btnSyncNow
        ' 
        btnSyncNow.BackColor = Color.FromArgb(CByte(67), CByte(97), CByte(238))
        btnSyncNow.Cursor = Cursors.Hand
        btnSyncNow.FlatAppearance.BorderSize = 0
        btnSyncNow.FlatStyle = FlatStyle.Flat
        btnSyncNow.Font = New Font("Segoe UI", 10F, FontStyle.Bold)
        btnSyncNow.ForeColor = Color.White
        btnSyncNow.Location = New Point(16, 12)
        btnSyncNow.Name = "btnSyncNow"
        btnSyncNow.Size = New Size(200, 38)
        btnSyncNow.Text = "⟳  Synchroniser maintenant"
        ' 
        ' btnResetFromMySQL
        ' 
        btnResetFromMySQL.BackColor = Color.FromArgb(CByte(120), CByte(40), CByte(40))
        btnResetFromMySQL.Cursor = Cursors.Hand
        btnResetFromMySQL.FlatAppearance.BorderSize = 0
        btnResetFromMySQL.FlatStyle = FlatStyle.Flat
        btnResetFromMySQL.Font = New Font("Segoe UI", 9F)
        btnResetFromMySQL.ForeColor = Color.FromArgb(CByte(255), CByte(180), CByte(180))
        btnResetFromMySQL.Location = New Point(230, 12)
        btnResetFromMySQL.Name = "btnResetFromMySQL"
        btnResetFromMySQL.Size = New Size(200, 38)
        btnResetFromMySQL.Text = "↺  Réimporter depuis MySQL"
        btnResetFromMySQL.Visible = True
        ' 
        ' btnForcePushAll
        ' 
        btnForcePushAll.BackColor = Color.FromArgb(CByte(30), CByte(90), CByte(60))
        btnForcePushAll.Cursor = Cursors.Hand
        btnForcePushAll.FlatAppearance.BorderSize = 0
        btnForcePushAll.FlatStyle = FlatStyle.Flat
        btnForcePushAll.Font = New Font("Segoe UI", 9F)
        btnForcePushAll.ForeColor = Color.FromArgb(CByte(150), CByte(240), CByte(190))
        btnForcePushAll.Location = New Point(444, 12)
        btnForcePushAll.Name = "btnForcePushAll"
        btnForcePushAll.Size = New Size(220, 38)
        btnForcePushAll.Text = "☁↑  Tout pousser vers cloud"
        btnForcePushAll.Visible = True
        ' 
        ' chkAutoSync
        ' 
        chkAutoSync.AutoSize = False
        chkAutoSync.Checked = True
        chkAutoSync.Font = New Font("Segoe UI", 9.5F)
        chkAutoSync.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        chkAutoSync.Location = New Point(680, 18)
        chkAutoSync.Name = "chkAutoSync"
        chkAutoSync.Size = New Size(220, 26)
        chkAutoSync.Text = "Sync automatique (5 min)"
        ' 
        ' PnlHistorique
        ' 
        PnlHistorique.BackColor = Color.FromArgb(CByte(13), CByte(20), CByte(38))
        PnlHistorique.Controls.Add(dgvHistorique)
        PnlHistorique.Controls.Add(lblHistTitre)
        PnlHistorique.Dock = DockStyle.Top
        PnlHistorique.Height = 145
        PnlHistorique.Padding = New Padding(16, 6, 16, 6)
        ' 
        ' lblHistTitre
        ' 
        lblHistTitre.AutoSize = False
        lblHistTitre.Dock = DockStyle.Top
        lblHistTitre.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblHistTitre.ForeColor = Color.FromArgb(CByte(100), CByte(120), CByte(160))
        lblHistTitre.Height = 24
        lblHistTitre.Name = "lblHistTitre"
        lblHistTitre.Text = "Historique des synchronisations"
        ' 
        ' dgvHistorique
        ' 
        dgvHistorique.AllowUserToAddRows = False
        dgvHistorique.AllowUserToDeleteRows = False
        dgvHistorique.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dgvHistorique.BackgroundColor = Color.FromArgb(CByte(10), CByte(16), CByte(32))
        dgvHistorique.BorderStyle = BorderStyle.None
        dgvHistorique.CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal
        dgvHistorique.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(CByte(20), CByte(30), CByte(55))
        dgvHistorique.ColumnHeadersDefaultCellStyle.Font = New Font("Segoe UI", 8.5F, FontStyle.Bold)
        dgvHistorique.ColumnHeadersDefaultCellStyle.ForeColor = Color.FromArgb(CByte(148), CByte(163), CByte(184))
        dgvHistorique.ColumnHeadersHeight = 24
        dgvHistorique.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        dgvHistorique.DefaultCellStyle.BackColor = Color.FromArgb(CByte(10), CByte(16), CByte(32))
        dgvHistorique.DefaultCellStyle.Font = New Font("Consolas", 8.5F)
        dgvHistorique.DefaultCellStyle.ForeColor = Color.FromArgb(CByte(180), CByte(200), CByte(230))
        dgvHistorique.DefaultCellStyle.SelectionBackColor = Color.FromArgb(CByte(40), CByte(60), CByte(100))
        dgvHistorique.DefaultCellStyle.SelectionForeColor = Color.White
        dgvHistorique.Dock = DockStyle.Fill
        dgvHistorique.GridColor = Color.FromArgb(CByte(30), CByte(40), CByte(65))
        dgvHistorique.Name = "dgvHistorique"
        dgvHistorique.ReadOnly = True
        dgvHistorique.RowHeadersVisible = False
        dgvHistorique.RowTemplate.Height = 22
        dgvHistorique.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        ' 
        ' PnlLog
        ' 
        PnlLog.BackColor = Color.FromArgb(CByte(12), CByte(18), CByte(35))
        PnlLog.Controls.Add(txtLog)
        PnlLog.Controls.Add(lblLogTitre)
        PnlLog.Controls.Add(btnEffacerLog)
        PnlLog.Dock = DockStyle.Fill
        PnlLog.Padding = New Padding(16, 6, 16, 16)
        ' 
        ' lblLogTitre
        ' 
        lblLogTitre.AutoSize = False
        lblLogTitre.Dock = DockStyle.Top
        lblLogTitre.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        lblLogTitre.ForeColor = Color.FromArgb(CByte(100), CByte(120), CByte(160))
        lblLogTitre.Height = 24
        lblLogTitre.Text = "Journal d'activité"
        ' 
        ' txtLog
        ' 
        txtLog.BackColor = Color.FromArgb(CByte(8), CByte(12), CByte(26))
        txtLog.BorderStyle = BorderStyle.None
        txtLog.Dock = DockStyle.Fill
        txtLog.Font = New Font("Consolas", 9F)
        txtLog.ForeColor = Color.FromArgb(CByte(180), CByte(200), CByte(230))
        txtLog.Name = "txtLog"
        txtLog.ReadOnly = True
        txtLog.ScrollBars = RichTextBoxScrollBars.Vertical
        ' 
        ' btnEffacerLog
        ' 
        btnEffacerLog.BackColor = Color.FromArgb(CByte(25), CByte(35), CByte(60))
        btnEffacerLog.Dock = DockStyle.Bottom
        btnEffacerLog.FlatAppearance.BorderSize = 0
        btnEffacerLog.FlatStyle = FlatStyle.Flat
        btnEffacerLog.Font = New Font("Segoe UI", 8.5F)
        btnEffacerLog.ForeColor = Color.FromArgb(CByte(100), CByte(120), CByte(160))
        btnEffacerLog.Height = 26
        btnEffacerLog.Name = "btnEffacerLog"
        btnEffacerLog.Text = "Effacer le journal"
        ' 
        ' FrmSync
        ' 
        AutoScaleMode = AutoScaleMode.Font
        AutoScroll = True
        BackColor = Color.FromArgb(CByte(15), CByte(23), CByte(42))
        ClientSize = New Size(860, 700)
        Controls.Add(PnlLog)
        Controls.Add(PnlHistorique)
        Controls.Add(PnlActions)
        Controls.Add(PnlCompteurs)
        Controls.Add(PnlStatut)
        Controls.Add(PnlHeader)
        Font = New Font("Segoe UI", 9.5F)
        FormBorderStyle = FormBorderStyle.None
        Name = "FrmSync"
        Text = "Synchronisation"
        PnlHeader.ResumeLayout(False)
        PnlStatut.ResumeLayout(False)
        PnlConnexion.ResumeLayout(False)
        CType(picStatut, ComponentModel.ISupportInitialize).EndInit()
        PnlCompteurs.ResumeLayout(False)
        PnlPush.ResumeLayout(False)
        PnlPull.ResumeLayout(False)
        PnlTotal.ResumeLayout(False)
        PnlActions.ResumeLayout(False)
        PnlHistorique.ResumeLayout(False)
        CType(dgvHistorique, ComponentModel.ISupportInitialize).EndInit()
        PnlLog.ResumeLayout(False)
        ResumeLayout(False)
    End Sub
    Friend WithEvents PnlHeader As Panel
    Friend WithEvents lblTitre As Label
    Friend WithEvents lblSousTitre As Label
    Friend WithEvents lblCloudInfo As Label
    Friend WithEvents PnlStatut As Panel
    Friend WithEvents PnlConnexion As Panel
    Friend WithEvents picStatut As PictureBox
    Friend WithEvents lblStatutConnexion As Label
    Friend WithEvents lblDernierSync As Label
    Friend WithEvents PnlCompteurs As Panel
    Friend WithEvents PnlPush As Panel
    Friend WithEvents lblPushVal As Label
    Friend WithEvents lblPushLib As Label
    Friend WithEvents PnlPull As Panel
    Friend WithEvents lblPullVal As Label
    Friend WithEvents lblPullLib As Label
    Friend WithEvents PnlTotal As Panel
    Friend WithEvents lblTotalVal As Label
    Friend WithEvents lblTotalLib As Label
    Friend WithEvents PnlActions As Panel
    Friend WithEvents btnSyncNow As Button
    Friend WithEvents btnResetFromMySQL As Button
    Friend WithEvents btnForcePushAll As Button
    Friend WithEvents chkAutoSync As CheckBox
    Friend WithEvents PnlHistorique As Panel
    Friend WithEvents lblHistTitre As Label
    Friend WithEvents dgvHistorique As DataGridView
    Friend WithEvents PnlLog As Panel
    Friend WithEvents lblLogTitre As Label
    Friend WithEvents txtLog As RichTextBox
    Friend WithEvents btnEffacerLog As Button
End Class
