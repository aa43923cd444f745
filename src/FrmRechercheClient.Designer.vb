<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRechercheClient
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
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Panel1 = New Panel()
        Label2 = New Label()
        GroupBox1 = New GroupBox()
        cmbTypeRecherche = New ComboBox()
        Label3 = New Label()
        txtRecherche = New TextBox()
        Label1 = New Label()
        lstClients = New ListView()
        colId = New ColumnHeader()
        colNom = New ColumnHeader()
        colType = New ColumnHeader()
        colTelephone = New ColumnHeader()
        colEmail = New ColumnHeader()
        colAdresse = New ColumnHeader()
        Panel2 = New Panel()
        lblResultats = New Label()
        GroupBox2 = New GroupBox()
        btnVoirDetails = New Button()
        btnModifier = New Button()
        btnNouveau = New Button()
        btnAnnuler = New Button()
        btnSelect = New Button()
        ToolTip1 = New ToolTip(components)
        StatusStrip1 = New StatusStrip()
        lblStatus = New ToolStripStatusLabel()
        Panel1.SuspendLayout()
        GroupBox1.SuspendLayout()
        Panel2.SuspendLayout()
        GroupBox2.SuspendLayout()
        StatusStrip1.SuspendLayout()
        SuspendLayout()
        ' 
        ' Panel1
        ' 
        Panel1.BackColor = Color.FromArgb(CByte(30), CByte(39), CByte(73))
        Panel1.Controls.Add(Label2)
        Panel1.Dock = DockStyle.Top
        Panel1.Location = New Point(0, 0)
        Panel1.Margin = New Padding(4, 3, 4, 3)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(1148, 69)
        Panel1.TabIndex = 0
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Font = New Font("Segoe UI", 15.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label2.ForeColor = Color.White
        Label2.Location = New Point(14, 21)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(176, 30)
        Label2.TabIndex = 0
        Label2.Text = "Recherche Client"
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox1.Controls.Add(cmbTypeRecherche)
        GroupBox1.Controls.Add(Label3)
        GroupBox1.Controls.Add(txtRecherche)
        GroupBox1.Controls.Add(Label1)
        GroupBox1.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox1.ForeColor = Color.Black
        GroupBox1.Location = New Point(14, 76)
        GroupBox1.Margin = New Padding(4, 3, 4, 3)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Padding = New Padding(4, 3, 4, 3)
        GroupBox1.Size = New Size(1120, 92)
        GroupBox1.TabIndex = 1
        GroupBox1.TabStop = False
        GroupBox1.Text = "Critères de Recherche"
        ' 
        ' cmbTypeRecherche
        ' 
        cmbTypeRecherche.DropDownStyle = ComboBoxStyle.DropDownList
        cmbTypeRecherche.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cmbTypeRecherche.FormattingEnabled = True
        cmbTypeRecherche.Items.AddRange(New Object() {"Tous les champs", "Nom/Prénom", "Téléphone", "Email", "Ville"})
        cmbTypeRecherche.Location = New Point(639, 38)
        cmbTypeRecherche.Margin = New Padding(4, 3, 4, 3)
        cmbTypeRecherche.Name = "cmbTypeRecherche"
        cmbTypeRecherche.Size = New Size(174, 24)
        cmbTypeRecherche.TabIndex = 3
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label3.ForeColor = Color.Black
        Label3.Location = New Point(519, 42)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(103, 16)
        Label3.TabIndex = 2
        Label3.Text = "Rechercher par:"
        ' 
        ' txtRecherche
        ' 
        txtRecherche.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtRecherche.Location = New Point(128, 38)
        txtRecherche.Margin = New Padding(4, 3, 4, 3)
        txtRecherche.Name = "txtRecherche"
        txtRecherche.Size = New Size(373, 22)
        txtRecherche.TabIndex = 1
        ToolTip1.SetToolTip(txtRecherche, "Appuyez sur Entrée pour lancer la recherche")
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label1.ForeColor = Color.Black
        Label1.Location = New Point(18, 42)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(83, 16)
        Label1.TabIndex = 0
        Label1.Text = "Rechercher :"
        ' 
        ' lstClients
        ' 
        lstClients.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lstClients.Columns.AddRange(New ColumnHeader() {colId, colNom, colType, colTelephone, colEmail, colAdresse})
        lstClients.Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lstClients.FullRowSelect = True
        lstClients.GridLines = True
        lstClients.Location = New Point(14, 175)
        lstClients.Margin = New Padding(4, 3, 4, 3)
        lstClients.MultiSelect = False
        lstClients.Name = "lstClients"
        lstClients.Size = New Size(1119, 346)
        lstClients.TabIndex = 2
        ToolTip1.SetToolTip(lstClients, "Double-cliquez pour sélectionner")
        lstClients.UseCompatibleStateImageBehavior = False
        lstClients.View = View.Details
        ' 
        ' colId
        ' 
        colId.Text = "ID"
        colId.Width = 40
        ' 
        ' colNom
        ' 
        colNom.Text = "Nom et Prénom"
        colNom.Width = 200
        ' 
        ' colType
        ' 
        colType.Text = "Type"
        colType.Width = 80
        ' 
        ' colTelephone
        ' 
        colTelephone.Text = "Téléphone"
        colTelephone.Width = 120
        ' 
        ' colEmail
        ' 
        colEmail.Text = "Email"
        colEmail.Width = 150
        ' 
        ' colAdresse
        ' 
        colAdresse.Text = "Adresse"
        colAdresse.Width = 250
        ' 
        ' Panel2
        ' 
        Panel2.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Panel2.BackColor = Color.FromArgb(CByte(235), CByte(244), CByte(255))
        Panel2.BorderStyle = BorderStyle.FixedSingle
        Panel2.Controls.Add(lblResultats)
        Panel2.Location = New Point(14, 528)
        Panel2.Margin = New Padding(4, 3, 4, 3)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(1120, 34)
        Panel2.TabIndex = 3
        ' 
        ' lblResultats
        ' 
        lblResultats.AutoSize = True
        lblResultats.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblResultats.Location = New Point(12, 6)
        lblResultats.Margin = New Padding(4, 0, 4, 0)
        lblResultats.Name = "lblResultats"
        lblResultats.Size = New Size(121, 16)
        lblResultats.TabIndex = 0
        lblResultats.Text = "0 client(s) trouvé"
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBox2.Controls.Add(btnVoirDetails)
        GroupBox2.Controls.Add(btnModifier)
        GroupBox2.Controls.Add(btnNouveau)
        GroupBox2.Controls.Add(btnAnnuler)
        GroupBox2.Controls.Add(btnSelect)
        GroupBox2.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox2.Location = New Point(14, 570)
        GroupBox2.Margin = New Padding(4, 3, 4, 3)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Padding = New Padding(4, 3, 4, 3)
        GroupBox2.Size = New Size(1120, 81)
        GroupBox2.TabIndex = 4
        GroupBox2.TabStop = False
        GroupBox2.Text = "Actions"
        ' 
        ' btnVoirDetails
        ' 
        btnVoirDetails.BackColor = Color.FromArgb(CByte(100), CByte(116), CByte(139))
        btnVoirDetails.FlatAppearance.BorderSize = 0
        btnVoirDetails.FlatStyle = FlatStyle.Flat
        btnVoirDetails.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnVoirDetails.ForeColor = Color.White
        btnVoirDetails.Location = New Point(208, 23)
        btnVoirDetails.Margin = New Padding(4, 3, 4, 3)
        btnVoirDetails.Name = "btnVoirDetails"
        btnVoirDetails.Size = New Size(175, 46)
        btnVoirDetails.TabIndex = 4
        btnVoirDetails.Text = "Voir Détails"
        ToolTip1.SetToolTip(btnVoirDetails, "Voir les détails complets du client")
        btnVoirDetails.UseVisualStyleBackColor = False
        ' 
        ' btnModifier
        ' 
        btnModifier.BackColor = Color.FromArgb(CByte(245), CByte(139), CByte(40))
        btnModifier.FlatAppearance.BorderSize = 0
        btnModifier.FlatStyle = FlatStyle.Flat
        btnModifier.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnModifier.ForeColor = Color.White
        btnModifier.Location = New Point(390, 23)
        btnModifier.Margin = New Padding(4, 3, 4, 3)
        btnModifier.Name = "btnModifier"
        btnModifier.Size = New Size(175, 46)
        btnModifier.TabIndex = 3
        btnModifier.Text = "Modifier"
        ToolTip1.SetToolTip(btnModifier, "Modifier le client sélectionné")
        btnModifier.UseVisualStyleBackColor = False
        ' 
        ' btnNouveau
        ' 
        btnNouveau.BackColor = Color.FromArgb(CByte(22), CByte(193), CByte(96))
        btnNouveau.FlatAppearance.BorderSize = 0
        btnNouveau.FlatStyle = FlatStyle.Flat
        btnNouveau.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnNouveau.ForeColor = Color.White
        btnNouveau.Location = New Point(26, 23)
        btnNouveau.Margin = New Padding(4, 3, 4, 3)
        btnNouveau.Name = "btnNouveau"
        btnNouveau.Size = New Size(175, 46)
        btnNouveau.TabIndex = 2
        btnNouveau.Text = "Nouveau Client"
        ToolTip1.SetToolTip(btnNouveau, "Créer un nouveau client")
        btnNouveau.UseVisualStyleBackColor = False
        ' 
        ' btnAnnuler
        ' 
        btnAnnuler.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnAnnuler.BackColor = Color.FromArgb(CByte(220), CByte(53), CByte(69))
        btnAnnuler.FlatAppearance.BorderSize = 0
        btnAnnuler.FlatStyle = FlatStyle.Flat
        btnAnnuler.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnAnnuler.ForeColor = Color.White
        btnAnnuler.Location = New Point(938, 23)
        btnAnnuler.Margin = New Padding(4, 3, 4, 3)
        btnAnnuler.Name = "btnAnnuler"
        btnAnnuler.Size = New Size(175, 46)
        btnAnnuler.TabIndex = 1
        btnAnnuler.Text = "Fermer"
        ToolTip1.SetToolTip(btnAnnuler, "Annuler et fermer la fenêtre")
        btnAnnuler.UseVisualStyleBackColor = False
        ' 
        ' btnSelect
        ' 
        btnSelect.Anchor = AnchorStyles.Top
        btnSelect.BackColor = Color.FromArgb(CByte(67), CByte(97), CByte(238))
        btnSelect.FlatAppearance.BorderSize = 0
        btnSelect.FlatStyle = FlatStyle.Flat
        btnSelect.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnSelect.ForeColor = Color.White
        btnSelect.Location = New Point(572, 23)
        btnSelect.Margin = New Padding(4, 3, 4, 3)
        btnSelect.Name = "btnSelect"
        btnSelect.Size = New Size(175, 46)
        btnSelect.TabIndex = 0
        btnSelect.Text = "Sélectionner"
        ToolTip1.SetToolTip(btnSelect, "Sélectionner le client pour la vente (F2)")
        btnSelect.UseVisualStyleBackColor = False
        ' 
        ' StatusStrip1
        ' 
        StatusStrip1.Items.AddRange(New ToolStripItem() {lblStatus})
        StatusStrip1.Location = New Point(0, 669)
        StatusStrip1.Name = "StatusStrip1"
        StatusStrip1.Padding = New Padding(1, 0, 16, 0)
        StatusStrip1.Size = New Size(1148, 22)
        StatusStrip1.TabIndex = 5
        StatusStrip1.Text = "StatusStrip1"
        ' 
        ' lblStatus
        ' 
        lblStatus.Name = "lblStatus"
        lblStatus.Size = New Size(1131, 17)
        lblStatus.Spring = True
        lblStatus.Text = "Prêt - Appuyez sur Entrée pour lancer la recherche, F2 pour sélectionner"
        lblStatus.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' FrmRechercheClient
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1148, 691)
        Controls.Add(StatusStrip1)
        Controls.Add(GroupBox2)
        Controls.Add(Panel2)
        Controls.Add(lstClients)
        Controls.Add(GroupBox1)
        Controls.Add(Panel1)
        KeyPreview = True
        Margin = New Padding(4, 3, 4, 3)
        MinimumSize = New Size(1164, 686)
        Name = "FrmRechercheClient"
        StartPosition = FormStartPosition.CenterParent
        Text = "Recherche de Client - Boutique Agroalimentaire"
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        GroupBox2.ResumeLayout(False)
        StatusStrip1.ResumeLayout(False)
        StatusStrip1.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents txtRecherche As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents lstClients As ListView
    Friend WithEvents colNom As ColumnHeader
    Friend WithEvents colTelephone As ColumnHeader
    Friend WithEvents colAdresse As ColumnHeader
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btnAnnuler As Button
    Friend WithEvents btnSelect As Button
    Friend WithEvents btnNouveau As Button
    Friend WithEvents Panel2 As Panel
    Friend WithEvents lblResultats As Label
    Friend WithEvents cmbTypeRecherche As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents lblStatus As ToolStripStatusLabel
    Friend WithEvents btnVoirDetails As Button
    Friend WithEvents btnModifier As Button
    Friend WithEvents colId As ColumnHeader
    Friend WithEvents colType As ColumnHeader
    Friend WithEvents colEmail As ColumnHeader
End Class
