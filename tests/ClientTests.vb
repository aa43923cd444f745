' Drives the client screens end to end against the prepared database. A client created from the
' management screen hosted in Form1's content panel is then found and picked in a separate search
' window. An existing row is edited through FrmClient, and saving without the name that the chosen
' type requires is refused. Results are checked both on the forms and in the clients table.
Imports System.Threading

''' <summary>FrmClient as FrmRechercheClient opens it: create, find and select, edit, refuse a nameless client.</summary>
Public Class ClientTests

    ' Client (menu de Form1) → « Nouveau » : l'écran de gestion reste ouvert sur le client créé,
    ' que la recherche d'une vente trouve et choisit ensuite.
    <Fact>
    Public Sub NouveauClient_TrouveParLaRecherche_EtSelectionnePourLaVente()
        TestSupport.PreparerBase()
        ' A random eight-character suffix makes the name unique, so the later search can expect
        ' exactly one match.
        Dim nom = "Kabore" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' Un autre client, pour que la liste non filtrée en montre plus d'un.
        TestSupport.Exec("INSERT INTO clients (nom) VALUES ('Zongo')")
        Dim id As Integer
        Using dlg As New DialoguesAuto, f As New Form1()
            Dim gestion = Ouvrir(Of FrmRechercheClient)(f, "IconButtonClient")
            Assert.Equal("Gestion des Clients", gestion.Text)
            ' Set before btnNouveau is clicked: the handler receives the client form that this
            ' click opens, fills it and saves it.
            dlg.Fenetre = Sub(frm)
                              Ctl(Of TextBox)(frm, "txtNom").Text = nom
                              Ctl(Of TextBox)(frm, "txtTelephone").Text = "70000000"
                              Ctl(Of NumericUpDown)(frm, "nudPlafond").Value = 50000D
                              Ctl(Of Button)(frm, "btnEnregistrer").PerformClick()
                          End Sub
            Ctl(Of Button)(gestion, "btnNouveau").PerformClick()
            ' After saving, the management screen must still be hosted and alive in the panel,
            ' with the new client as its selection.
            Assert.Same(gestion, f.PnlContent.Controls(0))
            Assert.False(gestion.IsDisposed)
            id = gestion.ClientSelectionne.Id
            Assert.Equal(id, CType(Ctl(Of ListView)(gestion, "lstClients").SelectedItems(0).Tag, ClientInfo).Id)
        End Using
        ' The id read from the screen must point to the stored row that carries the typed name.
        Assert.Equal(nom, CStr(TestSupport.Scalar("SELECT nom FROM clients WHERE id_client = @id", LocalDB.P("@id", id))))

        ' A new window shown on its own, as the sale's lookup uses it; Show creates its controls
        ' and lets its timer run.
        Using rech As New FrmRechercheClient()
            rech.Show()
            Ctl(Of TextBox)(rech, "txtRecherche").Text = nom
            ' La recherche part 500 ms après la dernière frappe.
            Dim fin = DateTime.Now.AddSeconds(1)
            ' DoEvents pumps this thread's messages so the delayed search timer can fire, which
            ' sleeping alone would block; one second leaves room past the delay.
            Do While DateTime.Now < fin
                Application.DoEvents()
                Thread.Sleep(20)
            Loop
            Dim lst = Ctl(Of ListView)(rech, "lstClients")
            ' Only the unique name matches, so the other inserted client is filtered out.
            Assert.Equal(1, lst.Items.Count)
            lst.Items(0).Selected = True
            Ctl(Of Button)(rech, "btnSelect").PerformClick()
            Assert.Equal(DialogResult.OK, rech.DialogResult)
            Assert.Equal(id, rech.ClientSelectionne.Id)
            ' The credit limit typed at creation comes back through the selected client.
            Assert.Equal(50000D, rech.ClientSelectionne.PlafondCredit)
        End Using
    End Sub

    <Fact>
    Public Sub ModifierClient_ChangeLaLigneEnregistree()
        TestSupport.PreparerBase()
        Dim id = CInt(TestSupport.Scalar("INSERT INTO clients (type_client, nom, plafond_credit) VALUES ('particulier', 'Ouedraogo', 1000) RETURNING id_client"))
        ' ClientId is set before Show so the form loads that row into its fields.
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
