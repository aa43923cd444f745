<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frmlogin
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

    Friend WithEvents lblTitle As ReaLTaiizor.Controls.ForeverLabel
    Friend WithEvents lblSub As ReaLTaiizor.Controls.ForeverLabel
    Friend WithEvents lblUser As ReaLTaiizor.Controls.ForeverLabel
    Friend WithEvents txtUser As ReaLTaiizor.Controls.ForeverTextBox
    Friend WithEvents lblPass As ReaLTaiizor.Controls.ForeverLabel
    Friend WithEvents txtPass As ReaLTaiizor.Controls.ForeverTextBox
    Friend WithEvents chkShow As ReaLTaiizor.Controls.ForeverCheckBox
    Friend WithEvents chkRemember As ReaLTaiizor.Controls.ForeverCheckBox
    Friend WithEvents btnLogin As ReaLTaiizor.Controls.ForeverButton
    Friend WithEvents btnCancel As ReaLTaiizor.Controls.ForeverButton
    ' Boutons masqués servant d'ancres pour AcceptButton/CancelButton
    Friend WithEvents btnAcceptProxy As System.Windows.Forms.Button
    Friend WithEvents btnCancelProxy As System.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frmlogin))
        Me.lblTitle = New ReaLTaiizor.Controls.ForeverLabel()
        Me.lblSub = New ReaLTaiizor.Controls.ForeverLabel()
        Me.lblUser = New ReaLTaiizor.Controls.ForeverLabel()
        Me.txtUser = New ReaLTaiizor.Controls.ForeverTextBox()
        Me.lblPass = New ReaLTaiizor.Controls.ForeverLabel()
        Me.txtPass = New ReaLTaiizor.Controls.ForeverTextBox()
        Me.chkShow = New ReaLTaiizor.Controls.ForeverCheckBox()
        Me.chkRemember = New ReaLTaiizor.Controls.ForeverCheckBox()
        Me.btnLogin = New ReaLTaiizor.Controls.ForeverButton()
        Me.btnCancel = New ReaLTaiizor.Controls.ForeverButton()
        Me.btnAcceptProxy = New System.Windows.Forms.Button()
        Me.btnCancelProxy = New System.Windows.Forms.Button()
        Me.Registerlinklabel = New System.Windows.Forms.LinkLabel()
        Me.pnlBranding = New System.Windows.Forms.Panel()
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
        Me.lblTitle.Location = New System.Drawing.Point(420, 40)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(144, 37)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Bienvenue"
        '
        'lblSub
        '
        Me.lblSub.AutoSize = True
        Me.lblSub.BackColor = System.Drawing.Color.Transparent
        Me.lblSub.Font = New System.Drawing.Font("Segoe UI", 11.0!)
        Me.lblSub.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblSub.Location = New System.Drawing.Point(420, 80)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Size = New System.Drawing.Size(215, 20)
        Me.lblSub.TabIndex = 1
        Me.lblSub.Text = "Connectez-vous pour continuer"
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.BackColor = System.Drawing.Color.Transparent
        Me.lblUser.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.lblUser.Location = New System.Drawing.Point(420, 128)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(114, 19)
        Me.lblUser.TabIndex = 2
        Me.lblUser.Text = "Nom d'utilisateur"
        '
        'txtUser
        '
        Me.txtUser.BackColor = System.Drawing.Color.Transparent
        Me.txtUser.BaseColor = System.Drawing.Color.White
        Me.txtUser.BorderColor = System.Drawing.Color.FromArgb(CType(CType(147, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.txtUser.FocusOnHover = False
        Me.txtUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(24, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.txtUser.Location = New System.Drawing.Point(418, 155)
        Me.txtUser.MaxLength = 150
        Me.txtUser.Multiline = False
        Me.txtUser.Name = "txtUser"
        Me.txtUser.ReadOnly = False
        Me.txtUser.Size = New System.Drawing.Size(360, 29)
        Me.txtUser.TabIndex = 3
        Me.txtUser.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtUser.UseSystemPasswordChar = False
        '
        'lblPass
        '
        Me.lblPass.AutoSize = True
        Me.lblPass.BackColor = System.Drawing.Color.Transparent
        Me.lblPass.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblPass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.lblPass.Location = New System.Drawing.Point(420, 204)
        Me.lblPass.Name = "lblPass"
        Me.lblPass.Size = New System.Drawing.Size(92, 19)
        Me.lblPass.TabIndex = 4
        Me.lblPass.Text = "Mot de passe"
        '
        'txtPass
        '
        Me.txtPass.BackColor = System.Drawing.Color.Transparent
        Me.txtPass.BaseColor = System.Drawing.Color.White
        Me.txtPass.BorderColor = System.Drawing.Color.FromArgb(CType(CType(147, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.txtPass.FocusOnHover = False
        Me.txtPass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(24, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.txtPass.Location = New System.Drawing.Point(418, 230)
        Me.txtPass.MaxLength = 150
        Me.txtPass.Multiline = False
        Me.txtPass.Name = "txtPass"
        Me.txtPass.ReadOnly = False
        Me.txtPass.Size = New System.Drawing.Size(360, 29)
        Me.txtPass.TabIndex = 5
        Me.txtPass.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtPass.UseSystemPasswordChar = False
        '
        'chkShow
        '
        Me.chkShow.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.chkShow.BaseColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.chkShow.BorderColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.chkShow.Checked = False
        Me.chkShow.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.chkShow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(41, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.chkShow.Location = New System.Drawing.Point(420, 270)
        Me.chkShow.Name = "chkShow"
        Me.chkShow.Options = ReaLTaiizor.Controls.ForeverCheckBox._Options.Style1
        Me.chkShow.Size = New System.Drawing.Size(190, 22)
        Me.chkShow.TabIndex = 6
        Me.chkShow.Text = "Afficher le mot de passe"
        '
        'chkRemember
        '
        Me.chkRemember.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.chkRemember.BaseColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.chkRemember.BorderColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.chkRemember.Checked = True
        Me.chkRemember.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.chkRemember.ForeColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(41, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.chkRemember.Location = New System.Drawing.Point(420, 298)
        Me.chkRemember.Name = "chkRemember"
        Me.chkRemember.Options = ReaLTaiizor.Controls.ForeverCheckBox._Options.Style1
        Me.chkRemember.Size = New System.Drawing.Size(170, 22)
        Me.chkRemember.TabIndex = 7
        Me.chkRemember.Text = "Se souvenir de moi"
        '
        'btnLogin
        '
        Me.btnLogin.BackColor = System.Drawing.Color.Transparent
        Me.btnLogin.BaseColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.btnLogin.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.btnLogin.Location = New System.Drawing.Point(420, 350)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Rounded = True
        Me.btnLogin.Size = New System.Drawing.Size(170, 46)
        Me.btnLogin.TabIndex = 8
        Me.btnLogin.Text = "Se connecter"
        Me.btnLogin.TextColor = System.Drawing.Color.White
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.BaseColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(99, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnCancel.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.btnCancel.Location = New System.Drawing.Point(610, 350)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Rounded = True
        Me.btnCancel.Size = New System.Drawing.Size(170, 46)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Quitter"
        Me.btnCancel.TextColor = System.Drawing.Color.White
        '
        'btnAcceptProxy
        '
        Me.btnAcceptProxy.Location = New System.Drawing.Point(-1000, -1000)
        Me.btnAcceptProxy.Name = "btnAcceptProxy"
        Me.btnAcceptProxy.Size = New System.Drawing.Size(1, 1)
        Me.btnAcceptProxy.TabIndex = 10
        Me.btnAcceptProxy.TabStop = False
        Me.btnAcceptProxy.Visible = False
        '
        'btnCancelProxy
        '
        Me.btnCancelProxy.Location = New System.Drawing.Point(-1000, -1000)
        Me.btnCancelProxy.Name = "btnCancelProxy"
        Me.btnCancelProxy.Size = New System.Drawing.Size(1, 1)
        Me.btnCancelProxy.TabIndex = 11
        Me.btnCancelProxy.TabStop = False
        Me.btnCancelProxy.Visible = False
        '
        'Registerlinklabel
        '
        Me.Registerlinklabel.AutoSize = True
        Me.Registerlinklabel.Location = New System.Drawing.Point(685, 276)
        Me.Registerlinklabel.Name = "Registerlinklabel"
        Me.Registerlinklabel.Size = New System.Drawing.Size(54, 15)
        Me.Registerlinklabel.TabIndex = 12
        Me.Registerlinklabel.TabStop = True
        Me.Registerlinklabel.Text = "S'inscrire"
        '
        'pnlBranding
        '
        Me.pnlBranding.BackColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.pnlBranding.Controls.Add(Me.lblBrandName)
        Me.pnlBranding.Controls.Add(Me.lblBrandTagline)
        Me.pnlBranding.Controls.Add(Me.lblBrandVersion)
        Me.pnlBranding.Location = New System.Drawing.Point(0, 0)
        Me.pnlBranding.Name = "pnlBranding"
        Me.pnlBranding.Size = New System.Drawing.Size(380, 520)
        Me.pnlBranding.TabIndex = 20
        '
        'lblBrandName
        '
        Me.lblBrandName.AutoSize = True
        Me.lblBrandName.BackColor = System.Drawing.Color.Transparent
        Me.lblBrandName.Font = New System.Drawing.Font("Segoe UI", 28.0!, System.Drawing.FontStyle.Bold)
        Me.lblBrandName.ForeColor = System.Drawing.Color.White
        Me.lblBrandName.Location = New System.Drawing.Point(30, 190)
        Me.lblBrandName.Name = "lblBrandName"
        Me.lblBrandName.Size = New System.Drawing.Size(214, 51)
        Me.lblBrandName.TabIndex = 1
        Me.lblBrandName.Text = "BrasavanPrint"
        '
        'lblBrandTagline
        '
        Me.lblBrandTagline.AutoSize = True
        Me.lblBrandTagline.BackColor = System.Drawing.Color.Transparent
        Me.lblBrandTagline.Font = New System.Drawing.Font("Segoe UI", 11.0!)
        Me.lblBrandTagline.ForeColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblBrandTagline.Location = New System.Drawing.Point(30, 242)
        Me.lblBrandTagline.Name = "lblBrandTagline"
        Me.lblBrandTagline.Size = New System.Drawing.Size(206, 20)
        Me.lblBrandTagline.TabIndex = 2
        Me.lblBrandTagline.Text = "Votre boutique, votre réussite."
        '
        'lblBrandVersion
        '
        Me.lblBrandVersion.AutoSize = True
        Me.lblBrandVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblBrandVersion.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.lblBrandVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblBrandVersion.Location = New System.Drawing.Point(30, 490)
        Me.lblBrandVersion.Name = "lblBrandVersion"
        Me.lblBrandVersion.Size = New System.Drawing.Size(152, 13)
        Me.lblBrandVersion.TabIndex = 3
        Me.lblBrandVersion.Text = "v1.0.0 — Système de gestion"
        '
        'Frmlogin
        '
        Me.AcceptButton = Me.btnAcceptProxy
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancelProxy
        Me.ClientSize = New System.Drawing.Size(820, 520)
        Me.Controls.Add(Me.Registerlinklabel)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblSub)
        Me.Controls.Add(Me.lblUser)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.lblPass)
        Me.Controls.Add(Me.txtPass)
        Me.Controls.Add(Me.chkShow)
        Me.Controls.Add(Me.chkRemember)
        Me.Controls.Add(Me.btnLogin)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAcceptProxy)
        Me.Controls.Add(Me.btnCancelProxy)
        Me.Controls.Add(Me.pnlBranding)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(820, 520)
        Me.Name = "Frmlogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Connexion"
        Me.pnlBranding.ResumeLayout(False)
        Me.pnlBranding.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Registerlinklabel As LinkLabel
    Friend WithEvents pnlBranding As Panel
    Friend WithEvents lblBrandName As Label
    Friend WithEvents lblBrandTagline As Label
    Friend WithEvents lblBrandVersion As Label
End Class
