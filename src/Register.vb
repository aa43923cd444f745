Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

''' <summary>
''' Modal account-creation dialog: the caller reads DialogResult, which is OK only after exactly one
''' row was inserted and Cancel after the cancel path; every validation failure shows a warning,
''' moves focus to the offending field and leaves the form open.
''' </summary>
Public Class Register
    ''' <summary>
    ''' Hidden from designer serialization so the value is never written into InitializeComponent;
    ''' the caller must set it before the form loads, because OnLoad reads it once.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ModeCreationInitiale As Boolean = False

    Public Sub New()
        InitializeComponent()
        Try
            Me.txtPass.UseSystemPasswordChar = True

        Catch
        End Try
        Try
            Me.txtConfirm.UseSystemPasswordChar = True
        Catch
        End Try

        ' The list is rebuilt here, so it holds exactly these four entries whatever the designer
        ' holds; index 0, "Secrétaire / Caisse", is the default and maps to role "caissier" in
        ' btnRegister_Click.
        cboRole.Items.Clear()
        cboRole.Items.AddRange(New Object() {"Secrétaire / Caisse", "Imprimeur", "Gérant", "Admin"})
        cboRole.SelectedIndex = 0

        ' The designer makes these hidden buttons the form's AcceptButton and CancelButton; their
        ' clicks are forwarded to the real register and cancel handlers so both paths share one
        ' implementation.
        AddHandler btnAcceptProxy.Click, AddressOf btnAcceptProxy_Click
        AddHandler btnCancelProxy.Click, AddressOf btnCancelProxy_Click

        ' Ajouter le logo dans le panneau de branding
        Try
            ' A missing or failing logo is ignored, so the form still opens; BringToFront keeps
            ' the picture above the brand labels in the panel.
            Dim lg = AppAssets.Logo
            If lg IsNot Nothing Then
                Dim pic As New PictureBox() With {
                    .Image = lg, .SizeMode = PictureBoxSizeMode.Zoom,
                    .Size = New Size(130, 130), .Location = New Point(30, 55),
                    .BackColor = Color.Transparent
                }
                pnlBranding.Controls.Add(pic)
                pic.BringToFront()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' First-launch mode locks the role to Admin and hides the role picker and the cancel button,
    ''' so the dialog can only end by creating the administrator.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        If ModeCreationInitiale Then
            lblTitle.Text = "Création du compte administrateur"
            lblSub.Text = "Premier lancement — ce compte aura tous les droits"
            ' "Admin" is the fourth item, so this selects index 3; btnRegister_Click does not read
            ' the combo in this mode anyway.
            cboRole.SelectedIndex = cboRole.Items.IndexOf("Admin")
            cboRole.Enabled = False
            Try
                lblRole.Visible = False
            Catch
            End Try
            Try
                cboRole.Visible = False
            Catch
            End Try
            btnRegister.Text = "Créer l'administrateur"
            Try
                btnCancel.Visible = False
            Catch
            End Try
        End If
    End Sub

    Private Sub btnAcceptProxy_Click(sender As Object, e As EventArgs)
        btnRegister_Click(btnRegister, EventArgs.Empty)
    End Sub

    Private Sub btnCancelProxy_Click(sender As Object, e As EventArgs)
        btnCancel_Click(btnCancel, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Both password fields follow the same inverted checkbox state, so they are always masked or
    ''' shown together.
    ''' </summary>
    Private Sub chkShow_Click(sender As Object, e As EventArgs) Handles chkShow.Click
        Try
            Dim checked = chkShow.Checked
            Me.txtPass.UseSystemPasswordChar = Not checked
            Me.txtConfirm.UseSystemPasswordChar = Not checked
        Catch
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs validation in field order and stops at the first failure, then checks for duplicates,
    ''' hashes the password and inserts; no row is written unless every earlier step passed.
    ''' </summary>
    Private Sub btnRegister_Click(sender As Object, e As EventArgs) Handles btnRegister.Click
        Dim user = txtUser.Text.Trim()
        Dim email = txtEmail.Text.Trim()
        Dim pass = txtPass.Text
        Dim confirm = txtConfirm.Text

        ' Forcer le rôle admin lors de la création initiale (premier lancement)
        Dim role As String
        If ModeCreationInitiale Then
            role = "admin"
        Else
            ' Display labels map to stored role codes; anything unmatched, including no selection,
            ' falls back to "caissier".
            Select Case If(cboRole.SelectedItem IsNot Nothing, cboRole.SelectedItem.ToString(), "")
                Case "Gérant"
                    role = "gerant"
                Case "Admin"
                    role = "admin"
                Case "Imprimeur"
                    role = "imprimeur"
                Case Else
                    role = "caissier"
            End Select
        End If
        Dim poste = txtPoste.Text.Trim()

        If user = "" Then
            MessageBox.Show("Le nom d'utilisateur est requis.", "Validation",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtUser.Focus()
            Exit Sub
        End If
        ' Trim runs before this check, so surrounding spaces neither count toward the 50 nor end
        ' up stored.
        If user.Length > 50 Then
            MessageBox.Show("Le nom d'utilisateur ne doit pas dépasser 50 caractères.", "Validation",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtUser.Focus()
            Exit Sub
        End If

        ' E-mail is optional: an empty value skips the format check and is later stored as NULL.
        If email <> "" AndAlso Not IsValidEmail(email) Then
            MessageBox.Show("Adresse e-mail invalide.", "Validation",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtEmail.Focus()
            Exit Sub
        End If

        ' Politique de mots de passe: min 8, au moins 1 maj, 1 min, 1 chiffre
        If pass.Length < 8 OrElse Not Regex.IsMatch(pass, "[A-Z]") OrElse Not Regex.IsMatch(pass, "[a-z]") OrElse Not Regex.IsMatch(pass, "\d") Then
            ' Reached when the password is shorter than 8 or lacks an ASCII uppercase, lowercase
            ' or digit: "Abcdefg1" passes, "abcdefg1" fails, and "Élégant1" fails because É is
            ' outside [A-Z].
            MessageBox.Show("Mot de passe faible. Minimum 8 caractères avec majuscule, minuscule et chiffre.", "Validation",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtPass.Focus()
            Exit Sub
        End If

        If pass <> confirm Then
            MessageBox.Show("La confirmation du mot de passe ne correspond pas.", "Validation",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtConfirm.Focus()
            Exit Sub
        End If

        If poste.Length > 100 Then
            MessageBox.Show("Le poste ne doit pas dépasser 100 caractères.", "Validation",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtPoste.Focus()
            Exit Sub
        End If

        Try
            ' With no e-mail, @e is DBNull and "email=NULL" is never true in SQL, so only the
            ' username can match; LIMIT 1 returns a single conflicting row.
            Dim existsSql = "SELECT username, email FROM utilisateurs WHERE username=@u OR (email IS NOT NULL AND email=@e) LIMIT 1;"
            Dim ex = DBConfig.ExecDataTable(existsSql, DBConfig.P("@u", user), DBConfig.P("@e", If(email <> "", email, DBNull.Value)))
            If ex IsNot Nothing AndAlso ex.Rows.Count > 0 Then
                ' The returned row is compared case-insensitively on each column to tell the user
                ' which field clashed, and the message joins both with " et " when both match.
                Dim byUser = (Not ex.Rows(0).IsNull("username") AndAlso String.Equals(CStr(ex.Rows(0)("username")), user, StringComparison.OrdinalIgnoreCase))
                Dim byMail = (email <> "" AndAlso Not ex.Rows(0).IsNull("email") AndAlso String.Equals(CStr(ex.Rows(0)("email")), email, StringComparison.OrdinalIgnoreCase))
                MessageBox.Show("Un utilisateur existe déjà avec : " & If(byUser, "ce nom d'utilisateur", "") & If(byUser AndAlso byMail, " et ", "") & If(byMail, "cet e-mail", "") & ".", "Conflit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show("Erreur de vérification: " & ex.Message, "Erreur",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' BCryptHash returns Nothing on any exception, so an empty result stops the registration
        ' before anything is inserted.
        Dim passwordHash As String = BCryptHash(pass)
        If String.IsNullOrEmpty(passwordHash) Then
            MessageBox.Show("Le composant de hash (BCrypt) n'est pas disponible. Installez 'BCrypt.Net-Next'.", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Try
            Dim ins = "INSERT INTO utilisateurs (username, password, email, role, poste) VALUES (@u, @h, @e, @r, @p);"
            ' Empty e-mail and poste go in as NULL rather than "", so accounts without an e-mail
            ' are skipped by the duplicate query; the trailing 3 is passed through to
            ' DBConfig.ExecNonQueryWithRetry.
            Dim affected = DBConfig.ExecNonQueryWithRetry(ins,
                New SqliteParameter() {
                DBConfig.P("@u", user), DBConfig.P("@h", passwordHash),
                DBConfig.P("@e", If(email <> "", email, DBNull.Value)),
                DBConfig.P("@r", role), DBConfig.P("@p", If(poste <> "", poste, DBNull.Value))},
                3)
            If affected = 1 Then
                MessageBox.Show("Compte créé avec succès.", "Succès",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.DialogResult = DialogResult.OK
                Me.Close()
            Else
                MessageBox.Show("Aucune ligne insérée. Vérifiez les données.", "Information",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As SqliteException
            ' Result code 19 is SQLite's constraint violation; the message text then tells a
            ' username clash, an e-mail clash or a failed CHECK apart, and any other constraint is
            ' reported as a duplicate.
            If ex.SqliteErrorCode = 19 Then
                If ex.Message.IndexOf("utilisateurs.username", StringComparison.OrdinalIgnoreCase) >= 0 Then
                    MessageBox.Show("Ce nom d'utilisateur existe déjà.", "Conflit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ElseIf ex.Message.IndexOf("utilisateurs.email", StringComparison.OrdinalIgnoreCase) >= 0 Then
                    MessageBox.Show("Cet e-mail existe déjà.", "Conflit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ElseIf ex.Message.IndexOf("CHECK constraint failed", StringComparison.OrdinalIgnoreCase) >= 0 Then
                    MessageBox.Show("Rôle invalide : " & ex.Message, "Conflit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    MessageBox.Show("Enregistrement refusé (doublon) : " & ex.Message, "Conflit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                MessageBox.Show("Erreur base de données : " & ex.Message, "Base de données", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show("Erreur : " & ex.Message, "Application", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function IsValidEmail(email As String) As Boolean
        If String.IsNullOrWhiteSpace(email) Then Return False
        ' Regex simple pour test basique
        Dim regex As New Regex("^[^@\s]+@[^@\s]+\.[^@\s]+$", RegexOptions.IgnoreCase)
        Return regex.IsMatch(email)
    End Function

    ' Hash BCrypt (work factor 11)
    Private Function BCryptHash(input As String) As String
        Try
            ' Work factor 11 means 2^11 key-expansion rounds; the salt is generated and embedded
            ' in the returned hash string, and false leaves BCrypt.Net-Next's enhanced-entropy
            ' mode off.
            Return BCrypt.Net.BCrypt.HashPassword(input, 11, False)
        Catch
            Return Nothing
        End Try
    End Function
End Class
