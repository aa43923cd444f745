Partial Public Class FrmVente
    Inherits System.Windows.Forms.Form

    ' Stock maximum pour le produit actuellement affiché dans le formulaire

    Private Sub ChargerProduitDepuisDataRow(row As DataRow)

        ' The till check runs only when the row carries a non-null id_produit; a refused product
        ' clears the fields and leaves the cart unchanged.
        If row.Table.Columns.Contains("id_produit") AndAlso
     Not row.IsNull("id_produit") Then
            Dim idProd As Integer = CInt(row("id_produit"))
            If Not CaisseManager.ProduitVendable(idProd) Then
                System.Media.SystemSounds.Exclamation.Play()
                MessageBox.Show(
                    $"Ce produit n'est pas vendable depuis la caisse « {CaisseManager.NomCaisseCourante()} »." & vbCrLf & vbCrLf &
                    "Il appartient à une catégorie affectée à une autre caisse.",
                    "Produit hors caisse",
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ReinitialiserChampsProduit()
                Exit Sub
            End If
        End If

        ' Rows without a type_produit column or value are handled as ordinary stocked articles.
        Dim typeProd = "article"
        If row.Table.Columns.Contains("type_produit") AndAlso Not row.IsNull("type_produit") Then
            typeProd = row("type_produit").ToString()
        End If

        ' Square-metre services skip the quantity fields entirely: the line is built by a dialog
        ' and added at once, then the scan field is cleared for the next code.
        If typeProd = "service_m2" Then
            AjouterServiceM2AuPanier(row)
            ReinitialiserChampsProduit()
            txtCodeProduit.Text = ""
            txtCodeProduit.Focus()
            Exit Sub
        End If

        _typeProduitActuel = typeProd

        txtNomProduit.Text = row("nom_produit").ToString()
        ' Cached stock used for the quantity limits and the merge check; AjouterAuPanier still
        ' rereads the live value from the database before adding.
        _stockMaximumActuel = CDec(row("stock_actuel"))

        If typeProd = "service_unite" Then
            txtStock.Text = "Service — sans stock"
        Else
            txtStock.Text = _stockMaximumActuel.ToString("N2") & " " &
                            row("unite_mesure").ToString()
        End If

        ' The displayed price is only for the cashier; the price stored on a new cart line is read
        ' again from the database in AjouterAuPanier.
        txtPrixVente.Text = CDec(row("prix_vente")).ToString("N0",
                            Globalization.CultureInfo.CreateSpecificCulture("fr-FR")) & " FCFA"

        ' The Tag holding the product id is what marks a product as loaded;
        ' ReinitialiserChampsProduit sets it back to Nothing.
        txtCodeProduit.Tag = row("id_produit")
        txtCodeProduit.Text = row("code_produit").ToString()

        ' The limits must be set before focusing the quantity box, so the selected value already
        ' fits the stock.
        MettreAJourNumericUpDown()
        VerifierStockEtFocus()
    End Sub

    Private Sub VerifierStockEtFocus()
        btnQRCode.Enabled = True

        If _typeProduitActuel = "service_unite" Then
            ' Prestation illimitée — pas de vérification de stock
            btnAjouterProduit.Enabled = True
            nudQuantite.Focus()
            nudQuantite.Select(0, nudQuantite.Text.Length)
            Exit Sub
        End If

        ' Out of stock: the add button stays disabled and focus is not moved to the quantity box.
        If _stockMaximumActuel <= 0 Then
            btnAjouterProduit.Enabled = False
            MessageBox.Show("Ce produit est en rupture de stock.",
                        "Stock épuisé", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        btnAjouterProduit.Enabled = True
        nudQuantite.Focus()
        nudQuantite.Select(0, nudQuantite.Text.Length)
    End Sub

    ''' <summary>
    ''' Order matters: Minimum is set before Maximum, and Value is assigned last inside the new
    ''' range. Example: stock 2.5 and previous value 5 gives Maximum 2.5 and Value 2.5; stock 0
    ''' gives Maximum 1 and Value 1.
    ''' </summary>
    Private Sub MettreAJourNumericUpDown()
        Try
            _ignoreValidationEvents = True

            ' Sauvegarder la valeur actuelle
            Dim valeurActuelle As Decimal = 1D
            ' Reading the current value is guarded so a failure falls back to 1 instead of
            ' aborting the whole update.
            Try
                valeurActuelle = nudQuantite.Value
            Catch
                valeurActuelle = 1D
            End Try

            If _typeProduitActuel = "service_unite" Then
                ' Prestation : max très élevé, pas de contrainte de stock
                nudQuantite.Minimum = 1
                nudQuantite.Maximum = 1000000
                nudQuantite.Value = Math.Max(1D, valeurActuelle)
                Exit Sub
            End If

            ' Configurer les limites de manière sécurisée
            nudQuantite.Minimum = 1

            ' Toujours définir un maximum sûr pour éviter les erreurs
            nudQuantite.Maximum = Math.Max(1, _stockMaximumActuel)

            ' Ajuster la valeur de manière sûre
            If _stockMaximumActuel > 0 Then
                ' Stock disponible normal
                If valeurActuelle > _stockMaximumActuel Then
                    nudQuantite.Value = _stockMaximumActuel
                ElseIf valeurActuelle < 1 Then
                    nudQuantite.Value = 1
                Else
                    nudQuantite.Value = valeurActuelle
                End If
            Else
                ' Aucun stock disponible, valeur minimale
                nudQuantite.Value = 1
            End If

        Catch ex As Exception
            ' En cas d'erreur, utiliser des valeurs sûres
            Try
                ' Last fallback after any failure while setting limits; the flag is still cleared
                ' in Finally.
                nudQuantite.Value = 1
            Catch
            End Try
        Finally
            _ignoreValidationEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Puts the form back in the no product loaded state and resets the quantity range to 1 to
    ''' 1000000 with value 1, with validation suppressed meanwhile.
    ''' </summary>
    Private Sub ReinitialiserChampsProduit()
        txtNomProduit.Text = ""
        txtStock.Text = ""
        txtPrixVente.Text = ""
        txtCodeProduit.Tag = Nothing
        btnAjouterProduit.Enabled = False
        btnQRCode.Enabled = False
        _stockMaximumActuel = 0
        ' Defaults to "article", so this reset must come after any code that still needs the
        ' previous product type.
        _typeProduitActuel = "article"

        ' Réinitialiser le NumericUpDown de manière simple et sûre
        Try
            _ignoreValidationEvents = True
            nudQuantite.Minimum = 1
            nudQuantite.Maximum = 1000000
            nudQuantite.Value = 1
        Catch
            ' Ignorer les erreurs
        Finally
            _ignoreValidationEvents = False
        End Try
    End Sub

    Private Sub nudQuantite_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles nudQuantite.Validating
        If Not _ignoreValidationEvents Then ValiderQuantiteSaisie()
    End Sub
    Private Sub nudQuantite_KeyDown(sender As Object, e As KeyEventArgs) Handles nudQuantite.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter adds the product only when the quantity is valid; the key is marked handled
            ' and kept from reaching KeyPress.
            If ValiderQuantiteSaisie() Then AjouterAuPanier()
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub nudQuantite_Leave(sender As Object, e As EventArgs) Handles nudQuantite.Leave
        If Not _ignoreValidationEvents Then ValiderQuantiteSaisie()
    End Sub
    ''' <summary>
    ''' Returns True when no product is loaded, so leaving an empty form never blocks. Returns False
    ''' after showing a message and resetting the value when the quantity exceeds a positive article
    ''' stock or is not above zero.
    ''' </summary>
    Private Function ValiderQuantiteSaisie() As Boolean
        If _ignoreValidationEvents Then Return True
        If txtCodeProduit.Tag Is Nothing Then Return True

        Dim quantiteSaisie As Decimal
        Try
            quantiteSaisie = nudQuantite.Value
        Catch ex As Exception
            Try
                _ignoreValidationEvents = True
                nudQuantite.Value = 1
                quantiteSaisie = 1
            Catch
                Return False
            Finally
                _ignoreValidationEvents = False
            End Try
        End Try

        ' Only articles with a positive cached stock are limited; services pass. Example: stock 4
        ' and input 6 warns, resets the value to 4 and returns False.
        If _typeProduitActuel = "article" AndAlso _stockMaximumActuel > 0 AndAlso quantiteSaisie > _stockMaximumActuel Then
            MessageBox.Show($"La quantité saisie ({quantiteSaisie:N0}) dépasse le stock disponible ({_stockMaximumActuel:N0}).{Environment.NewLine}Veuillez saisir une quantité inférieure ou égale au stock.",
                       "Quantité invalide", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Try
                _ignoreValidationEvents = True
                nudQuantite.Value = _stockMaximumActuel
            Catch
            Finally
                _ignoreValidationEvents = False
            End Try
            nudQuantite.Focus()
            Return False
        End If

        If quantiteSaisie <= 0 Then
            MessageBox.Show("La quantité doit être supérieure à 0.",
                           "Quantité invalide", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Try
                _ignoreValidationEvents = True
                nudQuantite.Value = 1
            Catch
            Finally
                _ignoreValidationEvents = False
            End Try
            nudQuantite.Focus()
            Return False
        End If

        Return True
    End Function

    Private Sub AjouterAuPanier()
        Dim idProduit As Integer
        If txtCodeProduit.Tag Is Nothing Then
            MessageBox.Show("Veuillez d'abord rechercher un produit", "Panier", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Validation runs first, so an over-stock or zero quantity never reaches the database
        ' checks below.
        If Not ValiderQuantiteSaisie() Then Exit Sub
        idProduit = CInt(txtCodeProduit.Tag)

        Dim quantiteSaisie As Decimal
        Try
            quantiteSaisie = nudQuantite.Value
        Catch
            MessageBox.Show("Erreur de lecture de la quantité", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Dim estPrestation = (_typeProduitActuel = "service_unite")

        ' Stock is checked against the live database value at add time, so a stock change since
        ' the product was loaded is caught here.
        If Not estPrestation Then
            Try
                Dim dtStock = DBConfig.ExecDataTable(
    "SELECT stock_actuel FROM produits WHERE id_produit = @id",
    DBConfig.P("@id", idProduit))
                If dtStock.Rows.Count = 0 Then
                    MessageBox.Show("Produit introuvable.", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                Dim stockCourant = Convert.ToDecimal(dtStock.Rows(0)("stock_actuel"))

                If stockCourant <= 0 Then
                    MessageBox.Show($"Stock épuisé pour ce produit. ({stockCourant:N0} disponible)",
                                "Stock insuffisant", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                If quantiteSaisie > stockCourant Then
                    MessageBox.Show($"Stock insuffisant. Quantité disponible : {stockCourant:N0}",
                                "Stock insuffisant", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            Catch ex As Exception
                MessageBox.Show("Erreur lors de la vérification du stock: " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        End If

        ' Scanning a product already in the cart adds to its quantity instead of creating a second
        ' line; the line keeps its discount, which RecalculerMontantsLigne clamps again.
        Dim ligneExistante = panier.FirstOrDefault(Function(l) l.IdProduit = idProduit)
        If ligneExistante IsNot Nothing Then
            Dim index = panier.FindIndex(Function(l) l.IdProduit = idProduit)
            Dim nouvelleQuantite = panier(index).Quantite + quantiteSaisie

            ' The merged total is checked against the stock cached when the product was loaded,
            ' not the value just read from the database.
            If Not estPrestation AndAlso _stockMaximumActuel > 0 AndAlso nouvelleQuantite > _stockMaximumActuel Then
                MessageBox.Show($"La quantité totale dans le panier ({nouvelleQuantite:N0}) dépasserait le stock disponible ({_stockMaximumActuel:N0}).",
                            "Stock insuffisant", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            panier(index).Quantite = nouvelleQuantite
            RecalculerMontantsLigne(index)
        Else
            Try
                Dim dtProd = DBConfig.ExecDataTable(
                "SELECT prix_vente, taux_tva FROM produits WHERE id_produit = @id",
                DBConfig.P("@id", idProduit))
                ' If the product row is missing, no line is added, but the cart is still refreshed
                ' and the fields reset.
                If dtProd.Rows.Count > 0 Then
                    Dim ligne As New LignePanier With {
                    .IdProduit = idProduit,
                    .CodeProduit = txtCodeProduit.Text,
                    .NomProduit = txtNomProduit.Text,
                    .TypeProduit = _typeProduitActuel,
                    .Quantite = quantiteSaisie,
                    .PrixUnitaire = CDec(dtProd.Rows(0)("prix_vente")),
                    .TauxTVA = CDec(dtProd.Rows(0)("taux_tva"))
                }
                    ' Example: price 1500, quantity 2.5 and rate 18 give HT 3750, TVA 675 and TTC
                    ' 4425; each amount is rounded to 2 decimals before the next is derived.
                    ligne.MontantHT = Math.Round(ligne.PrixUnitaire * ligne.Quantite, 2)
                    ligne.MontantTVA = Math.Round(ligne.MontantHT * (ligne.TauxTVA / 100D), 2)
                    ligne.MontantTTC = ligne.MontantHT + ligne.MontantTVA
                    panier.Add(ligne)
                End If

            Catch ex As Exception
                MessageBox.Show("Erreur: " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        End If

        ' The grid and totals are refreshed before the warning, and the warning comes before
        ' ReinitialiserChampsProduit because that call resets _typeProduitActuel to "article".
        ActualiserPanier()
        ' ── Avertissement consommable (non bloquant) ─────────────────
        If _typeProduitActuel = "service_unite" Then
            ' idProduit a déjà été lu depuis txtCodeProduit.Tag (Integer)
            Dim ligneAjoutee = panier.FirstOrDefault(Function(l)
                                                         Return l.IdProduit = idProduit
                                                     End Function)
            If ligneAjoutee IsNot Nothing Then
                Dim msgConso = VenteCommun.AvertissementConsommable(ligneAjoutee)
                If msgConso <> "" Then
                    MessageBox.Show(msgConso, "Consommable — stock faible",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End If

        ReinitialiserChampsProduit()
        txtCodeProduit.Text = ""
        txtCodeProduit.Focus()
    End Sub

    Private Sub AjouterServiceM2AuPanier(row As DataRow)
        ' When the helper returns Nothing, nothing is added and no warning is shown.
        Dim ligne = VenteCommun.DemanderLigneServiceM2(Me, row)
        If ligne Is Nothing Then Exit Sub
        panier.Add(ligne)
        ActualiserPanier()
        Dim msgConso = VenteCommun.AvertissementConsommable(ligne)
        If msgConso <> "" Then
            MessageBox.Show(msgConso, "Consommable — stock faible",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ' ─── Recalcule montants remise TVA TTC pour une ligne ───────────────
    Private Sub RecalculerMontantsLigne(index As Integer)
        ' Example: price 1500 by 3 is 4500 gross; a discount of 500 gives HT 4000, TVA at 18 is
        ' 720 and TTC 4720; a discount of 6000 is clamped to 4500, giving HT 0.
        With panier(index)
            Dim montantBrut As Decimal = Math.Round(.PrixUnitaire * .Quantite, 2)
            Dim remise As Decimal = Math.Min(Math.Max(.Remise, 0D), montantBrut)
            ' The clamped discount is written back, so the grid shows the amount actually applied.
            .Remise = remise
            .MontantHT = montantBrut - remise
            .MontantTVA = Math.Round(.MontantHT * (.TauxTVA / 100D), 2)
            .MontantTTC = .MontantHT + .MontantTVA
        End With
    End Sub

    Private Sub ActualiserPanier()
        ' Full rebuild from panier, which keeps grid row N matched to panier(N); the discount
        ' column takes the raw decimal so it can be edited.
        dgvPanier.Rows.Clear()
        For Each ligne In panier
            Dim nomAffiche As String = ligne.NomProduit
            If ligne.EstCommandeSpeciale Then nomAffiche &= " (sur commande)"
            dgvPanier.Rows.Add(
                nomAffiche,
                ligne.Quantite.ToString("N3"),
                ligne.PrixUnitaire.ToString("N0", Globalization.CultureInfo.CreateSpecificCulture("fr-FR")) & " FCFA",
                ligne.Remise,
                ligne.MontantTTC.ToString("N0", Globalization.CultureInfo.CreateSpecificCulture("fr-FR")) & " FCFA"
            )
        Next
        ' Every cart change goes through here, so totals and change due are always recomputed
        ' after a refresh.
        CalculerTotaux()
    End Sub

    ' ─── Totaux avec remise globale ─────────────────────────────────────
    Private Sub CalculerTotaux()
        _totalHT = 0D
        _totalTVA = 0D
        _totalTTC = 0D
        For Each ligne In panier
            _totalHT += ligne.MontantHT
            _totalTVA += ligne.MontantTVA
            _totalTTC += ligne.MontantTTC
        Next
        ' Appliquer la remise globale
        Dim remiseG As Decimal = Math.Min(LireRemiseGlobale(), _totalTTC)
        _totalTTC -= remiseG

        lblTotalHT.Text = _totalHT.ToString("N0", Globalization.CultureInfo.CreateSpecificCulture("fr-FR")) & " FCFA"
        lblTotalTVA.Text = _totalTVA.ToString("N0", Globalization.CultureInfo.CreateSpecificCulture("fr-FR")) & " FCFA"
        lblTotalTTC.Text = _totalTTC.ToString("N0", Globalization.CultureInfo.CreateSpecificCulture("fr-FR")) & " FCFA"

        ' Change due depends on the new total, so it is recomputed last.
        CalculerRendu()
    End Sub

    Private Function LireRemiseGlobale() As Decimal
        ' Spaces are removed and dots become commas before parsing with fr-FR, so "1 000.5" reads
        ' as 1000.5; unparsable text gives 0, and negative values are raised to 0.
        Dim txt As String = txtRemiseGlobale.Text.Trim().Replace(" ", "").Replace(".", ",")
        Dim val As Decimal = 0
        Decimal.TryParse(txt, Globalization.NumberStyles.Any,
                         Globalization.CultureInfo.GetCultureInfo("fr-FR"), val)
        Return Math.Max(val, 0D)
    End Function
    Private Sub CalculerRendu()
        ' Réinitialiser les valeurs
        _montantPercu = 0D
        _rendu = 0D

        ' Convertir le texte en décimal de manière plus tolérante
        Dim texteMontant = txtMontantPercu.Text.Trim().Replace(" ", "").Replace(".", ",")
        ' When parsing fails, TryParse leaves _montantPercu at 0 and both labels show 0. Example:
        ' total 4900 with 5000 received gives change 100; with 4000 received, 900 remains to pay.
        If Decimal.TryParse(texteMontant, Globalization.NumberStyles.Any, Globalization.CultureInfo.GetCultureInfo("fr-FR"), _montantPercu) Then

            ' Calcul du rendu seulement si le montant perçu est suffisant
            If _montantPercu >= _totalTTC Then
                _rendu = _montantPercu - _totalTTC
                lblRendu.Text = _rendu.ToString("N0", Globalization.CultureInfo.CreateSpecificCulture("fr-FR")) & " FCFA"

                ' Effacer l'affichage de la différence si le paiement est complet
                lblDifference.Text = "0 FCFA"
            Else
                lblRendu.Text = "0 FCFA"
                ' Afficher le montant restant à payer
                Dim difference As Decimal = _totalTTC - _montantPercu
                lblDifference.Text = difference.ToString("N0", Globalization.CultureInfo.CreateSpecificCulture("fr-FR")) & " FCFA"
            End If
        Else
            lblRendu.Text = "0 FCFA"
            lblDifference.Text = "0 FCFA"
        End If
    End Sub
    ''' <summary>
    ''' Only digits, comma and backspace are kept; pasted text bypasses this filter, and the parser
    ''' still normalises spaces and dots.
    ''' </summary>
    Private Sub txtMontantPercu_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMontantPercu.KeyPress
        If Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> "," AndAlso e.KeyChar <> Chr(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtMontantPercu_TextChanged(sender As Object, e As EventArgs) Handles txtMontantPercu.TextChanged
        CalculerRendu()
    End Sub

    Private Sub txtRemiseGlobale_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles txtRemiseGlobale.KeyPress
        If Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> "," AndAlso e.KeyChar <> Chr(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Each edit of the global discount recomputes totals and change at once.
    ''' </summary>
    Private Sub txtRemiseGlobale_TextChanged(sender As Object, e As EventArgs) _
        Handles txtRemiseGlobale.TextChanged
        CalculerTotaux()
    End Sub

    Private Sub DgvPanier_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) _
        Handles dgvPanier.CellEndEdit
        ' Checks the row against panier, which relies on grid rows and cart lines sharing the same
        ' index.
        If e.RowIndex < 0 OrElse e.RowIndex >= panier.Count Then Exit Sub
        If dgvPanier.Columns(e.ColumnIndex).Name <> "colRemise" Then Exit Sub

        ' An emptied cell reads as "0"; the text is normalised and parsed like the global
        ' discount, and negatives become 0.
        Dim texteRemise As String = (If(dgvPanier.Rows(e.RowIndex).Cells(e.ColumnIndex).Value,
                                         "0")).ToString().Trim().Replace(" ", "").Replace(".", ",")
        Dim remise As Decimal = 0
        Decimal.TryParse(texteRemise, Globalization.NumberStyles.Any,
                         Globalization.CultureInfo.GetCultureInfo("fr-FR"), remise)
        panier(e.RowIndex).Remise = Math.Max(remise, 0D)
        RecalculerMontantsLigne(e.RowIndex)
        ' The grid rebuild is deferred with BeginInvoke so the grid finishes its edit before its
        ' rows are cleared.
        BeginInvoke(New MethodInvoker(Sub() ActualiserPanier()))
    End Sub

    Private Function VerifierStockGlobal() As Boolean
        ' An empty cart fails without a message; ValiderVente reports the empty cart before
        ' calling this.
        If panier.Count = 0 Then Return False

        Try
            For Each ligne In panier
                ' Service lines are skipped; a product no longer found counts as stock 0 and
                ' fails.
                If ligne.EstService Then Continue For  ' pas de vérification stock
                Dim dtStock = DBConfig.ExecDataTable(
            "SELECT stock_actuel FROM produits WHERE id_produit = @id",
            DBConfig.P("@id", ligne.IdProduit))
                Dim stockCourant As Decimal = 0
                If dtStock.Rows.Count > 0 Then
                    stockCourant = Convert.ToDecimal(dtStock.Rows(0)("stock_actuel"))
                End If
                ' Stops at the first line short of stock, shows the figures and selects the first
                ' grid row whose name cell equals the product name.
                If stockCourant < ligne.Quantite Then
                    MessageBox.Show($"Stock insuffisant pour le produit : {ligne.NomProduit}{Environment.NewLine}" &
                                $"Quantité demandée : {ligne.Quantite:N0}{Environment.NewLine}" &
                                $"Stock disponible : {stockCourant:N0}",
                                "Erreur de stock", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    For i As Integer = 0 To dgvPanier.Rows.Count - 1
                        If dgvPanier.Rows(i).Cells(0).Value.ToString() = ligne.NomProduit Then
                            dgvPanier.ClearSelection()
                            dgvPanier.Rows(i).Selected = True
                            dgvPanier.FirstDisplayedScrollingRowIndex = i
                            Exit For
                        End If
                    Next
                    Return False
                End If
            Next
            Return True

        Catch ex As Exception
            MessageBox.Show("Erreur lors de la vérification globale des stocks: " & ex.Message,
                       "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function
    Private Sub btnEnregistrer_Click(sender As Object, e As EventArgs) Handles btnEnregistrer.Click
        If ValiderVente() Then EnregistrerVente()
    End Sub

    ''' <summary>
    ''' Checks run in order: empty cart, live stock, payment mode chosen, then the mode-specific
    ''' rules; the first failure returns False.
    ''' </summary>
    Private Function ValiderVente() As Boolean
        If panier.Count = 0 Then
            MessageBox.Show("Le panier est vide",
                           "Validation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        ' Ajout de la vérification de stock global avant validation
        If Not VerifierStockGlobal() Then Return False

        If cmbModePaiement.SelectedIndex = -1 Then
            MessageBox.Show("Veuillez sélectionner un mode de paiement",
                          "Validation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        If cmbModePaiement.Text = "Crédit" Then
            ' For credit, the result of ChoisirConditionsCredit decides alone, and the Mobile
            ' Money and cash checks below are not reached.
            Return ChoisirConditionsCredit()
        Else
            _estCredit = False
            _acompteCredit = 0
            _dateEcheanceCredit = Nothing
            _modePaiementAcompte = "espèces"
        End If

        If cmbModePaiement.Text = "Mobile Money" AndAlso String.IsNullOrWhiteSpace(txtNumeroMobileMoney.Text) Then
            MessageBox.Show("Veuillez saisir le numéro Mobile Money utilisé pour le paiement",
                           "Validation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtNumeroMobileMoney.Focus()
            Return False
        End If

        If cmbModePaiement.Text = "Espèces" Then
            ' _montantPercu comes from the last CalculerRendu run, so text that does not parse
            ' counts as 0 and is rejected here.
            If _montantPercu = 0 Then
                MessageBox.Show("Veuillez entrer un montant perçu valide",
                               "Validation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtMontantPercu.Focus()
                Return False
            End If
            If _montantPercu < _totalTTC Then
                ' A short cash payment is allowed only after the cashier confirms with Yes.
                If MessageBox.Show("Le montant perçu est inférieur au total. Voulez-vous quand même continuer?",
                                  "Validation", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Return False
                End If
            End If
        End If

        Return True
    End Function
End Class
