''' <summary>Dépenses → FrmDepenses, ouvert depuis le menu de Form1 : saisie, total de la période, suppression.</summary>
Public Class DepensesTests

    ''' <summary>
    ''' A fixed day, so the period filter returns only the rows these tests add.
    ''' </summary>
    Private Shared ReadOnly Jour As New Date(2021, 3, 15)

    ''' <summary>
    ''' Sets both ends of the filter to the same day and applies it.
    ''' </summary>
    Private Shared Sub Periode(frm As FrmDepenses, d As Date)
        Champ(Of DateTimePicker)(frm, "dtDebut").Value = d
        Champ(Of DateTimePicker)(frm, "dtFin").Value = d
        Champ(Of Button)(frm, "btnFiltrer").PerformClick()
    End Sub

    ' « Autre » exige de préciser la nature, qui devient la catégorie ; la dépense compte dans le
    ' total de sa période, puis l'administrateur la supprime.
    <Fact>
    Public Sub NouvelleDepense_CompteDansLaPeriode_PuisSupprimee()
        PreparerBase()
        Dim nature = "Carburant " & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim erreur = ""
        Using dlg As New DialoguesAuto, main As New Form1()
            ' BeginInvoke queues the steps so they run once the dialog's modal loop is pumping.
            ' The handler first saves with no nature to capture the error text, then fills the
            ' nature and saves again.
            dlg.Fenetre = Sub(f) f.BeginInvoke(Sub()
                                                   Dim textes = f.Controls.OfType(Of TextBox)().ToList()   ' nature, montant, description
                                                   DevisTests.Trouver(Of ComboBox)(f).SelectedItem = "Autre"
                                                   textes(1).Text = "12500"
                                                   DevisTests.Trouver(Of DateTimePicker)(f).Value = Jour
                                                   DevisTests.Trouver(Of Button)(f, "Enregistrer").PerformClick()
                                                   erreur = DevisTests.Trouver(Of Label)(f, "Veuillez").Text
                                                   textes(0).Text = nature
                                                   DevisTests.Trouver(Of Button)(f, "Enregistrer").PerformClick()
                                               End Sub)
            ' Ecran only opens the screen; the dialog appears on btnNouvelle, so the handler must
            ' already be set.
            Dim frm = DevisTests.Ecran(Of FrmDepenses)(main, main.btnMenuDepenses)
            Champ(Of Button)(frm, "btnNouvelle").PerformClick()
            Assert.Equal("Veuillez préciser la nature de la dépense.", erreur)

            Periode(frm, Jour)
            Dim dgv = Champ(Of DataGridView)(frm, "dgvDepenses")
            Assert.Equal(1, dgv.Rows.Count)
            Assert.Equal(nature, dgv.Rows(0).Cells("Catégorie").Value)
            ' 12500 is shown with a grouping space; Espaces turns the non-breaking one into a
            ' plain space.
            Assert.Equal("12 500 FCFA", CreditTests.Espaces(Champ(Of Label)(frm, "lblTotalVal").Text))

            DevisTests.Selectionner(dgv, "Catégorie", nature)
            Champ(Of Button)(frm, "btnSupprimer").PerformClick()
            Assert.Equal(0, dgv.Rows.Count)
            ' Deletion only flags the row, so it leaves the grid but stays in the table.
            Assert.Equal(1L, CLng(Scalar("SELECT is_deleted FROM depenses WHERE categorie = @c", LocalDB.P("@c", nature))))
        End Using
    End Sub

    ' Seul l'administrateur supprime, et jamais une dépense enregistrée automatiquement.
    <Theory>
    <InlineData("admin", "Approvisionnement")>
    <InlineData("gerant", "Loyer")>
    Public Sub Suppression_RefuseeAuxDepensesAutomatiquesEtAuxNonAdmins(role As String, categorie As String)
        ' Runs as the given role; one case is an admin facing an automatic category, the other a
        ' non-admin facing an ordinary one.
        PreparerBase(role)
        Exec("INSERT INTO depenses (categorie, montant, date_depense) VALUES (@c, 1000, '2021-03-16')", LocalDB.P("@c", categorie))
        Using main As New Form1()
            Dim frm = DevisTests.Ecran(Of FrmDepenses)(main, main.btnMenuDepenses)
            ' The inserted row is dated the day after Jour, so the filter targets that day.
            Periode(frm, Jour.AddDays(1))
            DevisTests.Selectionner(Champ(Of DataGridView)(frm, "dgvDepenses"), "Catégorie", categorie)
            ' With the row selected, the delete button must stay disabled in both cases.
            Assert.False(Champ(Of Button)(frm, "btnSupprimer").Enabled)
        End Using
    End Sub

End Class
