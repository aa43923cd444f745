<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Register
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Register))
        Me.lblTitle = New ReaLTaiizor.Controls.ForeverLabel()
        Me.lblSub = New ReaLTaiizor.Controls.ForeverLabel()
        Me.lblUser = New ReaLTaiizor.Controls.ForeverLabel()
        Me.txtUser = New ReaLTaiizor.Controls.ForeverTextBox()
        Me.lblEmail = New ReaLTaiizor.Controls.ForeverLabel()
        Me.txtEmail = New ReaLTaiizor.Controls.ForeverTextBox()
        Me.lblPass = New ReaLTaiizor.Controls.ForeverLabel()
        Me.txtPass = New ReaLTaiizor.Controls.ForeverTextBox()
        Me.lblConfirm = New ReaLTaiizor.Controls.ForeverLabel()
        Me.txtConfirm = New ReaLTaiizor.Controls.ForeverTextBox()
        Me.chkShow = New ReaLTaiizor.Controls.ForeverCheckBox()
        Me.lblRole = New ReaLTaiizor.Controls.ForeverLabel()
        Me.cboRole = New System.Windows.Forms.ComboBox()
        Me.lblPoste = New ReaLTaiizor.Controls.ForeverLabel()
        Me.txtPoste = New ReaLTaiizor.Controls.ForeverTextBox()
        Me.btnRegister = New ReaLTaiizor.Controls.ForeverButton()
        Me.btnCancel = New ReaLTaiizor.Controls.ForeverButton()
        Me.btnAcceptProxy = New System.Windows.Forms.Button()
        Me.btnCancelProxy = New System.Windows.Forms.Button()
        Me.pnlBranding = New System.Windows.Forms.Panel()
        Me.pnlBrandAccent = New System.Windows.Forms.Panel()
        Me.lblBrandName = New System.Windows.Forms.Label()
        Me.lblBrandTagline = New System.Windows.Forms.Label()
        Me.lblBrandVersion = New System.Windows.Forms.Label()
        Me.pnlBranding.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("Segoe UI Semibold", 20.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(41, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lblTitle.Location = New System.Drawing.Point(420, 36)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(221, 37)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Créer un compte"
        '
        'lblSub
        '
        Me.lblSub.AutoSize = True
        Me.lblSub.BackColor = System.Drawing.Color.Transparent
        Me.lblSub.Font = New System.Drawing.Font("Segoe UI", 11.0!)
        Me.lblSub.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblSub.Location = New System.Drawing.Point(420, 74)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Size = New System.Drawing.Size(267, 20)
        Me.lblSub.TabIndex = 1
        Me.lblSub.Text = "Renseignez les informations ci-dessous"
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.BackColor = System.Drawing.Color.Transparent
        Me.lblUser.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.lblUser.Location = New System.Drawing.Point(420, 118)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(124, 19)
        Me.lblUser.TabIndex = 2
        Me.lblUser.Text = "Nom d'utilisateur *"
        '
        'txtUser
        '
        Me.txtUser.BackColor = System.Drawing.Color.Transparent
        Me.txtUser.BaseColor = System.Drawing.Color.White
        Me.txtUser.BorderColor = System.Drawing.Color.FromArgb(CType(CType(147, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.txtUser.FocusOnHover = False
        Me.txtUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(24, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.txtUser.Location = New System.Drawing.Point(420, 146)
        Me.txtUser.MaxLength = 50
        Me.txtUser.Multiline = False
        Me.txtUser.Name = "txtUser"
        Me.txtUser.ReadOnly = False
        Me.txtUser.Size = New System.Drawing.Size(350, 29)
        Me.txtUser.TabIndex = 0
        Me.txtUser.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtUser.UseSystemPasswordChar = False
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.BackColor = System.Drawing.Color.Transparent
        Me.lblEmail.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblEmail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.lblEmail.Location = New System.Drawing.Point(420, 194)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(111, 19)
        Me.lblEmail.TabIndex = 4
        Me.lblEmail.Text = "Email (optionnel)"
        '
        'txtEmail
        '
        Me.txtEmail.BackColor = System.Drawing.Color.Transparent
        Me.txtEmail.BaseColor = System.Drawing.Color.White
        Me.txtEmail.BorderColor = System.Drawing.Color.FromArgb(CType(CType(147, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.txtEmail.FocusOnHover = False
        Me.txtEmail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(24, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.txtEmail.Location = New System.Drawing.Point(420, 222)
        Me.txtEmail.MaxLength = 100
        Me.txtEmail.Multiline = False
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.ReadOnly = False
        Me.txtEmail.Size = New System.Drawing.Size(350, 29)
        Me.txtEmail.TabIndex = 1
        Me.txtEmail.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtEmail.UseSystemPasswordChar = False
        '
        'lblPass
        '
        Me.lblPass.AutoSize = True
        Me.lblPass.BackColor = System.Drawing.Color.Transparent
        Me.lblPass.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblPass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.lblPass.Location = New System.Drawing.Point(420, 270)
        Me.lblPass.Name = "lblPass"
        Me.lblPass.Size = New System.Drawing.Size(102, 19)
        Me.lblPass.TabIndex = 6
        Me.lblPass.Text = "Mot de passe *"
        '
        'txtPass
        '
        Me.txtPass.BackColor = System.Drawing.Color.Transparent
        Me.txtPass.BaseColor = System.Drawing.Color.White
        Me.txtPass.BorderColor = System.Drawing.Color.FromArgb(CType(CType(147, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.txtPass.FocusOnHover = False
        Me.txtPass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(24, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.txtPass.Location = New System.Drawing.Point(420, 298)
        Me.txtPass.MaxLength = 255
        Me.txtPass.Multiline = False
        Me.txtPass.Name = "txtPass"
        Me.txtPass.ReadOnly = False
        Me.txtPass.Size = New System.Drawing.Size(350, 29)
        Me.txtPass.TabIndex = 2
        Me.txtPass.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtPass.UseSystemPasswordChar = False
        '
        'lblConfirm
        '
        Me.lblConfirm.AutoSize = True
        Me.lblConfirm.BackColor = System.Drawing.Color.Transparent
        Me.lblConfirm.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblConfirm.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.lblConfirm.Location = New System.Drawing.Point(420, 346)
        Me.lblConfirm.Name = "lblConfirm"
        Me.lblConfirm.Size = New System.Drawing.Size(180, 19)
        Me.lblConfirm.TabIndex = 8
        Me.lblConfirm.Text = "Confirmer le mot de passe *"
        '
        'txtConfirm
        '
        Me.txtConfirm.BackColor = System.Drawing.Color.Transparent
        Me.txtConfirm.BaseColor = System.Drawing.Color.White
        Me.txtConfirm.BorderColor = System.Drawing.Color.FromArgb(CType(CType(147, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.txtConfirm.FocusOnHover = False
        Me.txtConfirm.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(24, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.txtConfirm.Location = New System.Drawing.Point(420, 374)
        Me.txtConfirm.MaxLength = 255
        Me.txtConfirm.Multiline = False
        Me.txtConfirm.Name = "txtConfirm"
        Me.txtConfirm.ReadOnly = False
        Me.txtConfirm.Size = New System.Drawing.Size(350, 29)
        Me.txtConfirm.TabIndex = 3
        Me.txtConfirm.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtConfirm.UseSystemPasswordChar = False
        '
        'chkShow
        '
        Me.chkShow.BackColor = System.Drawing.Color.White
        Me.chkShow.BaseColor = System.Drawing.Color.White
        Me.chkShow.BorderColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.chkShow.Checked = False
        Me.chkShow.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.chkShow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(41, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.chkShow.Location = New System.Drawing.Point(420, 412)
        Me.chkShow.Name = "chkShow"
        Me.chkShow.Options = ReaLTaiizor.Controls.ForeverCheckBox._Options.Style1
        Me.chkShow.Size = New System.Drawing.Size(275, 22)
        Me.chkShow.TabIndex = 4
        Me.chkShow.Text = "Afficher les caractères du mot de passe"
        '
        'lblRole
        '
        Me.lblRole.AutoSize = True
        Me.lblRole.BackColor = System.Drawing.Color.Transparent
        Me.lblRole.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblRole.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.lblRole.Location = New System.Drawing.Point(420, 450)
        Me.lblRole.Name = "lblRole"
        Me.lblRole.Size = New System.Drawing.Size(45, 19)
        Me.lblRole.TabIndex = 11
        Me.lblRole.Text = "Rôle *"
        '
        'cboRole
        '
        Me.cboRole.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRole.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.cboRole.FormattingEnabled = True
        Me.cboRole.Items.AddRange(New Object() {"Secrétaire / Caisse", "Imprimeur", "Gérant", "Admin"})
        Me.cboRole.Location = New System.Drawing.Point(420, 478)
        Me.cboRole.Name = "cboRole"
        Me.cboRole.Size = New System.Drawing.Size(160, 25)
        Me.cboRole.TabIndex = 5
        '
        'lblPoste
        '
        Me.lblPoste.AutoSize = True
        Me.lblPoste.BackColor = System.Drawing.Color.Transparent
        Me.lblPoste.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblPoste.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.lblPoste.Location = New System.Drawing.Point(595, 450)
        Me.lblPoste.Name = "lblPoste"
        Me.lblPoste.Size = New System.Drawing.Size(112, 19)
        Me.lblPoste.TabIndex = 12
        Me.lblPoste.Text = "Poste (optionnel)"
        '
        'txtPoste
        '
        Me.txtPoste.BackColor = System.Drawing.Color.Transparent
        Me.txtPoste.BaseColor = System.Drawing.Color.White
        Me.txtPoste.BorderColor = System.Drawing.Color.FromArgb(CType(CType(147, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.txtPoste.FocusOnHover = False
        Me.txtPoste.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(24, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.txtPoste.Location = New System.Drawing.Point(595, 476)
        Me.txtPoste.MaxLength = 100
        Me.txtPoste.Multiline = False
        Me.txtPoste.Name = "txtPoste"
        Me.txtPoste.ReadOnly = False
        Me.txtPoste.Size = New System.Drawing.Size(175, 29)
        Me.txtPoste.TabIndex = 6
        Me.txtPoste.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtPoste.UseSystemPasswordChar = False
        '
        'btnRegister
        '
        Me.btnRegister.BackColor = System.Drawing.Color.Transparent
        Me.btnRegister.BaseColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.btnRegister.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.btnRegister.Location = New System.Drawing.Point(420, 538)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Rounded = True
        Me.btnRegister.Size = New System.Drawing.Size(165, 46)
        Me.btnRegister.TabIndex = 14
        Me.btnRegister.Text = "Créer le compte"
        Me.btnRegister.TextColor = System.Drawing.Color.White
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.BaseColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(99, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnCancel.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.btnCancel.Location = New System.Drawing.Point(597, 538)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Rounded = True
        Me.btnCancel.Size = New System.Drawing.Size(165, 46)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Annuler"
        Me.btnCancel.TextColor = System.Drawing.Color.White
        '
        'btnAcceptProxy
        '
        Me.btnAcceptProxy.Location = New System.Drawing.Point(-1000, -1000)
        Me.btnAcceptProxy.Name = "btnAcceptProxy"
        Me.btnAcceptProxy.Size = New System.Drawing.Size(1, 1)
        Me.btnAcceptProxy.TabIndex = 16
        Me.btnAcceptProxy.TabStop = False
        Me.btnAcceptProxy.Visible = False
        '
        'btnCancelProxy
        '
        Me.btnCancelProxy.Location = New System.Drawing.Point(-1000, -1000)
        Me.btnCancelProxy.Name = "btnCancelProxy"
        Me.btnCancelProxy.Size = New System.Drawing.Size(1, 1)
        Me.btnCancelProxy.TabIndex = 17
        Me.btnCancelProxy.TabStop = False
        Me.btnCancelProxy.Visible = False
        '
        'pnlBranding
        '
        Me.pnlBranding.BackColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.pnlBranding.Controls.Add(Me.pnlBrandAccent)
        Me.pnlBranding.Controls.Add(Me.lblBrandName)
        Me.pnlBranding.Controls.Add(Me.lblBrandTagline)
        Me.pnlBranding.Controls.Add(Me.lblBrandVersion)
        Me.pnlBranding.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlBranding.Location = New System.Drawing.Point(0, 0)
        Me.pnlBranding.Name = "pnlBranding"
        Me.pnlBranding.Size = New System.Drawing.Size(380, 680)
        Me.pnlBranding.TabIndex = 100
        '
        'pnlBrandAccent
        '
        Me.pnlBrandAccent.BackColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.pnlBrandAccent.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBrandAccent.Location = New System.Drawing.Point(0, 0)
        Me.pnlBrandAccent.Name = "pnlBrandAccent"
        Me.pnlBrandAccent.Size = New System.Drawing.Size(380, 6)
        Me.pnlBrandAccent.TabIndex = 0
        '
        'lblBrandName
        '
        Me.lblBrandName.AutoSize = True
        Me.lblBrandName.BackColor = System.Drawing.Color.Transparent
        Me.lblBrandName.Font = New System.Drawing.Font("Segoe UI", 28.0!, System.Drawing.FontStyle.Bold)
        Me.lblBrandName.ForeColor = System.Drawing.Color.White
        Me.lblBrandName.Location = New System.Drawing.Point(30, 200)
        Me.lblBrandName.Name = "lblBrandName"
        Me.lblBrandName.Size = New System.Drawing.Size(218, 51)
        Me.lblBrandName.TabIndex = 1
        Me.lblBrandName.Text = "BrasavanPrint"
        '
        'lblBrandTagline
        '
        Me.lblBrandTagline.AutoSize = True
        Me.lblBrandTagline.BackColor = System.Drawing.Color.Transparent
        Me.lblBrandTagline.Font = New System.Drawing.Font("Segoe UI", 11.0!)
        Me.lblBrandTagline.ForeColor = System.Drawing.Color.FromArgb(CType(CType(147, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.lblBrandTagline.Location = New System.Drawing.Point(30, 258)
        Me.lblBrandTagline.Name = "lblBrandTagline"
        Me.lblBrandTagline.Size = New System.Drawing.Size(162, 20)
        Me.lblBrandTagline.TabIndex = 2
        Me.lblBrandTagline.Text = "Créez un accès sécurisé"
        '
        'lblBrandVersion
        '
        Me.lblBrandVersion.AutoSize = True
        Me.lblBrandVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblBrandVersion.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.lblBrandVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblBrandVersion.Location = New System.Drawing.Point(30, 650)
        Me.lblBrandVersion.Name = "lblBrandVersion"
        Me.lblBrandVersion.Size = New System.Drawing.Size(120, 13)
        Me.lblBrandVersion.TabIndex = 3
        Me.lblBrandVersion.Text = "v2.0 — Administration"
        '
        'Register
        '
        Me.AcceptButton = Me.btnAcceptProxy
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancelProxy
        Me.ClientSize = New System.Drawing.Size(820, 680)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblSub)
        Me.Controls.Add(Me.lblUser)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.lblPass)
        Me.Controls.Add(Me.txtPass)
        Me.Controls.Add(Me.lblConfirm)
        Me.Controls.Add(Me.txtConfirm)
        Me.Controls.Add(Me.chkShow)
        Me.Controls.Add(Me.lblRole)
        Me.Controls.Add(Me.cboRole)
        Me.Controls.Add(Me.lblPoste)
        Me.Controls.Add(Me.txtPoste)
        Me.Controls.Add(Me.btnRegister)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAcceptProxy)
        Me.Controls.Add(Me.btnCancelProxy)
        Me.Controls.Add(Me.pnlBranding)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(820, 680)
        Me.Name = "Register"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Enregistrement utilisateur"
        Me.pnlBranding.ResumeLayout(False)
        Me.pnlBranding.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblTitle As ReaLTaiizor.Controls.ForeverLabel
    Friend WithEvents lblSub As ReaLTaiizor.Controls.ForeverLabel
    Friend WithEvents lblUser As ReaLTaiizor.Controls.ForeverLabel
    Friend WithEvents txtUser As ReaLTaiizor.Controls.ForeverTextBox
    Friend WithEvents lblEmail As ReaLTaiizor.Controls.ForeverLabel
    Friend WithEvents txtEmail As ReaLTaiizor.Controls.ForeverTextBox
    Friend WithEvents lblPass As ReaLTaiizor.Controls.ForeverLabel
    Friend WithEvents txtPass As ReaLTaiizor.Controls.ForeverTextBox
    Friend WithEvents lblConfirm As ReaLTaiizor.Controls.ForeverLabel
    Friend WithEvents txtConfirm As ReaLTaiizor.Controls.ForeverTextBox
    Friend WithEvents chkShow As ReaLTaiizor.Controls.ForeverCheckBox
    Friend WithEvents lblRole As ReaLTaiizor.Controls.ForeverLabel
    Friend WithEvents cboRole As ComboBox
    Friend WithEvents lblPoste As ReaLTaiizor.Controls.ForeverLabel
    Friend WithEvents txtPoste As ReaLTaiizor.Controls.ForeverTextBox
    Friend WithEvents btnRegister As ReaLTaiizor.Controls.ForeverButton
    Friend WithEvents btnCancel As ReaLTaiizor.Controls.ForeverButton
    Friend WithEvents btnAcceptProxy As Button
    Friend WithEvents btnCancelProxy As Button
    Friend WithEvents pnlBranding As Panel
    Friend WithEvents pnlBrandAccent As Panel
    Friend WithEvents lblBrandName As Label
    Friend WithEvents lblBrandTagline As Label
    Friend WithEvents lblBrandVersion As Label
End Class
