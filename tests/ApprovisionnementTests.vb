' Tests the supply-order screen opened from the main menu and the database triggers that move
' stock. The order tests fill lines through the search box and the quantity fields, save or
' receive the order, and then read back the order, its lines, the stock movements and the expense.
' They compress each order into one string that SQLite builds, so a single equality checks status,
' total, supplier and lines together. The trigger test skips the UI: it inserts an invoice and its
' lines in one transaction, then soft-deletes the lines.
Imports Microsoft.Data.Sqlite

''' <summary>Appro. Stock → FrmApprovisionnement (commande, enregistrement, réception) et les triggers de stock.</summary>
Public Class ApprovisionnementTests

    ''' <summary>
    ''' Current stock of one product, read straight from the table.
    ''' </summary>
    Private Shared Function Stock(idProduit As Integer) As Decimal
        Return CDec(Scalar("SELECT stock_actuel FROM produits WHERE id_produit = @id", LocalDB.P("@id", idProduit)))
    End Function

    ' 10 commandés, 8 reçus à 300 : le stock monte de 8, une seule fois, même si F4 redemande la réception.
    <Fact>
    Public Sub Bon_CommandeEnregistreReceptionne_StockMonteUneSeuleFoisDeLaQuantiteRecue()
        PreparerBase()
        Dim code = Unique("APP-")
        Dim idProd = CreerProduit(code, 1000, 5)
        ' RETURNING gives the id of the new supplier, which is then selected in the combo box.
        Dim idFourn = CLng(Scalar("INSERT INTO fournisseurs (nom_fournisseur) VALUES (@n) RETURNING id_fournisseur", LocalDB.P("@n", Unique("Grossiste "))))
        Using dlg As New DialoguesAuto, f As New Form1()
            Dim frm = Ouvrir(Of FrmApprovisionnement)(f, "btnMenuApprovisionnements")
            frm.cboFournisseur.SelectedValue = CInt(idFourn)
            frm.txtRechProd.Text = code
            frm.btnChercherProd.PerformClick()
            frm.nudQteCmd.Value = 10
            frm.nudQteRec.Value = 8
            ' The total is based on the quantity received: 8 × 300 = 2400, not 10 × 300.
            frm.nudPrixAchat.Value = 300
            frm.btnAjouterLigne.PerformClick()
            ' Enregistré deux fois : la seconde fois réécrit le bon et sa ligne, sans doublon.
            frm.btnEnregistrer.PerformClick()
            frm.btnEnregistrer.PerformClick()
            ' Finds the saved order through the number shown on screen.
            Dim idAppro = CInt(Scalar("SELECT id_approvisionnement FROM approvisionnements WHERE numero_appro = @n", LocalDB.P("@n", frm.txtNumero.Text)))
            ' SQLite prints REAL columns with a trailing ".0", which is why the expected strings
            ' read "2400.0" and "10.0x8.0"; group_concat would list a second line after a comma.
            Dim bon = Function() CStr(Scalar("SELECT a.statut || '|' || a.montant_total || '|' || a.id_fournisseur || '|' || " &
                                             "(SELECT group_concat(quantite_commandee || 'x' || quantite_recue) FROM lignes_approvisionnement WHERE id_approvisionnement = a.id_approvisionnement) " &
                                             "FROM approvisionnements a WHERE id_approvisionnement = @id", LocalDB.P("@id", idAppro)))
            Assert.Equal($"brouillon|2400.0|{idFourn}|10.0x8.0", bon())
            ' Saving an order leaves stock at its initial 5.
            Assert.Equal(5D, Stock(idProd))

            frm.btnReceptionner.PerformClick()
            ' Receiving adds the 8 units received to the 5 in stock, giving 13.
            Assert.Equal(13D, Stock(idProd))
            ' Receiving also sets the product's purchase price to the price on the line.
            Assert.Equal(300D, CDec(Scalar("SELECT prix_achat FROM produits WHERE id_produit = @id", LocalDB.P("@id", idProd))))
            Assert.Equal($"reçu|2400.0|{idFourn}|10.0x8.0", bon())
            ' Exactly one movement row, quantity 8 from 5 to 13; a repeated reception would add a
            ' second group.
            Assert.Equal("8.0/5.0/13.0", CStr(Scalar("SELECT group_concat(quantite || '/' || quantite_avant || '/' || quantite_apres) FROM mouvements_stock WHERE id_produit = @id", LocalDB.P("@id", idProd))))
            ' Receiving records the total as an expense tied to this order through id_reference.
            Assert.Equal(2400D, CDec(Scalar("SELECT SUM(montant) FROM depenses WHERE categorie = 'Approvisionnement' AND id_reference = @id", LocalDB.P("@id", idAppro))))

            ' Rouvert depuis l'historique (double-clic) : lecture seule, et F4 ne réceptionne pas une seconde fois.
            Dim ligne = frm.dgvHistorique.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CInt(r.Cells("ID").Value) = idAppro)
            ' Calls the double-click handler directly, with column 1 and the row index of this
            ' order.
            Appeler(frm, "dgvHistorique_CellDoubleClick", frm.dgvHistorique, New DataGridViewCellEventArgs(1, ligne.Index))
            Assert.False(frm.btnReceptionner.Enabled)
            ' F4 is the reception shortcut; on an order already received it only shows a message.
            Appeler(frm, "FrmApprovisionnement_KeyDown", frm, New KeyEventArgs(Keys.F4))
            Assert.Contains(dlg.Messages, Function(m) m = "Ce bon est déjà réceptionné.")
            Assert.Equal(13D, Stock(idProd))
        End Using
    End Sub

    ' Un bon sans fournisseur, rouvert après un bon qui en a un, s'enregistre sans fournisseur ; la
    ' ligne ajoutée ensuite sans enregistrer est enregistrée par la réception, qui la met en stock.
    <Fact>
    Public Sub Bon_RouvertApresUnAutre_SansFournisseur_ReceptionEnregistreLesLignesAjoutees()
        PreparerBase()
        Dim code = Unique("APP-")
        Dim idProd = CreerProduit(code, 1000, 5)
        Dim idFourn = CInt(Scalar("INSERT INTO fournisseurs (nom_fournisseur) VALUES (@n) RETURNING id_fournisseur", LocalDB.P("@n", Unique("Grossiste "))))
        Using dlg As New DialoguesAuto, f As New Form1()
            Dim frm = Ouvrir(Of FrmApprovisionnement)(f, "btnMenuApprovisionnements")
            ' Adds one line for the product, with the same quantity ordered and received at 300.
            Dim ajouter = Sub(qte As Integer)
                              frm.txtRechProd.Text = code
                              frm.btnChercherProd.PerformClick()
                              frm.nudQteCmd.Value = qte : frm.nudQteRec.Value = qte : frm.nudPrixAchat.Value = 300
                              frm.btnAjouterLigne.PerformClick()
                          End Sub
            Dim id = Function(numero As String) CInt(Scalar("SELECT id_approvisionnement FROM approvisionnements WHERE numero_appro = @n", LocalDB.P("@n", numero)))
            ' Reopens an order from the history by its id, in the same way a double-click would.
            Dim rouvrir = Sub(idAppro As Integer)
                              Dim ligne = frm.dgvHistorique.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CInt(r.Cells("ID").Value) = idAppro)
                              Appeler(frm, "dgvHistorique_CellDoubleClick", frm.dgvHistorique, New DataGridViewCellEventArgs(1, ligne.Index))
                          End Sub
            ' The first order gets a supplier, and the one created after "Nouveau" gets none.
            frm.cboFournisseur.SelectedValue = idFourn
            ajouter(1)
            frm.btnEnregistrer.PerformClick()
            Dim idAvecFournisseur = id(frm.txtNumero.Text)
            frm.btnNouveau.PerformClick()
            ajouter(2)
            frm.btnEnregistrer.PerformClick()
            Dim idSans = id(frm.txtNumero.Text)
            Dim bon = Function() CStr(Scalar("SELECT COALESCE(a.id_fournisseur, '-') || '|' || " &
                                             "(SELECT group_concat(quantite_commandee || 'x' || quantite_recue) FROM lignes_approvisionnement WHERE id_approvisionnement = a.id_approvisionnement) " &
                                             "FROM approvisionnements a WHERE id_approvisionnement = @id", LocalDB.P("@id", idSans)))

            ' Opening the order with a supplier first checks that its supplier does not carry over
            ' to the order without one.
            rouvrir(idAvecFournisseur)
            rouvrir(idSans)
            frm.btnEnregistrer.PerformClick()
            ' COALESCE prints a NULL supplier as "-".
            Assert.Equal("-|2.0x2.0", bon())

            ' This line is added without saving, so only the reception can write it.
            ajouter(3)
            frm.btnReceptionner.PerformClick()
            ' The 3 added units join the existing line of the same product, giving 2 + 3 = 5 on a
            ' single line rather than two lines.
            Assert.Equal("-|5.0x5.0", bon())
            ' Only this order was received: 5 in stock plus 5 received gives 10; the first order,
            ' only saved, adds nothing.
            Assert.Equal(10D, Stock(idProd))
        End Using
    End Sub

    ' Triggers de stock : une vente ne décompte que les articles (pas les services), et une ligne
    ' annulée rend son stock une seule fois.
    <Fact>
    Public Sub TriggersStock_SeulsLesArticles_LigneAnnuleeRendueUneFois()
        PreparerBase()
        Dim article = CreerProduit(Unique("TRG-A-"), 500, 10)
        Dim service = CreerProduit(Unique("TRG-S-"), 500, 10)
        ' Turns the second product into a service, which sales must not take out of stock.
        Exec("UPDATE produits SET type_produit = 'service_unite' WHERE id_produit = @id", LocalDB.P("@id", service))
        Dim idFacture As Integer
        ' Writes the invoice and its lines in one transaction, so the stock triggers fire on the
        ' committed inserts.
        Using cn = LocalDB.OpenConnection(), tx = cn.BeginTransaction()
            Using cmd As New SqliteCommand("INSERT INTO factures (numero_facture, id_utilisateur, statut) VALUES (@n, @u, 'validée') RETURNING id_facture", cn, tx)
                cmd.Parameters.AddWithValue("@n", Unique("TRG-"))
                cmd.Parameters.AddWithValue("@u", SessionMananger.CurrentUser.UserId)
                idFacture = CInt(cmd.ExecuteScalar())
            End Using
            For Each l In {(article, "article"), (service, "service_unite")}
                VenteCommun.InsererLigneFacture(cn, tx, idFacture, New LignePanier With {
                    .IdProduit = l.Item1, .TypeProduit = l.Item2, .Quantite = 3, .PrixUnitaire = 500, .MontantHT = 1500, .MontantTTC = 1500},
                    SessionMananger.CurrentUser.UserId)
            Next
            tx.Commit()
        End Using
        ' The article goes from 10 to 7, and the service stays at 10.
        Assert.Equal(7D, Stock(article))
        Assert.Equal(10D, Stock(service))
        ' The invoice total adds both lines, 1500 + 1500, the service included.
        Assert.Equal(3000D, CDec(Scalar("SELECT montant_ttc FROM factures WHERE id_facture = @id", LocalDB.P("@id", idFacture))))

        ' The second soft delete finds the lines already marked, and stock must not be returned
        ' again.
        For i = 1 To 2
            Exec("UPDATE lignes_facture SET is_deleted = 1 WHERE id_facture = @id", LocalDB.P("@id", idFacture))
        Next
        ' The 3 units come back once: 7 + 3 = 10, not 13.
        Assert.Equal(10D, Stock(article))
        Assert.Equal(10D, Stock(service))
        ' With every line deleted, the invoice total drops back to 0.
        Assert.Equal(0D, CDec(Scalar("SELECT montant_ttc FROM factures WHERE id_facture = @id", LocalDB.P("@id", idFacture))))
    End Sub

End Class
