''' <summary>MouvementStockForm as Form1's "Mouvements" menu hosts it: record a loss, read it back in the journal.</summary>
Public Class MouvementStockTests

    <Fact>
    Public Sub Perte_BaisseLeStock_EtApparaitDansLeJournal()
        TestSupport.PreparerBase()
        ' The random eight-character suffix keeps the product code apart from codes left by
        ' earlier runs. The journal row below must carry this exact code.
        Dim code = "PERTE-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The product starts with a stock of 10, so a loss of 3 must leave 7. The Avant and Après
        ' cells are checked for 10 and 7.
        Dim idProd = CLng(TestSupport.CreerProduit(code, 500D, 10D))

        Using frm As New MouvementStockForm()
            frm.Show()
            Ctl(Of ComboBox)(frm, "cmbProduit").SelectedValue = idProd
            Ctl(Of ComboBox)(frm, "cmbType").SelectedItem = "perte"
            Ctl(Of NumericUpDown)(frm, "nudQuantite").Value = 3D
            Ctl(Of TextBox)(frm, "txtRaison").Text = "Rame abîmée"
            Ctl(Of Button)(frm, "btnEnregistrer").PerformClick()

            ' The stock is read straight from the produits table, so this check does not depend on
            ' what the form displays.
            Assert.Equal(7D, CDec(TestSupport.Scalar("SELECT stock_actuel FROM produits WHERE id_produit = @id", LocalDB.P("@id", idProd))))

            ' Filtering on both the new product and the type "perte" narrows the journal to the
            ' one movement just saved, which is why exactly one row is expected.
            Ctl(Of ComboBox)(frm, "cmbProduitFiltre").SelectedValue = idProd
            Ctl(Of ComboBox)(frm, "cmbTypeFiltre").SelectedItem = "perte"
            Ctl(Of Button)(frm, "btnFiltrer").PerformClick()
            Dim dgv = Ctl(Of DataGridView)(frm, "dgvMouvements")
            Assert.Equal(1, dgv.Rows.Count)
            Dim r = dgv.Rows(0)
            Assert.Equal(code, r.Cells("Code").Value)
            Assert.Equal("perte", r.Cells("Type").Value)
            Assert.Equal(3D, CDec(r.Cells("Quantité").Value))
            Assert.Equal(10D, CDec(r.Cells("Avant").Value))
            Assert.Equal(7D, CDec(r.Cells("Après").Value))
            Assert.Equal("Rame abîmée", r.Cells("Raison").Value)
        End Using
    End Sub

End Class
