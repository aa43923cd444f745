''' <summary>Vendre → FrmVente, comme la caissière : code produit, Ajouter, mode de paiement, Enregistrer.</summary>
Public Class VenteTests

    ''' <summary>Opens the sale screen from Form1's "Vendre" menu and hands it to faire.</summary>
    Friend Shared Sub SurEcranVente(faire As Action(Of FrmVente))
        Using f1 As New Form1()
            f1.Show()
            f1.IconButtonSell.PerformClick()
            Application.DoEvents()
            ' DoEvents lets the menu click place FrmVente in PnlContent first; the main form is
            ' disposed once faire returns.
            faire(DirectCast(f1.PnlContent.Controls(0), FrmVente))
        End Using
    End Sub

    ''' <summary>Finds the product by its code (Rechercher) and adds that quantity to the cart.</summary>
    Friend Shared Sub Ajouter(frm As FrmVente, code As String, Optional quantite As Decimal = 1D)
        ' The search loads the product that Ajouter then adds, so it must run before the quantity
        ' and the add button.
        frm.txtCodeProduit.Text = code
        frm.btnRechercherProduit.PerformClick()
        ' NumericUpDown throws if the value is outside its Minimum and Maximum.
        frm.nudQuantite.Value = quantite
        frm.btnAjouterProduit.PerformClick()
    End Sub

    ''' <summary>Sells one unit of the product through the sale screen (fenetre drives its other dialogs); returns the messages shown.</summary>
    Friend Shared Function Vendre(code As String, mode As String, Optional remplir As Action(Of FrmVente) = Nothing,
                                  Optional fenetre As Action(Of Form) = Nothing) As List(Of String)
        ' Every question is answered Yes except those mentioning "imprimer", so sales are
        ' confirmed without printing.
        Using dlg As New DialoguesAuto With {.Reponse = Function(t) If(t.Contains("imprimer"), DialogResult.No, DialogResult.Yes)}
            If fenetre IsNot Nothing Then dlg.Fenetre = fenetre
            SurEcranVente(Sub(frm)
                              Ajouter(frm, code)
                              frm.cmbModePaiement.SelectedItem = mode
                              ' remplir runs after the payment mode is chosen, so it can fill
                              ' fields that belong to that mode, such as the Mobile Money number.
                              remplir?.Invoke(frm)
                              frm.btnEnregistrer.PerformClick()
                          End Sub)
            Return dlg.Messages
        End Using
    End Function

    Private Shared Function ModeDerniereVente(idProduit As Integer) As String
        ' Both the invoice's mode and its payment's mode are returned as "facture/paiement", taken
        ' from the most recent invoice that contains the product.
        Return CStr(Scalar("SELECT f.mode_paiement || '/' || p.mode_paiement FROM factures f JOIN lignes_facture l ON l.id_facture = f.id_facture " &
                           "JOIN paiements p ON p.id_facture = f.id_facture WHERE l.id_produit = @p ORDER BY f.id_facture DESC LIMIT 1",
                           LocalDB.P("@p", idProduit)))
    End Function

    ''' <summary>One column of the last invoice holding that product: "f.x" of factures, "p.x" of its payment.</summary>
    Private Shared Function DerniereFacture(idProduit As Integer, colonne As String) As Object
        ' colonne is inserted as SQL text, so callers can pass any expression over f and p,
        ' including '||' concatenations; the invoice is the highest id_facture among lines holding
        ' the product.
        Return Scalar("SELECT " & colonne & " FROM factures f JOIN paiements p ON p.id_facture = f.id_facture " &
                      "WHERE f.id_facture = (SELECT MAX(id_facture) FROM lignes_facture WHERE id_produit = @p)",
                      LocalDB.P("@p", idProduit))
    End Function

    Private Shared Function Stock(idProduit As Integer) As Decimal
        Return CDec(Scalar("SELECT stock_actuel FROM produits WHERE id_produit = @p", LocalDB.P("@p", idProduit)))
    End Function

    Private Shared Function CodeUnique(prefixe As String) As String
        ' Eight hex characters from a new GUID are appended, e.g. "VT-CARTE-" plus 8 characters,
        ' so each test uses its own product code.
        Return prefixe & "-" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    <Fact>
    Public Sub VenteParCarte_EstEnregistreeAvecLeModeCarte()
        PreparerBase()
        Dim code = CodeUnique("VT-CARTE")
        Dim id = CreerProduit(code, 1000, 10)
        Dim messages = Vendre(code, "Carte bancaire")
        Assert.Contains(messages, Function(m) m.StartsWith("Vente enregistrée"))
        ' The label "Carte bancaire" is stored as "carte" on both the invoice and the payment.
        Assert.Equal("carte/carte", ModeDerniereVente(id))
        ' One unit sold from a stock of 10 leaves 9.
        Assert.Equal(9D, Stock(id))
    End Sub

    <Fact>
    Public Sub VenteMobileMoney_EstEnregistreeSurUneBaseNeuve()
        PreparerBase()
        Dim code = CodeUnique("VT-MOMO")
        Dim id = CreerProduit(code, 500, 5)
        Dim messages = Vendre(code, "Mobile Money", Sub(f) f.txtNumeroMobileMoney.Text = "70000000")
        Assert.Contains(messages, Function(m) m.StartsWith("Vente enregistrée"))
        Assert.Equal("mobile_money/mobile_money", ModeDerniereVente(id))
        ' The Mobile Money number is stored as the payment reference.
        Assert.Equal("70000000", DerniereFacture(id, "p.reference"))
    End Sub

    ' 3 × 1 000 à 18 % avec 500 de remise sur la ligne (HT 2 500, TVA 450) + 1 × 2 000 sans TVA,
    ' puis 450 de remise globale : 4 500 à payer, 5 000 perçus, 500 rendus.
    <Fact>
    Public Sub RemisesLigneEtGlobale_FactureStockEtPaiementSuivent()
        PreparerBase()
        Dim codeA = CodeUnique("VT-REMA"), codeB = CodeUnique("VT-REMB")
        Dim idA = CreerProduit(codeA, 1000, 10), idB = CreerProduit(codeB, 2000, 10)
        ' Only product A gets 18 % VAT; B is sold without VAT.
        Exec("UPDATE produits SET taux_tva = 18 WHERE id_produit = @p", LocalDB.P("@p", idA))
        Using dlg As New DialoguesAuto With {.Reponse = Function(t) If(t.Contains("imprimer"), DialogResult.No, DialogResult.Yes)}
            SurEcranVente(Sub(frm)
                              Ajouter(frm, codeA, 3)
                              Ajouter(frm, codeB)
                              frm.dgvPanier.CurrentCell = frm.dgvPanier.Rows(0).Cells("colRemise")
                              ' The line discount is typed through the cell's editing control, as
                              ' a user would, and committed with EndEdit; DoEvents lets the cart
                              ' totals update before the global discount is entered.
                              frm.dgvPanier.BeginEdit(True)
                              frm.dgvPanier.EditingControl.Text = "500"
                              frm.dgvPanier.EndEdit()
                              Application.DoEvents()
                              frm.txtRemiseGlobale.Text = "450"
                              frm.cmbModePaiement.SelectedItem = "Espèces"
                              frm.txtMontantPercu.Text = "5000"
                              ' The first word of lblRendu is the change: 5 000 received minus 4
                              ' 500 due gives 500.
                              Assert.Equal("500", frm.lblRendu.Text.Split(" "c)(0))
                              frm.btnEnregistrer.PerformClick()
                          End Sub)
            Assert.Contains(dlg.Messages, Function(m) m.StartsWith("Vente enregistrée"))
        End Using
        Assert.Equal(4500D, CDec(DerniereFacture(idA, "f.montant_ttc")))
        Assert.Equal(450D, CDec(DerniereFacture(idA, "f.montant_tva")))
        ' The stored discount is the line discount plus the global one: 500 + 450 = 950.
        Assert.Equal(950D, CDec(DerniereFacture(idA, "f.remise")))
        Assert.Equal("payée", DerniereFacture(idA, "f.statut"))
        ' Replace removes ".0" so that stored decimals such as "4500.0" compare as "4500".
        Assert.Equal("4500/5000/500", DerniereFacture(idA, "p.montant || '/' || p.montant_percu || '/' || p.montant_rendu").ToString().Replace(".0", ""))
        ' 10 − 3 units leaves 7 for A, and 10 − 1 leaves 9 for B.
        Assert.Equal(7D, Stock(idA))
        Assert.Equal(9D, Stock(idB))
    End Sub

    ' Espèces : rien de perçu est refusé ; un montant inférieur au total n'est enregistré
    ' qu'après la confirmation de la caissière (Non : rien ne change ; Oui : vente enregistrée).
    <Fact>
    Public Sub EspecesInferieuresAuTotal_DemandentConfirmation()
        PreparerBase()
        Dim code = CodeUnique("VT-COURT")
        Dim id = CreerProduit(code, 1000, 5)
        Dim reponseCourt = DialogResult.No
        ' The lambda reads reponseCourt each time it is called, so changing the variable later
        ' switches the answer to the short-amount question from No to Yes.
        Using dlg As New DialoguesAuto With {.Reponse = Function(t) If(t.Contains("inférieur au total"), reponseCourt,
                                                                     If(t.Contains("imprimer"), DialogResult.No, DialogResult.Yes))}
            SurEcranVente(Sub(frm)
                              Ajouter(frm, code)
                              frm.cmbModePaiement.SelectedItem = "Espèces"
                              ' An empty received amount is refused before any question is asked.
                              frm.txtMontantPercu.Text = ""
                              frm.btnEnregistrer.PerformClick()
                              frm.txtMontantPercu.Text = "600"
                              ' 600 is below the 1 000 total, so a confirmation is asked; the
                              ' answer is No and the stock check below shows nothing was sold.
                              frm.btnEnregistrer.PerformClick()
                              Assert.Equal(5D, Stock(id))
                              reponseCourt = DialogResult.Yes
                              frm.btnEnregistrer.PerformClick()
                          End Sub)
            Assert.Contains("Veuillez entrer un montant perçu valide", dlg.Messages)
            ' Only the two attempts at 600 ask the short-amount question; the empty attempt does
            ' not.
            Assert.Equal(2, dlg.Messages.Where(Function(m) m.Contains("inférieur au total")).Count())
            Assert.Single(dlg.Messages.Where(Function(m) m.StartsWith("Vente enregistrée")))
        End Using
        Assert.Equal(4D, Stock(id))
        ' Due 1 000, received 600, change 0: a short payment records no change.
        Assert.Equal("1000/600/0", DerniereFacture(id, "p.montant || '/' || p.montant_percu || '/' || p.montant_rendu").ToString().Replace(".0", ""))
    End Sub

    ' Article sur commande spéciale : un prix de vente sous le prix d'achat est refusé dans la
    ' fenêtre ; validé, l'article devient un produit de la catégorie « Commande spéciale » avec
    ' la quantité commandée en stock, son achat une dépense, et la vente le sort du stock.
    <Fact>
    Public Sub ArticleSpecial_CreeProduitEtDepense_PuisSeVend()
        PreparerBase()
        Dim nom = CodeUnique("Reliure")
        Dim erreur As String = Nothing
        Using dlg As New DialoguesAuto With {.Reponse = Function(t) If(t.Contains("imprimer"), DialogResult.No, DialogResult.Yes)}
            dlg.Fenetre = Sub(f)
                              ' The text boxes are taken in the order of the Controls collection,
                              ' which the trailing note maps to fields.
                              Dim champs = f.Controls.OfType(Of TextBox)().ToList()   ' nom, achat, vente, quantité, TVA
                              Dim valider = f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Ajouter au panier")
                              ' A sale price of 1 200 is below the 1 500 purchase price, so the
                              ' first click must be refused.
                              champs(0).Text = nom : champs(1).Text = "1500" : champs(2).Text = "1200" : champs(3).Text = "2" : champs(4).Text = "18"
                              valider.PerformClick()
                              erreur = f.Controls.OfType(Of Label)().Last().Text   ' la ligne d'erreur, sous la marge
                              ' 2 500 is at least 1 500, so the second click adds the article.
                              champs(2).Text = "2500"
                              valider.PerformClick()
                          End Sub
            SurEcranVente(Sub(frm)
                              frm.btnArticleSpecial.PerformClick()
                              Assert.Equal(nom & " (sur commande)", frm.dgvPanier.Rows(0).Cells("colProduit").Value)
                              frm.cmbModePaiement.SelectedItem = "Carte bancaire"
                              frm.btnEnregistrer.PerformClick()
                          End Sub)
            Assert.Contains(dlg.Messages, Function(m) m.StartsWith("Vente enregistrée"))
        End Using
        Assert.Equal("Le prix de vente doit être supérieur ou égal au prix d'achat.", erreur)
        Dim p = LocalDB.ExecDataTable("SELECT p.id_produit, p.code_produit, p.stock_actuel, c.nom_categorie FROM produits p " &
                                      "JOIN categories c ON c.id_categorie = p.id_categorie WHERE p.nom_produit = @n", LocalDB.P("@n", nom)).Rows(0)
        Assert.StartsWith("CMD-", CStr(p("code_produit")))
        Assert.Equal("Commande spéciale", p("nom_categorie"))
        ' The 2 ordered units go into stock and the sale of 2 units takes them out, leaving 0.
        Assert.Equal(0D, CDec(p("stock_actuel")))
        ' The expense is the purchase cost: 2 × 1 500 = 3 000.
        Assert.Equal(3000D, CDec(Scalar("SELECT montant FROM depenses WHERE categorie = 'Commande spéciale' AND id_reference = @p", LocalDB.P("@p", p("id_produit")))))
        ' Sale total with VAT: 2 × 2 500 = 5 000, plus 18 % (900), gives 5 900.
        Assert.Equal(5900D, CDec(DerniereFacture(CInt(p("id_produit")), "f.montant_ttc")))
    End Sub

    ' Recherche par nom (Entrée dans le champ nom) : un seul produit se charge directement ;
    ' plusieurs ouvrent la liste de choix, et le produit choisi se charge puis va au panier.
    <Fact>
    Public Sub RechercheParNom_UnProduitSeCharge_PlusieursOuvrentLaListe()
        PreparerBase()
        Dim mot = CodeUnique("Rame")
        Dim codeA = mot & "-A4", codeB = mot & "-A3"
        CreerProduit(codeA, 3500, 10) : CreerProduit(codeB, 6000, 10)
        Using dlg As New DialoguesAuto
            ' This drives the choice list: the selection is cleared, only B's row is selected, and
            ' the Sélectionner button in the form's first panel is clicked.
            dlg.Fenetre = Sub(f)
                              Dim dgv = f.Controls.OfType(Of DataGridView)().First()
                              dgv.ClearSelection()
                              dgv.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("Code").Value) = codeB).Selected = True
                              f.Controls.OfType(Of Panel)().First().Controls.OfType(Of Button)().First(Function(b) b.Text.Contains("Sélectionner")).PerformClick()
                          End Sub
            SurEcranVente(Sub(frm)
                              ' The full code of A matches a single product, so it loads without
                              ' opening the list.
                              frm.txtNomProduit.Text = codeA
                              ' Setting Text raises no KeyDown, so the form's private handler is
                              ' called directly with an Enter key.
                              Appeler(frm, "txtNomProduit_KeyDown", frm.txtNomProduit, New KeyEventArgs(Keys.Enter))
                              Assert.Equal(codeA, frm.txtCodeProduit.Text)
                              ' The shared word matches both products, so the choice list opens
                              ' and the product selected there is loaded.
                              frm.txtNomProduit.Text = mot
                              Appeler(frm, "txtNomProduit_KeyDown", frm.txtNomProduit, New KeyEventArgs(Keys.Enter))
                              Assert.Equal(codeB, frm.txtCodeProduit.Text)
                              frm.btnAjouterProduit.PerformClick()
                              Assert.Equal("Produit " & codeB, frm.dgvPanier.Rows(0).Cells("colProduit").Value)
                          End Sub)
            ' No message box may appear: the single match loads silently and the list choice needs
            ' no confirmation.
            Assert.Empty(dlg.Messages)
        End Using
    End Sub

End Class
