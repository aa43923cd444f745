''' <summary>Vendre → FrmVente, comme la caissière : code produit, Ajouter, mode de paiement, Enregistrer.</summary>
Public Class VenteTests

    ''' <summary>Sells one unit of the product through the sale screen (fenetre drives its other dialogs); returns the messages shown.</summary>
    Friend Shared Function Vendre(code As String, mode As String, Optional remplir As Action(Of FrmVente) = Nothing,
                                  Optional fenetre As Action(Of Form) = Nothing) As List(Of String)
        Using dlg As New DialoguesAuto With {.Reponse = Function(t) If(t.Contains("imprimer"), DialogResult.No, DialogResult.Yes)},
              frm As New FrmVente()
            If fenetre IsNot Nothing Then dlg.Fenetre = fenetre
            frm.Show()
            frm.txtCodeProduit.Text = code
            Appeler(frm, "RechercherProduit")
            frm.btnAjouterProduit.PerformClick()
            frm.cmbModePaiement.SelectedItem = mode
            remplir?.Invoke(frm)
            frm.btnEnregistrer.PerformClick()
            Return dlg.Messages
        End Using
    End Function

    Private Shared Function ModeDerniereVente(idProduit As Integer) As String
        Return CStr(Scalar("SELECT f.mode_paiement || '/' || p.mode_paiement FROM factures f JOIN lignes_facture l ON l.id_facture = f.id_facture " &
                           "JOIN paiements p ON p.id_facture = f.id_facture WHERE l.id_produit = @p ORDER BY f.id_facture DESC LIMIT 1",
                           LocalDB.P("@p", idProduit)))
    End Function

    <Fact>
    Public Sub VenteParCarte_EstEnregistreeAvecLeModeCarte()
        PreparerBase()
        Dim id = CreerProduit("VT-CARTE", 1000, 10)
        Dim messages = Vendre("VT-CARTE", "Carte bancaire")
        Assert.Contains(messages, Function(m) m.StartsWith("Vente enregistrée"))
        Assert.Equal("carte/carte", ModeDerniereVente(id))
        Assert.Equal(9D, CDec(Scalar("SELECT stock_actuel FROM produits WHERE id_produit = @p", LocalDB.P("@p", id))))
    End Sub

    <Fact>
    Public Sub VenteMobileMoney_EstEnregistreeSurUneBaseNeuve()
        PreparerBase()
        Dim id = CreerProduit("VT-MOMO", 500, 5)
        Dim messages = Vendre("VT-MOMO", "Mobile Money", Sub(f) f.txtNumeroMobileMoney.Text = "70000000")
        Assert.Contains(messages, Function(m) m.StartsWith("Vente enregistrée"))
        Assert.Equal("mobile_money/mobile_money", ModeDerniereVente(id))
    End Sub

End Class
