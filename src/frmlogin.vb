Imports System.Windows.Forms

Public Class Frmlogin

    ''' <summary>
    ''' Runs InitializeComponent first so the settings below override the designer values, which
    ''' leave the password unmasked and the register link visible.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Garder le mot de passe masqué par défaut (sécurisé)
        Try
            ' Masking starts on; chkShow starts unchecked, so its handler keeps the same state
            ' until the box is clicked.
            txtPass.UseSystemPasswordChar = True
        Catch
        End Try
        ' Lier les boutons masqués pour que AcceptButton/CancelButton fonctionnent
        AddHandler btnAcceptProxy.Click, AddressOf btnAcceptProxy_Click
        ' The two proxies are the form's AcceptButton and CancelButton, so Enter and Escape are
        ' routed through them to the visible login and quit buttons.
        AddHandler btnCancelProxy.Click, AddressOf btnCancelProxy_Click
        ' Handler clic exact (CheckedChanged ne se déclenche pas toujours avec des contrôles custom)
        AddHandler chkShow.Click, AddressOf chkShow_Click
        ' Se souvenir de moi : identifiant mémorisé à la dernière connexion
        txtUser.Text = My.Settings.LastUserName
        chkRemember.Checked = txtUser.Text <> ""
        ' Masquer le lien d'inscription si présent
        Try
            Registerlinklabel.Visible = False
        Catch
        End Try

        ' -- Panneau marque : logo uniquement (texte déjà dans le designer) --
        Try
            ' When no logo is available, or adding it fails, the panel keeps only its designer
            ' labels.
            Dim logo As Image = EvnoFen.AppAssets.Logo
            If logo IsNot Nothing Then
                Dim pb As New PictureBox With {
                    .Image = logo,
                    .SizeMode = PictureBoxSizeMode.Zoom,
                    .Size = New Size(130, 130),
                    .Location = New Point(30, 45),
                    .BackColor = Color.Transparent
                }
                pnlBranding.Controls.Add(pb)
                ' Puts the picture on top of the panel's labels in the z-order.
                pb.BringToFront()
            End If
        Catch
        End Try
    End Sub

    Private Sub btnAcceptProxy_Click(sender As Object, e As EventArgs)
        ' Passes btnLogin as the sender so that Enter follows exactly the same path as a mouse
        ' click.
        btnLogin_Click(btnLogin, EventArgs.Empty)
    End Sub

    Private Sub btnCancelProxy_Click(sender As Object, e As EventArgs)
        btnCancel_Click(btnCancel, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Masking is always the opposite of chkShow.Checked, so repeated clicks keep the two in step.
    ''' </summary>
    Private Sub chkShow_Click(sender As Object, e As EventArgs) Handles chkShow.Click
        Try
            txtPass.UseSystemPasswordChar = Not chkShow.Checked
        Catch
        End Try
    End Sub


    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' A caller that showed this form as a dialog gets Cancel, meaning no user was logged in.
        DialogResult = DialogResult.Cancel
        Close()
    End Sub



    ''' <summary>
    ''' Checks the input, loads one user row, verifies the password as bcrypt or legacy SHA-256,
    ''' upgrades legacy hashes, then fills the session and sets DialogResult.OK.
    ''' </summary>
    Private Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click
        Dim userIdentifier As String = txtUser.Text.Trim()
        Dim pwd As String = txtPass.Text
        ' Only the identifier is trimmed, so leading or trailing spaces in the password count.
        If userIdentifier = "" OrElse pwd = "" Then
            MessageBox.Show("Veuillez saisir l'identifiant et le mot de passe.",
                            "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' If both fields are empty, focus goes to the user field.
            If userIdentifier = "" Then txtUser.Focus() Else txtPass.Focus()
            Return
        End If

        Try
            ' Authentifier l'utilisateur
            Dim sqlAuth = "SELECT user_id, username, email, role, poste, password FROM utilisateurs WHERE (username=@ue OR (email IS NOT NULL AND email=@ue)) AND is_deleted = 0 LIMIT 1;"
            Dim dt = DBConfig.ExecDataTable(sqlAuth, {DBConfig.P("@ue", userIdentifier)})

            ' Vérifier si l'utilisateur existe
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                MessageBox.Show("Identifiants incorrects.", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtPass.Text = String.Empty
                txtPass.Focus()
                Return
            End If

            Dim r As DataRow = dt.Rows(0)
            ' A NULL password or role makes CStr throw, which ends up in the outer Catch message.
            Dim storedHash As String = CStr(r("password"))
            Dim storedRole As String = CStr(r("role"))
            Dim storedPoste As String = If(r.IsNull("poste"), "", CStr(r("poste")))
            Dim userId As Integer = CInt(r("user_id"))
            Dim username As String = CStr(r("username"))

            Dim isValid As Boolean = False

            ' Supporte bcrypt et ancien SHA-256 (migration transparente)
            If IsBcryptHash(storedHash) Then
                ' Mot de passe déjà haché avec bcrypt - vérifier
                Try
                    isValid = BCrypt.Net.BCrypt.Verify(pwd, storedHash, False, BCrypt.Net.HashType.SHA384)
                Catch
                    isValid = False
                End Try
            Else
                ' Ancien hash SHA-256 - vérifier et migrer si besoin vers bcrypt
                Dim sha256 As String = HashSha256(pwd)
                ' HashSha256 returns lowercase hex, so the comparison ignores case to accept
                ' stored hex in either case.
                If String.Equals(storedHash, sha256, StringComparison.OrdinalIgnoreCase) Then
                    isValid = True
                    ' Migrer sur place vers bcrypt
                    Dim bcryptHash As String = BCrypt.Net.BCrypt.HashPassword(pwd, 12, False)
                    DBConfig.ExecNonQueryWithRetry("UPDATE utilisateurs SET password=@h WHERE user_id=@id;",
                                                   {DBConfig.P("@h", bcryptHash), DBConfig.P("@id", userId)}, 3)
                End If
            End If

            ' Authentification réussie
            If isValid Then
                ' Stocker l'utilisateur en session
                Try
                    Dim ui As New UserInfo()
                    ui.UserId = userId
                    ui.Username = username
                    ui.Role = storedRole
                    ui.Poste = storedPoste
                    ' A failure while filling the session is swallowed and the login still
                    ' succeeds.
                    SessionMananger.CurrentUser = ui
                Catch
                End Try

                ' Mémorisation
                Try
                    If chkRemember.Checked Then
                        ' Stores the username from the database, not what was typed, so an e-mail
                        ' login remembers the username.
                        My.Settings("LastUserName") = username
                    Else
                        My.Settings("LastUserName") = ""
                    End If
                    My.Settings.Save()
                Catch
                End Try

                ' Setting DialogResult on a modal form closes it and returns OK to the caller.
                DialogResult = DialogResult.OK
            Else
                ' Mots de passe incorrect
                MessageBox.Show("Identifiants incorrects.", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtPass.Text = String.Empty
                txtPass.Focus()
            End If

        Catch ex As Exception
            MessageBox.Show("Erreur : " & ex.Message, "Application", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only strings with a $2a$, $2b$ or $2y$ prefix and at least 50 characters count as bcrypt; a
    ''' normal 60-character bcrypt string passes. Anything else is treated as legacy SHA-256.
    ''' </summary>
    Private Function IsBcryptHash(value As String) As Boolean
        If String.IsNullOrWhiteSpace(value) Then Return False
        If value.StartsWith("$2a$", StringComparison.Ordinal) OrElse
           value.StartsWith("$2b$", StringComparison.Ordinal) OrElse
           value.StartsWith("$2y$", StringComparison.Ordinal) Then
            Return value.Length >= 50
        End If
        Return False
    End Function

    ''' <summary>
    ''' Hashes the UTF-8 bytes and returns the 32-byte digest as 64 lowercase hex characters.
    ''' </summary>
    Private Function HashSha256(plain As String) As String
        Dim sha256 As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
        Try
            Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(plain)
            Dim hash As Byte() = sha256.ComputeHash(bytes)
            Dim builder As New System.Text.StringBuilder(hash.Length * 2)
            For Each b As Byte In hash
                builder.Append(b.ToString("x2"))
            Next
            Return builder.ToString()
        Finally
            sha256.Dispose()
        End Try
    End Function

    Private Sub Registerlinklabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles Registerlinklabel.LinkClicked
        ' The login form stays hidden, and ShowDialog blocks until Register closes.
        Me.Hide()
        Dim regForm As New Register()
        regForm.ShowDialog()
    End Sub

End Class
