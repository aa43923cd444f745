''' <summary>
''' Comptes : premier administrateur (Register au premier lancement), Utilisateurs → FrmUtilisateurs
''' (nouvel utilisateur, désactiver, réactiver) et les règles de l'inscription.
''' </summary>
Public Class UtilisateursTests

    ''' <summary>
    ''' Leaving confirmation out copies the password into the confirmation box, so only a caller
    ''' that passes a different value exercises the mismatch rule.
    ''' </summary>
    Private Shared Sub Remplir(r As Register, nom As String, email As String, pass As String, Optional confirmation As String = Nothing)
        r.txtUser.Text = nom
        r.txtEmail.Text = email
        r.txtPass.Text = pass
        r.txtConfirm.Text = If(confirmation, pass)
    End Sub

    ''' <summary>
    ''' Role, is_deleted flag and stored password come back joined by '|', so callers can split the
    ''' result or match a prefix such as "gerant|0|".
    ''' </summary>
    Private Shared Function Compte(nom As String) As String
        Return CStr(Scalar("SELECT role || '|' || is_deleted || '|' || password FROM utilisateurs WHERE username = @u", LocalDB.P("@u", nom)))
    End Function

    <Fact>
    Public Sub PremierLancement_CreeLAdministrateurSansChoixDeRole()
        PreparerBase()
        Dim nom = "chef" & ImpressionTests.Jeton()
        Using dlg As New DialoguesAuto, r As New Register() With {.ModeCreationInitiale = True}
            Dim roleVisible = True
            ' ShowDialog blocks until the form closes, so the form is filled and submitted from
            ' the callback that DialoguesAuto runs on the window.
            ImpressionTests.Piloter(dlg, Sub(w)
                                             ' The visibility is captured while the form is still
                                             ' open, because it is asserted after ShowDialog
                                             ' returns; in initial-creation mode neither the role
                                             ' choice nor Cancel may be shown.
                                             roleVisible = r.cboRole.Visible OrElse r.btnCancel.Visible
                                             Remplir(r, nom, "", "Premier#2026")
                                             r.btnRegister.PerformClick()
                                         End Sub)
            Assert.Equal(DialogResult.OK, r.ShowDialog())
            Assert.False(roleVisible)
        End Using
        ' The three parts are role, is_deleted and the stored password; the password must verify
        ' with BCrypt rather than equal the typed text.
        Dim parts = Compte(nom).Split("|"c)
        Assert.Equal({"admin", "0"}, parts.Take(2))
        Assert.True(BCrypt.Net.BCrypt.Verify("Premier#2026", parts(2)))
    End Sub

    <Fact>
    Public Sub Utilisateurs_NouveauGerantPuisDesactiveEtReactive_MaisPasSoiMeme()
        PreparerBase()
        Dim nom = "gerant" & ImpressionTests.Jeton()
        Using dlg As New DialoguesAuto, f As New Form1()
            f.Show()
            Ctl(Of Button)(f, "btnMenuUtilisateurs").PerformClick()
            ' DoEvents lets the menu click load FrmUtilisateurs before Ecran looks it up on the
            ' main form.
            Application.DoEvents()
            Dim ecran = ImpressionTests.Ecran(Of FrmUtilisateurs)(f)
            Dim grille = Champ(Of DataGridView)(ecran, "dgvUtilisateurs")
            ImpressionTests.Piloter(dlg, Sub(w)
                                             Dim r = DirectCast(w, Register)
                                             Remplir(r, nom, nom & "@exemple.bf", "Gerant#2026")
                                             ' The grid shows the display label "Gérant", but
                                             ' Compte must read the stored role "gerant".
                                             r.cboRole.SelectedItem = "Gérant"
                                             r.btnRegister.PerformClick()
                                         End Sub)
            Champ(Of Button)(ecran, "btnNouveau").PerformClick()
            Assert.StartsWith("gerant|0|", Compte(nom))

            ' This makes the row whose username matches the current cell, which is what the action
            ' buttons act on; First throws if no row matches.
            Dim choisir = Sub(n As String) grille.CurrentCell = grille.Rows.Cast(Of DataGridViewRow)().
                First(Function(l) CStr(l.Cells("Nom d'utilisateur").Value) = n).Cells("Nom d'utilisateur")
            choisir(nom)
            Assert.Equal("Gérant", grille.CurrentRow.Cells("Rôle").Value)
            Champ(Of Button)(ecran, "btnDesactiver").PerformClick()
            ' Deactivation only flips is_deleted to 1, so the row still exists and can be
            ' reactivated.
            Assert.StartsWith("gerant|1|", Compte(nom))
            choisir(nom)
            Assert.Equal("Désactivé", grille.CurrentRow.Cells("Statut").Value)
            Champ(Of Button)(ecran, "btnActiver").PerformClick()
            Assert.StartsWith("gerant|0|", Compte(nom))

            ' The signed-in account is selected to check that the refusal message appears and the
            ' account stays active.
            choisir(SessionMananger.CurrentUser.Username)
            Champ(Of Button)(ecran, "btnDesactiver").PerformClick()
            Assert.Contains("Vous ne pouvez pas désactiver votre propre compte.", dlg.Messages)
            Assert.StartsWith("admin|0|", Compte(SessionMananger.CurrentUser.Username))
        End Using
    End Sub

    <Fact>
    Public Sub Inscription_RefuseMotsDePasseFaiblesEmailInvalideEtDoublons()
        PreparerBase()
        Dim nom = "awa" & ImpressionTests.Jeton()
        ' One existing row supplies both a taken username and a taken email for the duplicate
        ' cases.
        Exec("INSERT INTO utilisateurs (username, email, password, role) VALUES (@u, @e, 'x', 'caissier')",
             LocalDB.P("@u", nom), LocalDB.P("@e", nom & "@exemple.bf"))
        Dim refus As New List(Of String)
        Using dlg As New DialoguesAuto, r As New Register()
            r.Show()
            ' Each case is (name, email, password) with the expected message prefix; "n" & nom is
            ' a free name, so only the targeted rule fails: too short, no uppercase letter, no
            ' digit, bad email, duplicate name, duplicate email.
            For Each essai In {({"n" & nom, "", "Court#1"}, "Mot de passe faible"),
                               ({"n" & nom, "", "sansmajuscule#1"}, "Mot de passe faible"),
                               ({"n" & nom, "", "SansChiffre#"}, "Mot de passe faible"),
                               ({"n" & nom, "pas-un-email", "Valide#2026"}, "Adresse e-mail invalide."),
                               ({nom, "", "Valide#2026"}, "Un utilisateur existe déjà avec : ce nom d'utilisateur."),
                               ({"n" & nom, nom & "@exemple.bf", "Valide#2026"}, "Un utilisateur existe déjà avec : cet e-mail.")}
                Remplir(r, essai.Item1(0), essai.Item1(1), essai.Item1(2))
                r.btnRegister.PerformClick()
                Assert.StartsWith(essai.Item2, dlg.Messages.Last())
            Next
            ' These values satisfy every other rule, so the only failure is the differing
            ' confirmation.
            Remplir(r, "n" & nom, "", "Valide#2026", "Valide#2027")
            r.btnRegister.PerformClick()
            Assert.Equal("La confirmation du mot de passe ne correspond pas.", dlg.Messages.Last())
            ' Six cases plus the mismatch give 7 messages, which shows each click produced exactly
            ' one message.
            Assert.Equal(7, dlg.Messages.Count)
        End Using
        ' None of the refused attempts may have inserted the free name.
        Assert.Equal(0L, CLng(Scalar("SELECT COUNT(*) FROM utilisateurs WHERE username = @u", LocalDB.P("@u", "n" & nom))))
    End Sub

End Class
