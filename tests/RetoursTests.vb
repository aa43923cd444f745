''' <summary>Retours → FrmRetours, ouvert depuis le menu de Form1 : retour d'articles vendus, remboursement et avoir.</summary>
Public Class RetoursTests

    ''' <summary>Searches the invoice by number, types the quantity to return, the reason and the mode, then confirms.</summary>
    Private Shared Sub Retourner(frm As FrmRetours, numero As String, qte As Decimal, mode As String)
        Champ(Of TextBox)(frm, "txtRecherche").Text = numero
        Champ(Of Button)(frm, "btnRechercher").PerformClick()
        Champ(Of DataGridView)(frm, "dgvLignes").Rows(0).Cells("QtéÀRetourner").Value = qte
        Champ(Of TextBox)(frm, "txtMotif").Text = "Rame froissée"
        Champ(Of ComboBox)(frm, "cmbMode").SelectedItem = mode
        Champ(Of Button)(frm, "btnValider").PerformClick()
    End Sub

    Private Shared Function Vente(code As String) As DataRow
        Return LocalDB.ExecDataTable(
            "SELECT f.*, p.stock_actuel, (SELECT group_concat(montant, '/') FROM paiements WHERE id_facture = f.id_facture) AS paiements " &
            "FROM factures f JOIN lignes_facture l ON l.id_facture = f.id_facture JOIN produits p ON p.id_produit = l.id_produit " &
            "WHERE p.code_produit = @c", LocalDB.P("@c", code)).Rows(0)
    End Function

    ' Une vente de 1 × 1 000 à 18 % (1 180) rendue en espèces : stock remis, paiement négatif, facture
    ' annulée, avoir enregistré en HTML ; un second retour de la même ligne est refusé.
    <Fact>
    Public Sub RetourEnEspeces_RemetEnStock_RembourseEtAnnuleLaFacture()
        PreparerBase()
        Dim code = DevisTests.ProduitTva(1000, 10)
        VenteTests.Vendre(code, "Carte bancaire")
        Dim numero = CStr(Vente(code)("numero_facture"))
        Dim avoir = IO.Path.Combine(IO.Path.GetTempPath(), "avoir_" & code & ".html")

        Using dlg As New DialoguesAuto, main As New Form1()
            dlg.Fenetre = Sub(f) f.BeginInvoke(Sub()
                                                   DevisTests.Trouver(Of ComboBox)(f, "avoir_").Text = avoir
                                                   DevisTests.Trouver(Of Button)(f, "Save").PerformClick()
                                               End Sub)
            Dim frm = DevisTests.Ecran(Of FrmRetours)(main, main.btnMenuRetours)
            ' Une quantité effacée compte pour zéro : le retour demande une quantité.
            Champ(Of TextBox)(frm, "txtRecherche").Text = numero
            Champ(Of Button)(frm, "btnRechercher").PerformClick()
            Champ(Of DataGridView)(frm, "dgvLignes").Rows(0).Cells("QtéÀRetourner").Value = DBNull.Value
            Champ(Of Button)(frm, "btnValider").PerformClick()
            Assert.Contains("Veuillez saisir au moins une quantité à retourner.", dlg.Messages)
            Retourner(frm, numero, 1, "Espèces")
            Dim v = Vente(code)
            Assert.Equal(10D, CDec(v("stock_actuel")))
            Assert.Equal("1180.0/-1180.0", v("paiements"))
            Assert.Equal("annulée", v("statut"))
            Dim r = LocalDB.ExecDataTable("SELECT * FROM retours_vente WHERE id_facture = @f", LocalDB.P("@f", v("id_facture"))).Rows(0)
            Assert.Equal(1180D, CDec(r("montant_total")))
            Assert.Equal("espèces", r("mode_remboursement"))
            Assert.Contains(r("numero_retour").ToString(), IO.File.ReadAllText(avoir))
            IO.File.Delete(avoir)

            Assert.DoesNotContain("Réduction du solde crédit", Champ(Of ComboBox)(frm, "cmbMode").Items.Cast(Of String)())
            Retourner(frm, numero, 1, "Espèces")
            Assert.Contains(dlg.Messages, Function(m) m.Contains("dépasse la quantité restante"))
            Assert.Equal(1L, CLng(Scalar("SELECT COUNT(*) FROM retours_vente WHERE id_facture = @f", LocalDB.P("@f", v("id_facture")))))
        End Using
    End Sub

    ' Sur une vente à crédit (4 000, acompte 1 000), le retour peut réduire le solde dû : rien n'est
    ' remboursé en caisse, le solde ne descend pas sous zéro.
    <Fact>
    Public Sub RetourSurVenteACredit_ReduitLeSoldeSansRembourser()
        PreparerBase()
        Dim c = CreditTests.ClientEtProduit(10000, 4000)
        CreditTests.VendreACredit(c.Nom, c.Code, "1000")
        Using dlg As New DialoguesAuto With {.Reponse = Function(t) If(t.Contains("exporter"), DialogResult.No, DialogResult.Yes)},
              main As New Form1()
            Retourner(DevisTests.Ecran(Of FrmRetours)(main, main.btnMenuRetours), CStr(Vente(c.Code)("numero_facture")), 1, "Réduction du solde crédit")
        End Using
        Dim v = Vente(c.Code)
        Assert.Equal({0D, 10D}, {CDec(v("solde_du")), CDec(v("stock_actuel"))})
        Assert.Equal("1000.0", v("paiements"))
    End Sub

End Class
