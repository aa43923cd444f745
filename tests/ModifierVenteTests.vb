' Writes sales straight to SQLite the way the sales screen saves them, then uses FrmModifierVente
' to change them and checks the invoice total, payment, stock, stock movements and reports.
' CreerVente builds the invoice, its lines and its payment in one transaction, and GraphiquesTests
' reuses it. Stock reads the resulting product stock.
Imports Microsoft.Data.Sqlite

Public Class ModifierVenteTests

    ' ── Données de test : produit et vente écrits comme l'écran de vente les écrit ──

    ''' <summary>Un article en stock, sous un code unique.</summary>
    Friend Shared Function CreerProduit(prix As Decimal, stock As Decimal) As Integer
        ' The code is T plus 12 hex characters from a new GUID, so products from every run can
        ' coexist in the same database.
        Return TestSupport.CreerProduit("T" & Guid.NewGuid().ToString("N").Substring(0, 12), prix, stock)
    End Function

    ''' <summary>
    ''' A cash sale saved as FrmVente.EnregistrerVente saves it: invoice row, lines through
    ''' VenteCommun.InsererLigneFacture (stock triggers), global discount off montant_ttc, one
    ''' payment of the total, status 'payée'. Returns the invoice number.
    ''' </summary>
    Friend Shared Function CreerVente(dateFacture As String, remiseGlobale As Decimal,
                                      ParamArray lignes As (IdProduit As Integer, Quantite As Decimal, Prix As Decimal)()) As String
        Using cn = LocalDB.OpenConnection()
            ' Everything is committed only at the end. Disposing the transaction without Commit
            ' rolls back, so a failure leaves no partial sale.
            Using tx = cn.BeginTransaction()
                Dim numero = VenteCommun.GenererNumeroFacture(cn, tx)
                Using cmd As New SqliteCommand(
                    "INSERT INTO factures (numero_facture, id_utilisateur, mode_paiement, statut, date_facture, est_credit, solde_du) " &
                    "VALUES (@num, @u, 'espèces', 'validée', @date, 0, 0)", cn, tx)
                    cmd.Parameters.AddWithValue("@num", numero)
                    cmd.Parameters.AddWithValue("@u", SessionMananger.CurrentUser.UserId)
                    cmd.Parameters.AddWithValue("@date", dateFacture)
                    cmd.ExecuteNonQuery()
                End Using
                Dim idFacture As Integer
                ' last_insert_rowid is read on the same connection and transaction, so it returns
                ' the invoice id just inserted.
                Using cmd As New SqliteCommand("SELECT last_insert_rowid()", cn, tx)
                    idFacture = CInt(cmd.ExecuteScalar())
                End Using
                ' The payment total starts at minus the discount and adds each line. For example,
                ' 4×1000 + 2×500 − 300 = 4700.
                Dim total As Decimal = -remiseGlobale
                For Each l In lignes
                    Dim ht = l.Prix * l.Quantite
                    total += ht
                    ' Code and name are left empty. HT equals TTC, so no tax is added, and the
                    ' stock change is left to InsererLigneFacture.
                    VenteCommun.InsererLigneFacture(cn, tx, idFacture, New LignePanier With {
                        .IdProduit = l.IdProduit, .CodeProduit = "", .NomProduit = "", .Quantite = l.Quantite,
                        .PrixUnitaire = l.Prix, .MontantHT = ht, .MontantTTC = ht}, SessionMananger.CurrentUser.UserId)
                Next
                Using cmd As New SqliteCommand(
                    "UPDATE factures SET remise = @r, montant_ttc = montant_ttc - @r WHERE id_facture = @id; " &
                    "INSERT INTO paiements (id_facture, montant, mode_paiement, montant_percu, montant_rendu, date_paiement) " &
                    "VALUES (@id, @t, 'espèces', @t, 0, @date); " &
                    "UPDATE factures SET statut = 'payée' WHERE id_facture = @id", cn, tx)
                    ' Amounts are passed as Double so SQLite stores REAL values rather than the
                    ' text a Decimal parameter becomes.
                    cmd.Parameters.AddWithValue("@r", CDbl(remiseGlobale))
                    cmd.Parameters.AddWithValue("@t", CDbl(total))
                    cmd.Parameters.AddWithValue("@date", dateFacture)
                    cmd.Parameters.AddWithValue("@id", idFacture)
                    cmd.ExecuteNonQuery()
                End Using
                tx.Commit()
                Return numero
            End Using
        End Using
    End Function

    Private Shared Function Stock(idProduit As Integer) As Decimal
        Return Convert.ToDecimal(TestSupport.Scalar("SELECT stock_actuel FROM produits WHERE id_produit = @id", LocalDB.P("@id", idProduit)))
    End Function

    ' Reports → Modifier : lower one line's quantity, remove the other, save. The invoice total,
    ' the global discount, the payment and both stocks follow.
    <Fact>
    Public Sub Enregistrer_QuantiteBaisseeEtLigneRetiree_RemetLeStockEtRecalculeLaFacture()
        TestSupport.PreparerBase()
        Dim pA = CreerProduit(1000D, 10D)
        Dim pB = CreerProduit(500D, 10D)
        ' 4 × 1000 + 2 × 500 − 300 de remise globale = 4 700.
        Dim numero = CreerVente(Date.UtcNow.ToString("yyyy-MM-dd HH:mm:ss"), 300D, (pA, 4D, 1000D), (pB, 2D, 500D))
        ' 10 − 4 = 6 and 10 − 2 = 8.
        Assert.Equal(6D, Stock(pA))
        Assert.Equal(8D, Stock(pB))

        Using frm As New FrmModifierVente(numero)
            Assert.True(frm.ChargementOk)
            frm.Show()
            Dim dgv = TestSupport.Ctl(Of DataGridView)(frm, "dgvLignes")
            ' Row 0 is product A, the first line inserted. Its quantity goes from 4 to 1.
            dgv.Rows(0).Cells("colQuantite").Value = 1D
            ' Making a cell of row 1 current selects B's line for removal.
            dgv.CurrentCell = dgv.Rows(1).Cells("colProduit")
            TestSupport.Ctl(Of Button)(frm, "btnRetirerLigne").PerformClick()
            TestSupport.Ctl(Of Button)(frm, "btnEnregistrer").PerformClick()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
        End Using

        ' 1 × 1000 − 300 = 700; A gets back 3, B its whole 2.
        Dim idF = TestSupport.Scalar("SELECT id_facture FROM factures WHERE numero_facture = @n", LocalDB.P("@n", numero))
        ' 1×1000 − 300 = 700, and the payment amount follows it.
        Assert.Equal(700D, Convert.ToDecimal(TestSupport.Scalar("SELECT montant_ttc FROM factures WHERE id_facture = @id", LocalDB.P("@id", idF))))
        Assert.Equal(700D, Convert.ToDecimal(TestSupport.Scalar("SELECT montant FROM paiements WHERE id_facture = @id AND is_deleted = 0", LocalDB.P("@id", idF))))
        ' A goes 6 + 3 = 9 and B goes 8 + 2 = 10.
        Assert.Equal(9D, Stock(pA))
        Assert.Equal(10D, Stock(pB))
        Assert.Equal(1D, Convert.ToDecimal(TestSupport.Scalar(
            "SELECT SUM(quantite) FROM lignes_facture WHERE id_facture = @id AND is_deleted = 0", LocalDB.P("@id", idF))))
        ' Chaque remise en stock est journalisée en 'entree'.
        Assert.Equal(5D, Convert.ToDecimal(TestSupport.Scalar(
            "SELECT SUM(quantite) FROM mouvements_stock WHERE id_facture = @id AND type_mouvement = 'entree'", LocalDB.P("@id", idF))))
    End Sub

    ' Raising a quantity beyond the stock is refused and the whole save is rolled back.
    <Fact>
    Public Sub Enregistrer_QuantiteAuDelaDuStock_NeChangeRien()
        TestSupport.PreparerBase()
        ' The sale of 2 leaves a stock of 1. Raising the line to 5 needs 3 more units, which
        ' exceeds that 1, so the save is refused.
        Dim p = CreerProduit(1000D, 3D)
        Dim numero = CreerVente(Date.UtcNow.ToString("yyyy-MM-dd HH:mm:ss"), 0D, (p, 2D, 1000D))

        ' DialoguesAuto answers the error box, so the click returns instead of waiting on it.
        Using dialogues As New DialoguesAuto(), frm As New FrmModifierVente(numero)
            frm.Show()
            TestSupport.Ctl(Of DataGridView)(frm, "dgvLignes").Rows(0).Cells("colQuantite").Value = 5D
            TestSupport.Ctl(Of Button)(frm, "btnEnregistrer").PerformClick()
            Assert.NotEqual(DialogResult.OK, frm.DialogResult)
            Assert.Contains(dialogues.Messages, Function(m) m.Contains("Stock insuffisant"))
        End Using

        ' The stock still shows 1 and the total is still 2 × 1000, so nothing from the refused
        ' save remains.
        Assert.Equal(1D, Stock(p))
        Assert.Equal(2000D, Convert.ToDecimal(TestSupport.Scalar(
            "SELECT montant_ttc FROM factures WHERE numero_facture = @n", LocalDB.P("@n", numero))))
    End Sub

    ' A line removed from a sale no longer counts in the reports: the day's article count, the
    ' best sales and the product state (Rapport → frmRequetes).
    <Fact>
    Public Sub LigneRetiree_NeCompteNiDansLesVentesDuJourNiDansLesMeilleuresVentes()
        TestSupport.PreparerBase()
        Dim pA = CreerProduit(1000D, 10D), pB = CreerProduit(500D, 10D)
        Dim codeB = CStr(TestSupport.Scalar("SELECT code_produit FROM produits WHERE id_produit = @id", LocalDB.P("@id", pB)))
        Dim numero = CreerVente(Date.UtcNow.ToString("yyyy-MM-dd HH:mm:ss"), 0D, (pA, 1D, 1000D), (pB, 2D, 500D))
        Using frm As New FrmModifierVente(numero)
            frm.Show()
            Dim dgv = TestSupport.Ctl(Of DataGridView)(frm, "dgvLignes")
            dgv.CurrentCell = dgv.Rows(1).Cells("colProduit")
            TestSupport.Ctl(Of Button)(frm, "btnRetirerLigne").PerformClick()
            TestSupport.Ctl(Of Button)(frm, "btnEnregistrer").PerformClick()
        End Using

        RapportsTests.SurRapports(
            Sub(rap)
                ' Runs the report at the given index and returns its rows, minus the grid's
                ' new-row placeholder.
                Dim lignes = Function(index As Integer)
                                 RapportsTests.Executer(rap, index)
                                 Return rap.dgvResultats.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).ToList()
                             End Function
                ' Only A's single unit is left on the invoice.
                Assert.Equal(1L, Convert.ToInt64(lignes(0).Single(Function(r) CStr(r.Cells("Num_Facture").Value) = numero).Cells("Nb_Articles").Value))
                Assert.DoesNotContain(lignes(9), Function(r) CStr(r.Cells("Code").Value) = codeB)
                ' B is still listed, with zero quantity sold.
                Assert.Equal(0D, Convert.ToDecimal(lignes(16).Single(Function(r) CStr(r.Cells("Code").Value) = codeB).Cells("Quantite_Vendue").Value))
            End Sub)
    End Sub

End Class
