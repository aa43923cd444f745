Public Class GraphiquesTests

    ' Statistique → frmGraphiques : over a chosen period, the sales-per-day series adds up to the
    ' sales of that period only (a sale outside it and a deleted sale are left out).
    <Fact>
    Public Sub Afficher_VentesParJour_SommeLesVentesDeLaPeriode()
        TestSupport.PreparerBase()
        ' A month of its own, emptied first so reruns on the same database start clean.
        TestSupport.Exec("UPDATE factures SET statut = 'annulée', is_deleted = 1 WHERE date(date_facture) BETWEEN '2019-03-01' AND '2019-04-30'")
        Dim p = ModifierVenteTests.CreerProduit(1000D, 100D)
        ModifierVenteTests.CreerVente("2019-03-05 10:00:00", 0D, (p, 2D, 1000D))
        ModifierVenteTests.CreerVente("2019-03-20 16:30:00", 500D, (p, 3D, 1000D))
        ModifierVenteTests.CreerVente("2019-04-02 09:00:00", 0D, (p, 7D, 1000D))
        Dim supprimee = ModifierVenteTests.CreerVente("2019-03-21 11:00:00", 0D, (p, 9D, 1000D))
        TestSupport.Exec("UPDATE factures SET statut = 'annulée', is_deleted = 1 WHERE numero_facture = @n", LocalDB.P("@n", supprimee))

        ' Any error message is answered, so a failure ends the test instead of waiting on a dialog.
        Using dialogues As New DialoguesAuto(), f As New Form1()
            Dim frm = Ouvrir(Of frmGraphiques)(f, "btnMenuStatistiques")
            TestSupport.Ctl(Of DateTimePicker)(frm, "dtpDebut").Value = New Date(2019, 3, 1)
            TestSupport.Ctl(Of DateTimePicker)(frm, "dtpFin").Value = New Date(2019, 3, 31)
            TestSupport.Ctl(Of Button)(frm, "btnAfficher").PerformClick()

            ' Late-bound, so the test does not depend on which chart assembly the program uses.
            Dim points = CObj(frm.Controls.Find("chartVentesJour", True)(0)).Series(0).Points
            ' 2 000 + (3 000 − 500) = 4 500, on two days.
            Assert.Equal(2, CInt(points.Count))
            Assert.Equal(4500.0, CDbl(points(0).YValues(0)) + CDbl(points(1).YValues(0)))
            ' Dans Form1 (texte blanc hérité), la légende du camembert reste lisible : ses libellés,
            ' calés à droite, ont des pixels noirs (le titre est bleu nuit).
            Dim camembert = frm.Controls.Find("chartCategories", True)(0)
            Using image As New Bitmap(camembert.Width, camembert.Height)
                camembert.DrawToBitmap(image, New Rectangle(Point.Empty, image.Size))
                Dim sombres = From x In Enumerable.Range(image.Width - 30, 24), y In Enumerable.Range(0, image.Height)
                              Let c = image.GetPixel(x, y) Where c.R < 60 AndAlso c.G < 60 AndAlso c.B < 60
                Assert.NotEmpty(sombres)
            End Using
            Assert.Empty(dialogues.Messages)
        End Using
    End Sub

End Class
