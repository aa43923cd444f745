' Cover product features. Importing the demo data twice must leave the row counts of four tables
' unchanged and keep a demo product's type. A Code 128 label preview must decode back to the
' product code, while a code with an accented character is refused with a warning and raises no
' error during repaint. Comptes snapshots the four counts as a single string for comparison.
Imports ZXing

''' <summary>Produits : données de démonstration (Paramètres → Maintenance) et étiquettes (Produits → Étiquettes).</summary>
Public Class ProduitsTests

    Private Shared Function Comptes() As String
        ' Produces something like "3/2/5/12". The table order is fixed, so two snapshots can be
        ' compared as plain strings.
        Return String.Join("/", {"categories", "fournisseurs", "consommables", "produits"}.Select(Function(t) Scalar("SELECT COUNT(*) FROM " & t).ToString()))
    End Function

    <Fact>
    Public Sub DonneesDemo_ImporteesDeuxFois_DonnentLesMemesComptes()
        PreparerBase()
        Using dlg As New DialoguesAuto, frm As New FrmParametresBoutique()
            frm.Show()
            ' The maintenance tab is selected through its parent TabControl before the import
            ' button is clicked.
            DirectCast(frm.tabMaintenance.Parent, TabControl).SelectedTab = frm.tabMaintenance
            frm.btnImporterDonneesTest.PerformClick()
            Dim apres1 = Comptes()
            frm.btnImporterDonneesTest.PerformClick()
            Assert.Equal(apres1, Comptes())
            ' Each of the two imports, including the repeat, must report a message starting "Le
            ' jeu de démonstration".
            Assert.Equal(2, dlg.Messages.Where(Function(m) m.StartsWith("Le jeu de démonstration")).Count())
        End Using
        ' DEMO-BACHE, a product from the demo set, must keep the type service_m2 after the second
        ' import.
        Assert.Equal("service_m2", CStr(Scalar("SELECT type_produit FROM produits WHERE code_produit = 'DEMO-BACHE'")))
    End Sub

    <Fact>
    Public Sub EtiquetteCode128_SeRelitEnCodeProduit()
        PreparerBase()
        ' One code is plain ASCII and the other contains "é", which the Code 128 label is expected
        ' to refuse.
        CreerProduit("ETQ-128b", 2500, 3)
        CreerProduit("ETQ-128é", 2500, 3)
        Using dlg As New DialoguesAuto, prod As New Frmproduits()
            prod.Show()
            Dim etiquettes As FrmEtiquettes = Nothing
            Dim erreurs As New List(Of String)
            ' Un code refusé avertit ; l'aperçu, repeint pendant ce temps, ne doit pas lever d'erreur.
            dlg.Fenetre = Sub(f) f.BeginInvoke(New MethodInvoker(Sub()
                                                                     etiquettes = DirectCast(f, FrmEtiquettes)
                                                                     etiquettes.txtRecherche.Text = "ETQ-128b"
                                                                     etiquettes.rbCode128.Checked = True
                                                                     ' ZXing decodes the preview bitmap. The text and
                                                                     ' format are stored in the Tag as "text|format", and
                                                                     ' parts stay empty when nothing decodes, because lu
                                                                     ' is null-checked.
                                                                     Dim lu = New BarcodeReader().Decode(DirectCast(etiquettes.picPreview.Image, Bitmap))
                                                                     etiquettes.Tag = lu?.Text & "|" & lu?.BarcodeFormat.ToString()
                                                                     etiquettes.txtRecherche.Text = "ETQ-128é"
                                                                     f.Close()
                                                                 End Sub))
            ' Errors thrown on the UI thread while the window is open are collected through
            ' Application.ThreadException and must stay empty. The handler is removed as soon as
            ' the click returns.
            Dim surErreur As Threading.ThreadExceptionEventHandler = Sub(o, e) erreurs.Add(e.Exception.Message)
            AddHandler Application.ThreadException, surErreur
            prod.btnEtiquettes.PerformClick()
            RemoveHandler Application.ThreadException, surErreur
            Assert.Equal("ETQ-128b|CODE_128", etiquettes.Tag)
            Assert.Empty(erreurs)
            Assert.Contains(dlg.Messages, Function(m) m.StartsWith("Le code contient des caractères non supportés"))
        End Using
    End Sub

End Class
