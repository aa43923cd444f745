Partial Class frmRequetes
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim dataGridViewCellStyle1 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim dataGridViewCellStyle2 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim dataGridViewCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle()
        pnlHeader = New Panel()
        lblTitre = New Label()
        pnlFiltres = New Panel()
        gbPeriode = New GroupBox()
        lblDateFin = New Label()
        lblDateDebut = New Label()
        dtpDateFin = New DateTimePicker()
        dtpDateDebut = New DateTimePicker()
        gbTypeRequete = New GroupBox()
        cmbTypeRequete = New ComboBox()
        lblIconeRequete = New Label()
        gbRecherche = New GroupBox()
        txtRecherche = New TextBox()
        lblIconeRecherche = New Label()
        pnlActions = New Panel()
        btnExporterExcel = New Button()
        btnExecuter = New Button()
        btnImprimer = New Button()
        pnlStats = New Panel()
        lblTotalTTC = New Label()
        lblTotalHT = New Label()
        lblTotalFactures = New Label()
        lblStatsTTC = New Label()
        lblStatsHT = New Label()
        lblStatsFactures = New Label()
        dgvResultats = New DataGridView()
        pnlStatus = New Panel()
        lblResultCount = New Label()
        progressBar = New ProgressBar()
        pnlHeader.SuspendLayout()
        pnlFiltres.SuspendLayout()
        gbPeriode.SuspendLayout()
        gbTypeRequete.SuspendLayout()
        gbRecherche.SuspendLayout()
        pnlActions.SuspendLayout()
        pnlStats.SuspendLayout()
        CType(dgvResultats, ComponentModel.ISupportInitialize).BeginInit()
        pnlStatus.SuspendLayout()
        SuspendLayout()
        ' 
        ' pnlHeader
        ' 
        pnlHeader.BackColor = Color.FromArgb(CByte(26), CByte(115), CByte(232))
        pnlHeader.Controls.Add(lblTitre)
        pnlHeader.Dock = DockStyle.Top
        pnlHeader.Location = New Point(0, 0)
        pnlHeader.Name = "pnlHeader"
        pnlHeader.Size = New Size(1200, 70)
        pnlHeader.TabIndex = 0
        ' 
        ' lblTitre
        ' 
        lblTitre.AutoSize = True
        lblTitre.Font = New Font("Segoe UI", 20F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblTitre.ForeColor = Color.White
        lblTitre.Location = New Point(20, 18)
        lblTitre.Name = "lblTitre"
        lblTitre.Size = New Size(343, 37)
        lblTitre.TabIndex = 0
        lblTitre.Text = "📊 ANALYSE DES VENTES"
        lblTitre.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' pnlFiltres
        ' 
        pnlFiltres.BackColor = Color.FromArgb(CByte(248), CByte(249), CByte(250))
        pnlFiltres.Controls.Add(gbPeriode)
        pnlFiltres.Controls.Add(gbTypeRequete)
        pnlFiltres.Controls.Add(gbRecherche)
        pnlFiltres.Dock = DockStyle.Top
        pnlFiltres.Location = New Point(0, 70)
        pnlFiltres.Name = "pnlFiltres"
        pnlFiltres.Padding = New Padding(15)
        pnlFiltres.Size = New Size(1200, 130)
        pnlFiltres.TabIndex = 1
        ' 
        ' gbPeriode
        ' 
        gbPeriode.BackColor = Color.White
        gbPeriode.Controls.Add(lblDateFin)
        gbPeriode.Controls.Add(lblDateDebut)
        gbPeriode.Controls.Add(dtpDateFin)
        gbPeriode.Controls.Add(dtpDateDebut)
        gbPeriode.Font = New Font("Segoe UI", 10F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        gbPeriode.ForeColor = Color.FromArgb(CByte(26), CByte(115), CByte(232))
        gbPeriode.Location = New Point(265, 15)
        gbPeriode.Name = "gbPeriode"
        gbPeriode.Size = New Size(450, 100)
        gbPeriode.TabIndex = 1
        gbPeriode.TabStop = False
        gbPeriode.Text = " 📅 Période d'analyse "
        ' 
        ' lblDateFin
        ' 
        lblDateFin.AutoSize = True
        lblDateFin.Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblDateFin.ForeColor = Color.FromArgb(CByte(52), CByte(73), CByte(94))
        lblDateFin.Location = New Point(230, 30)
        lblDateFin.Name = "lblDateFin"
        lblDateFin.Size = New Size(54, 15)
        lblDateFin.TabIndex = 3
        lblDateFin.Text = "Date fin :"
        ' 
        ' lblDateDebut
        ' 
        lblDateDebut.AutoSize = True
        lblDateDebut.Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblDateDebut.ForeColor = Color.FromArgb(CByte(52), CByte(73), CByte(94))
        lblDateDebut.Location = New Point(20, 30)
        lblDateDebut.Name = "lblDateDebut"
        lblDateDebut.Size = New Size(71, 15)
        lblDateDebut.TabIndex = 2
        lblDateDebut.Text = "Date début :"
        ' 
        ' dtpDateFin
        ' 
        dtpDateFin.CalendarMonthBackground = Color.White
        dtpDateFin.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        dtpDateFin.Format = DateTimePickerFormat.[Short]
        dtpDateFin.Location = New Point(230, 55)
        dtpDateFin.Name = "dtpDateFin"
        dtpDateFin.Size = New Size(150, 25)
        dtpDateFin.TabIndex = 1
        ' 
        ' dtpDateDebut
        ' 
        dtpDateDebut.CalendarMonthBackground = Color.White
        dtpDateDebut.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        dtpDateDebut.Format = DateTimePickerFormat.[Short]
        dtpDateDebut.Location = New Point(20, 55)
        dtpDateDebut.Name = "dtpDateDebut"
        dtpDateDebut.Size = New Size(150, 25)
        dtpDateDebut.TabIndex = 0
        ' 
        ' gbTypeRequete
        ' 
        gbTypeRequete.BackColor = Color.White
        gbTypeRequete.Controls.Add(cmbTypeRequete)
        gbTypeRequete.Controls.Add(lblIconeRequete)
        gbTypeRequete.Font = New Font("Segoe UI", 10F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        gbTypeRequete.ForeColor = Color.FromArgb(CByte(26), CByte(115), CByte(232))
        gbTypeRequete.Location = New Point(15, 15)
        gbTypeRequete.Name = "gbTypeRequete"
        gbTypeRequete.Size = New Size(240, 100)
        gbTypeRequete.TabIndex = 0
        gbTypeRequete.TabStop = False
        gbTypeRequete.Text = " 🔍 Type de requête "
        ' 
        ' cmbTypeRequete
        ' 
        cmbTypeRequete.BackColor = Color.White
        cmbTypeRequete.DropDownStyle = ComboBoxStyle.DropDownList
        cmbTypeRequete.FlatStyle = FlatStyle.Flat
        cmbTypeRequete.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cmbTypeRequete.FormattingEnabled = True
        cmbTypeRequete.Items.AddRange(New Object() {"Ventes du Jour", "Ventes par Jour", "Ventes par Semaine", "Ventes par Mois", "Ventes par Année", "Meilleures Ventes (Top 20)", "Stock Disponible", "Rechercher un Produit"})
        cmbTypeRequete.Location = New Point(45, 45)
        cmbTypeRequete.Name = "cmbTypeRequete"
        cmbTypeRequete.Size = New Size(180, 25)
        cmbTypeRequete.TabIndex = 0
        ' 
        ' lblIconeRequete
        ' 
        lblIconeRequete.AutoSize = True
        lblIconeRequete.Font = New Font("Segoe UI", 16F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblIconeRequete.ForeColor = Color.FromArgb(CByte(26), CByte(115), CByte(232))
        lblIconeRequete.Location = New Point(15, 42)
        lblIconeRequete.Name = "lblIconeRequete"
        lblIconeRequete.Size = New Size(32, 30)
        lblIconeRequete.TabIndex = 1
        lblIconeRequete.Text = "📋"
        ' 
        ' gbRecherche
        ' 
        gbRecherche.BackColor = Color.White
        gbRecherche.Controls.Add(txtRecherche)
        gbRecherche.Controls.Add(lblIconeRecherche)
        gbRecherche.Font = New Font("Segoe UI", 10F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        gbRecherche.ForeColor = Color.FromArgb(CByte(26), CByte(115), CByte(232))
        gbRecherche.Location = New Point(725, 15)
        gbRecherche.Name = "gbRecherche"
        gbRecherche.Size = New Size(350, 100)
        gbRecherche.TabIndex = 2
        gbRecherche.TabStop = False
        gbRecherche.Text = " 🔎 Recherche rapide "
        ' 
        ' txtRecherche
        ' 
        txtRecherche.BorderStyle = BorderStyle.FixedSingle
        txtRecherche.Font = New Font("Segoe UI", 11F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtRecherche.Location = New Point(45, 48)
        txtRecherche.Name = "txtRecherche"
        txtRecherche.AccessibleDescription = " Code ou nom du produit..."
        txtRecherche.Size = New Size(290, 27)
        txtRecherche.TabIndex = 0
        ' 
        ' lblIconeRecherche
        ' 
        lblIconeRecherche.AutoSize = True
        lblIconeRecherche.Font = New Font("Segoe UI", 16F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblIconeRecherche.ForeColor = Color.FromArgb(CByte(26), CByte(115), CByte(232))
        lblIconeRecherche.Location = New Point(15, 45)
        lblIconeRecherche.Name = "lblIconeRecherche"
        lblIconeRecherche.Size = New Size(32, 30)
        lblIconeRecherche.TabIndex = 1
        lblIconeRecherche.Text = "🔍"
        ' 
        ' pnlActions
        ' 
        pnlActions.BackColor = Color.White
        pnlActions.Controls.Add(btnExporterExcel)
        pnlActions.Controls.Add(btnExecuter)
        pnlActions.Controls.Add(btnImprimer)
        pnlActions.Dock = DockStyle.Top
        pnlActions.Location = New Point(0, 200)
        pnlActions.Name = "pnlActions"
        pnlActions.Padding = New Padding(15)
        pnlActions.Size = New Size(1200, 70)
        pnlActions.TabIndex = 2
        ' 
        ' btnExporterExcel
        ' 
        btnExporterExcel.BackColor = Color.FromArgb(CByte(40), CByte(167), CByte(69))
        btnExporterExcel.FlatAppearance.BorderSize = 0
        btnExporterExcel.FlatStyle = FlatStyle.Flat
        btnExporterExcel.Font = New Font("Segoe UI", 11F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnExporterExcel.ForeColor = Color.White
        btnExporterExcel.Location = New Point(210, 20)
        btnExporterExcel.Name = "btnExporterExcel"
        btnExporterExcel.Size = New Size(170, 35)
        btnExporterExcel.TabIndex = 1
        btnExporterExcel.Text = "📥 Exporter Excel"
        btnExporterExcel.UseVisualStyleBackColor = False
        ' 
        ' btnExecuter
        ' 
        btnExecuter.BackColor = Color.FromArgb(CByte(26), CByte(115), CByte(232))
        btnExecuter.FlatAppearance.BorderSize = 0
        btnExecuter.FlatStyle = FlatStyle.Flat
        btnExecuter.Font = New Font("Segoe UI", 11F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnExecuter.ForeColor = Color.White
        btnExecuter.Location = New Point(20, 20)
        btnExecuter.Name = "btnExecuter"
        btnExecuter.Size = New Size(170, 35)
        btnExecuter.TabIndex = 0
        btnExecuter.Text = "▶ Exécuter"
        btnExecuter.UseVisualStyleBackColor = False
        ' 
        ' btnImprimer
        ' 
        btnImprimer.BackColor = Color.FromArgb(CByte(108), CByte(117), CByte(125))
        btnImprimer.FlatAppearance.BorderSize = 0
        btnImprimer.FlatStyle = FlatStyle.Flat
        btnImprimer.Font = New Font("Segoe UI", 11F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnImprimer.ForeColor = Color.White
        btnImprimer.Location = New Point(400, 20)
        btnImprimer.Name = "btnImprimer"
        btnImprimer.Size = New Size(170, 35)
        btnImprimer.TabIndex = 2
        btnImprimer.Text = "🖨️ Imprimer"
        btnImprimer.UseVisualStyleBackColor = False
        ' 
        ' pnlStats
        ' 
        pnlStats.BackColor = Color.FromArgb(CByte(33), CByte(37), CByte(41))
        pnlStats.Controls.Add(lblTotalTTC)
        pnlStats.Controls.Add(lblTotalHT)
        pnlStats.Controls.Add(lblTotalFactures)
        pnlStats.Controls.Add(lblStatsTTC)
        pnlStats.Controls.Add(lblStatsHT)
        pnlStats.Controls.Add(lblStatsFactures)
        pnlStats.Dock = DockStyle.Top
        pnlStats.Location = New Point(0, 270)
        pnlStats.Name = "pnlStats"
        pnlStats.Size = New Size(1200, 70)
        pnlStats.TabIndex = 3
        ' 
        ' lblTotalTTC
        ' 
        lblTotalTTC.AutoSize = True
        lblTotalTTC.Font = New Font("Segoe UI", 16F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblTotalTTC.ForeColor = Color.FromArgb(CByte(0), CByte(184), CByte(148))
        lblTotalTTC.Location = New Point(750, 30)
        lblTotalTTC.Name = "lblTotalTTC"
        lblTotalTTC.Size = New Size(93, 30)
        lblTotalTTC.TabIndex = 5
        lblTotalTTC.Text = "0 FCFA"
        ' 
        ' lblTotalHT
        ' 
        lblTotalHT.AutoSize = True
        lblTotalHT.Font = New Font("Segoe UI", 16F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblTotalHT.ForeColor = Color.FromArgb(CByte(52), CByte(152), CByte(219))
        lblTotalHT.Location = New Point(400, 30)
        lblTotalHT.Name = "lblTotalHT"
        lblTotalHT.Size = New Size(93, 30)
        lblTotalHT.TabIndex = 3
        lblTotalHT.Text = "0 FCFA"
        ' 
        ' lblTotalFactures
        ' 
        lblTotalFactures.AutoSize = True
        lblTotalFactures.Font = New Font("Segoe UI", 16F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblTotalFactures.ForeColor = Color.FromArgb(CByte(255), CByte(193), CByte(7))
        lblTotalFactures.Location = New Point(50, 30)
        lblTotalFactures.Name = "lblTotalFactures"
        lblTotalFactures.Size = New Size(80, 30)
        lblTotalFactures.TabIndex = 1
        lblTotalFactures.Text = "0 fact."
        ' 
        ' lblStatsTTC
        ' 
        lblStatsTTC.AutoSize = True
        lblStatsTTC.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblStatsTTC.ForeColor = Color.FromArgb(CByte(149), CByte(165), CByte(166))
        lblStatsTTC.Location = New Point(750, 10)
        lblStatsTTC.Name = "lblStatsTTC"
        lblStatsTTC.Size = New Size(71, 19)
        lblStatsTTC.TabIndex = 4
        lblStatsTTC.Text = "Total TTC"
        ' 
        ' lblStatsHT
        ' 
        lblStatsHT.AutoSize = True
        lblStatsHT.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblStatsHT.ForeColor = Color.FromArgb(CByte(149), CByte(165), CByte(166))
        lblStatsHT.Location = New Point(400, 10)
        lblStatsHT.Name = "lblStatsHT"
        lblStatsHT.Size = New Size(64, 19)
        lblStatsHT.TabIndex = 2
        lblStatsHT.Text = "Total HT"
        ' 
        ' lblStatsFactures
        ' 
        lblStatsFactures.AutoSize = True
        lblStatsFactures.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblStatsFactures.ForeColor = Color.FromArgb(CByte(149), CByte(165), CByte(166))
        lblStatsFactures.Location = New Point(50, 10)
        lblStatsFactures.Name = "lblStatsFactures"
        lblStatsFactures.Size = New Size(96, 19)
        lblStatsFactures.TabIndex = 0
        lblStatsFactures.Text = "Total Factures"
        ' 
        ' dgvResultats
        ' 
        dgvResultats.AllowUserToAddRows = False
        dgvResultats.AllowUserToDeleteRows = False
        dgvResultats.AllowUserToResizeRows = False
        dgvResultats.BackgroundColor = Color.FromArgb(CByte(30), CByte(30), CByte(30))
        dgvResultats.BorderStyle = BorderStyle.None
        dataGridViewCellStyle1.BackColor = Color.FromArgb(CByte(45), CByte(45), CByte(45))
        dataGridViewCellStyle1.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        dataGridViewCellStyle1.ForeColor = Color.White
        dataGridViewCellStyle1.SelectionBackColor = Color.FromArgb(CByte(0), CByte(120), CByte(215))
        dataGridViewCellStyle1.SelectionForeColor = Color.White
        dgvResultats.RowsDefaultCellStyle = dataGridViewCellStyle1
        dataGridViewCellStyle2.BackColor = Color.FromArgb(CByte(60), CByte(60), CByte(60))
        dataGridViewCellStyle2.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        dataGridViewCellStyle2.ForeColor = Color.White
        dataGridViewCellStyle2.SelectionBackColor = Color.FromArgb(CByte(0), CByte(120), CByte(215))
        dataGridViewCellStyle2.SelectionForeColor = Color.White
        dgvResultats.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle2
        dataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleCenter
        dataGridViewCellStyle3.BackColor = Color.FromArgb(CByte(26), CByte(115), CByte(232))
        dataGridViewCellStyle3.Font = New Font("Segoe UI", 11F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        dataGridViewCellStyle3.ForeColor = Color.White
        dataGridViewCellStyle3.SelectionBackColor = Color.FromArgb(CByte(26), CByte(115), CByte(232))
        dataGridViewCellStyle3.SelectionForeColor = Color.White
        dataGridViewCellStyle3.WrapMode = DataGridViewTriState.[True]
        dgvResultats.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle3
        dgvResultats.ColumnHeadersHeight = 45
        dgvResultats.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        dgvResultats.Dock = DockStyle.Fill
        dgvResultats.EnableHeadersVisualStyles = False
        dgvResultats.GridColor = Color.FromArgb(CByte(80), CByte(80), CByte(80))
        dgvResultats.Location = New Point(0, 340)
        dgvResultats.Name = "dgvResultats"
        dgvResultats.ReadOnly = True
        dgvResultats.RowHeadersVisible = False
        dgvResultats.RowTemplate.Height = 35
        dgvResultats.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvResultats.Size = New Size(1200, 360)
        dgvResultats.TabIndex = 4
        ' 
        ' pnlStatus
        ' 
        pnlStatus.BackColor = Color.FromArgb(CByte(33), CByte(37), CByte(41))
        pnlStatus.Controls.Add(lblResultCount)
        pnlStatus.Controls.Add(progressBar)
        pnlStatus.Dock = DockStyle.Bottom
        pnlStatus.Location = New Point(0, 700)
        pnlStatus.Name = "pnlStatus"
        pnlStatus.Size = New Size(1200, 40)
        pnlStatus.TabIndex = 5
        ' 
        ' lblResultCount
        ' 
        lblResultCount.AutoSize = True
        lblResultCount.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblResultCount.ForeColor = Color.White
        lblResultCount.Location = New Point(20, 10)
        lblResultCount.Name = "lblResultCount"
        lblResultCount.Size = New Size(157, 19)
        lblResultCount.TabIndex = 0
        lblResultCount.Text = "Nombre de résultats : 0"
        ' 
        ' progressBar
        ' 
        progressBar.Location = New Point(200, 8)
        progressBar.Name = "progressBar"
        progressBar.Size = New Size(250, 23)
        progressBar.TabIndex = 1
        progressBar.Visible = False
        ' 
        ' frmRequetes
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1200, 740)
        Controls.Add(dgvResultats)
        Controls.Add(pnlStats)
        Controls.Add(pnlActions)
        Controls.Add(pnlFiltres)
        Controls.Add(pnlHeader)
        Controls.Add(pnlStatus)
        Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.FixedSingle
        MinimumSize = New Size(1000, 700)
        Name = "frmRequetes"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Boutique - Analyse des Ventes"
        pnlHeader.ResumeLayout(False)
        pnlHeader.PerformLayout()
        pnlFiltres.ResumeLayout(False)
        gbPeriode.ResumeLayout(False)
        gbPeriode.PerformLayout()
        gbTypeRequete.ResumeLayout(False)
        gbTypeRequete.PerformLayout()
        gbRecherche.ResumeLayout(False)
        gbRecherche.PerformLayout()
        pnlActions.ResumeLayout(False)
        pnlStats.ResumeLayout(False)
        pnlStats.PerformLayout()
        CType(dgvResultats, ComponentModel.ISupportInitialize).EndInit()
        pnlStatus.ResumeLayout(False)
        pnlStatus.PerformLayout()
        ResumeLayout(False)
    End Sub

End Class
