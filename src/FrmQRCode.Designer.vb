<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmQRCode
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents pnlAccent As System.Windows.Forms.Panel
    Friend WithEvents lblTitre As System.Windows.Forms.Label
    Friend WithEvents lblNomProduit As System.Windows.Forms.Label

    Friend WithEvents pnlBody As System.Windows.Forms.Panel
    Friend WithEvents picQRCode As System.Windows.Forms.PictureBox
    Friend WithEvents pnlCodeLabel As System.Windows.Forms.Panel
    Friend WithEvents lblCodeCaption As System.Windows.Forms.Label
    Friend WithEvents lblCodeValue As System.Windows.Forms.Label
    Friend WithEvents lblInstructions As System.Windows.Forms.Label

    Friend WithEvents pnlFooter As System.Windows.Forms.Panel
    Friend WithEvents btnSauvegarder As System.Windows.Forms.Button
    Friend WithEvents btnFermer As System.Windows.Forms.Button

    'REQUIRED by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.pnlAccent = New System.Windows.Forms.Panel()
        Me.lblTitre = New System.Windows.Forms.Label()
        Me.lblNomProduit = New System.Windows.Forms.Label()
        Me.pnlBody = New System.Windows.Forms.Panel()
        Me.picQRCode = New System.Windows.Forms.PictureBox()
        Me.pnlCodeLabel = New System.Windows.Forms.Panel()
        Me.lblCodeCaption = New System.Windows.Forms.Label()
        Me.lblCodeValue = New System.Windows.Forms.Label()
        Me.pnlFooter = New System.Windows.Forms.Panel()
        Me.btnSauvegarder = New System.Windows.Forms.Button()
        Me.btnFermer = New System.Windows.Forms.Button()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.pnlHeader.SuspendLayout()
        Me.pnlBody.SuspendLayout()
        CType(Me.picQRCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCodeLabel.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.pnlAccent)
        Me.pnlHeader.Controls.Add(Me.lblNomProduit)
        Me.pnlHeader.Controls.Add(Me.lblTitre)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Height = 90
        Me.pnlHeader.Name = "pnlHeader"
        '
        'pnlAccent
        '
        Me.pnlAccent.BackColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.pnlAccent.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlAccent.Width = 5
        Me.pnlAccent.Name = "pnlAccent"
        '
        'lblTitre
        '
        Me.lblTitre.AutoSize = True
        Me.lblTitre.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular)
        Me.lblTitre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(147, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.lblTitre.Location = New System.Drawing.Point(20, 14)
        Me.lblTitre.Name = "lblTitre"
        Me.lblTitre.Text = "CODE QR PRODUIT"
        '
        'lblNomProduit
        '
        Me.lblNomProduit.Font = New System.Drawing.Font("Segoe UI", 15.0!, System.Drawing.FontStyle.Bold)
        Me.lblNomProduit.ForeColor = System.Drawing.Color.White
        Me.lblNomProduit.Location = New System.Drawing.Point(18, 38)
        Me.lblNomProduit.Size = New System.Drawing.Size(444, 40)
        Me.lblNomProduit.Name = "lblNomProduit"
        Me.lblNomProduit.Text = "Nom du produit"
        Me.lblNomProduit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlBody
        '
        Me.pnlBody.BackColor = System.Drawing.Color.White
        Me.pnlBody.Controls.Add(Me.picQRCode)
        Me.pnlBody.Controls.Add(Me.pnlCodeLabel)
        Me.pnlBody.Controls.Add(Me.lblInstructions)
        Me.pnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBody.Name = "pnlBody"
        Me.pnlBody.Padding = New System.Windows.Forms.Padding(20, 16, 20, 0)
        '
        'picQRCode
        '
        Me.picQRCode.BackColor = System.Drawing.Color.White
        Me.picQRCode.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.picQRCode.Location = New System.Drawing.Point(64, 16)
        Me.picQRCode.Name = "picQRCode"
        Me.picQRCode.Size = New System.Drawing.Size(340, 340)
        Me.picQRCode.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picQRCode.TabStop = False
        '
        'pnlCodeLabel
        '
        Me.pnlCodeLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlCodeLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.pnlCodeLabel.Controls.Add(Me.lblCodeCaption)
        Me.pnlCodeLabel.Controls.Add(Me.lblCodeValue)
        Me.pnlCodeLabel.Location = New System.Drawing.Point(30, 368)
        Me.pnlCodeLabel.Name = "pnlCodeLabel"
        Me.pnlCodeLabel.Size = New System.Drawing.Size(408, 48)
        '
        'lblCodeCaption
        '
        Me.lblCodeCaption.AutoSize = True
        Me.lblCodeCaption.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblCodeCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblCodeCaption.Location = New System.Drawing.Point(12, 6)
        Me.lblCodeCaption.Name = "lblCodeCaption"
        Me.lblCodeCaption.Text = "Code produit encodé :"
        '
        'lblCodeValue
        '
        Me.lblCodeValue.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(12, 22)
        Me.lblCodeValue.Size = New System.Drawing.Size(384, 22)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.Text = "——"
        '
        'lblInstructions
        '
        Me.lblInstructions.Font = New System.Drawing.Font("Segoe UI", 8.5!, System.Drawing.FontStyle.Regular)
        Me.lblInstructions.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblInstructions.Location = New System.Drawing.Point(30, 424)
        Me.lblInstructions.Size = New System.Drawing.Size(408, 36)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Text = "📱  Photographiez ce QR avec votre téléphone, puis scannez la photo dans ""Barco" &
    "de to PC"" pour l'ajouter à la vente."
        '
        'pnlFooter
        '
        Me.pnlFooter.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.pnlFooter.Controls.Add(Me.btnFermer)
        Me.pnlFooter.Controls.Add(Me.btnSauvegarder)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Height = 60
        Me.pnlFooter.Name = "pnlFooter"
        '
        'btnSauvegarder
        '
        Me.btnSauvegarder.BackColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnSauvegarder.FlatAppearance.BorderSize = 0
        Me.btnSauvegarder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSauvegarder.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnSauvegarder.ForeColor = System.Drawing.Color.White
        Me.btnSauvegarder.Location = New System.Drawing.Point(116, 12)
        Me.btnSauvegarder.Name = "btnSauvegarder"
        Me.btnSauvegarder.Size = New System.Drawing.Size(160, 36)
        Me.btnSauvegarder.Text = "💾  Enregistrer image"
        Me.btnSauvegarder.UseVisualStyleBackColor = False
        Me.btnSauvegarder.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnFermer
        '
        Me.btnFermer.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(69, Byte), Integer))
        Me.btnFermer.FlatAppearance.BorderSize = 0
        Me.btnFermer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFermer.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnFermer.ForeColor = System.Drawing.Color.White
        Me.btnFermer.Location = New System.Drawing.Point(290, 12)
        Me.btnFermer.Name = "btnFermer"
        Me.btnFermer.Size = New System.Drawing.Size(110, 36)
        Me.btnFermer.Text = "✕  Fermer"
        Me.btnFermer.UseVisualStyleBackColor = False
        Me.btnFermer.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'FrmQRCode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(468, 620)
        Me.Controls.Add(Me.pnlBody)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.pnlHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmQRCode"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "QR Code — BrasavanPrint"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.pnlBody.ResumeLayout(False)
        CType(Me.picQRCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCodeLabel.ResumeLayout(False)
        Me.pnlCodeLabel.PerformLayout()
        Me.pnlFooter.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
