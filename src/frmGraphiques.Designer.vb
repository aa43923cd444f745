<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmGraphiques
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblSousTitre = New System.Windows.Forms.Label()
        Me.lblTitrePrincipal = New System.Windows.Forms.Label()
        Me.pnlFiltres = New System.Windows.Forms.Panel()
        Me.lblResume = New System.Windows.Forms.Label()
        Me.btnAfficher = New System.Windows.Forms.Button()
        Me.dtpFin = New System.Windows.Forms.DateTimePicker()
        Me.lblAu = New System.Windows.Forms.Label()
        Me.dtpDebut = New System.Windows.Forms.DateTimePicker()
        Me.lblDu = New System.Windows.Forms.Label()
        Me.tblGraphiques = New System.Windows.Forms.TableLayoutPanel()
        Me.chartVentesJour = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.chartTopProduits = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.chartCategories = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.chartModesPaiement = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.pnlHeader.SuspendLayout()
        Me.pnlFiltres.SuspendLayout()
        Me.tblGraphiques.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(10, 20, 80)
        Me.pnlHeader.Controls.Add(Me.lblTitrePrincipal)
        Me.pnlHeader.Controls.Add(Me.lblSousTitre)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(1100, 60)
        Me.pnlHeader.TabIndex = 0
        '
        'lblSousTitre
        '
        Me.lblSousTitre.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblSousTitre.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.lblSousTitre.ForeColor = System.Drawing.Color.FromArgb(130, 155, 215)
        Me.lblSousTitre.Location = New System.Drawing.Point(945, 0)
        Me.lblSousTitre.Name = "lblSousTitre"
        Me.lblSousTitre.Padding = New System.Windows.Forms.Padding(0, 0, 14, 0)
        Me.lblSousTitre.Size = New System.Drawing.Size(155, 60)
        Me.lblSousTitre.TabIndex = 1
        Me.lblSousTitre.Text = "BrasavanPrint © 2026"
        Me.lblSousTitre.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTitrePrincipal
        '
        Me.lblTitrePrincipal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitrePrincipal.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitrePrincipal.ForeColor = System.Drawing.Color.White
        Me.lblTitrePrincipal.Location = New System.Drawing.Point(0, 0)
        Me.lblTitrePrincipal.Name = "lblTitrePrincipal"
        Me.lblTitrePrincipal.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        Me.lblTitrePrincipal.Size = New System.Drawing.Size(945, 60)
        Me.lblTitrePrincipal.TabIndex = 0
        Me.lblTitrePrincipal.Text = "  📊  Statistiques et graphiques"
        Me.lblTitrePrincipal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlFiltres
        '
        Me.pnlFiltres.BackColor = System.Drawing.Color.FromArgb(245, 247, 254)
        Me.pnlFiltres.Controls.Add(Me.lblResume)
        Me.pnlFiltres.Controls.Add(Me.btnAfficher)
        Me.pnlFiltres.Controls.Add(Me.dtpFin)
        Me.pnlFiltres.Controls.Add(Me.lblAu)
        Me.pnlFiltres.Controls.Add(Me.dtpDebut)
        Me.pnlFiltres.Controls.Add(Me.lblDu)
        Me.pnlFiltres.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFiltres.Location = New System.Drawing.Point(0, 60)
        Me.pnlFiltres.Name = "pnlFiltres"
        Me.pnlFiltres.Size = New System.Drawing.Size(1100, 52)
        Me.pnlFiltres.TabIndex = 1
        '
        'lblDu
        '
        Me.lblDu.AutoSize = True
        Me.lblDu.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblDu.ForeColor = System.Drawing.Color.FromArgb(10, 20, 80)
        Me.lblDu.Location = New System.Drawing.Point(14, 17)
        Me.lblDu.Name = "lblDu"
        Me.lblDu.Size = New System.Drawing.Size(26, 17)
        Me.lblDu.TabIndex = 0
        Me.lblDu.Text = "Du :"
        '
        'dtpDebut
        '
        Me.dtpDebut.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.dtpDebut.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDebut.Location = New System.Drawing.Point(48, 13)
        Me.dtpDebut.Name = "dtpDebut"
        Me.dtpDebut.Size = New System.Drawing.Size(130, 24)
        Me.dtpDebut.TabIndex = 1
        '
        'lblAu
        '
        Me.lblAu.AutoSize = True
        Me.lblAu.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblAu.ForeColor = System.Drawing.Color.FromArgb(10, 20, 80)
        Me.lblAu.Location = New System.Drawing.Point(192, 17)
        Me.lblAu.Name = "lblAu"
        Me.lblAu.Size = New System.Drawing.Size(26, 17)
        Me.lblAu.TabIndex = 2
        Me.lblAu.Text = "Au :"
        '
        'dtpFin
        '
        Me.dtpFin.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.dtpFin.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFin.Location = New System.Drawing.Point(226, 13)
        Me.dtpFin.Name = "dtpFin"
        Me.dtpFin.Size = New System.Drawing.Size(130, 24)
        Me.dtpFin.TabIndex = 3
        '
        'btnAfficher
        '
        Me.btnAfficher.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.btnAfficher.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAfficher.FlatAppearance.BorderSize = 0
        Me.btnAfficher.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAfficher.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnAfficher.ForeColor = System.Drawing.Color.White
        Me.btnAfficher.Location = New System.Drawing.Point(372, 10)
        Me.btnAfficher.Name = "btnAfficher"
        Me.btnAfficher.Size = New System.Drawing.Size(140, 32)
        Me.btnAfficher.TabIndex = 4
        Me.btnAfficher.Text = "📈  Afficher"
        Me.btnAfficher.UseVisualStyleBackColor = False
        '
        'lblResume
        '
        Me.lblResume.AutoSize = True
        Me.lblResume.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.lblResume.ForeColor = System.Drawing.Color.FromArgb(30, 40, 60)
        Me.lblResume.Location = New System.Drawing.Point(530, 17)
        Me.lblResume.Name = "lblResume"
        Me.lblResume.Size = New System.Drawing.Size(0, 17)
        Me.lblResume.TabIndex = 5
        '
        'tblGraphiques
        '
        Me.tblGraphiques.BackColor = System.Drawing.Color.FromArgb(232, 236, 252)
        Me.tblGraphiques.ColumnCount = 2
        Me.tblGraphiques.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblGraphiques.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblGraphiques.Controls.Add(Me.chartVentesJour, 0, 0)
        Me.tblGraphiques.Controls.Add(Me.chartTopProduits, 1, 0)
        Me.tblGraphiques.Controls.Add(Me.chartCategories, 0, 1)
        Me.tblGraphiques.Controls.Add(Me.chartModesPaiement, 1, 1)
        Me.tblGraphiques.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblGraphiques.Location = New System.Drawing.Point(0, 112)
        Me.tblGraphiques.Name = "tblGraphiques"
        Me.tblGraphiques.Padding = New System.Windows.Forms.Padding(6)
        Me.tblGraphiques.RowCount = 2
        Me.tblGraphiques.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblGraphiques.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblGraphiques.Size = New System.Drawing.Size(1100, 588)
        Me.tblGraphiques.TabIndex = 2
        '
        'chartVentesJour
        '
        Me.chartVentesJour.BackColor = System.Drawing.Color.White
        Me.chartVentesJour.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chartVentesJour.Name = "chartVentesJour"
        Me.chartVentesJour.TabIndex = 0
        '
        'chartTopProduits
        '
        Me.chartTopProduits.BackColor = System.Drawing.Color.White
        Me.chartTopProduits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chartTopProduits.Name = "chartTopProduits"
        Me.chartTopProduits.TabIndex = 1
        '
        'chartCategories
        '
        Me.chartCategories.BackColor = System.Drawing.Color.White
        Me.chartCategories.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chartCategories.Name = "chartCategories"
        Me.chartCategories.TabIndex = 2
        '
        'chartModesPaiement
        '
        Me.chartModesPaiement.BackColor = System.Drawing.Color.White
        Me.chartModesPaiement.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chartModesPaiement.Name = "chartModesPaiement"
        Me.chartModesPaiement.TabIndex = 3
        '
        'frmGraphiques
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(232, 236, 252)
        Me.ClientSize = New System.Drawing.Size(1100, 700)
        Me.Controls.Add(Me.tblGraphiques)
        Me.Controls.Add(Me.pnlFiltres)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MinimumSize = New System.Drawing.Size(800, 560)
        Me.Name = "frmGraphiques"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Statistiques — Graphiques"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlFiltres.ResumeLayout(False)
        Me.pnlFiltres.PerformLayout()
        Me.tblGraphiques.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblSousTitre As System.Windows.Forms.Label
    Friend WithEvents lblTitrePrincipal As System.Windows.Forms.Label
    Friend WithEvents pnlFiltres As System.Windows.Forms.Panel
    Friend WithEvents lblDu As System.Windows.Forms.Label
    Friend WithEvents dtpDebut As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblAu As System.Windows.Forms.Label
    Friend WithEvents dtpFin As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnAfficher As System.Windows.Forms.Button
    Friend WithEvents lblResume As System.Windows.Forms.Label
    Friend WithEvents tblGraphiques As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chartVentesJour As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents chartTopProduits As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents chartCategories As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents chartModesPaiement As System.Windows.Forms.DataVisualization.Charting.Chart
End Class
