<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmEtiquettes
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
        Me.pnlAccent = New System.Windows.Forms.Panel()
        Me.lblTitre = New System.Windows.Forms.Label()
        Me.lblSousTitre = New System.Windows.Forms.Label()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlGauche = New System.Windows.Forms.Panel()
        Me.lblRechercheLabel = New System.Windows.Forms.Label()
        Me.txtRecherche = New System.Windows.Forms.TextBox()
        Me.dgvProduits = New System.Windows.Forms.DataGridView()
        Me.lblCompteur = New System.Windows.Forms.Label()
        Me.pnlDroite = New System.Windows.Forms.Panel()
        Me.pnlPreview = New System.Windows.Forms.Panel()
        Me.picPreview = New System.Windows.Forms.PictureBox()
        Me.lblProduitSelectionne = New System.Windows.Forms.Label()
        Me.lblPreviewTitre = New System.Windows.Forms.Label()
        Me.pnlOptions = New System.Windows.Forms.Panel()
        Me.lblTypeLabel = New System.Windows.Forms.Label()
        Me.rbQRCode = New System.Windows.Forms.RadioButton()
        Me.rbCode128 = New System.Windows.Forms.RadioButton()
        Me.pnlBoutons = New System.Windows.Forms.Panel()
        Me.btnEnregistrer = New System.Windows.Forms.Button()
        Me.btnEnregistrerTous = New System.Windows.Forms.Button()
        Me.btnImprimer = New System.Windows.Forms.Button()
        Me.btnFermer = New System.Windows.Forms.Button()
        Me.pnlInfo = New System.Windows.Forms.Panel()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.pnlHeader.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlGauche.SuspendLayout()
        CType(Me.dgvProduits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDroite.SuspendLayout()
        Me.pnlPreview.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOptions.SuspendLayout()
        Me.pnlBoutons.SuspendLayout()
        Me.pnlInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(20, 30, 60)
        Me.pnlHeader.Controls.Add(Me.pnlAccent)
        Me.pnlHeader.Controls.Add(Me.lblSousTitre)
        Me.pnlHeader.Controls.Add(Me.lblTitre)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Height = 80
        Me.pnlHeader.Name = "pnlHeader"
        '
        'pnlAccent
        '
        Me.pnlAccent.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.pnlAccent.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlAccent.Width = 5
        Me.pnlAccent.Name = "pnlAccent"
        '
        'lblTitre
        '
        Me.lblTitre.Font = New System.Drawing.Font("Segoe UI", 16.0F, System.Drawing.FontStyle.Bold)
        Me.lblTitre.ForeColor = System.Drawing.Color.White
        Me.lblTitre.Location = New System.Drawing.Point(18, 10)
        Me.lblTitre.Name = "lblTitre"
        Me.lblTitre.Size = New System.Drawing.Size(500, 30)
        Me.lblTitre.Text = "Générateur d'Étiquettes Produits"
        '
        'lblSousTitre
        '
        Me.lblSousTitre.Font = New System.Drawing.Font("Segoe UI", 9.0F)
        Me.lblSousTitre.ForeColor = System.Drawing.Color.FromArgb(147, 197, 253)
        Me.lblSousTitre.Location = New System.Drawing.Point(18, 44)
        Me.lblSousTitre.Name = "lblSousTitre"
        Me.lblSousTitre.Size = New System.Drawing.Size(600, 22)
        Me.lblSousTitre.Text = "Générez des QR codes ou codes-barres à coller sur vos produits · Scan = sélection automatique du produit"
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.FromArgb(248, 249, 252)
        Me.pnlMain.Controls.Add(Me.pnlDroite)
        Me.pnlMain.Controls.Add(Me.pnlGauche)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(12)
        '
        'pnlGauche
        '
        Me.pnlGauche.BackColor = System.Drawing.Color.White
        Me.pnlGauche.Controls.Add(Me.dgvProduits)
        Me.pnlGauche.Controls.Add(Me.lblCompteur)
        Me.pnlGauche.Controls.Add(Me.txtRecherche)
        Me.pnlGauche.Controls.Add(Me.lblRechercheLabel)
        Me.pnlGauche.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlGauche.Name = "pnlGauche"
        Me.pnlGauche.Padding = New System.Windows.Forms.Padding(10)
        Me.pnlGauche.Width = 420
        '
        'lblRechercheLabel
        '
        Me.lblRechercheLabel.Font = New System.Drawing.Font("Segoe UI", 9.0F, System.Drawing.FontStyle.Bold)
        Me.lblRechercheLabel.ForeColor = System.Drawing.Color.FromArgb(20, 30, 60)
        Me.lblRechercheLabel.Location = New System.Drawing.Point(10, 10)
        Me.lblRechercheLabel.Name = "lblRechercheLabel"
        Me.lblRechercheLabel.Size = New System.Drawing.Size(200, 18)
        Me.lblRechercheLabel.Text = "Rechercher un produit :"
        '
        'txtRecherche
        '
        Me.txtRecherche.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRecherche.Font = New System.Drawing.Font("Segoe UI", 10.0F)
        Me.txtRecherche.Location = New System.Drawing.Point(10, 32)
        Me.txtRecherche.Name = "txtRecherche"
        Me.txtRecherche.Size = New System.Drawing.Size(390, 26)
        Me.txtRecherche.AccessibleDescription = "Nom ou code produit…"
        '
        'dgvProduits
        '
        Me.dgvProduits.AllowUserToAddRows = False
        Me.dgvProduits.AllowUserToDeleteRows = False
        Me.dgvProduits.BackgroundColor = System.Drawing.Color.White
        Me.dgvProduits.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvProduits.ColumnHeadersHeight = 32
        Me.dgvProduits.Location = New System.Drawing.Point(10, 66)
        Me.dgvProduits.MultiSelect = False
        Me.dgvProduits.Name = "dgvProduits"
        Me.dgvProduits.ReadOnly = True
        Me.dgvProduits.RowHeadersVisible = False
        Me.dgvProduits.RowTemplate.Height = 28
        Me.dgvProduits.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvProduits.Size = New System.Drawing.Size(390, 490)
        Me.dgvProduits.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'lblCompteur
        '
        Me.lblCompteur.Font = New System.Drawing.Font("Segoe UI", 8.5F)
        Me.lblCompteur.ForeColor = System.Drawing.Color.FromArgb(100, 116, 139)
        Me.lblCompteur.Location = New System.Drawing.Point(10, 564)
        Me.lblCompteur.Name = "lblCompteur"
        Me.lblCompteur.Size = New System.Drawing.Size(390, 20)
        Me.lblCompteur.Text = "—"
        '
        'pnlDroite
        '
        Me.pnlDroite.BackColor = System.Drawing.Color.FromArgb(248, 249, 252)
        Me.pnlDroite.Controls.Add(Me.pnlPreview)
        Me.pnlDroite.Controls.Add(Me.pnlInfo)
        Me.pnlDroite.Controls.Add(Me.pnlBoutons)
        Me.pnlDroite.Controls.Add(Me.pnlOptions)
        Me.pnlDroite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDroite.Name = "pnlDroite"
        Me.pnlDroite.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        '
        'pnlPreview
        '
        Me.pnlPreview.BackColor = System.Drawing.Color.White
        Me.pnlPreview.Controls.Add(Me.picPreview)
        Me.pnlPreview.Controls.Add(Me.lblProduitSelectionne)
        Me.pnlPreview.Controls.Add(Me.lblPreviewTitre)
        Me.pnlPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Padding = New System.Windows.Forms.Padding(10)
        '
        'lblPreviewTitre
        '
        Me.lblPreviewTitre.Font = New System.Drawing.Font("Segoe UI", 10.0F, System.Drawing.FontStyle.Bold)
        Me.lblPreviewTitre.ForeColor = System.Drawing.Color.FromArgb(20, 30, 60)
        Me.lblPreviewTitre.Location = New System.Drawing.Point(10, 10)
        Me.lblPreviewTitre.Name = "lblPreviewTitre"
        Me.lblPreviewTitre.Size = New System.Drawing.Size(300, 22)
        Me.lblPreviewTitre.Text = "Aperçu de l'étiquette"
        '
        'lblProduitSelectionne
        '
        Me.lblProduitSelectionne.Font = New System.Drawing.Font("Segoe UI", 9.0F)
        Me.lblProduitSelectionne.ForeColor = System.Drawing.Color.FromArgb(100, 116, 139)
        Me.lblProduitSelectionne.Location = New System.Drawing.Point(10, 34)
        Me.lblProduitSelectionne.Name = "lblProduitSelectionne"
        Me.lblProduitSelectionne.Size = New System.Drawing.Size(400, 18)
        Me.lblProduitSelectionne.Text = "Sélectionnez un produit dans la liste"
        '
        'picPreview
        '
        Me.picPreview.BackColor = System.Drawing.Color.FromArgb(241, 245, 255)
        Me.picPreview.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.picPreview.Location = New System.Drawing.Point(10, 58)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(420, 440)
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picPreview.TabStop = False
        '
        'pnlOptions
        '
        Me.pnlOptions.BackColor = System.Drawing.Color.White
        Me.pnlOptions.Controls.Add(Me.rbCode128)
        Me.pnlOptions.Controls.Add(Me.rbQRCode)
        Me.pnlOptions.Controls.Add(Me.lblTypeLabel)
        Me.pnlOptions.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlOptions.Height = 60
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Padding = New System.Windows.Forms.Padding(10, 8, 10, 8)
        '
        'lblTypeLabel
        '
        Me.lblTypeLabel.AutoSize = True
        Me.lblTypeLabel.Font = New System.Drawing.Font("Segoe UI", 9.0F, System.Drawing.FontStyle.Bold)
        Me.lblTypeLabel.ForeColor = System.Drawing.Color.FromArgb(20, 30, 60)
        Me.lblTypeLabel.Location = New System.Drawing.Point(10, 18)
        Me.lblTypeLabel.Name = "lblTypeLabel"
        Me.lblTypeLabel.Text = "Type d'étiquette :"
        '
        'rbQRCode
        '
        Me.rbQRCode.AutoSize = True
        Me.rbQRCode.Checked = True
        Me.rbQRCode.Font = New System.Drawing.Font("Segoe UI", 10.0F)
        Me.rbQRCode.ForeColor = System.Drawing.Color.FromArgb(20, 30, 60)
        Me.rbQRCode.Location = New System.Drawing.Point(140, 14)
        Me.rbQRCode.Name = "rbQRCode"
        Me.rbQRCode.Size = New System.Drawing.Size(90, 23)
        Me.rbQRCode.Text = "QR Code"
        '
        'rbCode128
        '
        Me.rbCode128.AutoSize = True
        Me.rbCode128.Font = New System.Drawing.Font("Segoe UI", 10.0F)
        Me.rbCode128.ForeColor = System.Drawing.Color.FromArgb(20, 30, 60)
        Me.rbCode128.Location = New System.Drawing.Point(250, 14)
        Me.rbCode128.Name = "rbCode128"
        Me.rbCode128.Size = New System.Drawing.Size(100, 23)
        Me.rbCode128.Text = "Code-barres"
        '
        'pnlBoutons
        '
        Me.pnlBoutons.BackColor = System.Drawing.Color.FromArgb(248, 249, 252)
        Me.pnlBoutons.Controls.Add(Me.btnFermer)
        Me.pnlBoutons.Controls.Add(Me.btnImprimer)
        Me.pnlBoutons.Controls.Add(Me.btnEnregistrerTous)
        Me.pnlBoutons.Controls.Add(Me.btnEnregistrer)
        Me.pnlBoutons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBoutons.Height = 62
        Me.pnlBoutons.Name = "pnlBoutons"
        '
        'btnEnregistrer
        '
        Me.btnEnregistrer.BackColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.btnEnregistrer.Enabled = False
        Me.btnEnregistrer.FlatAppearance.BorderSize = 0
        Me.btnEnregistrer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEnregistrer.Font = New System.Drawing.Font("Segoe UI", 9.5F, System.Drawing.FontStyle.Bold)
        Me.btnEnregistrer.ForeColor = System.Drawing.Color.White
        Me.btnEnregistrer.Location = New System.Drawing.Point(12, 12)
        Me.btnEnregistrer.Name = "btnEnregistrer"
        Me.btnEnregistrer.Size = New System.Drawing.Size(140, 38)
        Me.btnEnregistrer.Text = "💾 Enregistrer"
        Me.btnEnregistrer.UseVisualStyleBackColor = False
        Me.btnEnregistrer.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnEnregistrerTous
        '
        Me.btnEnregistrerTous.BackColor = System.Drawing.Color.FromArgb(22, 193, 96)
        Me.btnEnregistrerTous.FlatAppearance.BorderSize = 0
        Me.btnEnregistrerTous.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEnregistrerTous.Font = New System.Drawing.Font("Segoe UI", 9.5F, System.Drawing.FontStyle.Bold)
        Me.btnEnregistrerTous.ForeColor = System.Drawing.Color.White
        Me.btnEnregistrerTous.Location = New System.Drawing.Point(162, 12)
        Me.btnEnregistrerTous.Name = "btnEnregistrerTous"
        Me.btnEnregistrerTous.Size = New System.Drawing.Size(160, 38)
        Me.btnEnregistrerTous.Text = "📦 Tous les produits"
        Me.btnEnregistrerTous.UseVisualStyleBackColor = False
        Me.btnEnregistrerTous.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnImprimer
        '
        Me.btnImprimer.BackColor = System.Drawing.Color.FromArgb(100, 116, 139)
        Me.btnImprimer.Enabled = False
        Me.btnImprimer.FlatAppearance.BorderSize = 0
        Me.btnImprimer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImprimer.Font = New System.Drawing.Font("Segoe UI", 9.5F, System.Drawing.FontStyle.Bold)
        Me.btnImprimer.ForeColor = System.Drawing.Color.White
        Me.btnImprimer.Location = New System.Drawing.Point(332, 12)
        Me.btnImprimer.Name = "btnImprimer"
        Me.btnImprimer.Size = New System.Drawing.Size(110, 38)
        Me.btnImprimer.Text = "🖨 Imprimer"
        Me.btnImprimer.UseVisualStyleBackColor = False
        Me.btnImprimer.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnFermer
        '
        Me.btnFermer.BackColor = System.Drawing.Color.FromArgb(220, 53, 69)
        Me.btnFermer.FlatAppearance.BorderSize = 0
        Me.btnFermer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFermer.Font = New System.Drawing.Font("Segoe UI", 9.5F, System.Drawing.FontStyle.Bold)
        Me.btnFermer.ForeColor = System.Drawing.Color.White
        Me.btnFermer.Location = New System.Drawing.Point(452, 12)
        Me.btnFermer.Name = "btnFermer"
        Me.btnFermer.Size = New System.Drawing.Size(90, 38)
        Me.btnFermer.Text = "✕ Fermer"
        Me.btnFermer.UseVisualStyleBackColor = False
        Me.btnFermer.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'pnlInfo
        '
        Me.pnlInfo.BackColor = System.Drawing.Color.FromArgb(241, 245, 255)
        Me.pnlInfo.Controls.Add(Me.lblInfo)
        Me.pnlInfo.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlInfo.Height = 38
        Me.pnlInfo.Name = "pnlInfo"
        '
        'lblInfo
        '
        Me.lblInfo.Font = New System.Drawing.Font("Segoe UI", 8.5F)
        Me.lblInfo.ForeColor = System.Drawing.Color.FromArgb(67, 97, 238)
        Me.lblInfo.Location = New System.Drawing.Point(10, 8)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(700, 24)
        Me.lblInfo.Text = "📡  Tout lecteur de code (USB, Bluetooth, téléphone via ""Barcode to PC"") envoie le code au champ de scan de FrmVente → produit sélectionné automatiquement."
        '
        'FrmEtiquettes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0F, 15.0F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FrmEtiquettes"
        Me.Text = "Générateur d'Étiquettes — BrasavanPrint"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlGauche.ResumeLayout(False)
        Me.pnlGauche.PerformLayout()
        CType(Me.dgvProduits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDroite.ResumeLayout(False)
        Me.pnlPreview.ResumeLayout(False)
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOptions.ResumeLayout(False)
        Me.pnlOptions.PerformLayout()
        Me.pnlBoutons.ResumeLayout(False)
        Me.pnlInfo.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents pnlHeader As Panel
    Friend WithEvents pnlAccent As Panel
    Friend WithEvents lblTitre As Label
    Friend WithEvents lblSousTitre As Label
    Friend WithEvents pnlMain As Panel
    Friend WithEvents pnlGauche As Panel
    Friend WithEvents lblRechercheLabel As Label
    Friend WithEvents txtRecherche As TextBox
    Friend WithEvents dgvProduits As DataGridView
    Friend WithEvents lblCompteur As Label
    Friend WithEvents pnlDroite As Panel
    Friend WithEvents pnlPreview As Panel
    Friend WithEvents picPreview As PictureBox
    Friend WithEvents lblProduitSelectionne As Label
    Friend WithEvents lblPreviewTitre As Label
    Friend WithEvents pnlOptions As Panel
    Friend WithEvents lblTypeLabel As Label
    Friend WithEvents rbQRCode As RadioButton
    Friend WithEvents rbCode128 As RadioButton
    Friend WithEvents pnlBoutons As Panel
    Friend WithEvents btnEnregistrer As Button
    Friend WithEvents btnEnregistrerTous As Button
    Friend WithEvents btnImprimer As Button
    Friend WithEvents btnFermer As Button
    Friend WithEvents pnlInfo As Panel
    Friend WithEvents lblInfo As Label
End Class
