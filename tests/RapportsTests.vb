' Drive the reports screen hosted in Form1 over sales made through the real sale screen. Every one
' of the 18 reports must fill its grid. The CSV and Excel exports must write the displayed data. A
' sale deleted by right-click must restore stock, cancel its payment and leave the reports. A
' client's invoices must export as HTML and print. VendreA makes a card sale and returns its
' invoice number, SurRapports opens the screen, Executer runs a report by index with a search
' text, and EnregistrerSous fills the save dialog. Printed output is checked by reading the
' resulting PDF files back as text.
Imports System.IO
Imports System.Threading

''' <summary>Rapport → frmRequetes sur des ventes faites par l'écran de vente : les 18 rapports, export CSV, suppression d'une vente, export et impression des factures d'un client.</summary>
Public Class RapportsTests

    ''' <summary>A card sale through the sale screen, to that client when one is named (picked in the client search); returns its invoice number.</summary>
    Private Shared Function VendreA(code As String, quantite As Decimal, Optional client As String = Nothing) As String
        ' Questions mentioning "imprimer" get No, so no receipt is printed, and every other
        ' question gets Yes.
        Using dlg As New DialoguesAuto With {.Reponse = Function(t) If(t.Contains("imprimer"), DialogResult.No, DialogResult.Yes)}
            ' In the client search window, the name is typed, Enter is simulated on the search
            ' box, and the first listed client is selected and confirmed.
            dlg.Fenetre = Sub(f)
                              Dim txt = Ctl(Of TextBox)(f, "txtRecherche")
                              txt.Text = client
                              Appeler(f, "txtRecherche_KeyDown", txt, New KeyEventArgs(Keys.Enter))
                              Ctl(Of ListView)(f, "lstClients").Items(0).Selected = True
                              Ctl(Of Button)(f, "btnSelect").PerformClick()
                          End Sub
            VenteTests.SurEcranVente(Sub(frm)
                                         VenteTests.Ajouter(frm, code, quantite)
                                         ' The client search is opened only when a client is
                                         ' named; otherwise the sale stays anonymous.
                                         If client IsNot Nothing Then frm.btnRechercherClient.PerformClick()
                                         frm.cmbModePaiement.SelectedItem = "Carte bancaire"
                                         frm.btnEnregistrer.PerformClick()
                                     End Sub)
        End Using
        ' The invoice is found as the newest one holding a line for this product code, so when a
        ' product is sold several times this returns its last sale.
        Return CStr(Scalar("SELECT f.numero_facture FROM factures f JOIN lignes_facture l ON l.id_facture = f.id_facture " &
                           "JOIN produits p ON p.id_produit = l.id_produit WHERE p.code_produit = @c ORDER BY f.id_facture DESC LIMIT 1",
                           LocalDB.P("@c", code)))
    End Function

    ''' <summary>Opens the reports screen from Form1's "Rapport" menu and hands it to faire.</summary>
    Friend Shared Sub SurRapports(faire As Action(Of frmRequetes))
        Using f1 As New Form1()
            f1.Show()
            f1.IconButtonRapport.PerformClick()
            ' DoEvents lets the menu click load frmRequetes into PnlContent before its first
            ' control is taken.
            Application.DoEvents()
            faire(DirectCast(f1.PnlContent.Controls(0), frmRequetes))
        End Using
    End Sub

    ''' <summary>
    ''' Selects the report by its index in the list, sets the search text (empty by default), and
    ''' runs it.
    ''' </summary>
    Friend Shared Sub Executer(frm As frmRequetes, index As Integer, Optional recherche As String = "")
        frm.cmbTypeRequete.SelectedIndex = index
        frm.txtRecherche.Text = recherche
        frm.btnExecuter.PerformClick()
    End Sub

    Private Shared Function Bouton(frm As frmRequetes, texte As String) As Button
        ' Returns the first button in pnlActions whose text contains texte, and throws if there is
        ' none.
        Return frm.pnlActions.Controls.OfType(Of Button)().First(Function(b) b.Text.Contains(texte))
    End Function

    ''' <summary>Mono's save dialog as the user fills it: file type, full path, Save.</summary>
    Private Shared Sub EnregistrerSous(f As Form, chemin As String, Optional typeFichier As Integer = 0)
        ' Only controls whose exact type is ComboBox count, which excludes subclasses. The first
        ' is used as the file type and the second as the file name.
        Dim combos = f.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).ToList()  ' type, nom
        combos(0).SelectedIndex = typeFichier
        combos(1).Text = chemin
        f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
    End Sub

    ' Un client, un produit vendu jusqu'à épuisement (stock critique) : chacun des 18 rapports
    ' remplit la grille, sans message d'erreur.
    <Fact>
    Public Sub DixHuitRapports_RemplissentChacunLaGrille()
        PreparerBase()
        Dim code = Unique("RP-"), client = Unique("Sanou")
        Exec("INSERT INTO clients (nom, telephone) VALUES (@n, '70112233')", LocalDB.P("@n", client))
        CreerProduit(code, 1500, 3)
        ' One sale to the client and one anonymous sale take the stock from 3 down to 0 (3 − 1 −
        ' 2), giving the critical-stock case.
        VendreA(code, 1, client)
        VendreA(code, 2)
        Using dlg As New DialoguesAuto
            SurRapports(Sub(frm)
                            Assert.Equal(18, frm.cmbTypeRequete.Items.Count)
                            Dim vides As New List(Of String)
                            ' Report 17 is searched by client name and all the others by product
                            ' code. Each report that leaves the grid empty is added to vides, so a
                            ' failure names them all at once.
                            For i = 0 To 17
                                Executer(frm, i, If(i = 17, client, code))
                                If frm.dgvResultats.Rows.Count = 0 Then vides.Add(frm.cmbTypeRequete.Text)
                            Next
                            Assert.Empty(vides)
                        End Sub)
            ' None of the 18 runs may raise a message.
            Assert.Empty(dlg.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ExportCsv_EcritLaGrilleAffichee()
        PreparerBase()
        Dim code = Unique("RP-CSV-")
        CreerProduit(code, 1500, 5)
        Dim numero = VendreA(code, 2)
        Dim chemin = Path.Combine(Path.GetTempPath(), Unique("rapport") & ".csv")
        ' File-type index 1 is chosen in the save dialog, together with a .csv path.
        Using dlg As New DialoguesAuto With {.Fenetre = Sub(f) EnregistrerSous(f, chemin, 1)}
            SurRapports(Sub(frm)
                            Executer(frm, 0)
                            frm.btnExporterExcel.PerformClick()
                        End Sub)
            Assert.Contains(dlg.Messages, Function(m) m.StartsWith("Export réussi"))
        End Using
        Dim lignes = File.ReadAllLines(chemin)
        File.Delete(chemin)
        Assert.Equal("Heure;Num Facture;Client;Nb Articles;Montant HT;TVA;Montant TTC;Statut;Mode Paiement", lignes(0))
        ' Expected row for 2 units at 1500: Nb Articles is 1 (one invoice line), HT 3000, TVA 0,
        ' TTC 3000. The " " field is the client of an anonymous sale.
        Assert.Contains(lignes, Function(l) l.Contains(";" & numero & "; ;1;3000;0;3000;payée;carte"))
    End Sub

    ' État des produits sur une période close hier : le stock initial compte la vente faite depuis.
    ' Exporté en Excel sous la culture française, un stock restant de 9,5 reste 9.5.
    <Fact>
    Public Sub EtatDesProduits_PeriodePassee_EtExportExcelEnFrancais()
        PreparerBase()
        Dim code = Unique("RP-ETAT-")
        ' A stock of 10.5 minus the one unit sold leaves 9.5, the value checked in the export.
        CreerProduit(code, 1500, 10.5D)
        VendreA(code, 1)
        Dim chemin = Path.Combine(Path.GetTempPath(), Unique("etat") & ".xls")
        Dim culture = Thread.CurrentThread.CurrentCulture
        Using dlg As New DialoguesAuto With {.Fenetre = Sub(f) EnregistrerSous(f, chemin)}
            SurRapports(Sub(frm)
                            Dim ligne = Function() frm.dgvResultats.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("Code").Value) = code)
                            ' With the period ending yesterday, today's sale falls after it, so
                            ' report 16 must add it back to the initial quantity: 9.5 + 1 = 10.5.
                            frm.dtpDateFin.Value = DateTime.Today.AddDays(-1)
                            Executer(frm, 16, code)
                            Assert.Equal(10.5D, CDec(ligne().Cells("Quantite_Initiale").Value))
                            frm.dtpDateFin.Value = DateTime.Today
                            Executer(frm, 16, code)
                            ' French culture formats decimals with a comma, yet the export must
                            ' still write 9.5 with a point. The previous culture is restored in
                            ' Finally.
                            Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.GetCultureInfo("fr-FR")
                            Try
                                frm.btnExporterExcel.PerformClick()
                            Finally
                                Thread.CurrentThread.CurrentCulture = culture
                            End Try
                        End Sub)
            Assert.Contains(dlg.Messages, Function(m) m.StartsWith("Export réussi"))
        End Using
        Dim xml = File.ReadAllText(chemin)
        File.Delete(chemin)
        ' The Excel file is read as text, and the remaining stock must appear as a Number cell
        ' holding "9.5".
        Assert.Contains("<Data ss:Type=""Number"">9.5</Data>", xml)
    End Sub

    ' Supprimer (clic droit) : réservé à l'administrateur et au gérant ; la vente supprimée
    ' rend son stock une fois, perd son paiement et sort des rapports.
    <Fact>
    Public Sub SupprimerVente_RendLeStock_EtSortDesRapports()
        PreparerBase()
        Dim code = Unique("RP-SUP-")
        Dim id = CreerProduit(code, 1000, 10)
        ' Reads the day's cash label from the home screen of a fresh Form1, so the values before
        ' and after the deletion can be compared.
        Dim caisseDuJour = Function()
                               Using dlg As New DialoguesAuto, f1 As New Form1()
                                   f1.Show()
                                   Return ImpressionTests.Ecran(Of frmAccueil)(f1).lblCaisseJour.Text
                               End Using
                           End Function
        Dim caisseAvant = caisseDuJour()
        Dim numero = VendreA(code, 3)
        ' Runs report 0, selects only this invoice's row, and opens the grid's context menu on it.
        Dim menuPour = Function(frm As frmRequetes) As ContextMenuStrip
                           Executer(frm, 0)
                           Dim ligne = frm.dgvResultats.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("Num_Facture").Value) = numero)
                           frm.dgvResultats.ClearSelection()
                           ligne.Selected = True
                           frm.dgvResultats.ContextMenuStrip.Show(frm.dgvResultats, New Point(20, 20))
                           Return frm.dgvResultats.ContextMenuStrip
                       End Function
        Dim supprimer = Function(m As ContextMenuStrip) m.Items.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text.Contains("Supprimer"))

        ' Under the caissier session, the Supprimer item must be hidden.
        PreparerBase("caissier")
        SurRapports(Sub(frm)
                        Dim m = menuPour(frm)
                        Assert.False(supprimer(m).Visible)
                        m.Close()
                    End Sub)

        ' Back in the default session, which is allowed to delete.
        PreparerBase()
        Using dlg As New DialoguesAuto
            SurRapports(Sub(frm)
                            Dim m = menuPour(frm)
                            ' The confirmation question is answered and checked through
                            ' dlg.Messages after the screen closes.
                            supprimer(m).PerformClick()
                            m.Close()
                            Assert.DoesNotContain(frm.dgvResultats.Rows.Cast(Of DataGridViewRow)(), Function(r) CStr(r.Cells("Num_Facture").Value) = numero)
                        End Sub)
            Assert.Contains(dlg.Messages, Function(t) t.StartsWith("Supprimer définitivement la vente " & numero))
            Assert.Contains("Vente " & numero & " supprimée. Le stock a été restauré.", dlg.Messages)
        End Using
        ' Selling 3 units took the stock from 10 to 7, so the deletion must bring it back to
        ' exactly 10, which is restoring it once.
        Assert.Equal(10D, CDec(Scalar("SELECT stock_actuel FROM produits WHERE id_produit = @p", LocalDB.P("@p", id))))
        ' The invoice must be "annulée" and soft-deleted, and its payment soft-deleted too, giving
        ' "annulée/1/1".
        Assert.Equal("annulée/1/1", Scalar("SELECT f.statut || '/' || f.is_deleted || '/' || p.is_deleted FROM factures f " &
                                            "JOIN paiements p ON p.id_facture = f.id_facture WHERE f.numero_facture = @n", LocalDB.P("@n", numero)))
        ' Son paiement annulé ne compte plus dans la caisse du jour de l'accueil.
        Assert.Equal(caisseAvant, caisseDuJour())
    End Sub

    ' Factures d'un client → Export PDF / HTML, format HTML : un fichier avec ses factures.
    <Fact>
    Public Sub ExportFacturesClient_EnHtml()
        PreparerBase()
        Dim code = Unique("RP-EXP-"), client = Unique("Zida")
        Exec("INSERT INTO clients (nom) VALUES (@n)", LocalDB.P("@n", client))
        CreerProduit(code, 2500, 5)
        Dim numero = VendreA(code, 1, client)
        Dim chemin = Path.Combine(Path.GetTempPath(), Unique("factures") & ".html")
        ' The handler reads choix each time the chooser opens, so changing it between the two
        ' clicks switches the format that gets picked.
        Dim choix = "PDF"
        ' Questions mentioning "ouvrir" get No, so the exported file is not opened, and every
        ' other question gets Yes.
        Using dlg As New DialoguesAuto With {.Reponse = Function(t) If(t.Contains("ouvrir"), DialogResult.No, DialogResult.Yes)}
            dlg.Fenetre = Sub(f)
                              ' The format chooser is told apart from the save dialog by its
                              ' window title.
                              If f.Text = "Exporter les factures" Then
                                  f.Controls.OfType(Of RadioButton)().First(Function(r) r.Text.StartsWith(choix)).Checked = True
                                  f.AcceptButton.PerformClick()
                              Else
                                  EnregistrerSous(f, chemin)
                              End If
                          End Sub
            SurRapports(Sub(frm)
                            Executer(frm, 17, client)
                            ' PDF sans l'imprimante « Microsoft Print to PDF » (Linux) : renvoyé au HTML, sans dialogue d'enregistrement.
                            Bouton(frm, "Export PDF / HTML").PerformClick()
                            ' The first attempt, with PDF picked, must report that the printer is
                            ' missing.
                            Assert.Contains(dlg.Messages, Function(t) t.Contains("introuvable sur ce poste"))
                            choix = "HTML"
                            Bouton(frm, "Export PDF / HTML").PerformClick()
                        End Sub)
            Assert.Contains(dlg.Messages, Function(t) t.StartsWith("1 facture(s) exportée(s)"))
        End Using
        Dim html = File.ReadAllText(chemin)
        File.Delete(chemin)
        Assert.Contains(numero, html)
        Assert.Contains(client.ToUpper(), html)
    End Sub

    ' Factures d'un client : Imprimer (la grille, son aperçu montre la page, sans message d'erreur,
    ' et son bouton imprime) puis Imprimer ses factures (une page par facture) arrivent à l'imprimante.
    <Fact>
    Public Sub ImpressionsGrilleEtFacturesClient_ArriventALImprimante()
        PreparerBase()
        Dim code = Unique("RP-IMP-"), client = Unique("Kafando")
        Exec("INSERT INTO clients (nom) VALUES (@n)", LocalDB.P("@n", client))
        CreerProduit(code, 2000, 5)
        Dim numeros = {VendreA(code, 1, client), VendreA(code, 2, client)}
        ' Print jobs are expected as PDF files in the PDF folder of the personal directory. The
        ' files already there are recorded so that only new ones are read.
        Dim dossier = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "PDF")
        Dim avant = If(Directory.Exists(dossier), Directory.GetFiles(dossier), {})
        Dim pagesApercu = 0, messagesApercu As New List(Of String)
        Using dlg As New DialoguesAuto
            dlg.Fenetre = Sub(f)
                              If TypeOf f Is PrintPreviewDialog Then
                                  ' Rendu de l'aperçu ; un message qu'il ouvrirait est relevé.
                                  Using rendu As New DialoguesAuto
                                      ' Twenty rounds of DoEvents with 20 ms sleeps, about 400 ms
                                      ' in all, let the preview render before its pages are
                                      ' counted.
                                      For i = 1 To 20 : Application.DoEvents() : Thread.Sleep(20) : Next
                                      messagesApercu.AddRange(rendu.Messages)
                                  End Using
                                  ' Pages rendues par l'aperçu de Mono (champ privé de son contrôle).
                                  pagesApercu = If(Champ(Of Printing.PreviewPageInfo())(DirectCast(f, PrintPreviewDialog).PrintPreviewControl, "page_infos")?.Length, 0)
                                  Dim barre = f.Controls.OfType(Of ToolBar)().First()
                                  ' The Print button of the preview toolbar is triggered by
                                  ' calling OnButtonClick with event arguments for that button.
                                  Appeler(barre, "OnButtonClick", New ToolBarButtonClickEventArgs(barre.Buttons.Cast(Of ToolBarButton)().First(Function(b) b.ToolTipText = "Print")))
                                  f.Close()
                              Else
                                  ' Any other window is the printer choice, accepted as offered.
                                  f.AcceptButton.PerformClick()   ' choix de l'imprimante
                              End If
                          End Sub
            SurRapports(Sub(frm)
                            Executer(frm, 17, client)
                            frm.btnImprimer.PerformClick()
                            Bouton(frm, "Imprimer ses factures").PerformClick()
                        End Sub)
            Assert.Empty(messagesApercu)
            Assert.Equal(1, pagesApercu)
            ' Exactly two messages are expected, in this order: the confirmation for 2 invoices
            ' and the notice that they were sent.
            Assert.Collection(dlg.Messages, Sub(t) Assert.StartsWith("Imprimer les 2 facture(s)", t),
                              Sub(t) Assert.StartsWith("2 facture(s) envoyée(s) à l'imprimante", t))
        End Using
        ' cups-pdf writes each job a moment later.
        Dim textes As New List(Of String)
        Dim fin = DateTime.Now.AddSeconds(30)
        ' Polls every 500 ms for up to 30 s until three new PDFs mention these invoices: the grid
        ' print and one page per invoice.
        Do While DateTime.Now < fin AndAlso textes.Count < 3
            Thread.Sleep(500)
            textes = Directory.GetFiles(dossier).Except(avant).Select(Function(p) PdfEnTexte(p)).
                Where(Function(t) numeros.Any(Function(n) t.Contains(n))).ToList()
        Loop
        ' Exactly one file is the grid print, titled "FACTURES D'UN CLIENT", and it lists both
        ' numbers.
        Assert.Single(textes, Function(t) t.Contains("FACTURES D'UN CLIENT") AndAlso numeros.All(Function(n) t.Contains(n)))
        ' Each invoice number must appear in exactly one invoice page that also shows the client's
        ' name in upper case.
        Assert.All(numeros, Sub(n) Assert.Single(textes, Function(t) t.Contains("N° Facture") AndAlso t.Contains(n) AndAlso t.Contains(client.ToUpper())))
    End Sub

    Private Shared Function PdfEnTexte(chemin As String) As String
        ' pdftotext writes the extracted text to standard output when "-" is given as the output.
        ' The path is quoted so that spaces in it survive.
        Using p = Process.Start(New ProcessStartInfo("pdftotext", """" & chemin & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim texte = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return texte
        End Using
    End Function

End Class
