<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MouvementStockForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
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
        Me.PnlHeader = New System.Windows.Forms.Panel()
        Me.lblTitre = New System.Windows.Forms.Label()
        Me.PnlFiltres = New System.Windows.Forms.Panel()
        Me.dgvMouvements = New System.Windows.Forms.DataGridView()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.PnlSaisie = New System.Windows.Forms.Panel()
        Me.lblSaisieTitre = New System.Windows.Forms.Label()
        Me.lblDu = New System.Windows.Forms.Label()
        Me.dtpDebut = New System.Windows.Forms.DateTimePicker()
        Me.lblAu = New System.Windows.Forms.Label()
        Me.dtpFin = New System.Windows.Forms.DateTimePicker()
        Me.lblProduitFiltre = New System.Windows.Forms.Label()
        Me.cmbProduitFiltre = New System.Windows.Forms.ComboBox()
        Me.lblTypeFiltre = New System.Windows.Forms.Label()
        Me.cmbTypeFiltre = New System.Windows.Forms.ComboBox()
        Me.btnFiltrer = New System.Windows.Forms.Button()
        Me.lblProduit = New System.Windows.Forms.Label()
        Me.cmbProduit = New System.Windows.Forms.ComboBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.lblQuantite = New System.Windows.Forms.Label()
        Me.nudQuantite = New System.Windows.Forms.NumericUpDown()
        Me.lblRaison = New System.Windows.Forms.Label()
        Me.txtRaison = New System.Windows.Forms.TextBox()
        Me.btnEnregistrer = New System.Windows.Forms.Button()
        Me.PnlHeader.SuspendLayout()
        Me.PnlFiltres.SuspendLayout()
        CType(Me.dgvMouvements, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlSaisie.SuspendLayout()
        CType(Me.nudQuantite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PnlHeader
        '
        Me.PnlHeader.BackColor = System.Drawing.Color.FromArgb(15, 23, 42)
        Me.PnlHeader.Controls.Add(Me.lblTitre)
        Me.PnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.PnlHeader.Name = "PnlHeader"
        Me.PnlHeader.Size = New System.Drawing.Size(960, 56)
        Me.PnlHeader.TabIndex = 4
        '
        'lblTitre
        '
        Me.lblTitre.AutoSize = True
        Me.lblTitre.Font = New System.Drawing.Font("Segoe UI", 15.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitre.ForeColor = System.Drawing.Color.White
        Me.lblTitre.Location = New System.Drawing.Point(16, 10)
        Me.lblTitre.Name = "lblTitre"
        Me.lblTitre.Size = New System.Drawing.Size(230, 28)
        Me.lblTitre.TabIndex = 0
        Me.lblTitre.Text = "  Mouvements de stock"
        '
        'PnlFiltres
        '
        Me.PnlFiltres.BackColor = System.Drawing.Color.FromArgb(248, 250, 252)
        Me.PnlFiltres.Controls.Add(Me.lblDu)
        Me.PnlFiltres.Controls.Add(Me.dtpDebut)
        Me.PnlFiltres.Controls.Add(Me.lblAu)
        Me.PnlFiltres.Controls.Add(Me.dtpFin)
        Me.PnlFiltres.Controls.Add(Me.lblProduitFiltre)
        Me.PnlFiltres.Controls.Add(Me.cmbProduitFiltre)
        Me.PnlFiltres.Controls.Add(Me.lblTypeFiltre)
        Me.PnlFiltres.Controls.Add(Me.cmbTypeFiltre)
        Me.PnlFiltres.Controls.Add(Me.btnFiltrer)
        Me.PnlFiltres.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlFiltres.Location = New System.Drawing.Point(0, 56)
        Me.PnlFiltres.Name = "PnlFiltres"
        Me.PnlFiltres.Size = New System.Drawing.Size(960, 46)
        Me.PnlFiltres.TabIndex = 3
        '
        'lblDu
        '
        Me.lblDu.AutoSize = True
        Me.lblDu.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblDu.ForeColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.lblDu.Location = New System.Drawing.Point(12, 14)
        Me.lblDu.Text = "Du :"
        Me.lblDu.Name = "lblDu"
        Me.lblDu.TabIndex = 0
        '
        'dtpDebut
        '
        Me.dtpDebut.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.dtpDebut.Location = New System.Drawing.Point(45, 10)
        Me.dtpDebut.Size = New System.Drawing.Size(120, 25)
        Me.dtpDebut.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpDebut.Name = "dtpDebut"
        Me.dtpDebut.TabIndex = 1
        '
        'lblAu
        '
        Me.lblAu.AutoSize = True
        Me.lblAu.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblAu.ForeColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.lblAu.Location = New System.Drawing.Point(175, 14)
        Me.lblAu.Text = "au :"
        Me.lblAu.Name = "lblAu"
        Me.lblAu.TabIndex = 2
        '
        'dtpFin
        '
        Me.dtpFin.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.dtpFin.Location = New System.Drawing.Point(208, 10)
        Me.dtpFin.Size = New System.Drawing.Size(120, 25)
        Me.dtpFin.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpFin.Name = "dtpFin"
        Me.dtpFin.TabIndex = 3
        '
        'lblProduitFiltre
        '
        Me.lblProduitFiltre.AutoSize = True
        Me.lblProduitFiltre.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblProduitFiltre.ForeColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.lblProduitFiltre.Location = New System.Drawing.Point(345, 14)
        Me.lblProduitFiltre.Text = "Produit :"
        Me.lblProduitFiltre.Name = "lblProduitFiltre"
        Me.lblProduitFiltre.TabIndex = 4
        '
        'cmbProduitFiltre
        '
        Me.cmbProduitFiltre.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.cmbProduitFiltre.Location = New System.Drawing.Point(410, 10)
        Me.cmbProduitFiltre.Size = New System.Drawing.Size(230, 25)
        Me.cmbProduitFiltre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProduitFiltre.Name = "cmbProduitFiltre"
        Me.cmbProduitFiltre.TabIndex = 5
        '
        'lblTypeFiltre
        '
        Me.lblTypeFiltre.AutoSize = True
        Me.lblTypeFiltre.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblTypeFiltre.ForeColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.lblTypeFiltre.Location = New System.Drawing.Point(652, 14)
        Me.lblTypeFiltre.Text = "Type :"
        Me.lblTypeFiltre.Name = "lblTypeFiltre"
        Me.lblTypeFiltre.TabIndex = 6
        '
        'cmbTypeFiltre
        '
        Me.cmbTypeFiltre.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.cmbTypeFiltre.Location = New System.Drawing.Point(700, 10)
        Me.cmbTypeFiltre.Size = New System.Drawing.Size(120, 25)
        Me.cmbTypeFiltre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTypeFiltre.Items.AddRange(New Object() {"(Tous)", "entree", "sortie", "ajustement", "perte"})
        Me.cmbTypeFiltre.Name = "cmbTypeFiltre"
        Me.cmbTypeFiltre.TabIndex = 7
        '
        'btnFiltrer
        '
        Me.btnFiltrer.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.btnFiltrer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFiltrer.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnFiltrer.ForeColor = System.Drawing.Color.White
        Me.btnFiltrer.Location = New System.Drawing.Point(832, 8)
        Me.btnFiltrer.Size = New System.Drawing.Size(100, 29)
        Me.btnFiltrer.Text = "Afficher"
        Me.btnFiltrer.UseVisualStyleBackColor = False
        Me.btnFiltrer.Name = "btnFiltrer"
        Me.btnFiltrer.TabIndex = 8
        '
        'lblProduit
        '
        Me.lblProduit.AutoSize = True
        Me.lblProduit.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblProduit.ForeColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.lblProduit.Location = New System.Drawing.Point(12, 44)
        Me.lblProduit.Text = "Produit :"
        Me.lblProduit.Name = "lblProduit"
        Me.lblProduit.TabIndex = 9
        '
        'cmbProduit
        '
        Me.cmbProduit.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.cmbProduit.Location = New System.Drawing.Point(75, 40)
        Me.cmbProduit.Size = New System.Drawing.Size(250, 25)
        Me.cmbProduit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProduit.Name = "cmbProduit"
        Me.cmbProduit.TabIndex = 10
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblType.ForeColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.lblType.Location = New System.Drawing.Point(335, 44)
        Me.lblType.Text = "Type :"
        Me.lblType.Name = "lblType"
        Me.lblType.TabIndex = 11
        '
        'cmbType
        '
        Me.cmbType.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.cmbType.Location = New System.Drawing.Point(380, 40)
        Me.cmbType.Size = New System.Drawing.Size(110, 25)
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.Items.AddRange(New Object() {"ajustement", "perte"})
        Me.cmbType.Name = "cmbType"
        Me.cmbType.TabIndex = 12
        '
        'lblQuantite
        '
        Me.lblQuantite.AutoSize = True
        Me.lblQuantite.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblQuantite.ForeColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.lblQuantite.Location = New System.Drawing.Point(500, 44)
        Me.lblQuantite.Text = "Quantité :"
        Me.lblQuantite.Name = "lblQuantite"
        Me.lblQuantite.TabIndex = 13
        '
        'nudQuantite
        '
        Me.nudQuantite.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.nudQuantite.Location = New System.Drawing.Point(570, 40)
        Me.nudQuantite.Size = New System.Drawing.Size(80, 25)
        Me.nudQuantite.DecimalPlaces = 2
        Me.nudQuantite.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudQuantite.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.nudQuantite.Name = "nudQuantite"
        Me.nudQuantite.TabIndex = 14
        '
        'lblRaison
        '
        Me.lblRaison.AutoSize = True
        Me.lblRaison.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblRaison.ForeColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.lblRaison.Location = New System.Drawing.Point(660, 44)
        Me.lblRaison.Text = "Raison :"
        Me.lblRaison.Name = "lblRaison"
        Me.lblRaison.TabIndex = 15
        '
        'txtRaison
        '
        Me.txtRaison.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtRaison.Location = New System.Drawing.Point(715, 40)
        Me.txtRaison.Size = New System.Drawing.Size(130, 25)
        Me.txtRaison.MaxLength = 200
        Me.txtRaison.Name = "txtRaison"
        Me.txtRaison.TabIndex = 16
        '
        'btnEnregistrer
        '
        Me.btnEnregistrer.BackColor = System.Drawing.Color.FromArgb(34, 197, 94)
        Me.btnEnregistrer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEnregistrer.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnEnregistrer.ForeColor = System.Drawing.Color.White
        Me.btnEnregistrer.Location = New System.Drawing.Point(855, 38)
        Me.btnEnregistrer.Size = New System.Drawing.Size(100, 29)
        Me.btnEnregistrer.Text = "Enregistrer"
        Me.btnEnregistrer.UseVisualStyleBackColor = False
        Me.btnEnregistrer.Name = "btnEnregistrer"
        Me.btnEnregistrer.TabIndex = 17
        '
        'dgvMouvements
        '
        Me.dgvMouvements.AllowUserToAddRows = False
        Me.dgvMouvements.AllowUserToDeleteRows = False
        Me.dgvMouvements.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvMouvements.BackgroundColor = System.Drawing.Color.White
        Me.dgvMouvements.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvMouvements.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMouvements.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvMouvements.Location = New System.Drawing.Point(0, 102)
        Me.dgvMouvements.Name = "dgvMouvements"
        Me.dgvMouvements.ReadOnly = True
        Me.dgvMouvements.RowHeadersVisible = False
        Me.dgvMouvements.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvMouvements.Size = New System.Drawing.Size(960, 474)
        Me.dgvMouvements.TabIndex = 0
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.FromArgb(241, 245, 249)
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Italic)
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.lblStatus.Location = New System.Drawing.Point(0, 576)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Padding = New System.Windows.Forms.Padding(8, 0, 0, 0)
        Me.lblStatus.Size = New System.Drawing.Size(960, 24)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = "0 mouvement(s)"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PnlSaisie
        '
        Me.PnlSaisie.BackColor = System.Drawing.Color.FromArgb(248, 250, 252)
        Me.PnlSaisie.Controls.Add(Me.lblProduit)
        Me.PnlSaisie.Controls.Add(Me.cmbProduit)
        Me.PnlSaisie.Controls.Add(Me.lblType)
        Me.PnlSaisie.Controls.Add(Me.cmbType)
        Me.PnlSaisie.Controls.Add(Me.lblQuantite)
        Me.PnlSaisie.Controls.Add(Me.nudQuantite)
        Me.PnlSaisie.Controls.Add(Me.lblRaison)
        Me.PnlSaisie.Controls.Add(Me.txtRaison)
        Me.PnlSaisie.Controls.Add(Me.btnEnregistrer)
        Me.PnlSaisie.Controls.Add(Me.lblSaisieTitre)
        Me.PnlSaisie.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlSaisie.Location = New System.Drawing.Point(0, 600)
        Me.PnlSaisie.Name = "PnlSaisie"
        Me.PnlSaisie.Size = New System.Drawing.Size(960, 86)
        Me.PnlSaisie.TabIndex = 2
        '
        'lblSaisieTitre
        '
        Me.lblSaisieTitre.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.lblSaisieTitre.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSaisieTitre.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblSaisieTitre.ForeColor = System.Drawing.Color.White
        Me.lblSaisieTitre.Location = New System.Drawing.Point(0, 0)
        Me.lblSaisieTitre.Name = "lblSaisieTitre"
        Me.lblSaisieTitre.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.lblSaisieTitre.Size = New System.Drawing.Size(960, 30)
        Me.lblSaisieTitre.TabIndex = 20
        Me.lblSaisieTitre.Text = "Nouveau mouvement : perte (quantité retirée) ou ajustement (+ ajoute, − retire)"
        Me.lblSaisieTitre.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MouvementStockForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(960, 686)
        Me.Controls.Add(Me.dgvMouvements)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.PnlSaisie)
        Me.Controls.Add(Me.PnlFiltres)
        Me.Controls.Add(Me.PnlHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "MouvementStockForm"
        Me.Text = "Mouvements de stock"
        Me.PnlHeader.ResumeLayout(False)
        Me.PnlHeader.PerformLayout()
        Me.PnlFiltres.ResumeLayout(False)
        Me.PnlFiltres.PerformLayout()
        CType(Me.dgvMouvements, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudQuantite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlSaisie.ResumeLayout(False)
        Me.PnlSaisie.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PnlHeader        As Panel
    Friend WithEvents lblTitre         As Label
    Friend WithEvents PnlFiltres       As Panel
    Friend WithEvents dgvMouvements    As DataGridView
    Friend WithEvents lblStatus        As Label
    Friend WithEvents PnlSaisie        As Panel
    Friend WithEvents lblSaisieTitre   As Label
    Friend WithEvents lblDu            As Label
    Friend WithEvents dtpDebut         As DateTimePicker
    Friend WithEvents lblAu            As Label
    Friend WithEvents dtpFin           As DateTimePicker
    Friend WithEvents lblProduitFiltre As Label
    Friend WithEvents cmbProduitFiltre As ComboBox
    Friend WithEvents lblTypeFiltre    As Label
    Friend WithEvents cmbTypeFiltre    As ComboBox
    Friend WithEvents btnFiltrer       As Button
    Friend WithEvents lblProduit       As Label
    Friend WithEvents cmbProduit       As ComboBox
    Friend WithEvents lblType          As Label
    Friend WithEvents cmbType          As ComboBox
    Friend WithEvents lblQuantite      As Label
    Friend WithEvents nudQuantite      As NumericUpDown
    Friend WithEvents lblRaison        As Label
    Friend WithEvents txtRaison        As TextBox
    Friend WithEvents btnEnregistrer   As Button
End Class
