Imports System.Threading

''' <summary>FrmClient as FrmRechercheClient opens it: create, find and select, edit, refuse a nameless client.</summary>
Public Class ClientTests

    ' Un client créé par FrmClient est trouvé par la recherche et choisi pour une vente.
    <Fact>
    Public Sub NouveauClient_TrouveParLaRecherche_EtSelectionnePourLaVente()
        TestSupport.PreparerBase()
        Dim nom = "Kabore" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' Un autre client, pour que la liste non filtrée en montre plus d'un.
        TestSupport.Exec("INSERT INTO clients (nom) VALUES ('Zongo')")
        Dim id As Integer
        Using frm As New FrmClient With {.ClientId = 0}
            frm.Show()
            Ctl(Of TextBox)(frm, "txtNom").Text = nom
            Ctl(Of TextBox)(frm, "txtTelephone").Text = "70000000"
            Ctl(Of NumericUpDown)(frm, "nudPlafond").Value = 50000D
            Ctl(Of Button)(frm, "btnEnregistrer").PerformClick()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
            id = frm.ClientId
        End Using
        Assert.True(id > 0)

        Using rech As New FrmRechercheClient()
            rech.Show()
            Ctl(Of TextBox)(rech, "txtRecherche").Text = nom
            ' La recherche part 500 ms après la dernière frappe.
            Dim fin = DateTime.Now.AddSeconds(1)
            Do While DateTime.Now < fin
                Application.DoEvents()
                Thread.Sleep(20)
            Loop
            Dim lst = Ctl(Of ListView)(rech, "lstClients")
            Assert.Equal(1, lst.Items.Count)
            lst.Items(0).Selected = True
            Ctl(Of Button)(rech, "btnSelect").PerformClick()
            Assert.Equal(DialogResult.OK, rech.DialogResult)
            Assert.Equal(id, rech.ClientSelectionne.Id)
            Assert.Equal(50000D, rech.ClientSelectionne.PlafondCredit)
        End Using
    End Sub

    <Fact>
    Public Sub ModifierClient_ChangeLaLigneEnregistree()
        TestSupport.PreparerBase()
        Dim id = CInt(TestSupport.Scalar("INSERT INTO clients (type_client, nom, plafond_credit) VALUES ('particulier', 'Ouedraogo', 1000) RETURNING id_client"))
        Using frm As New FrmClient With {.ClientId = id}
            frm.Show()
            Assert.Equal("Ouedraogo", Ctl(Of TextBox)(frm, "txtNom").Text)
            Ctl(Of ComboBox)(frm, "cmbType").SelectedItem = "société"
            Ctl(Of TextBox)(frm, "txtSociete").Text = "Imprimerie du Centre"
            Ctl(Of NumericUpDown)(frm, "nudPlafond").Value = 250000D
            Ctl(Of Button)(frm, "btnEnregistrer").PerformClick()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
            Assert.Equal(id, frm.ClientId)
        End Using

        Dim r = LocalDB.ExecDataTable("SELECT * FROM clients WHERE id_client = @id", LocalDB.P("@id", id)).Rows(0)
        Assert.Equal("société", r("type_client"))
        Assert.Equal("Imprimerie du Centre", r("societe"))
        Assert.Equal("Ouedraogo", r("nom"))
        Assert.Equal(250000D, CDec(r("plafond_credit")))
    End Sub

    ' Le nom exigé dépend du type : nom pour un particulier, raison sociale pour une société.
    <Theory>
    <InlineData("particulier", "   ", "Imprimerie du Centre")>
    <InlineData("société", "Sawadogo", "")>
    Public Sub NomVide_EstRefuse(typeClient As String, nom As String, societe As String)
        TestSupport.PreparerBase()
        Dim avant = CLng(TestSupport.Scalar("SELECT COUNT(*) FROM clients"))
        Using frm As New FrmClient
            frm.Show()
            Ctl(Of ComboBox)(frm, "cmbType").SelectedItem = typeClient
            Ctl(Of TextBox)(frm, "txtNom").Text = nom
            Ctl(Of TextBox)(frm, "txtSociete").Text = societe
            Ctl(Of Button)(frm, "btnEnregistrer").PerformClick()
            Assert.True(frm.Visible)
            Assert.Equal(DialogResult.None, frm.DialogResult)
            Assert.NotEqual("", Ctl(Of Label)(frm, "lblErreur").Text)
        End Using
        Assert.Equal(avant, CLng(TestSupport.Scalar("SELECT COUNT(*) FROM clients")))
    End Sub

End Class
