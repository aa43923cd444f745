' Drive the settings screen opened from Form1's menu and check what it changes in the database.
' The shop identity fields feed a live receipt preview and are saved. A backup is written as an
' encrypted copy that includes the latest write. Registers created there decide which register a
' cashier picks at login and which products the sale screen accepts. A SQL filter limits invoices
' by register and by role. OuvrirParametres opens the screen on a chosen tab, GererCaisses drives
' the register window, and LienCaisse flattens a register's links into one string. Tests that turn
' on multi-register mode turn it off again in Finally.
Imports Microsoft.Data.Sqlite

''' <summary>Paramètres → FrmParametresBoutique (boutique, aperçu, sauvegarde, multi-caisses) et FrmCaisses / CaisseManager.</summary>
Public Class ParametresTests

    ''' <summary>
    ''' Opens FrmParametresBoutique through the given Form1's btnMenuParametres button, then selects
    ''' the tab the caller picks from the form, for example p.tabMaintenance. The form is returned
    ''' for the caller to drive.
    ''' </summary>
    Private Shared Function OuvrirParametres(f As Form1, onglet As Func(Of FrmParametresBoutique, TabPage)) As FrmParametresBoutique
        Dim frm = Ouvrir(Of FrmParametresBoutique)(f, "btnMenuParametres")
        frm.tabControl.SelectedTab = onglet(frm)
        Return frm
    End Function

    <Fact>
    Public Sub Boutique_ApercuDuTicketPuisEnregistrement_ServentAuProchainTicket()
        PreparerBase()
        Dim nom = Unique("Imprimerie ")
        Using dlg As New DialoguesAuto, f As New Form1()
            Dim frm = OuvrirParametres(f, Function(p) p.tabIdentite)
            ' The fields are set one at a time and the preview is read only after the last one, so
            ' the asserts check the preview built from all of them together.
            frm.txtIfu.Text = "00012345X"
            frm.txtTel2.Text = "76 44 55 66"
            frm.txtNomBoutique.Text = nom
            frm.txtTel1.Text = "70 11 22 33"
            frm.txtVille.Text = "Koudougou"
            Dim apercu = frm.txtApercu.Text
            Assert.Contains(nom, apercu)
            ' Both phone numbers are expected on one line, joined by " / ". The city line also
            ' gets the country appended.
            Assert.Contains("Tél : 70 11 22 33 / 76 44 55 66", apercu)
            Assert.Contains("Koudougou — Burkina Faso", apercu)
            Assert.Contains("IFU  : 00012345X", apercu)

            frm.btnEnregistrer.PerformClick()
            Assert.Contains(dlg.Messages, Function(m) m.StartsWith("Paramètres enregistrés"))
        End Using
        ' Charger runs after the Using block has disposed the forms, so the values must come from
        ' what was saved, not from the open form. Only the first phone number is expected in
        ' Telephone.
        Dim b = BoutiqueInfoModule.Charger()
        Assert.Equal(nom & "|70 11 22 33|Koudougou|00012345X", String.Join("|", b.NomBoutique, b.Telephone, b.Ville, b.Ifu))
    End Sub

    ' La copie chiffrée contient aussi la dernière écriture (encore dans le journal WAL).
    <Fact>
    Public Sub Sauvegarde_CopieChiffreeAvecLaDerniereEcriture()
        PreparerBase()
        Dim marque = Unique("Sauvegarde ")
        ' A uniquely named category is the last write before the backup, and the copy must contain
        ' it.
        Exec("INSERT INTO categories (nom_categorie) VALUES (@n)", LocalDB.P("@n", marque))
        ' Every question raised during the backup is answered No.
        Using dlg As New DialoguesAuto With {.Reponse = Function(t) DialogResult.No}, f As New Form1()
            OuvrirParametres(f, Function(p) p.tabMaintenance).btnSauvegarder.PerformClick()
            Dim message = dlg.Messages.Single()
            Assert.StartsWith("✔ Sauvegarde réussie.", message)
            ' The copy's path is taken as the fourth line of the success message, split on CR LF,
            ' so this test depends on that message layout.
            Dim copie = message.Split({vbCrLf}, StringSplitOptions.None)(3)
            ' Le conseil nomme le dossier qui tient les sauvegardes.
            Assert.Contains($"« {IO.Path.GetFileName(IO.Path.GetDirectoryName(copie))} »", message)
            Try
                ' The copy is opened read-only with the key DbCrypto returns for the data folder,
                ' and it must hold exactly one category with the marker name.
                Using cn As New SqliteConnection($"Data Source={copie};Mode=ReadOnly;Pooling=False;Password={DbCrypto.GetOrCreateDbKey(LocalDB.DataDir)}")
                    cn.Open()
                    Using cmd As New SqliteCommand("SELECT COUNT(*) FROM categories WHERE nom_categorie = @n", cn)
                        cmd.Parameters.AddWithValue("@n", marque)
                        Assert.Equal(1L, CLng(cmd.ExecuteScalar()))
                    End Using
                End Using
                ' Open sits outside Assert.Throws, so without a password the failure is expected
                ' only when the first query reads the file.
                Using cn As New SqliteConnection($"Data Source={copie};Mode=ReadOnly;Pooling=False")
                    cn.Open()
                    Assert.Throws(Of SqliteException)(Sub() Call New SqliteCommand("SELECT COUNT(*) FROM sqlite_master", cn).ExecuteScalar())
                End Using
            Finally
                ' The copy and its -shm and -wal side files are deleted even when an assert fails.
                For Each fichier In {copie, copie & "-shm", copie & "-wal"}
                    IO.File.Delete(fichier)
                Next
            End Try
        End Using
    End Sub

    ' Multi-caisses : l'admin crée les caisses depuis les Paramètres ; le caissier affecté à deux
    ' caisses choisit la sienne à la connexion, et la vente n'y trouve que les catégories de la caisse.
    <Fact>
    Public Sub Caisses_CreeesDepuisLesParametres_ChoisieALaConnexion_FiltrentLaVente()
        ' The caissier preparation comes before the default one, so the test_caissier user ticked
        ' in GererCaisses already exists when the settings are driven.
        PreparerBase("caissier")
        PreparerBase()
        Dim codeVendu = Unique("CAI-OK-"), codeHors = Unique("CAI-HORS-")
        Dim catVendue = Unique("Caisse cat ")
        ' RETURNING gives the new category's id so the sold product can be placed in it. The
        ' codeHors product, made by CreerProduit, is not in this category, so the register must
        ' refuse it.
        Dim idCat = CLng(Scalar("INSERT INTO categories (nom_categorie) VALUES (@n) RETURNING id_categorie", LocalDB.P("@n", catVendue)))
        Exec("INSERT INTO produits (id_categorie, code_produit, nom_produit, prix_vente, stock_actuel) VALUES (@c, @code, 'Agenda', 2000, 5)",
             LocalDB.P("@c", idCat), LocalDB.P("@code", codeVendu))
        CreerProduit(codeHors, 1000, 5)
        Dim caisseA = Unique("Grand format "), caisseB = Unique("Secrétariat "), caisseC = Unique("Essai ")
        Try
            Using dlg As New DialoguesAuto, f As New Form1()
                Dim frm = OuvrirParametres(f, Function(p) p.tabMaintenance)
                ' Ticking the box must switch the mode at once, as the next assert checks, before
                ' the register window is opened.
                frm.chkMultiCaisse.Checked = True
                Assert.True(CaisseManager.ModeMultiCaisse())
                ' The handler is set before btnGererCaisses is clicked, so FrmCaisses is driven as
                ' soon as it is shown, and the click returns only after GererCaisses closes it.
                dlg.Fenetre = Sub(w)
                                  ' Ses messages (confirmation de suppression) sont répondus pendant qu'on la pilote.
                                  Using New DialoguesAuto
                                      GererCaisses(DirectCast(w, FrmCaisses), caisseA, caisseB, caisseC, catVendue)
                                  End Using
                              End Sub
                frm.btnGererCaisses.PerformClick()
            End Using
            ' Expected links: A has its description, the cashier and the category, while B has
            ' only the cashier. C is checked directly for is_deleted = 1, because LienCaisse skips
            ' deleted registers.
            Assert.Equal($"{caisseA}|Grand format|test_caissier|{catVendue}", LienCaisse(caisseA))
            Assert.Equal($"{caisseB}||test_caissier|", LienCaisse(caisseB))
            Assert.Equal(1L, CLng(Scalar("SELECT is_deleted FROM caisses WHERE nom_caisse = @n", LocalDB.P("@n", caisseC))))

            ' Connexion du caissier : il choisit la caisse A parmi ses deux caisses.
            PreparerBase("caissier")
            Using dlg As New DialoguesAuto, f As New Form1()
                ' The register picker at login must be the window's only ComboBox. The index of
                ' caisseA is found among its DataRowView items, and the accept button confirms the
                ' choice.
                dlg.Fenetre = Sub(w)
                                  Dim cb = w.Controls.OfType(Of ComboBox)().Single()
                                  cb.SelectedIndex = cb.Items.Cast(Of DataRowView)().ToList().FindIndex(Function(r) CStr(r("nom_caisse")) = caisseA)
                                  DirectCast(w.AcceptButton, Button).PerformClick()
                              End Sub
                f.Show()
                Attendre()
                ' The chosen register must become current and appear at the end of the header
                ' label, after "·  ".
                Assert.Equal(caisseA, CaisseManager.NomCaisseCourante())
                Assert.EndsWith("·  " & caisseA, f.lblUtilisateurConnecte.Text)

                ' codeHors lies outside the register's categories, so the search must leave the
                ' Tag empty and show the warning. codeVendu, which is in catVendue, must fill the
                ' Tag.
                Dim vente = Ouvrir(Of FrmVente)(f, "IconButtonSell")
                vente.txtCodeProduit.Text = codeHors
                Appeler(vente, "RechercherProduit")
                Assert.Null(vente.txtCodeProduit.Tag)
                Assert.Contains(dlg.Messages, Function(m) m.Contains($"La caisse « {caisseA} » ne vend que certaines catégories"))
                vente.txtCodeProduit.Text = codeVendu
                Appeler(vente, "RechercherProduit")
                Assert.NotNull(vente.txtCodeProduit.Tag)
            End Using
        Finally
            ' Done in Finally so that a failing assert does not leave multi-register mode on for
            ' the tests that follow.
            CaisseManager.DefinirModeMultiCaisse(False)
        End Try
    End Sub

    ''' <summary>Drives FrmCaisses as the admin does: three registers created, one edited, one deleted.</summary>
    Private Shared Sub GererCaisses(w As FrmCaisses, caisseA As String, caisseB As String, caisseC As String, categorie As String)
        ' Ticks every item whose text starts with the label. Users are matched on "test_caissier
        ' (" so that the name must be followed by its bracket.
        Dim cocher = Sub(clb As CheckedListBox, libelle As String)
                         For i = 0 To clb.Items.Count - 1
                             If clb.Items(i).ToString().StartsWith(libelle) Then clb.SetItemChecked(i, True)
                         Next
                     End Sub
        ' btnNouveau comes first, so each save starts from a new register with the cashier ticked,
        ' and the category ticked only when asked.
        Dim creer = Sub(nom As String, avecCategorie As Boolean)
                        Champ(Of Button)(w, "btnNouveau").PerformClick()
                        Champ(Of TextBox)(w, "txtNom").Text = nom
                        cocher(Champ(Of CheckedListBox)(w, "clbUtilisateurs"), "test_caissier  (")
                        If avecCategorie Then cocher(Champ(Of CheckedListBox)(w, "clbCategories"), categorie)
                        Champ(Of Button)(w, "btnEnregistrer").PerformClick()
                    End Sub
        creer(caisseA, True)
        creer(caisseB, False)
        creer(caisseC, False)
        ' The test expects this click to delete caisseC, the register just saved.
        Champ(Of Button)(w, "btnSupprimer").PerformClick()
        ' Reprise de la caisse A dans la liste : description ajoutée.
        Dim liste = Champ(Of DataGridView)(w, "dgvListe")
        ' Selecting A's cell in the list brings it back into the editor, so the next save updates
        ' A with the description instead of creating a fourth register.
        liste.CurrentCell = liste.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("Caisse").Value) = caisseA).Cells("Caisse")
        Champ(Of TextBox)(w, "txtDescription").Text = "Grand format"
        Champ(Of Button)(w, "btnEnregistrer").PerformClick()
        w.Close()
    End Sub

    ''' <summary>
    ''' Builds "name|description|users|categories" for a live register. Missing parts become empty
    ''' strings, only links with is_deleted = 0 count, and group_concat joins several names with
    ''' commas.
    ''' </summary>
    Private Shared Function LienCaisse(nom As String) As String
        Return CStr(Scalar(
            "SELECT c.nom_caisse || '|' || COALESCE(c.description, '') || '|' || " &
            " COALESCE((SELECT group_concat(u.username) FROM caisses_utilisateurs cu JOIN utilisateurs u ON u.user_id = cu.id_utilisateur WHERE cu.id_caisse = c.id_caisse AND cu.is_deleted = 0), '') || '|' || " &
            " COALESCE((SELECT group_concat(k.nom_categorie) FROM caisses_categories cc JOIN categories k USING (id_categorie) WHERE cc.id_caisse = c.id_caisse AND cc.is_deleted = 0), '') " &
            "FROM caisses c WHERE c.nom_caisse = @n AND c.is_deleted = 0", LocalDB.P("@n", nom)))
    End Function

    ' Filtre caisse des rapports : factures de la caisse choisie, des caisses du caissier, ou toutes
    ' (admin, mono-caisse) ; rien pour un caissier sans caisse.
    <Fact>
    Public Sub FiltreCaisseSql_LimiteLesFacturesSelonLaCaisseEtLeRole()
        ' The session ends up as the cashier, whose id is captured next.
        PreparerBase("gerant")
        PreparerBase("caissier")
        Dim idCaissier = SessionMananger.CurrentUser.UserId
        ' All of the cashier's register links are soft-deleted, so the cashier starts with no
        ' register at all.
        Exec("UPDATE caisses_utilisateurs SET is_deleted = 1 WHERE id_utilisateur = @u", LocalDB.P("@u", idCaissier))
        ' Each call inserts a uniquely named register and returns its id.
        Dim caisse = Function() CInt(Scalar("INSERT INTO caisses (nom_caisse) VALUES (@n) RETURNING id_caisse", LocalDB.P("@n", Unique("Filtre "))))
        Dim a = caisse(), b = caisse(), autre = caisse()
        Dim factures As New List(Of Integer)
        ' Four invoices are made: one each for registers a, b and autre, and one with no register
        ' (DBNull).
        For Each c In {CObj(a), CObj(b), CObj(autre), DBNull.Value}
            factures.Add(CInt(Scalar("INSERT INTO factures (numero_facture, id_utilisateur, statut, id_caisse) VALUES (@n, @u, 'validée', @c) RETURNING id_facture",
                                     LocalDB.P("@n", Unique("FLT-")), LocalDB.P("@u", idCaissier), LocalDB.P("@c", c))))
        Next
        ' Counts, among these four invoices only, the ones left by the condition FiltreCaisseSql
        ' appends for alias f. An argument of 0 means no register was chosen in the filter.
        Dim visibles = Function(idCaisse As Integer) CLng(Scalar($"SELECT COUNT(*) FROM factures f WHERE f.id_facture IN ({String.Join(",", factures)})" &
                                                                  CaisseManager.FiltreCaisseSql("f", idCaisse)))
        Try
            Assert.Equal(4L, visibles(0))                 ' mono-caisse : aucun filtre
            CaisseManager.DefinirModeMultiCaisse(True)
            Assert.Equal(0L, visibles(0))                 ' caissier sans caisse : rien
            For Each c In {a, b}
                Exec("INSERT INTO caisses_utilisateurs (id_caisse, id_utilisateur) VALUES (@c, @u)", LocalDB.P("@c", c), LocalDB.P("@u", idCaissier))
            Next
            Assert.Equal(2L, visibles(0))                 ' ses deux caisses
            ' Choosing autre explicitly gives its single invoice, even though the cashier is
            ' linked only to a and b.
            Assert.Equal(1L, visibles(autre))             ' une caisse choisie dans le filtre
            PreparerBase("gerant")
            Assert.Equal(4L, visibles(0))                 ' gérant : toutes, même sans caisse
        Finally
            CaisseManager.DefinirModeMultiCaisse(False)
        End Try
    End Sub

End Class
