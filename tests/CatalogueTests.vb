' Tests for the product, consumable, category and supplier screens, each opened as a user would,
' by clicking a main-menu button. The module's helpers show Form1, click the button, pump the
' message queue so deferred loading finishes, and return the screen placed in the content panel.
' Random suffixes from the Unique helper keep the codes and names of each run distinct. The tests
' then work each screen through its controls and check the results with direct SQL reads;
' deletions are soft, so they check is_deleted rather than whether the row is gone.
Imports System.Reflection

''' <summary>Form1 after login: a menu button clicked as the user does, and the screen it hosts.</summary>
Friend Module MenuPrincipal

    ''' <summary>Shows Form1 if needed, clicks the menu button, returns the screen hosted in PnlContent.</summary>
    Friend Function Ouvrir(Of T As Form)(principal As Form1, bouton As String) As T
        ' Button.PerformClick raises Click only when the button can be selected, which requires a
        ' visible form.
        If Not principal.Visible Then principal.Show()
        Ctl(Of Button)(principal, bouton).PerformClick()
        Attendre()
        ' Takes the hosted screen to be the first control of the panel; DirectCast throws if that
        ' control is of a different type.
        Return DirectCast(principal.PnlContent.Controls(0), T)
    End Function

    ''' <summary>Lets the screens' deferred loading (BeginInvoke) run.</summary>
    Friend Sub Attendre()
        ' Each pass handles queued messages, and a BeginInvoke posted while one pass runs is
        ' handled by a later pass.
        For i = 1 To 3
            Application.DoEvents()
        Next
    End Sub

    Friend Function Unique(prefixe As String) As String
        ' The prefix followed by the first six hex digits of a new GUID, uppercased.
        Return prefixe & Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    End Function

End Module

''' <summary>Produits (et consommables), Catégories, Fournisseurs, ouverts depuis le menu de Form1.</summary>
Public Class CatalogueTests

    Private Shared Function Valeur(sql As String, id As Integer) As Object
        Return Scalar(sql, LocalDB.P("@id", id))
    End Function

    <Fact>
    Public Sub Produit_CreeModifieTrouveSupprime()
        PreparerBase()
        ' With another product present, the search below has to single out the new one.
        CreerProduit(Unique("AUTRE-"), 100, 1)
        ' The code is typed in lower case; the lookups compare with ToUpper, because the saved
        ' code is upper case.
        Dim code = Unique("prd-")
        ' Answering No to "ajouter un autre" keeps the saved product on screen, and every other
        ' prompt, including the delete confirmation, gets Yes.
        Using dlg As New DialoguesAuto With {.Reponse = Function(t) If(t.Contains("ajouter un autre"), DialogResult.No, DialogResult.Yes)},
              f As New Form1()
            Dim prod = Ouvrir(Of Frmproduits)(f, "btnMenuProduits")
            prod.btnNouveau.PerformClick()
            prod.txtCode.Text = code
            prod.txtNom.Text = "Rame A4 80 g"
            ' Selects the "Tests" category, which must already exist.
            prod.cmbCategorie.SelectedValue = CLng(Scalar("SELECT id_categorie FROM categories WHERE nom_categorie = 'Tests'"))
            prod.nudPrixAchat.Value = 2500
            prod.nudPrixVente.Value = 3500
            prod.nudStockActuel.Value = 12
            prod.btnEnregistrer.PerformClick()
            Dim id = CInt(Scalar("SELECT id_produit FROM produits WHERE code_produit = @c", LocalDB.P("@c", code.ToUpper())))
            Assert.Equal("Tests", CStr(Valeur("SELECT c.nom_categorie FROM produits p JOIN categories c USING (id_categorie) WHERE id_produit = @id", id)))

            ' Le produit reste à l'écran : un second enregistrement le modifie, sans doublon.
            prod.nudPrixVente.Value = 3750
            prod.btnEnregistrer.PerformClick()
            Assert.Equal("ID: " & id, prod.lblIdVal.Text)
            Assert.Equal(3750D, CDec(Valeur("SELECT prix_vente FROM produits WHERE id_produit = @id", id)))
            ' Updating the price leaves the stock entered at creation untouched.
            Assert.Equal(12D, CDec(Valeur("SELECT stock_actuel FROM produits WHERE id_produit = @id", id)))

            ' La recherche surligne et charge le produit trouvé.
            prod.btnNouveau.PerformClick()
            ' Setting the search text is enough to load the match, with no button click.
            prod.txtRecherche.Text = code
            Assert.Equal(code.ToUpper(), prod.txtCode.Text)
            Assert.Equal("ID: " & id, prod.lblIdVal.Text)

            prod.btnSupprimer.PerformClick()
            ' Deletion only marks the row, which then drops out of the grid.
            Assert.Equal(1L, CLng(Valeur("SELECT is_deleted FROM produits WHERE id_produit = @id", id)))
            Assert.DoesNotContain(prod.dgvProduits.Rows.Cast(Of DataGridViewRow)(), Function(r) CStr(r.Cells("code_produit").Value) = code.ToUpper())
            ' No message starting with "Erreur" was shown at any step.
            Assert.Empty(dlg.Messages.Where(Function(m) m.StartsWith("Erreur")))
        End Using
    End Sub

    ' Réappro en rouleaux : 2 rouleaux de 3,20 × 50 m ajoutent 320 m² au stock, tracés une fois.
    <Fact>
    Public Sub Consommable_CreeDepuisLesProduits_ReapproConvertitLesRouleauxEnM2()
        PreparerBase()
        Dim nom = Unique("Bâche ")
        ' An existing consumable makes the window hold more than the new one.
        Exec("INSERT INTO consommables (nom) VALUES (@n)", LocalDB.P("@n", Unique("Adhésif ")))
        Dim nomApresReappro = ""
        Using dlg As New DialoguesAuto, f As New Form1()
            Dim prod = Ouvrir(Of Frmproduits)(f, "btnMenuProduits")
            ' Runs inside the consumables window while it is open, and closes it at the end so the
            ' product screen gets control back.
            dlg.Fenetre = Sub(w)
                              Champ(Of Button)(w, "btnNouveau").PerformClick()
                              Champ(Of TextBox)(w, "txtNom").Text = nom
                              Champ(Of ComboBox)(w, "cmbUnite").Text = "m²"
                              Champ(Of NumericUpDown)(w, "nudLaize").Value = 3.2D
                              Champ(Of NumericUpDown)(w, "nudLongRouleau").Value = 50
                              Champ(Of NumericUpDown)(w, "nudStock").Value = 100
                              Champ(Of Button)(w, "btnEnregistrer").PerformClick()
                              ' Fenêtre « Réapprovisionnement » : nombre de rouleaux reçus.
                              Using reappro As New DialoguesAuto With {.Fenetre = Sub(d)
                                                                                      d.Controls.OfType(Of NumericUpDown)().First().Value = 2
                                                                                      DirectCast(d.AcceptButton, Button).PerformClick()
                                                                                  End Sub}
                                  Champ(Of Button)(w, "btnReappro").PerformClick()
                              End Using
                              ' Read before closing, to check which consumable stays loaded after
                              ' the restock.
                              nomApresReappro = Champ(Of TextBox)(w, "txtNom").Text
                              w.Close()
                          End Sub
            prod.btnGererConsommables.PerformClick()

            Dim id = CInt(Scalar("SELECT id_consommable FROM consommables WHERE nom = @n", LocalDB.P("@n", nom)))
            ' Two rolls of 3.2 m × 50 m give 2 × 160 = 320 m², which with 100 in stock makes 420.
            Assert.Equal(420D, CDec(Valeur("SELECT stock_actuel FROM consommables WHERE id_consommable = @id", id)))
            ' La fiche reste sur le consommable réapprovisionné.
            Assert.Equal(nom, nomApresReappro)
            ' Removing ".0" drops the REAL formatting, and a single group shows the movement was
            ' recorded once.
            Assert.Equal("320/100/420", CStr(Valeur("SELECT group_concat(quantite || '/' || stock_avant || '/' || stock_apres) FROM mouvements_consommable WHERE id_consommable = @id", id)).Replace(".0", ""))
            ' Retour aux produits : le nouveau consommable se choisit pour un service.
            Assert.Contains(prod.cmbConsommable.Items.Cast(Of DataRowView)(), Function(r) CStr(r("libelle")).StartsWith(nom))
        End Using
    End Sub

    <Fact>
    Public Sub Categorie_CreeeRenommeeTrouvee_NomUnique_SuppressionBloqueeTantQuUnProduitLaPorte()
        PreparerBase()
        Dim nom = Unique("Flyers ")
        Using dlg As New DialoguesAuto, f As New Form1()
            Dim frm = Ouvrir(Of FrmCategories)(f, "btnMenuCategories")
            frm.btnNouveau.PerformClick()
            frm.txtNom.Text = nom
            frm.btnEnregistrer.PerformClick()
            Dim id = CInt(Scalar("SELECT id_categorie FROM categories WHERE nom_categorie = @n", LocalDB.P("@n", nom)))
            ' La catégorie enregistrée reste à l'écran : la modifier change cette catégorie-là.
            frm.txtNom.Text = nom & " A5"
            frm.txtDescription.Text = "Couché 135 g"
            frm.btnEnregistrer.PerformClick()
            Assert.Equal(nom & " A5|Couché 135 g", CStr(Valeur("SELECT nom_categorie || '|' || description FROM categories WHERE id_categorie = @id", id)))

            ' Un second « nom » identique est refusé (nom unique).
            frm.btnNouveau.PerformClick()
            frm.txtNom.Text = nom & " A5"
            frm.btnEnregistrer.PerformClick()
            Assert.Contains(dlg.Messages, Function(m) m.StartsWith("Une catégorie portant ce nom existe déjà"))

            frm.txtRecherche.Text = nom
            ' The search leaves only this category, and selecting it enables deletion.
            Assert.Equal(1, frm.dgvCategories.Rows.Count)
            Assert.True(frm.btnSupprimer.Enabled)

            ' Un produit ajouté entre-temps dans la catégorie bloque la suppression.
            Exec("INSERT INTO produits (id_categorie, code_produit, nom_produit) VALUES (@id, @c, 'Carte')",
                 LocalDB.P("@id", id), LocalDB.P("@c", Unique("CV-")))
            ' The product was inserted straight into the table after the category was loaded, so
            ' the block comes from a check made at the moment of deletion.
            frm.btnSupprimer.PerformClick()
            Assert.Contains(dlg.Messages, Function(m) m.StartsWith("Impossible de supprimer"))
            Assert.Equal(0L, CLng(Valeur("SELECT is_deleted FROM categories WHERE id_categorie = @id", id)))

            ' Once its products are soft-deleted, the category can be deleted, so only live
            ' products block deletion.
            Exec("UPDATE produits SET is_deleted = 1 WHERE id_categorie = @id", LocalDB.P("@id", id))
            frm.btnSupprimer.PerformClick()
            Assert.Equal(1L, CLng(Valeur("SELECT is_deleted FROM categories WHERE id_categorie = @id", id)))
            ' Both sides are compared as strings, whatever type the grid column holds.
            Assert.DoesNotContain(frm.dgvCategories.Rows.Cast(Of DataGridViewRow)(), Function(r) CStr(r.Cells("id_categorie").Value) = CStr(id))
        End Using
    End Sub

    <Fact>
    Public Sub Fournisseur_CreeModifieTrouveSupprime()
        PreparerBase()
        Dim nom = Unique("Papeterie ")
        ' A second supplier means the search has to filter the grid.
        Exec("INSERT INTO fournisseurs (nom_fournisseur) VALUES (@n)", LocalDB.P("@n", Unique("Agence ")))
        Using dlg As New DialoguesAuto, f As New Form1()
            Dim frm = Ouvrir(Of FrmFournisseurs)(f, "btnMenuFournisseurs")
            frm.btnNouveau.PerformClick()
            frm.txtNom.Text = nom
            frm.txtTelephone.Text = "25 30 00 00"
            frm.btnEnregistrer.PerformClick()
            ' Le fournisseur enregistré reste à l'écran : le compléter change ce fournisseur-là.
            frm.txtVille.Text = "Bobo-Dioulasso"
            ' Adding the city updates the supplier already saved.
            frm.btnEnregistrer.PerformClick()
            Dim id = CInt(Scalar("SELECT id_fournisseur FROM fournisseurs WHERE nom_fournisseur = @n", LocalDB.P("@n", nom)))
            ' The country was never typed, so its value comes from a default; COALESCE keeps a
            ' NULL city from blanking the whole string.
            Assert.Equal("25 30 00 00|Bobo-Dioulasso|Burkina Faso", CStr(Valeur("SELECT telephone || '|' || COALESCE(ville, '') || '|' || pays FROM fournisseurs WHERE id_fournisseur = @id", id)))

            frm.btnNouveau.PerformClick()
            ' Searches on part of the phone number.
            frm.txtRecherche.Text = "25 30 00"
            Dim ligne = frm.dgvFournisseurs.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("nom_fournisseur").Value) = nom)
            ' The selected row decides which supplier the delete button removes.
            ligne.Selected = True
            frm.btnSupprimer.PerformClick()
            ' The supplier is only marked as deleted.
            Assert.Equal(1L, CLng(Valeur("SELECT is_deleted FROM fournisseurs WHERE id_fournisseur = @id", id)))
        End Using
    End Sub

End Class
