Imports System.Globalization

Partial Public Class frmRequetes
    Inherits Form

    ''' <summary>Affiche une boîte de saisie pour choisir le type de document à réimprimer.
    ''' Retourne "ticket", "facture" (A4) ou "bordereau", ou Nothing si annulé.</summary>
    Private Function ChoisirTypeDocumentReimpression() As String
        ' The Using block disposes the dialog and its child controls on exit; the radio buttons
        ' are read before that happens, while the form still exists.
        Using dlg As New Form()
            dlg.Text = "Réimpression"
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.MaximizeBox = False
            dlg.MinimizeBox = False
            dlg.ClientSize = New Size(440, 240)

            ' One bold font for the question and one regular font shared by the three options.
            Dim fontBold As New Font("Segoe UI", 10, FontStyle.Bold)
            Dim fontNorm As New Font("Segoe UI", 9)

            Dim lblQuestion As New Label() With {
                .Text = "Quel document souhaitez-vous réimprimer ?",
                .Location = New Point(16, 16), .AutoSize = True, .Font = fontBold}

            ' Ticket starts checked, so if the user confirms without changing anything, the result
            ' is "ticket".
            Dim rbTicket As New RadioButton() With {
                .Text = "Ticket de caisse  (imprimante thermique — format étroit)",
                .Location = New Point(28, 56), .AutoSize = True, .Font = fontNorm, .Checked = True}

            Dim rbFacture As New RadioButton() With {
                .Text = "Facture A4  (imprimante bureau ou laser — format A4)",
                .Location = New Point(28, 88), .AutoSize = True, .Font = fontNorm}

            Dim rbBordereau As New RadioButton() With {
                .Text = "Bordereau de livraison  (format A4 — sans les prix)",
                .Location = New Point(28, 120), .AutoSize = True, .Font = fontNorm}

            Dim btnOk As New Button() With {
                .Text = "Continuer »", .DialogResult = DialogResult.OK,
                .Location = New Point(240, 180), .Size = New Size(90, 30)}

            Dim btnAnnuler As New Button() With {
                .Text = "Annuler", .DialogResult = DialogResult.Cancel,
                .Location = New Point(338, 180), .Size = New Size(80, 30)}

            ' Enter triggers OK and Escape triggers Cancel. Closing the window with its close box
            ' also returns Cancel, so the function yields Nothing.
            dlg.AcceptButton = btnOk
            dlg.CancelButton = btnAnnuler
            dlg.Controls.AddRange(New Control() {lblQuestion, rbTicket, rbFacture, rbBordereau, btnOk, btnAnnuler})

            ' The options are tested in a fixed order: facture, then bordereau, then ticket as the
            ' fallback. Only one radio button in the group can be checked at a time.
            If dlg.ShowDialog() = DialogResult.OK Then
                If rbFacture.Checked Then Return "facture"
                If rbBordereau.Checked Then Return "bordereau"
                Return "ticket"
            End If
            Return Nothing
        End Using
    End Function

    ''' <summary>Charge entièrement les données d'une facture (en-tête + lignes + paiement)
    ''' à partir de son numéro. Retourne Nothing si introuvable.</summary>
    Private Function ChargerDonneesFacture(numeroFacture As String) As DonneesFacture
        ' 1. En-tête de la facture + client associé
        Dim dt = ExecRapport("SELECT f.id_facture, f.date_facture, f.montant_ht, f.montant_tva, " _
                           & "f.montant_ttc, f.remise,        f.mode_paiement, f.est_credit, f.solde_du, f.date_echeance, " _
                           & "       c.id_client, c.type_client, c.nom, c.prenom, c.societe, c.rccm, c.ifu, " _
                           & "       c.telephone, c.telephone2, c.email, c.adresse, c.ville, c.pays " _
                           & "FROM factures f LEFT JOIN clients c ON f.id_client = c.id_client " _
                           & "WHERE f.numero_facture = @num",
                           DBConfig.P("@num", numeroFacture))
        ' An unknown invoice number, or a null table from ExecRapport, gives Nothing.
        ' ReimprimerVente turns that into a warning. Only the first matching row is read.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
        Dim r = dt.Rows(0)

        Dim d As New DonneesFacture()
        d.NumeroFacture = numeroFacture
        ' The numeric id found here is the key used by both later queries, the invoice lines and
        ' the payment, so it must be set before them.
        d.IdFacture = Convert.ToInt32(r("id_facture"))

        ' With the LEFT JOIN, a sale with no client returns a null id_client. The whole client
        ' block is then skipped and d.Client keeps the values it already had.
        If Not r.IsNull("id_client") Then
            d.Client.Id = Convert.ToInt32(r("id_client"))
            ' A missing client type is treated as "particulier". Every other missing text column
            ' becomes an empty string rather than Nothing.
            d.Client.Type = If(r.IsNull("type_client"), "particulier", Convert.ToString(r("type_client")))
            d.Client.Nom = If(r.IsNull("nom"), "", Convert.ToString(r("nom")))
            d.Client.Prenom = If(r.IsNull("prenom"), "", Convert.ToString(r("prenom")))
            d.Client.Societe = If(r.IsNull("societe"), "", Convert.ToString(r("societe")))
            d.Client.Rccm = If(r.IsNull("rccm"), "", Convert.ToString(r("rccm")))
            d.Client.Ifu = If(r.IsNull("ifu"), "", Convert.ToString(r("ifu")))
            d.Client.Telephone = If(r.IsNull("telephone"), "", Convert.ToString(r("telephone")))
            d.Client.Telephone2 = If(r.IsNull("telephone2"), "", Convert.ToString(r("telephone2")))
            d.Client.Email = If(r.IsNull("email"), "", Convert.ToString(r("email")))
            d.Client.Adresse = If(r.IsNull("adresse"), "", Convert.ToString(r("adresse")))
            d.Client.Ville = If(r.IsNull("ville"), "", Convert.ToString(r("ville")))
            d.Client.Pays = If(r.IsNull("pays"), "", Convert.ToString(r("pays")))
        End If

        ' 2. Lignes de la facture (JOIN produit pour code, nom, type et dimensions libres)
        Dim dtL = ExecRapport("SELECT lf.id_produit, COALESCE(p.code_produit,'') AS code_produit, " _
                            & "       COALESCE(p.nom_produit, 'Produit supprimé') AS nom_produit, " _
                            & "       COALESCE(p.type_produit, 'article') AS type_produit, " _
                            & "       lf.quantite, lf.prix_unitaire, lf.taux_tva, " _
                            & "       lf.montant_ht, lf.montant_tva, lf.montant_ttc, lf.remise, " _
                            & "       lf.largeur, lf.hauteur FROM lignes_facture lf " _
                            & "LEFT JOIN produits p ON lf.id_produit = p.id_produit " _
                            & "WHERE lf.id_facture = @id AND lf.is_deleted = 0 ORDER BY lf.id_ligne",
                            DBConfig.P("@id", d.IdFacture))
        ' Lines flagged is_deleted are excluded in SQL and come back in id_ligne order. A product
        ' that no longer exists still gives a line, because the SQL falls back to the default name
        ' and type.
        If dtL IsNot Nothing Then
            For Each lr As DataRow In dtL.Rows
                ' A null width or height is read as 0, which only disables the size suffix below.
                ' The raw values are still stored on the line.
                Dim larg As Decimal = If(lr.IsNull("largeur"), 0D, Convert.ToDecimal(lr("largeur")))
                Dim haut As Decimal = If(lr.IsNull("hauteur"), 0D, Convert.ToDecimal(lr("hauteur")))
                Dim nomAffich As String = Convert.ToString(lr("nom_produit"))
                ' The size is appended only when both dimensions are positive. For example, 1.50
                ' and 2.00 give the name plus " 1,5 m × 2 m", because "0.##" drops trailing zeros.
                If larg > 0D AndAlso haut > 0D Then
                    ' The French culture makes the decimal separator a comma whatever the
                    ' machine's regional settings are.
                    Dim _fr = CultureInfo.CreateSpecificCulture("fr-FR")
                    nomAffich &= " " & larg.ToString("0.##", _fr) & " m × " & haut.ToString("0.##", _fr) & " m"
                End If
                d.Lignes.Add(New LignePanier With {
                    .IdProduit = Convert.ToInt32(lr("id_produit")), .CodeProduit = Convert.ToString(lr("code_produit")),
                    .NomProduit = nomAffich,
                    .TypeProduit = Convert.ToString(lr("type_produit")),
                    .Largeur = larg, .Hauteur = haut,
                    .Quantite = Convert.ToDecimal(lr("quantite")), .PrixUnitaire = Convert.ToDecimal(lr("prix_unitaire")),
                    .TauxTVA = Convert.ToDecimal(lr("taux_tva")), .MontantHT = Convert.ToDecimal(lr("montant_ht")),
                    .MontantTVA = Convert.ToDecimal(lr("montant_tva")), .MontantTTC = Convert.ToDecimal(lr("montant_ttc")),
                    .Remise = If(lr.IsNull("remise"), 0D, Convert.ToDecimal(lr("remise")))
                })
            Next
        End If

        ' 3. Paiement
        Dim dtP = ExecRapport("SELECT montant_percu, montant_rendu, reference FROM paiements WHERE id_facture = @id " _
                            & "ORDER BY date_paiement DESC LIMIT 1", DBConfig.P("@id", d.IdFacture))
        ' Only the most recent payment by date_paiement is used. If the sale has no payment row,
        ' the amount received, the change given and the reference are not set here.
        If dtP IsNot Nothing AndAlso dtP.Rows.Count > 0 Then
            d.MontantPercu = Convert.ToDecimal(dtP.Rows(0)("montant_percu"))
            d.Rendu = Convert.ToDecimal(dtP.Rows(0)("montant_rendu"))
            d.Reference = If(dtP.Rows(0).IsNull("reference"), "", Convert.ToString(dtP.Rows(0)("reference")))
        End If

        ' Totaux + métadonnées
        d.TotalHT = Convert.ToDecimal(r("montant_ht"))
        ' The totals come from the invoice header as stored. They are not recomputed from the
        ' lines loaded above.
        d.TotalTVA = Convert.ToDecimal(r("montant_tva"))
        d.TotalTTC = Convert.ToDecimal(r("montant_ttc"))
        d.Remise = If(r.IsNull("remise"), 0D, Convert.ToDecimal(r("remise")))
        ' A sale counts as credit only when est_credit equals 1. A null or any other value gives
        ' False.
        d.EstCredit = Not r.IsNull("est_credit") AndAlso Convert.ToInt32(r("est_credit")) = 1
        d.SoldeDu = If(r.IsNull("solde_du"), 0D, Convert.ToDecimal(r("solde_du")))
        ' The deposit is what has already been paid on a credit sale. For example, a total incl.
        ' tax of 10000 with 4000 still owed gives 6000. Non-credit sales get 0.
        d.AcompteCredit = If(d.EstCredit, d.TotalTTC - d.SoldeDu, 0D)
        ' The explicit Date? cast keeps the If expression nullable. A bare Nothing would make it a
        ' Date and turn a missing due date into Date.MinValue.
        d.DateEcheance = If(r.IsNull("date_echeance"), CType(Nothing, Date?), Convert.ToDateTime(r("date_echeance")))
        d.DateFacture = Convert.ToDateTime(r("date_facture"))
        d.ModePaiement = Convert.ToString(r("mode_paiement"))
        ' "mobile_money" gets its own label because capitalising only the first letter would give
        ' "Mobile_money". Any other value, such as "carte", becomes "Carte". An empty mode stays
        ' empty.
        If d.ModePaiement = "mobile_money" Then
            d.ModePaiement = "Mobile Money"
        ElseIf d.ModePaiement.Length > 0 Then
            d.ModePaiement = Char.ToUpper(d.ModePaiement(0)) & d.ModePaiement.Substring(1)
        End If

        Return d
    End Function

    ''' <summary>Construit un formulaire FrmFactureA4 peuplé (sans afficher ni imprimer).</summary>
    Private Function CreerFormFactureA4(d As DonneesFacture, b As BoutiqueInfo, modeBordereau As Boolean) As FrmFactureA4
        ' The form is only built and filled, not shown. The caller must display it and dispose of
        ' it, as ReimprimerVente does with Using.
        Dim form As New FrmFactureA4()
        ' True produces the delivery-note variant. ReimprimerVente passes it when the user picked
        ' "bordereau".
        form.ModeBordereau = modeBordereau
        form.InfosBoutique = b
        form.InfosClient = d.Client
        form.LignesPanier = d.Lignes
        form.TotalHT = d.TotalHT
        form.TotalTVA = d.TotalTVA
        form.TotalTTC = d.TotalTTC
        form.Remise = d.Remise
        form.ModePaiement = d.ModePaiement
        form.NumeroFacture = d.NumeroFacture
        form.MontantPercu = d.MontantPercu
        form.Rendu = d.Rendu
        form.EstCredit = d.EstCredit
        form.SoldeDu = d.SoldeDu
        form.DateEcheance = d.DateEcheance
        form.Reference = d.Reference
        Return form
    End Function

    ''' <summary>Réimprime une vente (mêmes données, même format)
    ''' à partir de son numéro de facture.</summary>
    Private Sub ReimprimerVente(numeroFacture As String)
        ' One Try covers loading, the choice dialog and printing, so any database or printing
        ' exception ends as a single error message.
        Try
            Dim d = ChargerDonneesFacture(numeroFacture)
            If d Is Nothing Then
                MessageBox.Show("Facture introuvable : " & numeroFacture, "Réimpression",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            ' Choix du type de document à réimprimer
            Dim choix = ChoisirTypeDocumentReimpression()
            ' Cancelling the choice quits before the shop details are loaded.
            If choix Is Nothing Then Return

            ' The shop details are loaded once and used by both the ticket path and the A4 path.
            Dim b = BoutiqueInfoModule.Charger()

            If choix = "ticket" Then
                ' Réduction réellement enregistrée sur cette facture = somme des remises lignes
                ' + remise globale. On déduit la part des lignes pour retrouver la remise globale.
                Dim remiseLignes As Decimal = 0D
                ' The stored invoice discount covers both the line discounts and the global
                ' discount. The line part is summed here so the two can be separated.
                For Each lr As LignePanier In d.Lignes
                    remiseLignes += lr.Remise
                Next
                ' The global discount is the remainder, never negative. For example, 1500 in total
                ' with line discounts of 500 and 300 gives 700. If the lines add up to more than
                ' the total, it gives 0.
                Dim remiseGlobale As Decimal = Math.Max(0D, d.Remise - remiseLignes)
                ' The ticket receives only the global part of the discount. The line discounts
                ' stay on each LignePanier passed in d.Lignes.
                Dim contenu As String = ImpressionHelper.GenererTicketTexte(
                    b, d.DateFacture, numeroFacture, d.Client, d.Lignes,
                    d.TotalHT, d.TotalTVA, d.TotalTTC, d.ModePaiement,
                    d.MontantPercu, d.Rendu, d.EstCredit, d.AcompteCredit, d.DateEcheance,
                    remiseGlobale, d.Reference)
                ImpressionHelper.AfficherTicket(contenu, numeroFacture)
            Else
                ' Facture A4 ou bordereau de livraison
                Using formF As FrmFactureA4 = CreerFormFactureA4(d, b, choix = "bordereau")
                    formF.ShowDialog()
                End Using
            End If

        Catch ex As Exception
            MessageBox.Show("Erreur lors de la réimpression : " & ex.Message, "Erreur",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '---- Export en masse des factures affichées dans la grille (administrateur) ----

    Private Sub ConfigurerBoutonExportFactures()
        ' The button is created hidden and 210 wide at x = 590, so it ends at x = 800.
        btnExporterFactures = New Button() With {
            .Text = "🧾 Export PDF / HTML",
            .BackColor = Color.FromArgb(23, 162, 184),
            .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat,
            .Font = New Font("Segoe UI", 11, FontStyle.Bold),
            .Location = New Point(590, 20),
            .Size = New Size(210, 35),
            .Visible = False
        }
        btnExporterFactures.FlatAppearance.BorderSize = 0
        ' The handler has no parameters, which VB's relaxed delegate conversion accepts for a
        ' Click event.
        AddHandler btnExporterFactures.Click, AddressOf ExporterFacturesAffichees
        pnlActions.Controls.Add(btnExporterFactures)

        ' Décaler le bouton Imprimer A4 pour que
        ' les deux boutons de facture ne se chevauchent pas.
        If btnImprimerFactures IsNot Nothing Then
            ' This shift only happens if the print button already exists, so
            ' ConfigurerBoutonFacturesClient must run first. Otherwise both buttons stay at x =
            ' 590 and overlap. At 810 the print button starts 10 pixels after the export button
            ' ends.
            btnImprimerFactures.Location = New Point(810, 20)
        End If
    End Sub

    ''' <summary> Demande dans quel format exporter (PDF ou HTML) les factures affichées.
    ''' Retourne "pdf", "html" ou Nothing si annulé.</summary>
    Private Function ChoisirFormatExport() As String
        Using dlg As New Form()
            dlg.Text = "Exporter les factures"
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.MaximizeBox = False
            dlg.MinimizeBox = False
            dlg.ClientSize = New Size(460, 200)

            Dim lblQuestion As New Label() With {
                .Text = "Dans quel format exporter les factures affichées ?",
                .Location = New Point(16, 16), .AutoSize = True,
                .Font = New Font("Segoe UI", 10, FontStyle.Bold)}

            Dim rbPdf As New RadioButton() With {
                .Text = "PDF  (un seul fichier, une facture par page)",
                .Location = New Point(28, 56), .AutoSize = True,
                .Font = New Font("Segoe UI", 9), .Checked = True}

            Dim rbHtml As New RadioButton() With {
                .Text = "HTML  (un seul fichier, lisible dans le navigateur et imprimable)",
                .Location = New Point(28, 88), .AutoSize = True,
                .Font = New Font("Segoe UI", 9)}

            Dim btnOk As New Button() With {
                .Text = "Exporter »", .DialogResult = DialogResult.OK,
                .Location = New Point(255, 150), .Size = New Size(100, 30)}

            Dim btnAnnuler As New Button() With {
                .Text = "Annuler", .DialogResult = DialogResult.Cancel,
                .Location = New Point(363, 150), .Size = New Size(80, 30)}

            dlg.AcceptButton = btnOk
            dlg.CancelButton = btnAnnuler
            dlg.Controls.AddRange(New Control() {lblQuestion, rbPdf, rbHtml, btnOk, btnAnnuler})

            ' Returns "pdf" or "html" only on OK. Both the close box and Annuler give Nothing.
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                Return If(rbPdf.Checked, "pdf", "html")
            End If
            Return Nothing
        End Using
    End Function

    Private Sub ExporterFacturesAffichees()
        ' The grid must show a Num_Facture column and at least one row. Views that list other data
        ' stop here with a hint.
        If dgvResultats.Columns("Num_Facture") Is Nothing OrElse dgvResultats.Rows.Count = 0 Then
            MessageBox.Show("Exécutez d'abord une vue listant des factures (Ventes du jour, Toutes les ventes…).",
                "Export des factures", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' Collecte des numéros de facture distincts, dans l'ordre d'affichage
        Dim liste As New List(Of String)
        ' Numbers are kept once each, in display order. For example, rows F1, F1, F2 give [F1,
        ' F2], so a sale shown on several rows is exported only once.
        For Each row As DataGridViewRow In dgvResultats.Rows
            ' A Nothing cell value becomes an empty string, and blank numbers are skipped below.
            Dim num As String = If(row.Cells("Num_Facture").Value, "").ToString().Trim()
            If num <> "" AndAlso Not liste.Contains(num) Then liste.Add(num)
        Next
        ' If every row had a blank number, the method quits silently before any dialog opens.
        If liste.Count = 0 Then Return

        Dim format = ChoisirFormatExport()
        If format Is Nothing Then Return

        ' The PDF printer is checked before the save dialog, so the user is never asked for a path
        ' for an export that cannot run.
        If format = "pdf" AndAlso Not ExportFactures.ImprimantePdfDisponible() Then
            MessageBox.Show("L'imprimante virtuelle « Microsoft Print to PDF » est introuvable sur ce poste." & vbCrLf _
                & "Choisissez plutôt l'export HTML (le fichier pourra ensuite être imprimé en PDF depuis le navigateur).",
                "Export PDF indisponible", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Using dlg As New SaveFileDialog()
            dlg.Title = "Enregistrer les factures"
            ' The suggested name uses the local date and time to the minute. The extension comes
            ' from the filter chosen below.
            dlg.FileName = "Factures_" & DateTime.Now.ToString("yyyyMMdd_HHmm")
            dlg.Filter = If(format = "pdf", "Fichier PDF (*.pdf)|*.pdf", "Page HTML (*.html)|*.html")
            ' Returning here still disposes the save dialog through Using.
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return

            Try
                Me.Cursor = Cursors.WaitCursor
                Dim nb As Integer
                If format = "pdf" Then
                    nb = ExportFactures.ExporterPdf(liste, dlg.FileName)
                Else
                    nb = ExportFactures.ExporterHtml(liste, dlg.FileName)
                End If
                ' The cursor is restored before any message box. The Catch block restores it too,
                ' so an exception does not leave the wait cursor showing.
                Me.Cursor = Cursors.Default

                ' The count returned by the export is the number of invoices written. Zero means
                ' none could be loaded.
                If nb = 0 Then
                    MessageBox.Show("Aucune facture n'a pu être chargée pour l'export.", "Export des factures",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If

                If MessageBox.Show(nb & " facture(s) exportée(s) dans :" & vbCrLf &
                            dlg.FileName & vbCrLf & vbCrLf &
                            "Voulez-vous ouvrir le fichier maintenant ?",
                            "Export réussi", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    ' UseShellExecute must be True for the file to open in the program associated
                    ' with its extension. On .NET it defaults to False.
                    Process.Start(New ProcessStartInfo(dlg.FileName) With {.UseShellExecute = True})
                End If
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MessageBox.Show("Erreur lors de l'export : " & ex.Message, "Erreur",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    '---- Bouton "Imprimer ses factures" dans l'onglet "Mes Factures" (client) ----
    Private Sub ConfigurerBoutonFacturesClient()
        ' The button is placed at the same x = 590 as the export button and starts hidden.
        ' ConfigurerBoutonExportFactures moves it to 810 if it already exists at that point.
        btnImprimerFactures = New Button() With {
            .Text = "🖨 Imprimer ses factures (A4)",
            .BackColor = Color.FromArgb(111, 66, 193),
            .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat,
            .Font = New Font("Segoe UI", 11, FontStyle.Bold),
            .Location = New Point(590, 20),
            .Size = New Size(250, 35),
            .Visible = False
        }
        btnImprimerFactures.FlatAppearance.BorderSize = 0
        AddHandler btnImprimerFactures.Click, AddressOf ImprimerFacturesClient
        ' The button is added to the same action panel as the export button, which is why the two
        ' need separate positions.
        pnlActions.Controls.Add(btnImprimerFactures)
    End Sub
End Class
