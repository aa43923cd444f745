''' <summary>Travaux → FrmTravaux, ouvert depuis le menu de Form1 : statut de production, date et livraison d'un travail vendu.</summary>
Public Class TravauxTests

    ''' <summary>Sells a print service through the sale screen; returns the invoice id, whose job starts as 'commande'.</summary>
    Private Shared Function VendreUnTravail() As Integer
        ' The random suffix makes the product code unique, so this product appears on no other
        ' invoice.
        Dim code = "TR-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim id = CreerProduit(code, 2000, 0)
        ' Setting the type to service_unite turns the stock-0 article into a job tracked by
        ' FrmTravaux.
        Exec("UPDATE produits SET type_produit = 'service_unite' WHERE id_produit = @p", LocalDB.P("@p", id))
        VenteTests.Vendre(code, "Carte bancaire")
        ' The product is new, so the highest invoice id among its lines is the invoice just sold.
        Return CInt(Scalar("SELECT MAX(id_facture) FROM lignes_facture WHERE id_produit = @p", LocalDB.P("@p", id)))
    End Function

    ''' <summary>
    ''' Returns the job status and planned delivery date separated by a space, with '-' when there
    ''' is no date, for example "commande -".
    ''' </summary>
    Private Shared Function Travail(id As Integer) As String
        Return CStr(Scalar("SELECT statut_travail || ' ' || COALESCE(date_livraison_prevue, '-') FROM factures WHERE id_facture = @id", LocalDB.P("@id", id)))
    End Function

    <Fact>
    Public Sub Travail_PasseEnProduction_PretEnRetard_PuisLivre()
        PreparerBase()
        Dim id = VendreUnTravail()
        Assert.Equal("commande -", Travail(id))
        Using dlg As New DialoguesAuto, main As New Form1()
            Dim frm = DevisTests.Ecran(Of FrmTravaux)(main, main.btnMenuTravaux)
            Dim dgv = Champ(Of DataGridView)(frm, "dgvTravaux")
            ' The invoice row is selected again before every click, so each button acts on this
            ' invoice whatever row the grid has selected.
            Dim cliquer = Sub(texte As String)
                              DevisTests.Selectionner(dgv, "id_facture", id)
                              DevisTests.Trouver(Of Button)(frm, texte).PerformClick()
                          End Sub
            cliquer("▶ En production")
            Assert.Equal("en_production -", Travail(id))
            cliquer("✓ Prêt à livrer")

            Dim hier = Date.Today.AddDays(-1)
            ' The date dialog gets yesterday's date. Enregistrer is clicked through BeginInvoke,
            ' after the handler has returned.
            dlg.Fenetre = Sub(f)
                              DevisTests.Trouver(Of DateTimePicker)(f).Value = hier
                              f.BeginInvoke(Sub() DevisTests.Trouver(Of Button)(f, "Enregistrer").PerformClick())
                          End Sub
            cliquer("📅 Date de livraison")
            ' A ready job whose planned date has passed shows as EN RETARD in the Échéance column.
            Assert.Equal("pret " & hier.ToString("yyyy-MM-dd"), Travail(id))
            DevisTests.Selectionner(dgv, "id_facture", id)
            Assert.Equal("EN RETARD", dgv.SelectedRows(0).Cells("Échéance").Value)

            cliquer("📦 Marquer livré")
            Assert.StartsWith("livre ", Travail(id))
            ' Once delivered, the job no longer appears in the grid.
            Assert.DoesNotContain(dgv.Rows.Cast(Of DataGridViewRow)(), Function(r) CInt(r.Cells("id_facture").Value) = id)
        End Using
    End Sub

    ' L'imprimeur fait avancer la production mais ne livre pas ; le caissier livre mais ne produit pas.
    <Theory>
    <InlineData("imprimeur", True, False)>
    <InlineData("caissier", False, True)>
    Public Sub Droits_SelonLeRole(role As String, production As Boolean, livraison As Boolean)
        ' The user of this role is logged in before Form1 is built, so the screen's buttons are
        ' enabled according to that role.
        PreparerBase(role)
        Using main As New Form1()
            Dim frm = DevisTests.Ecran(Of FrmTravaux)(main, main.btnMenuTravaux)
            Assert.Equal(production, DevisTests.Trouver(Of Button)(frm, "▶ En production").Enabled)
            Assert.Equal(livraison, DevisTests.Trouver(Of Button)(frm, "📦 Marquer livré").Enabled)
        End Using
    End Sub

End Class
