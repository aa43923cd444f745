<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTicket
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    'Peut être modifié à l'aide du Concepteur Windows Form.  
    'Ne le modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTicket))
        Panel1 = New Panel()
        lblNumeroFacture = New Label()
        lblTitre = New Label()
        GroupBox1 = New GroupBox()
        txtTicket = New TextBox()
        Panel2 = New Panel()
        lblInfo = New Label()
        GroupBox2 = New GroupBox()
        btnApercu = New Button()
        btnConfigurer = New Button()
        btnCopier = New Button()
        btnEnregistrer = New Button()
        btnFermer = New Button()
        btnImprimer = New Button()
        PrintDocument1 = New Printing.PrintDocument()
        PrintDialog1 = New PrintDialog()
        PrintPreviewDialog1 = New PrintPreviewDialog()
        SaveFileDialog1 = New SaveFileDialog()
        PageSetupDialog1 = New PageSetupDialog()
        ToolTip1 = New ToolTip(components)
        StatusStrip1 = New StatusStrip()
        lblStatus = New ToolStripStatusLabel()
        lblLignes = New ToolStripStatusLabel()
        lblCaracteres = New ToolStripStatusLabel()
        GroupBox3 = New GroupBox()
        Label1 = New Label()
        txtNotes = New TextBox()
        Panel1.SuspendLayout()
        GroupBox1.SuspendLayout()
        Panel2.SuspendLayout()
        GroupBox2.SuspendLayout()
        StatusStrip1.SuspendLayout()
        GroupBox3.SuspendLayout()
        SuspendLayout()
        ' 
        ' Panel1
        ' 
        Panel1.BackColor = Color.SteelBlue
        Panel1.Controls.Add(lblNumeroFacture)
        Panel1.Controls.Add(lblTitre)
        Panel1.Dock = DockStyle.Top
        Panel1.Location = New Point(0, 0)
        Panel1.Margin = New Padding(4, 3, 4, 3)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(1148, 69)
        Panel1.TabIndex = 0
        ' 
        ' lblNumeroFacture
        ' 
        lblNumeroFacture.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblNumeroFacture.Font = New Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblNumeroFacture.ForeColor = Color.White
        lblNumeroFacture.Location = New Point(700, 21)
        lblNumeroFacture.Margin = New Padding(4, 0, 4, 0)
        lblNumeroFacture.Name = "lblNumeroFacture"
        lblNumeroFacture.Size = New Size(434, 29)
        lblNumeroFacture.TabIndex = 1
        lblNumeroFacture.Text = "FACT-000000"
        lblNumeroFacture.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' lblTitre
        ' 
        lblTitre.AutoSize = True
        lblTitre.Font = New Font("Microsoft Sans Serif", 15.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblTitre.ForeColor = Color.White
        lblTitre.Location = New Point(14, 21)
        lblTitre.Margin = New Padding(4, 0, 4, 0)
        lblTitre.Name = "lblTitre"
        lblTitre.Size = New Size(188, 25)
        lblTitre.TabIndex = 0
        lblTitre.Text = "Ticket de Caisse"
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox1.Controls.Add(txtTicket)
        GroupBox1.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox1.Location = New Point(14, 76)
        GroupBox1.Margin = New Padding(4, 3, 4, 3)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Padding = New Padding(4, 3, 4, 3)
        GroupBox1.Size = New Size(700, 462)
        GroupBox1.TabIndex = 1
        GroupBox1.TabStop = False
        GroupBox1.Text = "Aperçu du Ticket"
        ' 
        ' txtTicket
        ' 
        txtTicket.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        txtTicket.BackColor = Color.White
        txtTicket.Font = New Font("Courier New", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtTicket.Location = New Point(18, 29)
        txtTicket.Margin = New Padding(4, 3, 4, 3)
        txtTicket.Multiline = True
        txtTicket.Name = "txtTicket"
        txtTicket.ReadOnly = True
        txtTicket.ScrollBars = ScrollBars.Vertical
        txtTicket.Size = New Size(664, 415)
        txtTicket.TabIndex = 0
        txtTicket.Text = "Ticket en cours de génération..."
        ' 
        ' Panel2
        ' 
        Panel2.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Panel2.BackColor = Color.LightSteelBlue
        Panel2.BorderStyle = BorderStyle.FixedSingle
        Panel2.Controls.Add(lblInfo)
        Panel2.Location = New Point(14, 545)
        Panel2.Margin = New Padding(4, 3, 4, 3)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(700, 34)
        Panel2.TabIndex = 2
        ' 
        ' lblInfo
        ' 
        lblInfo.AutoSize = True
        lblInfo.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblInfo.Location = New Point(12, 6)
        lblInfo.Margin = New Padding(4, 0, 4, 0)
        lblInfo.Name = "lblInfo"
        lblInfo.Size = New Size(362, 15)
        lblInfo.TabIndex = 0
        lblInfo.Text = "Appuyez sur F1 pour imprimer, F2 pour l'aperçu avant impression"
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox2.Controls.Add(btnApercu)
        GroupBox2.Controls.Add(btnConfigurer)
        GroupBox2.Controls.Add(btnCopier)
        GroupBox2.Controls.Add(btnEnregistrer)
        GroupBox2.Controls.Add(btnFermer)
        GroupBox2.Controls.Add(btnImprimer)
        GroupBox2.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox2.Location = New Point(721, 76)
        GroupBox2.Margin = New Padding(4, 3, 4, 3)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Padding = New Padding(4, 3, 4, 3)
        GroupBox2.Size = New Size(413, 231)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Actions d'Impression"
        ' 
        ' btnApercu
        ' 
        btnApercu.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnApercu.ImageIndex = 5
        btnApercu.Location = New Point(210, 29)
        btnApercu.Margin = New Padding(4, 3, 4, 3)
        btnApercu.Name = "btnApercu"
        btnApercu.Size = New Size(175, 46)
        btnApercu.TabIndex = 6
        btnApercu.Text = "&Aperçu avant"
        btnApercu.TextImageRelation = TextImageRelation.ImageBeforeText
        ToolTip1.SetToolTip(btnApercu, "Afficher l'aperçu avant impression (F2)")
        btnApercu.UseVisualStyleBackColor = True
        ' 
        ' btnConfigurer
        ' 
        btnConfigurer.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnConfigurer.ImageIndex = 6
        btnConfigurer.Location = New Point(210, 167)
        btnConfigurer.Margin = New Padding(4, 3, 4, 3)
        btnConfigurer.Name = "btnConfigurer"
        btnConfigurer.Size = New Size(175, 46)
        btnConfigurer.TabIndex = 5
        btnConfigurer.Text = "&Configurer"
        btnConfigurer.TextImageRelation = TextImageRelation.ImageBeforeText
        ToolTip1.SetToolTip(btnConfigurer, "Configurer l'imprimante et la mise en page")
        btnConfigurer.UseVisualStyleBackColor = True
        ' 
        ' btnCopier
        ' 
        btnCopier.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnCopier.ImageIndex = 2
        btnCopier.Location = New Point(210, 98)
        btnCopier.Margin = New Padding(4, 3, 4, 3)
        btnCopier.Name = "btnCopier"
        btnCopier.Size = New Size(175, 46)
        btnCopier.TabIndex = 3
        btnCopier.Text = "&Copier le texte"
        btnCopier.TextImageRelation = TextImageRelation.ImageBeforeText
        ToolTip1.SetToolTip(btnCopier, "Copier le texte dans le presse-papiers (Ctrl+C)")
        btnCopier.UseVisualStyleBackColor = True
        ' 
        ' btnEnregistrer
        ' 
        btnEnregistrer.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnEnregistrer.ImageIndex = 1
        btnEnregistrer.Location = New Point(28, 98)
        btnEnregistrer.Margin = New Padding(4, 3, 4, 3)
        btnEnregistrer.Name = "btnEnregistrer"
        btnEnregistrer.Size = New Size(175, 46)
        btnEnregistrer.TabIndex = 2
        btnEnregistrer.Text = "&Enregistrer sous..."
        btnEnregistrer.TextImageRelation = TextImageRelation.ImageBeforeText
        ToolTip1.SetToolTip(btnEnregistrer, "Enregistrer le ticket dans un fichier (TXT ou PDF)")
        btnEnregistrer.UseVisualStyleBackColor = True
        ' 
        ' btnFermer
        ' 
        btnFermer.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnFermer.ImageIndex = 4
        btnFermer.Location = New Point(28, 167)
        btnFermer.Margin = New Padding(4, 3, 4, 3)
        btnFermer.Name = "btnFermer"
        btnFermer.Size = New Size(175, 46)
        btnFermer.TabIndex = 1
        btnFermer.Text = "&Fermer"
        btnFermer.TextImageRelation = TextImageRelation.ImageBeforeText
        ToolTip1.SetToolTip(btnFermer, "Fermer cette fenêtre (Échap)")
        btnFermer.UseVisualStyleBackColor = True
        ' 
        ' btnImprimer
        ' 
        btnImprimer.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnImprimer.ImageIndex = 0
        btnImprimer.Location = New Point(28, 29)
        btnImprimer.Margin = New Padding(4, 3, 4, 3)
        btnImprimer.Name = "btnImprimer"
        btnImprimer.Size = New Size(175, 46)
        btnImprimer.TabIndex = 0
        btnImprimer.Text = "&Imprimer"
        btnImprimer.TextImageRelation = TextImageRelation.ImageBeforeText
        ToolTip1.SetToolTip(btnImprimer, "Imprimer le ticket directement (F1)")
        btnImprimer.UseVisualStyleBackColor = True
        ' 
        ' PrintDialog1
        ' 
        PrintDialog1.Document = PrintDocument1
        PrintDialog1.UseEXDialog = True
        ' 
        ' PrintPreviewDialog1
        ' 
        PrintPreviewDialog1.AutoScrollMargin = New Size(0, 0)
        PrintPreviewDialog1.AutoScrollMinSize = New Size(0, 0)
        PrintPreviewDialog1.ClientSize = New Size(400, 300)
        PrintPreviewDialog1.Document = PrintDocument1
        PrintPreviewDialog1.Enabled = True
        PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), Icon)
        PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        PrintPreviewDialog1.Visible = False
        ' 
        ' SaveFileDialog1
        ' 
        SaveFileDialog1.DefaultExt = "txt"
        SaveFileDialog1.Filter = "Fichiers texte (*.txt)|*.txt|Fichiers PDF (*.pdf)|*.pdf|Fichiers HTML (*.html)|*.html|Tous les fichiers (*.*)|*.*"
        SaveFileDialog1.Title = "Enregistrer le ticket"
        ' 
        ' PageSetupDialog1
        ' 
        PageSetupDialog1.Document = PrintDocument1
        ' 
        ' StatusStrip1
        ' 
        StatusStrip1.Items.AddRange(New ToolStripItem() {lblStatus, lblLignes, lblCaracteres})
        StatusStrip1.Location = New Point(0, 628)
        StatusStrip1.Name = "StatusStrip1"
        StatusStrip1.Padding = New Padding(1, 0, 16, 0)
        StatusStrip1.Size = New Size(1148, 24)
        StatusStrip1.TabIndex = 4
        StatusStrip1.Text = "StatusStrip1"
        ' 
        ' lblStatus
        ' 
        lblStatus.Name = "lblStatus"
        lblStatus.Size = New Size(996, 19)
        lblStatus.Spring = True
        lblStatus.Text = "Prêt"
        lblStatus.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' lblLignes
        ' 
        lblLignes.BorderSides = ToolStripStatusLabelBorderSides.Left
        lblLignes.Name = "lblLignes"
        lblLignes.Size = New Size(57, 19)
        lblLignes.Text = "Lignes: 0"
        ' 
        ' lblCaracteres
        ' 
        lblCaracteres.BorderSides = ToolStripStatusLabelBorderSides.Left
        lblCaracteres.Name = "lblCaracteres"
        lblCaracteres.Size = New Size(78, 19)
        lblCaracteres.Text = "Caractères: 0"
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox3.Controls.Add(Label1)
        GroupBox3.Controls.Add(txtNotes)
        GroupBox3.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox3.Location = New Point(721, 314)
        GroupBox3.Margin = New Padding(4, 3, 4, 3)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Padding = New Padding(4, 3, 4, 3)
        GroupBox3.Size = New Size(413, 224)
        GroupBox3.TabIndex = 5
        GroupBox3.TabStop = False
        GroupBox3.Text = "Notes Complémentaires"
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        Label1.Location = New Point(18, 35)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(272, 13)
        Label1.TabIndex = 1
        Label1.Text = "Ces notes seront ajoutées au bas du ticket si nécessaire"
        ' 
        ' txtNotes
        ' 
        txtNotes.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        txtNotes.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtNotes.Location = New Point(21, 58)
        txtNotes.Margin = New Padding(4, 3, 4, 3)
        txtNotes.Multiline = True
        txtNotes.Name = "txtNotes"
        txtNotes.ScrollBars = ScrollBars.Vertical
        txtNotes.Size = New Size(373, 149)
        txtNotes.TabIndex = 0
        ' 
        ' FrmTicket
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1148, 652)
        Controls.Add(GroupBox3)
        Controls.Add(StatusStrip1)
        Controls.Add(GroupBox2)
        Controls.Add(Panel2)
        Controls.Add(GroupBox1)
        Controls.Add(Panel1)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        KeyPreview = True
        Margin = New Padding(4, 3, 4, 3)
        MinimumSize = New Size(1164, 686)
        Name = "FrmTicket"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Aperçu et Impression du Ticket"
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        GroupBox2.ResumeLayout(False)
        StatusStrip1.ResumeLayout(False)
        StatusStrip1.PerformLayout()
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents lblTitre As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents txtTicket As TextBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents lblInfo As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btnImprimer As Button
    Friend WithEvents PrintDocument1 As Printing.PrintDocument
    Friend WithEvents PrintDialog1 As PrintDialog
    Friend WithEvents PrintPreviewDialog1 As PrintPreviewDialog
    Friend WithEvents btnFermer As Button
    Friend WithEvents btnEnregistrer As Button
    Friend WithEvents btnCopier As Button
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents lblNumeroFacture As Label
    Friend WithEvents PageSetupDialog1 As PageSetupDialog
    Friend WithEvents btnConfigurer As Button
    Friend WithEvents btnApercu As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents lblStatus As ToolStripStatusLabel
    Friend WithEvents lblLignes As ToolStripStatusLabel
    Friend WithEvents lblCaracteres As ToolStripStatusLabel
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtNotes As TextBox
End Class
