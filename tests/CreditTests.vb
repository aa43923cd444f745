''' <summary>
''' Vente à crédit par l'écran de vente (client choisi, conditions du crédit), puis Carnet de crédit →
''' FrmCreditClients depuis le menu de Form1 : encours, factures ouvertes, versements.
''' </summary>
Public Class CreditTests

    ''' <summary>A client with a credit limit, and an article of that price; returns (client name, product code).</summary>
    Friend Shared Function ClientEtProduit(plafond As Decimal, prix As Decimal) As (Nom As String, Code As String)
        Dim suffixe = Guid.NewGuid().ToString("N").Substring(0, 8)
        Exec("INSERT INTO clients (nom, prenom, plafond_credit) VALUES (@n, 'Awa', @p)", LocalDB.P("@n", "Cred" & suffixe), LocalDB.P("@p", plafond))
        CreerProduit("CR-" & suffixe, prix, 10)
        Return ("Cred" & suffixe, "CR-" & suffixe)
    End Function

    ''' <summary>
    ''' Sells on credit through FrmVente: the client is picked in the search window, then each deposit
    ''' is tried in the credit-terms dialog until one is accepted (the dialog is cancelled otherwise).
    ''' </summary>
    Friend Shared Function VendreACredit(nom As String, code As String, ParamArray acomptes As String()) As List(Of String)
        Return VenteTests.Vendre(code, "Crédit",
            Sub(v) v.btnRechercherClient.PerformClick(),
            Sub(f)
                If TypeOf f Is FrmRechercheClient Then
                    f.BeginInvoke(Sub()
                                      Appeler(f, "ChargerClients", nom)
                                      Ctl(Of ListView)(f, "lstClients").Items(0).Selected = True
                                      Ctl(Of Button)(f, "btnSelect").PerformClick()
                                  End Sub)
                Else
                    f.BeginInvoke(Sub()
                                      For Each a In acomptes
                                          DevisTests.Trouver(Of TextBox)(f).Text = a
                                          DevisTests.Trouver(Of Button)(f, "Valider").PerformClick()
                                          If f.DialogResult = DialogResult.OK Then Return
                                      Next
                                      f.Close()
                                  End Sub)
                End If
            End Sub)
    End Function

    ''' <summary>French amounts group thousands with a non-breaking space.</summary>
    Friend Shared Function Espaces(texte As String) As String
        Return New String(texte.Select(Function(ch) If(Char.IsWhiteSpace(ch), " "c, ch)).ToArray())
    End Function

    Private Shared Function Facture(code As String) As DataRow
        Return LocalDB.ExecDataTable(
            "SELECT f.*, (SELECT COALESCE(SUM(montant), 0) FROM paiements WHERE id_facture = f.id_facture) AS paye FROM factures f " &
            "WHERE f.id_facture = (SELECT MAX(l.id_facture) FROM lignes_facture l JOIN produits p ON p.id_produit = l.id_produit WHERE p.code_produit = @c)",
            LocalDB.P("@c", code)).Rows.Cast(Of DataRow)().FirstOrDefault()
    End Function

    ' Plafond 3 000, vente de 4 000 : sans acompte l'encours dépasserait le plafond (refusé) ;
    ' avec 1 000 d'acompte il l'atteint tout juste (accepté), solde dû 3 000.
    <Fact>
    Public Sub VenteACredit_RefuseeAuDelaDuPlafond_AccepteeJusquAuPlafond()
        PreparerBase()
        Dim c = ClientEtProduit(3000, 4000)
        Dim messages = VendreACredit(c.Nom, c.Code, "0")
        Assert.Contains(messages, Function(m) m.StartsWith("L'encours total dépasserait le plafond"))
        Assert.Null(Facture(c.Code))

        messages = VendreACredit(c.Nom, c.Code, "0", "1000")
        Assert.Contains(messages, Function(m) m.StartsWith("Vente enregistrée"))
        Dim f = Facture(c.Code)
        Assert.Equal({1L, 3000D, 1000D}, {CLng(f("est_credit")), CDec(f("solde_du")), CDec(f("paye"))})
        Assert.Equal("validée", f("statut"))
    End Sub

    ' Le carnet montre l'encours du client ; un versement au-delà du solde est refusé, les versements
    ' suivants le réduisent jusqu'à solder la facture, qui sort alors du carnet.
    <Fact>
    Public Sub Carnet_VersementsJusquASolderLaFacture()
        PreparerBase()
        Dim c = ClientEtProduit(10000, 4000)
        VendreACredit(c.Nom, c.Code, "1000")
        Dim idFacture = CInt(Facture(c.Code)("id_facture"))

        Using dlg As New DialoguesAuto, main As New Form1()
            Dim frm = DevisTests.Ecran(Of FrmCreditClients)(main, main.btnMenuCredits)
            Champ(Of TextBox)(frm, "txtRecherche").Text = c.Nom
            Dim fin = Now.AddSeconds(1)
            Do While Now < fin
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            Dim carte = Function(nom As String) Espaces(Champ(Of Label)(frm, nom).Text)
            Assert.Equal({"3 000 F", "10 000 F", "7 000 F"}, {carte("lblInfoEncoursVal"), carte("lblInfoPlafondVal"), carte("lblInfoDispoVal")})
            Assert.Equal(idFacture, CInt(Champ(Of DataGridView)(frm, "dgvFactures").SelectedRows(0).Cells("IdFacture").Value))

            Dim erreur = ""
            Dim verser = Sub(montants As String())
                             dlg.Fenetre = Sub(f) f.BeginInvoke(Sub()
                                                                    For Each m In montants
                                                                        DevisTests.Trouver(Of TextBox)(f).Text = m
                                                                        DevisTests.Trouver(Of Button)(f, "Enregistrer").PerformClick()
                                                                    Next
                                                                    erreur = DevisTests.Trouver(Of Label)(f, "Le montant")?.Text
                                                                End Sub)
                             Champ(Of Button)(frm, "btnVersement").PerformClick()
                         End Sub
            verser({"5000", "1000"})
            Assert.Equal("Le montant ne peut pas dépasser le solde dû (3 000 FCFA).", Espaces(erreur))
            Assert.Equal(2000D, CDec(Scalar("SELECT solde_du FROM factures WHERE id_facture = @id", LocalDB.P("@id", idFacture))))
            Assert.Equal(1, Champ(Of DataGridView)(frm, "dgvVersements").Rows.Count)

            verser({"2000"})
            Dim r = LocalDB.ExecDataTable("SELECT solde_du, statut, (SELECT SUM(montant) FROM versements_credit WHERE id_facture = @id) AS verse FROM factures WHERE id_facture = @id",
                                          LocalDB.P("@id", idFacture)).Rows(0)
            Assert.Equal({0D, 3000D}, {CDec(r("solde_du")), CDec(r("verse"))})
            Assert.Equal("payée", r("statut"))
            Assert.Equal(0, Champ(Of DataGridView)(frm, "dgvClients").Rows.Count)
        End Using
    End Sub

End Class
