' Exercises the login form against accounts written straight into utilisateurs by CreerCompte,
' through Connecter, which fills the form, clicks login and returns its DialogResult. Covers login
' by e-mail or by username, a wrong password, a disabled account, an old unsalted SHA-256 hash
' upgraded to bcrypt on first login, and the remembered username.
Imports System.Security.Cryptography

''' <summary>Frmlogin : identifiant ou e-mail, bcrypt et ancien SHA-256, comptes désactivés, « se souvenir de moi ».</summary>
Public Class ConnexionTests

    Private Shared Function Connecter(user As String, pass As String, Optional memoriser As Boolean = False) As DialogResult
        Using dlg As New DialoguesAuto, frm As New Frmlogin()
            frm.Show()
            frm.txtUser.Text = user
            frm.txtPass.Text = pass
            frm.chkRemember.Checked = memoriser
            frm.btnLogin.PerformClick()
            Return frm.DialogResult
        End Using
    End Function

    ''' <summary>
    ''' Deleting first lets the same username be recreated within a run; the e-mail is the username
    ''' plus a fixed domain, which the e-mail logins rely on.
    ''' </summary>
    Private Shared Sub CreerCompte(nom As String, hash As String, supprime As Integer)
        Exec("DELETE FROM utilisateurs WHERE username = @u", LocalDB.P("@u", nom))
        Exec("INSERT INTO utilisateurs (username, email, password, role, is_deleted) VALUES (@u, @e, @h, 'caissier', @d)",
             LocalDB.P("@u", nom), LocalDB.P("@e", nom & "@exemple.bf"), LocalDB.P("@h", hash), LocalDB.P("@d", supprime))
    End Sub

    <Fact>
    Public Sub CompteActif_SeConnecteParEmailEtOuvreLaSession()
        PreparerBase()
        CreerCompte("awa", BCrypt.Net.BCrypt.HashPassword("Secret#2026", 11, False), 0)
        Assert.Equal(DialogResult.OK, Connecter("awa@exemple.bf", "Secret#2026"))
        Assert.Equal("awa", SessionMananger.CurrentUser.Username)
        Assert.NotEqual(DialogResult.OK, Connecter("awa", "mauvais"))
    End Sub

    <Fact>
    Public Sub CompteDesactive_EstRefuse()
        PreparerBase()
        CreerCompte("ancien", BCrypt.Net.BCrypt.HashPassword("Secret#2026", 11, False), 1)
        Assert.NotEqual(DialogResult.OK, Connecter("ancien", "Secret#2026"))
    End Sub

    <Fact>
    Public Sub CompteSha256_SeConnecteEtPasseABcrypt()
        PreparerBase()
        ' Lowercase hex of the SHA-256 of the UTF-8 password, the older stored format.
        Dim sha = String.Concat(SHA256.Create().ComputeHash(Text.Encoding.UTF8.GetBytes("Vieux#2020")).Select(Function(b) b.ToString("x2")))
        CreerCompte("legacy", sha, 0)
        Assert.Equal(DialogResult.OK, Connecter("legacy", "Vieux#2020"))
        Dim stocke = CStr(Scalar("SELECT password FROM utilisateurs WHERE username = 'legacy'"))
        ' After a successful login the stored value verifies as bcrypt, and the next login uses
        ' it.
        Assert.True(BCrypt.Net.BCrypt.Verify("Vieux#2020", stocke))
        Assert.Equal(DialogResult.OK, Connecter("legacy", "Vieux#2020"))
    End Sub

    <Fact>
    Public Sub SeSouvenirDeMoi_PreRemplitLIdentifiant()
        PreparerBase()
        CreerCompte("binta", BCrypt.Net.BCrypt.HashPassword("Secret#2026", 11, False), 0)
        Assert.Equal(DialogResult.OK, Connecter("binta@exemple.bf", "Secret#2026", memoriser:=True))
        Using frm As New Frmlogin()
            ' The remembered value is the account's username even though the login used the
            ' e-mail.
            Assert.Equal("binta", frm.txtUser.Text)
        End Using
        ' Logging in with the box unchecked clears the remembered value.
        Connecter("binta", "Secret#2026", memoriser:=False)
        Using frm As New Frmlogin()
            Assert.Equal("", frm.txtUser.Text)
        End Using
    End Sub

End Class
