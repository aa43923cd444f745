<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmModifierVente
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblTitrePrincipal = New System.Windows.Forms.Label()
        Me.lblInfoFacture = New System.Windows.Forms.Label()
        Me.pnlAjout = New System.Windows.Forms.Panel()
        Me.lblAjout = New System.Windows.Forms.Label()
        Me.txtProduit = New System.Windows.Forms.TextBox()
        Me.lblQuantite = New System.Windows.Forms.Label()
        Me.nudQuantite = New System.Windows.Forms.NumericUpDown()
        Me.btnAjouter = New System.Windows.Forms.Button()
        Me.dgvLignes = New System.Windows.Forms.DataGridView()
        Me.colCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colProduit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colQuantite = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrix = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRemise = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlBas = New System.Windows.Forms.Panel()
        Me.btnRetirerLigne = New System.Windows.Forms.Button()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.cmbModePaiement = New System.Windows.Forms.ComboBox()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.btnEnregistrer = New System.Windows.Forms.Button()
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.pnlHeader.SuspendLayout()
        Me.pnlAjout.SuspendLayout()
        CType(Me.nudQuantite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvLignes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBas.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(10, 20, 80)
        Me.pnlHeader.Controls.Add(Me.lblInfoFacture)
        Me.pnlHeader.Controls.Add(Me.lblTitrePrincipal)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(860, 60)
        Me.pnlHeader.TabIndex = 0
        '
        'lblTitrePrincipal
        '
        Me.lblTitrePrincipal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitrePrincipal.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitrePrincipal.ForeColor = System.Drawing.Color.White
        Me.lblTitrePrincipal.Location = New System.Drawing.Point(0, 0)
        Me.lblTitrePrincipal.Name = "lblTitrePrincipal"
        Me.lblTitrePrincipal.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        Me.lblTitrePrincipal.Size = New System.Drawing.Size(500, 60)
        Me.lblTitrePrincipal.TabIndex = 0
        Me.lblTitrePrincipal.Text = "  ✏  Modifier la vente"
        Me.lblTitrePrincipal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblInfoFacture
        '
        Me.lblInfoFacture.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblInfoFacture.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblInfoFacture.ForeColor = System.Drawing.Color.FromArgb(130, 155, 215)
        Me.lblInfoFacture.Location = New System.Drawing.Point(500, 0)
        Me.lblInfoFacture.Name = "lblInfoFacture"
        Me.lblInfoFacture.Padding = New System.Windows.Forms.Padding(0, 0, 14, 0)
        Me.lblInfoFacture.Size = New System.Drawing.Size(360, 60)
        Me.lblInfoFacture.TabIndex = 1
        Me.lblInfoFacture.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlAjout
        '
        Me.pnlAjout.BackColor = System.Drawing.Color.FromArgb(245, 247, 254)
        Me.pnlAjout.Controls.Add(Me.btnAjouter)
        Me.pnlAjout.Controls.Add(Me.nudQuantite)
        Me.pnlAjout.Controls.Add(Me.lblQuantite)
        Me.pnlAjout.Controls.Add(Me.txtProduit)
        Me.pnlAjout.Controls.Add(Me.lblAjout)
        Me.pnlAjout.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAjout.Location = New System.Drawing.Point(0, 60)
        Me.pnlAjout.Name = "pnlAjout"
        Me.pnlAjout.Size = New System.Drawing.Size(860, 52)
        Me.pnlAjout.TabIndex = 1
        '
        'lblAjout
        '
        Me.lblAjout.AutoSize = True
        Me.lblAjout.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblAjout.ForeColor = System.Drawing.Color.FromArgb(10, 20, 80)
        Me.lblAjout.Location = New System.Drawing.Point(14, 17)
        Me.lblAjout.Name = "lblAjout"
        Me.lblAjout.Size = New System.Drawing.Size(120, 17)
        Me.lblAjout.TabIndex = 0
        Me.lblAjout.Text = "Ajouter un produit :"
        '
        'txtProduit
        '
        Me.txtProduit.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtProduit.Location = New System.Drawing.Point(150, 13)
        Me.txtProduit.Name = "txtProduit"
        Me.txtProduit.Size = New System.Drawing.Size(280, 25)
        Me.txtProduit.TabIndex = 1
        '
        'lblQuantite
        '
        Me.lblQuantite.AutoSize = True
        Me.lblQuantite.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblQuantite.ForeColor = System.Drawing.Color.FromArgb(10, 20, 80)
        Me.lblQuantite.Location = New System.Drawing.Point(444, 17)
        Me.lblQuantite.Name = "lblQuantite"
        Me.lblQuantite.Size = New System.Drawing.Size(35, 17)
        Me.lblQuantite.TabIndex = 2
        Me.lblQuantite.Text = "Qté :"
        '
        'nudQuantite
        '
        Me.nudQuantite.DecimalPlaces = 2
        Me.nudQuantite.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.nudQuantite.Location = New System.Drawing.Point(486, 13)
        Me.nudQuantite.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudQuantite.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudQuantite.Name = "nudQuantite"
        Me.nudQuantite.Size = New System.Drawing.Size(90, 25)
        Me.nudQuantite.TabIndex = 3
        Me.nudQuantite.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nudQuantite.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnAjouter
        '
        Me.btnAjouter.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.btnAjouter.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAjouter.FlatAppearance.BorderSize = 0
        Me.btnAjouter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAjouter.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnAjouter.ForeColor = System.Drawing.Color.White
        Me.btnAjouter.Location = New System.Drawing.Point(590, 10)
        Me.btnAjouter.Name = "btnAjouter"
        Me.btnAjouter.Size = New System.Drawing.Size(120, 32)
        Me.btnAjouter.TabIndex = 4
        Me.btnAjouter.Text = "➕  Ajouter"
        Me.btnAjouter.UseVisualStyleBackColor = False
        '
        'dgvLignes
        '
        Me.dgvLignes.AllowUserToAddRows = False
        Me.dgvLignes.AllowUserToDeleteRows = False
        Me.dgvLignes.AllowUserToResizeRows = False
        Me.dgvLignes.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvLignes.BackgroundColor = System.Drawing.Color.White
        Me.dgvLignes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvLignes.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.dgvLignes.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvLignes.ColumnHeadersHeight = 32
        Me.dgvLignes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCode, Me.colProduit, Me.colQuantite, Me.colPrix, Me.colRemise, Me.colTotal})
        Me.dgvLignes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvLignes.EnableHeadersVisualStyles = False
        Me.dgvLignes.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.dgvLignes.Location = New System.Drawing.Point(0, 112)
        Me.dgvLignes.MultiSelect = False
        Me.dgvLignes.Name = "dgvLignes"
        Me.dgvLignes.RowHeadersVisible = False
        Me.dgvLignes.RowTemplate.Height = 28
        Me.dgvLignes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvLignes.Size = New System.Drawing.Size(860, 332)
        Me.dgvLignes.TabIndex = 2
        '
        'colCode
        '
        Me.colCode.FillWeight = 60.0!
        Me.colCode.HeaderText = "Code"
        Me.colCode.Name = "colCode"
        Me.colCode.ReadOnly = True
        '
        'colProduit
        '
        Me.colProduit.FillWeight = 160.0!
        Me.colProduit.HeaderText = "Produit"
        Me.colProduit.Name = "colProduit"
        Me.colProduit.ReadOnly = True
        '
        'colQuantite
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(255, 250, 225)
        DataGridViewCellStyle2.Format = "N2"
        Me.colQuantite.DefaultCellStyle = DataGridViewCellStyle2
        Me.colQuantite.FillWeight = 60.0!
        Me.colQuantite.HeaderText = "Quantité ✎"
        Me.colQuantite.Name = "colQuantite"
        Me.colQuantite.ValueType = GetType(Decimal)
        '
        'colPrix
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N0"
        Me.colPrix.DefaultCellStyle = DataGridViewCellStyle3
        Me.colPrix.FillWeight = 70.0!
        Me.colPrix.HeaderText = "Prix unitaire"
        Me.colPrix.Name = "colPrix"
        Me.colPrix.ReadOnly = True
        '
        'colRemise
        '
        Me.colRemise.DefaultCellStyle = DataGridViewCellStyle3
        Me.colRemise.FillWeight = 60.0!
        Me.colRemise.HeaderText = "Remise"
        Me.colRemise.Name = "colRemise"
        Me.colRemise.ReadOnly = True
        '
        'colTotal
        '
        Me.colTotal.DefaultCellStyle = DataGridViewCellStyle3
        Me.colTotal.FillWeight = 80.0!
        Me.colTotal.HeaderText = "Total TTC"
        Me.colTotal.Name = "colTotal"
        Me.colTotal.ReadOnly = True
        '
        'pnlBas
        '
        Me.pnlBas.BackColor = System.Drawing.Color.FromArgb(238, 241, 252)
        Me.pnlBas.Controls.Add(Me.btnRetirerLigne)
        Me.pnlBas.Controls.Add(Me.lblMode)
        Me.pnlBas.Controls.Add(Me.cmbModePaiement)
        Me.pnlBas.Controls.Add(Me.lblTotal)
        Me.pnlBas.Controls.Add(Me.btnEnregistrer)
        Me.pnlBas.Controls.Add(Me.btnAnnuler)
        Me.pnlBas.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBas.Location = New System.Drawing.Point(0, 444)
        Me.pnlBas.Name = "pnlBas"
        Me.pnlBas.Size = New System.Drawing.Size(860, 96)
        Me.pnlBas.TabIndex = 3
        '
        'btnRetirerLigne
        '
        Me.btnRetirerLigne.BackColor = System.Drawing.Color.FromArgb(220, 53, 69)
        Me.btnRetirerLigne.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRetirerLigne.FlatAppearance.BorderSize = 0
        Me.btnRetirerLigne.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRetirerLigne.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnRetirerLigne.ForeColor = System.Drawing.Color.White
        Me.btnRetirerLigne.Location = New System.Drawing.Point(14, 10)
        Me.btnRetirerLigne.Name = "btnRetirerLigne"
        Me.btnRetirerLigne.Size = New System.Drawing.Size(170, 30)
        Me.btnRetirerLigne.TabIndex = 0
        Me.btnRetirerLigne.Text = "🗑  Retirer la ligne"
        Me.btnRetirerLigne.UseVisualStyleBackColor = False
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblMode.ForeColor = System.Drawing.Color.FromArgb(10, 20, 80)
        Me.lblMode.Location = New System.Drawing.Point(14, 58)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(130, 17)
        Me.lblMode.TabIndex = 1
        Me.lblMode.Text = "Mode de paiement :"
        '
        'cmbModePaiement
        '
        Me.cmbModePaiement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModePaiement.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.cmbModePaiement.Items.AddRange(New Object() {"Espèces", "Carte", "Chèque", "Virement", "Mobile Money"})
        Me.cmbModePaiement.Location = New System.Drawing.Point(150, 54)
        Me.cmbModePaiement.Name = "cmbModePaiement"
        Me.cmbModePaiement.Size = New System.Drawing.Size(170, 25)
        Me.cmbModePaiement.TabIndex = 2
        '
        'lblTotal
        '
        Me.lblTotal.Font = New System.Drawing.Font("Segoe UI", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblTotal.ForeColor = System.Drawing.Color.FromArgb(10, 20, 80)
        Me.lblTotal.Location = New System.Drawing.Point(340, 10)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(500, 30)
        Me.lblTotal.TabIndex = 3
        Me.lblTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnEnregistrer
        '
        Me.btnEnregistrer.BackColor = System.Drawing.Color.FromArgb(40, 167, 69)
        Me.btnEnregistrer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnEnregistrer.FlatAppearance.BorderSize = 0
        Me.btnEnregistrer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEnregistrer.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnEnregistrer.ForeColor = System.Drawing.Color.White
        Me.btnEnregistrer.Location = New System.Drawing.Point(560, 50)
        Me.btnEnregistrer.Name = "btnEnregistrer"
        Me.btnEnregistrer.Size = New System.Drawing.Size(160, 34)
        Me.btnEnregistrer.TabIndex = 4
        Me.btnEnregistrer.Text = "💾  Enregistrer"
        Me.btnEnregistrer.UseVisualStyleBackColor = False
        '
        'btnAnnuler
        '
        Me.btnAnnuler.BackColor = System.Drawing.Color.FromArgb(230, 230, 240)
        Me.btnAnnuler.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAnnuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnuler.FlatAppearance.BorderSize = 0
        Me.btnAnnuler.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAnnuler.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.btnAnnuler.ForeColor = System.Drawing.Color.FromArgb(60, 60, 80)
        Me.btnAnnuler.Location = New System.Drawing.Point(730, 50)
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.Size = New System.Drawing.Size(110, 34)
        Me.btnAnnuler.TabIndex = 5
        Me.btnAnnuler.Text = "Annuler"
        Me.btnAnnuler.UseVisualStyleBackColor = False
        '
        'FrmModifierVente
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(232, 236, 252)
        Me.CancelButton = Me.btnAnnuler
        Me.ClientSize = New System.Drawing.Size(860, 540)
        Me.Controls.Add(Me.dgvLignes)
        Me.Controls.Add(Me.pnlBas)
        Me.Controls.Add(Me.pnlAjout)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(760, 480)
        Me.Name = "FrmModifierVente"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Modifier la vente — ZalriVel"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlAjout.ResumeLayout(False)
        Me.pnlAjout.PerformLayout()
        CType(Me.nudQuantite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvLignes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBas.ResumeLayout(False)
        Me.pnlBas.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblTitrePrincipal As System.Windows.Forms.Label
    Friend WithEvents lblInfoFacture As System.Windows.Forms.Label
    Friend WithEvents pnlAjout As System.Windows.Forms.Panel
    Friend WithEvents lblAjout As System.Windows.Forms.Label
    Friend WithEvents txtProduit As System.Windows.Forms.TextBox
    Friend WithEvents lblQuantite As System.Windows.Forms.Label
    Friend WithEvents nudQuantite As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnAjouter As System.Windows.Forms.Button
    Friend WithEvents dgvLignes As System.Windows.Forms.DataGridView
    Friend WithEvents colCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colProduit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colQuantite As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPrix As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRemise As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTotal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pnlBas As System.Windows.Forms.Panel
    Friend WithEvents btnRetirerLigne As System.Windows.Forms.Button
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents cmbModePaiement As System.Windows.Forms.ComboBox
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents btnEnregistrer As System.Windows.Forms.Button
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
End Class
