' Drives sales and document printing end to end and reads back what was printed or exported. The
' shared helpers find a screen, send each new modal window to a handler chosen by the test, and
' answer print, page setup and save dialogs. PageImprimee then finds the printed PDF by a mark,
' using pdftotext and pdfinfo. Each test creates a product under a random code so its page can be
' told apart from others, sells or prints through VendreEtImprimer or the Devis screen, and
' handles windows in the order the program opens them. Printed text, page sizes, exported files,
' clipboard and ZXing-decoded QR codes are checked afterwards.
Imports System.IO
Imports System.Net.Http
Imports ZXing

''' <summary>
''' Impressions après une vente (Vendre → ticket, facture A4, bordereau), devis imprimé (Devis → Imprimer),
''' fenêtre QR code et scanner du téléphone (serveur de l'écran de vente sur 127.0.0.1:8765).
''' </summary>
Public Class ImpressionTests

#Region "Aides (aussi pour AccueilTests et UtilisateursTests)"

    ''' <summary>
    ''' The label must match exactly. First throws if no button has that text, so a renamed button
    ''' makes the test fail at this point.
    ''' </summary>
    Friend Shared Function Bouton(c As Control, texte As String) As Button
        Return Tous(c).OfType(Of Button)().First(Function(b) b.Text = texte)
    End Function

    ''' <summary>The screen Form1 hosts after a menu click.</summary>
    Friend Shared Function Ecran(Of T As Form)(f As Form1) As T
        ' Only the direct children of the control named PnlContent are searched. First throws if
        ' the menu click did not place a form of type T there.
        Return Ctl(Of Control)(f, "PnlContent").Controls.OfType(Of T)().First()
    End Function

    ''' <summary>
    ''' This set is shared by every test and never cleared, so each form object gets exactly one
    ''' VisibleChanged handler however many times Piloter runs.
    ''' </summary>
    Private Shared ReadOnly _pilotees As New HashSet(Of Form)

    ''' <summary>
    ''' Hands each new modal window to action once DialoguesAuto's Tick is over, so that the windows
    ''' action opens in turn are answered too. Mono shows a common dialog (print, page setup, save)
    ''' through one form kept for it: once hidden, that form is forgotten, so it is handed again.
    ''' </summary>
    Friend Shared Sub Piloter(dlg As DialoguesAuto, action As Action(Of Form))
        ' This is DialoguesAuto's set of windows already seen. Removing a hidden form from it lets
        ' that form be handed over again the next time it is shown.
        Dim connues = Champ(Of HashSet(Of Form))(dlg, "_connues")
        ' Setting Fenetre replaces the previous handler, so only the action from the latest
        ' Piloter call receives windows.
        dlg.Fenetre = Sub(w)
                          If _pilotees.Add(w) Then AddHandler w.VisibleChanged, Sub() If Not w.Visible Then connues.Remove(w)
                          ' The action is queued rather than run inside the callback. Otherwise a
                          ' modal window the action opens would keep the callback from returning,
                          ' and that window could not be answered.
                          w.BeginInvoke(New Action(Sub() action(w)))
                      End Sub
    End Sub

    ''' <summary>Answers Mono's print, page setup and save dialogs as a user would: OK, or the file name then Save.</summary>
    Friend Shared Sub Valider(dialogue As Form, Optional fichier As String = Nothing)
        ' With no file name, OK is pressed, which suits the print and page setup dialogs. A save
        ' dialog needs fichier.
        If fichier Is Nothing Then
            Bouton(dialogue, "OK").PerformClick()
        Else
            ' The file name box is the first control whose exact type is ComboBox with the
            ' editable DropDown style. Subclasses and drop-down-list combos are skipped.
            Tous(dialogue).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = fichier
            Bouton(dialogue, "Save").PerformClick()
        End If
    End Sub

    ''' <summary>Runs the UI while a request to the scanner is under way (the scanner hands scans to the UI thread).</summary>
    Friend Shared Function Attendre(Of T)(tache As Task(Of T)) As T
        ' Messages are pumped every 10 ms for up to 20 s. Past the deadline, Result blocks on the
        ' task instead of failing. A faulted task rethrows as AggregateException.
        Dim fin = DateTime.Now.AddSeconds(20)
        While Not tache.IsCompleted AndAlso DateTime.Now < fin
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return tache.Result
    End Function

    ''' <summary>
    ''' Six uppercase hex characters from a new GUID. This gives products, folders and printed marks
    ''' a code that is very likely unused by earlier runs.
    ''' </summary>
    Friend Shared Function Jeton() As String
        Return Guid.NewGuid().ToString("N").Substring(0, 6).ToUpperInvariant()
    End Function

    Friend Shared Function DossierVide() As String
        ' Each call makes a new folder under the temp path. The tests do not delete it.
        Dim d = Path.Combine(Path.GetTempPath(), "evnofen-tests-" & Jeton())
        Directory.CreateDirectory(d)
        Return d
    End Function

    Private Shared Function Outil(programme As String, arguments As String) As String
        Using p = Process.Start(New ProcessStartInfo(programme, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' All of the standard output is read before WaitForExit. This keeps a program with a
            ' lot of output from blocking on a full pipe.
            Dim sortie = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return sortie
        End Using
    End Function

    ''' <summary>
    ''' The page the printer stand-in (CUPS queue PDF, files in ~/PDF) wrote since debut with marque in
    ''' it: its text (pdftotext -layout) and its size in points; Nothing after 30 s.
    ''' </summary>
    Friend Shared Function PageImprimee(debut As DateTime, marque As String) As (Texte As String, Taille As String)
        Dim dossier = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Dim fin = DateTime.Now.AddSeconds(30)
        Do
            If Directory.Exists(dossier) Then
                ' Only files written from one second before debut are read, so pages from earlier
                ' tests are skipped. Each pass reopens every such file, because matching is done
                ' on the text, not the file name.
                For Each pdf In Directory.GetFiles(dossier, "*.pdf").Where(Function(x) File.GetLastWriteTime(x) >= debut.AddSeconds(-1))
                    Dim texte = Outil("pdftotext", "-layout """ & pdf & """ -")
                    If texte.Contains(marque) Then
                        ' Substring(10) drops the ten-character "Page size:" label. For example
                        ' "Page size:      226 x 566 pts" becomes "226 x 566 pts".
                        Dim taille = Outil("pdfinfo", """" & pdf & """").Split({vbLf}, StringSplitOptions.None).First(Function(l) l.StartsWith("Page size:"))
                        Return (texte, taille.Substring(10).Trim())
                    End If
                Next
            End If
            ' The loop polls every 300 ms because the PDF appears some time after the print call
            ' returns.
            Threading.Thread.Sleep(300)
        Loop While DateTime.Now < fin
        ' Callers that go on to read Texte, such as LigneTotal, then fail on the Nothing value.
        Return (Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Form1 → Vendre: one product (quantity given) paid by card, saved, "imprimer un document" → Oui,
    ''' then the document chosen by the start of its label; every other window goes to fenetre.
    ''' </summary>
    Friend Shared Sub VendreEtImprimer(f As Form1, dlg As DialoguesAuto, code As String, quantite As Decimal,
                                       document As String, fenetre As Action(Of Form))
        Ctl(Of Button)(f, "IconButtonSell").PerformClick()
        Dim v = Ecran(Of FrmVente)(f)
        ' The handler is installed before the sale is saved, so the document-type window that
        ' btnEnregistrer opens is caught. It picks the first radio button whose label starts with
        ' document.
        Piloter(dlg, Sub(w)
                         If w.Text.StartsWith("Type de document") Then
                             Tous(w).OfType(Of RadioButton)().First(Function(r) r.Text.StartsWith(document)).Checked = True
                             Bouton(w, "Continuer »").PerformClick()
                         Else
                             fenetre(w)
                         End If
                     End Sub)
        v.txtCodeProduit.Text = code
        ' RechercherProduit is run once the code is typed, so the product is loaded before the
        ' quantity is set and the line is added.
        Appeler(v, "RechercherProduit")
        v.nudQuantite.Value = quantite
        v.btnAjouterProduit.PerformClick()
        v.cmbModePaiement.SelectedItem = "Carte bancaire"
        v.btnEnregistrer.PerformClick()
    End Sub

    Private Shared Function LigneTotal(texte As String) As String
        ' This returns the first line whose trimmed text starts with TOTAL TTC. Tests check its
        ' end, so the amount column must not be cut off on the page.
        Return texte.Split({vbLf}, StringSplitOptions.None).First(Function(l) l.TrimStart().StartsWith("TOTAL TTC")).Trim()
    End Function

#End Region

    <Fact>
    Public Sub Ticket_ApresUneVente_ApercuImpression80Et58mmEnregistrementEtCopie()
        PreparerBase()
        Dim code = "TK" & Jeton()
        CreerProduit(code, 1500, 10)
        ' The handler reads fichier at the moment a save dialog appears, so the path is set just
        ' before each btnEnregistrer click.
        Dim dossier = DossierVide(), fichier As String = Nothing
        Dim debut = DateTime.Now
        Dim ticket As FrmTicket = Nothing, statutApercu = "", presse = ""
        Using dlg As New DialoguesAuto, f As New Form1()
            f.Show()
            VendreEtImprimer(f, dlg, code, 1, "Ticket",
                Sub(w)
                    If TypeOf w Is FrmTicket Then
                        ticket = DirectCast(w, FrmTicket)
                        ticket.btnApercu.PerformClick()
                        statutApercu = ticket.lblStatus.Text
                        ' The note carries the mark PageImprimee searches for, which keeps the 80
                        ' mm and 58 mm prints separate.
                        ticket.txtNotes.Text = "80-" & code
                        ticket.btnImprimer.PerformClick()
                        ' The "Format du ticket" window, answered below, selects the 58 mm roll
                        ' before the second print.
                        ticket.btnConfigurer.PerformClick()
                        ticket.txtNotes.Text = "58-" & code
                        ticket.btnImprimer.PerformClick()
                        fichier = Path.Combine(dossier, "ticket.txt") : ticket.btnEnregistrer.PerformClick()
                        fichier = Path.Combine(dossier, "ticket.html") : ticket.btnEnregistrer.PerformClick()
                        ticket.btnCopier.PerformClick()
                        presse = Clipboard.GetText()
                        ticket.btnFermer.PerformClick()
                    ElseIf TypeOf w Is PrintPreviewDialog Then
                        ' The preview is closed at once, after which the ticket's status label
                        ' should read "Aperçu fermé".
                        w.Close()
                    ElseIf w.Text.StartsWith("Format du ticket") Then
                        Tous(w).OfType(Of RadioButton)().First(Function(r) r.Text.StartsWith("Ticket 58")).Checked = True
                        Bouton(w, "Suivant »").PerformClick()
                    ElseIf w.Text = "Page Setup" OrElse w.Text = "Print" Then
                        Valider(w)
                    Else
                        ' Any other window is taken to be the save dialog and is given the current
                        ' fichier.
                        Valider(w, fichier)
                    End If
                End Sub)
            ' There is one message per print: one for 80 mm and one for 58 mm.
            Assert.Equal(2, dlg.Messages.Where(Function(m) m.StartsWith("Ticket envoyé à l'imprimante")).Count())
        End Using
        Assert.Equal("Aperçu fermé", statutApercu)

        ' Le ticket imprimé est entier (montant de la dernière colonne compris), sur le rouleau choisi.
        Dim p80 = PageImprimee(debut, "80-" & code), p58 = PageImprimee(debut, "58-" & code)
        ' 1 × 1500 is formatted with N0 under the current culture and then " F", for example
        ' "1,500 F".
        Assert.EndsWith((1500D).ToString("N0") & " F", LigneTotal(p80.Texte))
        Assert.Contains("Produit " & code, p80.Texte)
        ' Widths are in points at 72 per inch: 80 mm gives 226.8 and 58 mm gives 164.4, so the
        ' values truncate to 226 and 164.
        Assert.StartsWith("226 x 566", p80.Taille)
        Assert.StartsWith("164 x 566", p58.Taille)

        ' TXT, HTML et presse-papiers : le ticket suivi de la note.
        Dim txt = File.ReadAllText(Path.Combine(dossier, "ticket.txt"))
        Assert.StartsWith(ticket.txtTicket.Text, txt)
        ' The saved text ends with the last note set, the 58 mark, followed by a newline.
        Assert.EndsWith("58-" & code & Environment.NewLine, txt)
        Assert.Equal(txt, presse)
        ' The HTML holds the same text, HTML-encoded, right after the opening ticket div.
        Assert.Contains("<div class=""ticket"">" & Environment.NewLine & Net.WebUtility.HtmlEncode(txt), File.ReadAllText(Path.Combine(dossier, "ticket.html")))
    End Sub

    ' Un nom de client de plus de 30 caractères est coupé : sa ligne tient dans les 40 colonnes du ticket.
    <Fact>
    Public Sub Ticket_NomDeClientLong_TientDansLaLargeur()
        Dim client As New ClientInfo With {.Id = 1, .Nom = "Ouedraogo-Sawadogo", .Prenom = "Marie-Françoise"}
        Dim texte = ImpressionHelper.GenererTicketTexte(New BoutiqueInfo, DateTime.Now, "F-1", client, New List(Of LignePanier),
                                                       0, 0, 0, "espèces", 0, 0, False, 0, Nothing)
        ' The name is uppercased as "OUEDRAOGO-SAWADOGO MARIE-FRANÇOISE", which is 34 characters.
        ' It is cut to 27 plus "...", making 30. With the 10-character "Client  : " prefix, the
        ' line is 40 columns.
        Assert.Contains("Client  : OUEDRAOGO-SAWADOGO MARIE-FR..." & Environment.NewLine, texte)
    End Sub

    <Fact>
    Public Sub FactureA4_ApresUneVente_ImprimeeEntiereEtExporteeEnHtmlAvecQr()
        PreparerBase()
        ' This upsert turns the invoice QR setting on. Invalider is called next so the shop info
        ' read afterwards reflects it.
        Exec("INSERT INTO boutique_info (id, facture_qrcode_actif) VALUES (1, 1) ON CONFLICT(id) DO UPDATE SET facture_qrcode_actif = 1")
        BoutiqueInfoModule.Invalider()
        Dim code = "FA" & Jeton()
        CreerProduit(code, 2500, 10)
        Dim html = Path.Combine(DossierVide(), "facture.html")
        Dim debut = DateTime.Now
        Dim numero = ""
        Using dlg As New DialoguesAuto, f As New Form1()
            f.Show()
            VendreEtImprimer(f, dlg, code, 2, "Facture A4",
                Sub(w)
                    If TypeOf w Is FrmFactureA4 Then
                        numero = DirectCast(w, FrmFactureA4).NumeroFacture
                        ' The preview runs before the print, so the printed page shows whether the
                        ' right column survives a preview.
                        Champ(Of Button)(w, "btnApercu").PerformClick()
                        Champ(Of Button)(w, "btnImprimer").PerformClick()
                        Champ(Of Button)(w, "btnEnregistrer").PerformClick()
                        w.Close()
                    ElseIf TypeOf w Is PrintPreviewDialog Then
                        w.Close()
                    ElseIf w.Text = "Print" Then
                        Valider(w)
                    Else
                        Valider(w, html)
                    End If
                End Sub)
            Assert.Contains(dlg.Messages, Function(m) m.StartsWith("Facture envoyé à l'imprimante"))
        End Using

        ' La page A4 garde sa colonne de droite (mot FACTURE, montants TTC) après un aperçu.
        Dim page = PageImprimee(debut, "Produit " & code)
        ' A4 at 72 points per inch is 595.3 × 841.9.
        Assert.StartsWith("595 x 841", page.Taille)
        Assert.Contains("FACTURE", page.Texte)
        ' 2 × 2500 = 5000.
        Assert.EndsWith((5000D).ToString("N0") & " F", LigneTotal(page.Texte))

        ' Le HTML porte le QR de vérification, lisible, avec le numéro et le TTC de la vente.
        Dim contenu = File.ReadAllText(html)
        ' This takes the first base64 PNG data URI in the HTML: the text after the prefix, up to
        ' the next double quote.
        Dim b64 = contenu.Split({"data:image/png;base64,"}, StringSplitOptions.None)(1).Split(""""c)(0)
        Using ms As New MemoryStream(Convert.FromBase64String(b64)), img As New Bitmap(ms)
            Dim lu = New BarcodeReader().Decode(img).Text
            ' The date in the payload varies, so only the start and end are checked. TTC is
            ' written without formatting.
            Assert.StartsWith("FACTURE-CERT|N°:" & numero & "|DATE:", lu)
            Assert.EndsWith("|TTC:5000", lu)
        End Using
    End Sub

    <Fact>
    Public Sub BordereauEtDevis_SansPrixPourLeBordereauEtSansQrPourLeDevis()
        PreparerBase()
        Exec("INSERT INTO boutique_info (id, facture_qrcode_actif) VALUES (1, 1) ON CONFLICT(id) DO UPDATE SET facture_qrcode_actif = 1")
        BoutiqueInfoModule.Invalider()
        Dim code = "BL" & Jeton()
        Dim idProduit = CreerProduit(code, 7300, 10)
        Dim html = Path.Combine(DossierVide(), "devis.html")
        Dim debut = DateTime.Now
        Using dlg As New DialoguesAuto, f As New Form1()
            f.Show()
            ' In the delivery note window the test only prints and closes. Any other window here
            ' is the print dialog and gets OK.
            VendreEtImprimer(f, dlg, code, 3, "Bordereau",
                Sub(w)
                    If TypeOf w Is FrmFactureA4 Then
                        Champ(Of Button)(w, "btnImprimer").PerformClick()
                        w.Close()
                    Else
                        Valider(w)
                    End If
                End Sub)

            ' Un devis enregistré, imprimé depuis Devis (même fenêtre A4, mode devis).
            Exec("INSERT INTO devis (numero_devis, id_utilisateur, date_validite, montant_ht, montant_ttc) VALUES (@n, @u, '2031-01-31', 7300, 7300)",
                 LocalDB.P("@n", "DV-" & code), LocalDB.P("@u", SessionMananger.CurrentUser.UserId))
            Exec("INSERT INTO lignes_devis (id_devis, id_produit, quantite, prix_unitaire, montant_ht, montant_ttc) " &
                 "VALUES ((SELECT id_devis FROM devis WHERE numero_devis = @n), @p, 1, 7300, 7300, 7300)",
                 LocalDB.P("@n", "DV-" & code), LocalDB.P("@p", idProduit))
            Ctl(Of Button)(f, "btnMenuDevis").PerformClick()
            Dim devis = Ecran(Of FrmDevis)(f)
            Dim grille = Champ(Of DataGridView)(devis, "dgvDevis")
            ' Making a cell of this row current picks the devis that btnImprimer acts on.
            grille.CurrentCell = grille.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("N° Devis").Value) = "DV-" & code).Cells("N° Devis")
            ' This handler replaces the sale's handler. Now the A4 window saves to HTML, and any
            ' other window is the save dialog given html.
            Piloter(dlg, Sub(w)
                             If TypeOf w Is FrmFactureA4 Then
                                 Champ(Of Button)(w, "btnEnregistrer").PerformClick()
                                 w.Close()
                             Else
                                 Valider(w, html)
                             End If
                         End Sub)
            Champ(Of Button)(devis, "btnImprimer").PerformClick()
        End Using

        ' The devis is saved, not printed, so the only PDF carrying this mark is the delivery
        ' note.
        Dim page = PageImprimee(debut, "Produit " & code)
        Assert.Contains("BORDEREAU DE LIVRAISON", page.Texte)
        Assert.Contains("Quantité totale : 3", page.Texte)
        ' The price must not appear anywhere on the delivery note; only the quantity of 3 does.
        Assert.DoesNotContain((7300D).ToString("N0"), page.Texte)

        Dim contenu = File.ReadAllText(html)
        Assert.Contains("DEVIS POUR :", contenu)
        Assert.Contains("31/01/2031", contenu)
        ' Even with the QR setting on, the devis export holds no embedded image.
        Assert.DoesNotContain("data:image/png", contenu)
    End Sub

    <Fact>
    Public Sub QrCodeEtScanner_DuTelephoneVersLEcranDeVente()
        PreparerBase()
        Dim code = "SC" & Jeton()
        CreerProduit(code, 800, 5)
        Dim png = Path.Combine(DossierVide(), "qr.png")
        Using dlg As New DialoguesAuto, f As New Form1(), http As New HttpClient()
            f.Show()
            ' Quitter l'écran de vente puis y revenir : l'écran quitté libère le port du scanner.
            Ctl(Of Button)(f, "IconButtonSell").PerformClick()
            Ctl(Of Button)(f, "IconButtonHome").PerformClick()
            Ctl(Of Button)(f, "IconButtonSell").PerformClick()
            Dim v = Ecran(Of FrmVente)(f)
            Assert.Equal("Scanner WiFi : http://127.0.0.1:8765  [cliquer pour QR]", v.lblScannerWifi.Text)

            Const adresse = "http://127.0.0.1:8765"
            Assert.Equal("ZalriVel SCANNER OK", Attendre(http.GetStringAsync(adresse & "/ping")))
            Assert.Contains("fetch('/scan'", Attendre(http.GetStringAsync(adresse & "/")))
            Assert.Equal(Net.HttpStatusCode.NotFound, Attendre(http.GetAsync(adresse & "/autre")).StatusCode)
            ' The posted body is the scanned code. The check right after relies on Attendre having
            ' pumped the UI thread that loads the product.
            Attendre(http.PostAsync(adresse & "/scan", New StringContent(code)))
            Assert.Equal("Produit " & code, v.txtNomProduit.Text)

            ' QR code du produit chargé, enregistré en PNG, puis décodé par le serveur comme une photo.
            Dim lus As New List(Of String)
            Piloter(dlg, Sub(w)
                             If TypeOf w Is FrmQRCode Then
                                 lus.Add(New BarcodeReader().Decode(DirectCast(DirectCast(w, FrmQRCode).picQRCode.Image, Bitmap)).Text)
                                 ' Only the first QR window, the product's, is saved to PNG. The
                                 ' second, opened from the label, is only read.
                                 If lus.Count = 1 Then DirectCast(w, FrmQRCode).btnSauvegarder.PerformClick()
                                 w.Close()
                             Else
                                 Valider(w, png)
                             End If
                         End Sub)
            v.btnQRCode.PerformClick()
            Appeler(v, "lblScannerWifi_Click", v.lblScannerWifi, EventArgs.Empty)
            ' The windows are read in order: the product code first, then the server address.
            Assert.Equal({code, adresse}, lus)
            ' The first Attendre waits for the response and the second waits for its body.
            Dim decode = Function(octets As Byte()) Attendre(Attendre(http.PostAsync(adresse & "/decode", New ByteArrayContent(octets))).Content.ReadAsStringAsync())
            Assert.Equal(code, decode(File.ReadAllBytes(png)))
            Assert.Equal("NOTFOUND", decode(Text.Encoding.UTF8.GetBytes("pas une image")))
        End Using
    End Sub

End Class
