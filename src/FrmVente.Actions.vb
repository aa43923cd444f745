Imports Microsoft.Data.Sqlite

Partial Public Class FrmVente
    Inherits System.Windows.Forms.Form

    ' ---- Champs pour le crédit (dette partielle / acompte) ----

    ' ---- Mode de paiement de l'acompte versé dans une vente à crédit ----

    ' ---- Flag : empêche les handlers de validation de réécrire l'entrée
    ' pendant qu'on assigne une valeur programmatiquement.

    ' ---- Scanner WiFi intégré ----

    ' ------ Article sur commande spéciale ------
    ' Saisie d'un article (non en stock) récupéré chez un autre commerçant et revendu
    ' par ce comptoir, comme un approvisionnement sur place avec une marge de revente.
    Private Sub btnArticleSpecial_Click(sender As Object, e As EventArgs) Handles btnArticleSpecial.Click

        ' Dialog outcome, captured by the Valider lambda and read after ShowDialog returns.
        ' success starts False, so closing or cancelling the dialog leaves the cart and database
        ' untouched; quantite defaults to 1.
        Dim result As (success As Boolean, nom As String, prixAchat As Decimal, prix As Decimal, quantite As Decimal, tva As Decimal) = (False, "", 0D, 0D, 1D, 0D)

        ' The Using block disposes the dialog and its controls once ShowDialog returns, so every
        ' value needed later is copied into result before the form closes.
        Using frm As New Form
            frm.Text = "Article sur commande spéciale — BrasavanPrint"
            frm.ClientSize = New Size(412, 360)
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.MaximizeBox = False
            frm.MinimizeBox = False
            ' One Font instance is shared by the plain labels and all input boxes.
            Dim fontLabel As New Font("Segoe UI", 9)

            ' Explication (courte)
            Dim lblExplication As New Label() With {
                .Text = "Article hors-stock récupéré chez un autre commerçant pour être revendu (comme un approvisionnement sur place, avec une marge de revente).",
                .Location = New Point(16, 14),
                .Size = New Size(380, 40),
                .Font = New Font("Segoe UI", 9, FontStyle.Italic)
            }

            ' Nom de l'article
            Dim lblNom As New Label() With {.Text = "Nom de l'article :", .Location = New Point(16, 60), .AutoSize = True, .Font = fontLabel}
            Dim txtNom As New TextBox() With {.Location = New Point(16, 82), .Size = New Size(370, 26), .Font = fontLabel}

            ' Prix d'achat unitaire (coût réel, ce que le comptoir a payé à l'autre commerçant)
            Dim lblAchat As New Label() With {.Text = "Prix d'achat unitaire (coût réel, FCFA) :", .Location = New Point(16, 120), .AutoSize = True, .Font = fontLabel}
            Dim txtPrixAchat As New TextBox() With {.Location = New Point(16, 142), .Size = New Size(180, 26), .Font = fontLabel, .TextAlign = HorizontalAlignment.Right}

            ' Prix de vente unitaire
            Dim lblPrix As New Label() With {.Text = "Prix de vente unitaire (FCFA) :", .Location = New Point(206, 120), .AutoSize = True, .Font = fontLabel}
            Dim txtPrix As New TextBox() With {.Location = New Point(206, 142), .Size = New Size(180, 26), .Font = fontLabel, .TextAlign = HorizontalAlignment.Right}

            ' Quantité
            Dim lblQte As New Label() With {.Text = "Quantité :", .Location = New Point(16, 180), .AutoSize = True, .Font = fontLabel}
            Dim txtQte As New TextBox() With {.Location = New Point(16, 202), .Size = New Size(180, 26), .Font = fontLabel, .TextAlign = HorizontalAlignment.Right, .Text = "1"}

            ' TVA
            Dim lblTva As New Label() With {.Text = "Taux TVA (%) :", .Location = New Point(206, 180), .AutoSize = True, .Font = fontLabel}
            Dim txtTva As New TextBox() With {.Location = New Point(206, 202), .Size = New Size(180, 26), .Font = fontLabel, .TextAlign = HorizontalAlignment.Right, .Text = "0"}

            ' Marge (info calculée, vert si bénéficiaire)
            Dim lblMarge As New Label() With {.Text = "", .Location = New Point(16, 236), .Size = New Size(370, 20), .Font = New Font("Segoe UI", 8.5F, FontStyle.Italic), .ForeColor = Color.FromArgb(40, 130, 76)}

            ' Label d'erreur
            Dim lblErreur As New Label() With {.Text = "", .Location = New Point(16, 268), .Size = New Size(370, 20), .Font = fontLabel, .ForeColor = Color.Firebrick}

            ' Saisie numérique uniquement
            Dim filtreNumerique As KeyPressEventHandler = Sub(s2, e2)
                                                              ' Only digits, the comma and Backspace pass through,
                                                              ' so a period typed as a decimal point is rejected
                                                              ' and the comma is the only decimal mark the user
                                                              ' can type.
                                                              If Not Char.IsDigit(e2.KeyChar) AndAlso e2.KeyChar <> ","c AndAlso e2.KeyChar <> ControlChars.Back Then
                                                                  e2.Handled = True
                                                              End If
                                                          End Sub
            ' The same filter is attached to all four numeric boxes; txtNom keeps free text.
            AddHandler txtPrixAchat.KeyPress, filtreNumerique
            AddHandler txtPrix.KeyPress, filtreNumerique
            AddHandler txtQte.KeyPress, filtreNumerique
            AddHandler txtTva.KeyPress, filtreNumerique

            ' Calcul de la marge en direct
            Dim majMarge As EventHandler = Sub(s2, e2)
                                               ' Both values start at 0, so a blank or unparsable
                                               ' box leaves 0 and the margin line is cleared.
                                               Dim pa, pv As Decimal
                                               pa = 0 : pv = 0
                                               ' The comma is swapped for a period before parsing
                                               ' with the invariant culture, so "1500,5" parses as
                                               ' 1500.5 whatever the machine's regional settings.
                                               Decimal.TryParse(txtPrixAchat.Text.Replace(",", "."), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, pa)
                                               Decimal.TryParse(txtPrix.Text.Replace(",", "."), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, pv)
                                               ' Example: purchase 1500 and sale 2000 show "Marge
                                               ' bénéficiaire : 500 FCFA / unité" in green.
                                               ' Purchase 1500 and sale 1500 show a margin of 0 in
                                               ' red, because green needs the sale price to be
                                               ' strictly above the purchase price.
                                               If pa > 0 AndAlso pv > 0 Then
                                                   lblMarge.Text = String.Format("Marge bénéficiaire : {0:N0} FCFA / unité", (pv - pa))
                                                   lblMarge.ForeColor = If(pv > pa, Color.FromArgb(40, 130, 76), Color.Firebrick)
                                               Else
                                                   lblMarge.Text = ""
                                               End If
                                           End Sub
            ' Only the two price boxes recompute the margin; quantity and VAT have no effect on
            ' it.
            AddHandler txtPrixAchat.TextChanged, majMarge
            AddHandler txtPrix.TextChanged, majMarge

            ' Valider (modal)
            Dim btnValider As New Button() With {.Text = "Ajouter au panier", .Location = New Point(184, 310), .Size = New Size(130, 32)}

            ' Annuler (modal)
            Dim btnAnnulerX As New Button() With {.Text = "Annuler", .DialogResult = DialogResult.Cancel, .Location = New Point(318, 310), .Size = New Size(80, 32)}

            ' Validates the inputs in a fixed order and shows the first failure in lblErreur while
            ' keeping the dialog open. Only when every check passes does it fill result and close
            ' the dialog with OK.
            AddHandler btnValider.Click, Sub(s2, e2)
                                             Dim nom As String = txtNom.Text.Trim()
                                             Dim prixAchat, prix, qte, tva As Decimal
                                             prixAchat = 0 : prix = 0 : qte = 0 : tva = 0
                                             ' A box that fails to parse leaves its value at 0.
                                             ' The checks below then reject a blank price or
                                             ' quantity, but a blank or unparsable VAT box quietly
                                             ' becomes a rate of 0.
                                             Decimal.TryParse(txtPrixAchat.Text.Replace(",", "."), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, prixAchat)
                                             Decimal.TryParse(txtPrix.Text.Replace(",", "."), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, prix)
                                             Decimal.TryParse(txtQte.Text.Replace(",", "."), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, qte)
                                             Decimal.TryParse(txtTva.Text.Replace(",", "."), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, tva)

                                             If String.IsNullOrWhiteSpace(nom) Then
                                                 lblErreur.Text = "Le nom de l'article est obligatoire."
                                             ElseIf prixAchat <= 0 Then
                                                 lblErreur.Text = "Le prix d'achat (coût réel) doit être supérieur à 0."
                                             ElseIf prix <= 0 Then
                                                 lblErreur.Text = "Le prix de vente doit être supérieur à 0."
                                             ElseIf prix < prixAchat Then
                                                 ' Selling at exactly the purchase price is accepted
                                                 ' (zero margin); only a sale price below cost is
                                                 ' refused.
                                                 lblErreur.Text = "Le prix de vente doit être supérieur ou égal au prix d'achat."
                                             ElseIf qte <= 0 Then
                                                 lblErreur.Text = "La quantité doit être supérieure à 0."
                                             Else
                                                 ' The tuple is written before the dialog closes, so
                                                 ' the code after ShowDialog sees success = True
                                                 ' together with the parsed values.
                                                 result = (True, nom, prixAchat, prix, qte, tva)
                                                 ' Setting DialogResult on a modal form already ends
                                                 ' ShowDialog; the explicit Close has the same
                                                 ' effect.
                                                 frm.DialogResult = DialogResult.OK
                                                 frm.Close()
                                             End If
                                         End Sub

            ' Enter triggers validation and Escape cancels, because btnAnnulerX carries
            ' DialogResult.Cancel.
            frm.AcceptButton = btnValider
            frm.CancelButton = btnAnnulerX
            frm.Controls.AddRange(New Control() {lblExplication, lblNom, txtNom,
                                                 lblAchat, txtPrixAchat, lblPrix, txtPrix,
                                                 lblQte, txtQte, lblTva, txtTva,
                                                 lblMarge, lblErreur,
                                                 btnValider, btnAnnulerX})

            ' Blocks until the dialog closes; the database work below runs only after a successful
            ' validation.
            frm.ShowDialog()
        End Using

        If result.success Then
            Try
                ' Catégorie "Commande spéciale"
                Dim idCat As Integer = 0
                ' If no category with this exact name exists, idCat stays 0 and the product is
                ' still inserted with id_categorie 0.
                Dim catData As DataTable = DBConfig.ExecDataTable("SELECT id_categorie FROM categories WHERE nom_categorie = 'Commande spéciale'")
                If catData.Rows.Count > 0 Then idCat = Convert.ToInt32(catData.Rows(0)("id_categorie"))

                ' Produit hors-stock (stock = quantité commandée)
                Dim codeCmd As String = "CMD-" & DateTime.Now.ToString("yyMMddHHmmss")
                ' The product is inserted as active, with stock_actuel equal to the ordered
                ' quantity, so selling this line uses up exactly what was bought from the other
                ' merchant.
                DBConfig.ExecNonQueryWithRetry(
                    "INSERT INTO produits (id_categorie, code_produit, nom_produit, prix_achat, prix_vente,                       taux_tva, unite_mesure, stock_actuel, actif) VALUES (@cat, @code, @nom, @prixAchat, @prix, @tva, 'unité', @qte, 1)",
                    New SqliteParameter() {
                        DBConfig.P("@cat", idCat),
                        DBConfig.P("@code", codeCmd),
                        DBConfig.P("@nom", result.nom),
                        DBConfig.P("@prixAchat", result.prixAchat),
                        DBConfig.P("@prix", result.prix),
                        DBConfig.P("@tva", result.tva),
                        DBConfig.P("@qte", result.quantite)},
                    3)

                ' id_produit nécessaire pour rattacher la dépense et l'affectation au panier
                Dim idProduitCmd As Integer = 0
                ' The new id is looked up by the generated code. The first matching row is taken;
                ' if none is found, idProduitCmd stays 0 and that 0 goes into both the expense and
                ' the cart line.
                Dim cmdData As DataTable = DBConfig.ExecDataTable(
                    "SELECT id_produit FROM produits WHERE code_produit = @code",
                    DBConfig.P("@code", codeCmd))
                If cmdData.Rows.Count > 0 Then idProduitCmd = Convert.ToInt32(cmdData.Rows(0)("id_produit"))

                ' Dépense : l'achat de l'article auprès de l'autre commerçant = coût réel (prix d'achat × qté)
                Dim idUt As Integer = 1
                Try
                    If SessionMananger.CurrentUser IsNot Nothing Then idUt = SessionMananger.CurrentUser.UserId
                Catch
                End Try
                ' The expense is the real cost, purchase price times quantity. For example, 1500 ×
                ' 2 is recorded as 3000 under category 'Commande spéciale' and linked to the
                ' product through id_reference.
                DBConfig.ExecNonQueryWithRetry(
                    "INSERT INTO depenses (categorie, montant, description, id_reference, id_utilisateur) VALUES ('Commande spéciale', @montant, @desc, @ref, @idu)",
                    New SqliteParameter() {
                        DBConfig.P("@montant", result.prixAchat * result.quantite),
                        DBConfig.P("@desc", "Achat article sur commande spéciale : " & result.nom),
                        DBConfig.P("@ref", idProduitCmd),
                        DBConfig.P("@idu", idUt)},
                    3)

                ' Ajout au panier
                Dim ligne As New LignePanier
                ' The line points to the product row inserted above and is flagged
                ' EstCommandeSpeciale so it can be told apart from ordinary stock lines.
                ligne.IdProduit = idProduitCmd
                ligne.CodeProduit = codeCmd
                ligne.NomProduit = result.nom
                ligne.Quantite = result.quantite
                ligne.PrixUnitaire = result.prix
                ligne.TauxTVA = result.tva
                ligne.EstCommandeSpeciale = True
                ' Amounts are derived from the sale price, not from the cost. For example, price
                ' 2500, quantity 2 and VAT 18 give HT = 5000, TVA = round(5000 × 0.18, 2) = 900
                ' and TTC = 5900.
                ligne.MontantHT = Math.Round(ligne.PrixUnitaire * ligne.Quantite, 2)
                ligne.MontantTVA = Math.Round(ligne.MontantHT * (ligne.TauxTVA / 100), 2)
                ligne.MontantTTC = ligne.MontantHT + ligne.MontantTVA
                panier.Add(ligne)

                ' Refreshes the grid and totals from panier; the new line appears last.
                ActualiserPanier()
            Catch ex As Exception
                ' Any failure in the inserts or lookups lands here. A product or expense written
                ' before the failure stays in the database, and the line is added to the cart only
                ' if every step before panier.Add succeeded.
                MessageBox.Show("Erreur lors de l'ajout de l'article sur commande : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Removes the cart line matching the first selected grid row. This relies on the grid rows
    ''' being in the same order as panier.
    ''' </summary>
    Private Sub btnRetirerProduit_Click(sender As Object, e As EventArgs) Handles btnRetirerProduit.Click
        If dgvPanier.SelectedRows.Count > 0 Then
            Dim index As Integer = dgvPanier.SelectedRows(0).Index
            ' The bounds check skips a selected row that has no matching cart entry, such as an
            ' index past the end of panier.
            If index >= 0 AndAlso index < panier.Count Then
                ' Removing a line of a special-order item takes it out of the cart only; the
                ' product and expense rows already saved are not touched.
                panier.RemoveAt(index)
                ActualiserPanier()
            End If
        Else
            MessageBox.Show("Veuillez sélectionner un produit à retirer", "Panier", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Resets every part of the sale to its starting state: the cart, the customer, the product
    ''' entry, payment, discount and credit fields. It then refreshes the display and puts focus
    ''' back on the product code box.
    ''' </summary>
    Private Sub NouvelleVente()
        panier.Clear()
        clientActuel = New ClientInfo
        cmbTypeClient.SelectedIndex = 0
        txtNomClient.Text = ""
        txtAdresseClient.Text = ""
        txtTelephoneClient.Text = ""
        ReinitialiserChampsProduit()

        txtCodeProduit.Text = ""
        ' Le flag est actif pendant l'affectation de la quantité par défaut
        ' pour que les handlers de validation ne la réécrivent pas.
        Try
            ' Minimum and Maximum are set before Value so that 1 is always inside the allowed
            ' range. Any exception is swallowed, and Finally guarantees the flag is turned off
            ' again.
            _ignoreValidationEvents = True
            nudQuantite.Minimum = 1
            nudQuantite.Maximum = 1000000
            nudQuantite.Value = 1
        Catch
        Finally
            _ignoreValidationEvents = False
        End Try
        ' The first payment mode and the first customer type are the defaults for each new sale.
        cmbModePaiement.SelectedIndex = 0
        txtReference.Text = ""
        txtMontantPercu.Text = "0"
        txtRemiseGlobale.Text = "0"

        _montantPercu = 0
        _rendu = 0

        ' Réinitialiser aussi les champs crédit
        _estCredit = False
        ' Credit state is cleared so a credit choice never carries over into the next sale; the
        ' down payment's mode goes back to "espèces".
        _acompteCredit = 0
        _dateEcheanceCredit = Nothing
        _modePaiementAcompte = "espèces"

        ' Refreshes the now-empty cart and totals before focus returns to product entry.
        ActualiserPanier()

        txtCodeProduit.Focus()

        lblStatus.Text = "Nouvelle vente - Prêt"
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Status-bar clock, rewritten on every tick in day/month/year order.
        lblDateHeure.Text = DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss")
    End Sub

    ''' <summary>
    ''' Shortcuts: F1 saves, F2 starts a new sale, F3 prints, F4 cancels, F5 focuses the product
    ''' code and F6 the amount received. F1 to F4 act through PerformClick, so they behave exactly
    ''' like clicking the buttons.
    ''' </summary>
    Private Sub FrmVente_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                btnEnregistrer.PerformClick()
            Case Keys.F2
                btnNouvelleVente.PerformClick()
            Case Keys.F3
                btnImprimer.PerformClick()
            Case Keys.F4
                btnAnnuler.PerformClick()
            Case Keys.F5
                txtCodeProduit.Focus()
            Case Keys.F6
                txtMontantPercu.Focus()
            Case Keys.Escape
                ' Escape closes the screen straight away only when the cart is empty; otherwise it
                ' goes through btnAnnuler, which asks for confirmation.
                If panier.Count = 0 Then
                    Me.Close()
                Else
                    btnAnnuler.PerformClick()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' With items in the cart, the sale is reset only after the user answers Yes. With an empty
    ''' cart the button closes the form, so F4 on an empty cart also closes the screen.
    ''' </summary>
    Private Sub btnAnnuler_Click(sender As Object, e As EventArgs) Handles btnAnnuler.Click
        If panier.Count > 0 Then
            Dim rep As DialogResult = MessageBox.Show("Voulez-vous vraiment annuler cette vente?",
                                                      "Annulation", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If rep = DialogResult.Yes Then
                NouvelleVente()
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub lblScannerWifi_Click(sender As Object, e As EventArgs) Handles lblScannerWifi.Click
        ' Address of the phone scanner page; when it is empty, clicking the label does nothing.
        Dim url As String = _scanner.UrlScanner
        If Not String.IsNullOrEmpty(url) Then
            Using frm As New FrmQRCode()
                ' The URL goes into the QR form's CodeProduit property so it is encoded as the QR
                ' code, and NomProduit carries the instruction text shown to the user.
                frm.CodeProduit = url
                frm.NomProduit = "Ouvrez cette URL sur votre téléphone (Chrome)"
                frm.ShowDialog(Me)
            End Using
        End If
    End Sub

    Private Sub FrmVente_FormClosed(sender As Object, e As EventArgs) Handles Me.FormClosed, Me.Disposed
        ' Stops the scanner when the screen closes, or is disposed by Form1 without closing. Any
        ' exception is ignored, including one raised when _scanner was never created, so closing
        ' the form cannot fail here.
        Try : _scanner.Arrêter() : Catch : End Try
    End Sub

End Class
