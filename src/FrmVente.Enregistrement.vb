Imports Microsoft.Data.Sqlite

Partial Public Class FrmVente
    Inherits System.Windows.Forms.Form

    ' Variables pour stocker les données de vente

    ' Totaux et montants de paiement (calculés à l'enregistrement)

    ' Conditions d'une vente à crédit

    ' Capture les conditions d’une vente à crédit : acompte et échéance
    ' optionnelle. Retourne True si le patron confirme, False s’il annule
    ' (la vente n’est alors pas enregistrée).
    Private Function ChoisirConditionsCredit() As Boolean
        ' A credit sale needs a saved customer: no customer, or an Id of 0 or less, stops here
        ' before the dialog opens, and returning False means the sale is not stored.
        If clientActuel Is Nothing OrElse clientActuel.Id <= 0 Then
            MessageBox.Show("Sélectionnez un client pour une vente à crédit.",
                            "Vente à crédit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        ' A limit of zero or less is treated as no credit allowed for this customer.
        If clientActuel.PlafondCredit <= 0 Then
            MessageBox.Show("Ce client n'a pas de plafond de crédit configuré.",
                            "Vente à crédit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        ' Encours actuel du client (hors la facture en cours, pas encore enregistrée)
        Dim encoursActuel As Decimal = 0D
        ' Outstanding balance is the sum of solde_du over the customer's non-deleted invoices that
        ' still owe something; COALESCE gives 0 when there are none, and any error in the query
        ' cancels the credit sale.
        Try
            Dim dtE = DBConfig.ExecDataTable(
                "SELECT COALESCE(SUM(solde_du),0) AS encours FROM factures " &
                "WHERE id_client = @id AND is_deleted = 0 AND solde_du > 0",
                DBConfig.P("@id", clientActuel.Id))
            If dtE.Rows.Count > 0 Then encoursActuel = Convert.ToDecimal(dtE.Rows(0)("encours"))
        Catch ex As Exception
            MessageBox.Show("Impossible de lire l'encours du client : " & ex.Message,
                            "Vente à crédit", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        ' The result starts unconfirmed and only the Validate handler replaces it, so leaving by
        ' Cancel, Escape or the window's close box makes the function return False.
        Dim resultat As (Confirme As Boolean, Acompte As Decimal, ModePaiement As String,
                         DateEcheance As Date?) = (False, 0D, "espèces", Nothing)
        ' The dialog is built entirely in code and disposed by Using once ShowDialog returns; the
        ' handlers below capture its controls, the outstanding balance and the form fields by
        ' closure.
        Using form As New Form()
            form.Text = "Conditions de la vente à crédit — ZalriVel"
            form.ClientSize = New Size(432, 374)
            form.FormBorderStyle = FormBorderStyle.FixedDialog
            form.StartPosition = FormStartPosition.CenterParent
            form.MaximizeBox = False
            form.MinimizeBox = False

            Dim police As New Font("Segoe UI", 10, FontStyle.Bold)
            Dim polRegular As New Font("Segoe UI", 9)
            ' Amounts in the dialog use N0 with fr-FR: no decimal places and French digit
            ' grouping.
            Dim formatME = System.Globalization.CultureInfo.CreateSpecificCulture("fr-FR")

            Dim lblCl As New Label() With {
                .Text = "Client : " & clientActuel.LibelleClient,
                .Location = New Point(16, 14), .AutoSize = True, .Font = police}
            Dim lblTotal As New Label() With {
                .Text = "Total de la vente : " & _totalTTC.ToString("N0", formatME) & " FCFA",
                .Location = New Point(16, 44), .AutoSize = True, .Font = polRegular}
            Dim lblEncours As New Label() With {
                .Text = "Encours actuel : " & encoursActuel.ToString("N0", formatME) & " FCFA",
                .Location = New Point(16, 68), .AutoSize = True, .Font = polRegular}
            Dim lblPlafond As New Label() With {
                .Text = "Plafond de crédit : " & clientActuel.PlafondCredit.ToString("N0", formatME) & " FCFA",
                .Location = New Point(16, 92), .AutoSize = True, .Font = polRegular}

            ' Ligne 1 : Acompte
            Dim lblAcompte As New Label() With {
                .Text = "Acompte versé (FCFA) :",
                .Location = New Point(16, 132), .AutoSize = True, .Font = polRegular}
            ' Starts at 0, meaning the whole total goes on credit; the TextChanged handler is
            ' attached later, so the information label stays empty until the amount is edited.
            Dim txtAcompte As New TextBox() With {
                .Text = "0", .Location = New Point(220, 128), .Size = New Size(180, 24),
                .Font = polRegular, .TextAlign = HorizontalAlignment.Right}

            ' Ligne 2 : Mode de paiement pour l’acompte
            Dim lblMode As New Label() With {
                .Text = "Mode de règlement de l'acompte :",
                .Location = New Point(16, 168), .AutoSize = True, .Font = polRegular}
            ' Created disabled with the first item selected, and nothing in this method enables
            ' it, so the mode read on Validate is that first item, lowercased.
            Dim cmbMode As New ComboBox() With {
                .Location = New Point(220, 164), .Size = New Size(180, 24),
                .Font = polRegular, .DropDownStyle = ComboBoxStyle.DropDownList, .Enabled = False}
            cmbMode.Items.AddRange(New Object() {"Espèces", "Carte bancaire", "Chèque", "Virement"})
            cmbMode.SelectedIndex = 0

            ' Ligne 3 : Échéance (case facultative + sélecteur)
            Dim chkEcheance As New CheckBox() With {
                .Text = "Définir une échéance de remboursement",
                .Location = New Point(16, 204), .AutoSize = True, .Font = polRegular}
            ' Defaults to 30 days from now and stays disabled until the checkbox is ticked; its
            ' value is only used when the box is checked.
            Dim dtpEcheance As New DateTimePicker() With {
                .Location = New Point(36, 228), .Size = New Size(180, 24),
                .Font = polRegular, .Format = DateTimePickerFormat.Short,
                .Enabled = False, .Value = Date.Now.AddDays(30)}

            ' Zone d'information
            Dim lblInfo As New Label() With {
                .Text = "", .Location = New Point(16, 264), .Size = New Size(390, 50),
                .Font = polRegular, .ForeColor = Color.Firebrick}

            AddHandler txtAcompte.KeyPress, Sub(sender As Object, e As KeyPressEventArgs)
                                                ' Only digits, comma and backspace (character 8) get
                                                ' through; any other key press is marked handled and
                                                ' discarded, and amounts are parsed by
                                                ' Formatage.LireMontant.
                                                If Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> ","c AndAlso e.KeyChar <> ChrW(8) Then
                                                    e.Handled = True
                                                End If
                                            End Sub
            ' Live preview: projected outstanding = current outstanding + max(0, total − deposit).
            ' With outstanding 200 000, total 150 000, limit 250 000 and deposit 50 000 it gives
            ' 300 000, over by 50 000, in red; a deposit of 100 000 gives 250 000 and 0 remaining,
            ' in green.
            AddHandler txtAcompte.TextChanged, Sub()
                                                   Dim a As Decimal = Formatage.LireMontant(txtAcompte.Text)
                                                   Dim soldeDu As Decimal = Math.Max(0D, _totalTTC - a)
                                                   Dim encoursProjete As Decimal = encoursActuel + soldeDu
                                                   Dim restant As Decimal = clientActuel.PlafondCredit - encoursProjete
                                                   ' Reaching the limit exactly counts as within it;
                                                   ' only a strictly higher projection shows the red
                                                   ' warning.
                                                   If encoursProjete > clientActuel.PlafondCredit Then
                                                       lblInfo.ForeColor = Color.Firebrick
                                                       lblInfo.Text = "Attention : après cette vente, l'encours du client (" &
                                                           encoursProjete.ToString("N0", formatME) & " FCFA) dépassera son plafond de " &
                                                           (-restant).ToString("N0", formatME) & " FCFA." & Environment.NewLine &
                                                           "Cela peut être accepté uniquement avec l'accord de la direction (crédit de confiance)."
                                                   Else
                                                       lblInfo.ForeColor = Color.DarkGreen
                                                       lblInfo.Text = "Restant autorisé sur ce client : " & restant.ToString("N0", formatME) &
                                                                      " FCFA (plafond : " & clientActuel.PlafondCredit.ToString("N0", formatME) & " FCFA)."
                                                   End If
                                               End Sub
            ' The date picker is usable only while the box is checked, matching the rule that the
            ' date is read only when checked.
            AddHandler chkEcheance.CheckedChanged, Sub() dtpEcheance.Enabled = chkEcheance.Checked

            Dim btnVal As New Button() With {
                .Text = "Valider »", .Location = New Point(228, 324), .Size = New Size(90, 30)}
            Dim btnAnn As New Button() With {
                .Text = "Annuler", .DialogResult = DialogResult.Cancel, .Location = New Point(326, 324), .Size = New Size(80, 30)}
            ' Validate checks in this order: projected outstanding against the limit, then a
            ' negative deposit, then a deposit above the total; each failure shows a warning and
            ' returns, leaving the dialog open for correction.
            AddHandler btnVal.Click, Sub()
                                         Dim a As Decimal = Formatage.LireMontant(txtAcompte.Text)
                                         ' L'encours total ne peut pas dépasser le plafond
                                         If (encoursActuel + Math.Max(0D, _totalTTC - a)) > clientActuel.PlafondCredit Then
                                             MessageBox.Show("L'encours total dépasserait le plafond de crédit du client. Veuillez revoir l'acompte versé.",
                                                             "Vente à crédit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                             Return
                                         End If
                                         If a < 0 Then
                                             MessageBox.Show("L'acompte ne peut pas être négatif.",
                                                             "Vente à crédit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                             Return
                                         End If
                                         ' A deposit equal to the total passes, leaves nothing
                                         ' due, and later makes EnregistrerPaiement mark the
                                         ' invoice paid.
                                         If a > _totalTTC Then
                                             MessageBox.Show("L'acompte ne peut pas dépasser le total de la vente.",
                                                             "Vente à crédit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                             Return
                                         End If
                                         ' The cast makes both branches Date? so an unchecked box
                                         ' yields Nothing rather than a default date.
                                         Dim d As Date? = If(chkEcheance.Checked, dtpEcheance.Value, CType(Nothing, Date?))
                                         ' The only place the result is confirmed; setting
                                         ' DialogResult and closing ends ShowDialog.
                                         resultat = (True, a, cmbMode.Text.ToLower(), d)
                                         form.DialogResult = DialogResult.OK
                                         form.Close()
                                     End Sub
            ' Cancel carries DialogResult.Cancel and is the CancelButton, so it and Escape close
            ' the form without touching the result.
            form.CancelButton = btnAnn

            form.Controls.AddRange(New Control() {lblCl, lblTotal, lblEncours, lblPlafond,
                                                 lblAcompte, txtAcompte, lblMode, cmbMode,
                                                 chkEcheance, dtpEcheance, lblInfo, btnVal, btnAnn})
            AddHandler form.Disposed, Sub()
                                          police.Dispose()
                                          polRegular.Dispose()
                                      End Sub
            form.ShowDialog()
        End Using

        ' Credit terms are written to the form fields only on confirmation; CreerFacture,
        ' EnregistrerPaiement and both printouts read them afterwards.
        If Not resultat.Confirme Then Return False
        _estCredit = True
        _acompteCredit = resultat.Acompte
        _dateEcheanceCredit = resultat.DateEcheance
        _modePaiementAcompte = resultat.ModePaiement.ToLower()
        Return True
    End Function

    '====================================
    ' ENREGISTREMENT DE LA VENTE
    '====================================

    Private Sub EnregistrerVente()
        Dim idFacture As Integer = 0
        Dim numeroFacture As String = ""

        ' All inserts and updates for one sale share one connection and one transaction; any
        ' exception rolls everything back and is rethrown to the outer catch, which only shows the
        ' message, so no partial invoice is kept and the cart is not cleared.
        Try
            Using cn = LocalDB.OpenConnection()
                Using tx = cn.BeginTransaction()
                    Try
                        ' 1. Créer la facture principale
                        idFacture = CreerFacture(cn, tx)

                        ' 2. Récupérer le numéro de facture
                        numeroFacture = ObtenirNumeroFacture(cn, tx, idFacture)

                        ' 3. Ajouter les lignes de facture
                        For Each ligne In panier
                            ' Each cart line is inserted against the new invoice id, inside the
                            ' same transaction.
                            AjouterLigneFacture(cn, tx, idFacture, ligne)
                        Next

                        ' 4. Calculer la remise totale
                        Dim remiseTotale As Decimal = 0
                        ' Line discounts and line incl.-tax amounts are summed over the cart; the
                        ' summed amount is the cap for the global discount.
                        Dim sousTotal As Decimal = 0

                        For Each ligne In panier
                            remiseTotale += ligne.Remise
                            sousTotal += ligne.MontantTTC
                        Next

                        ' Appliquer la remise globale
                        Dim remiseGlobale As Decimal = LireRemiseGlobale()
                        ' The global discount never exceeds the cart subtotal: with a subtotal of
                        ' 40 000 and a global discount of 50 000, 40 000 is applied.
                        Dim remiseGlobaleReelle As Decimal = Math.Min(remiseGlobale, sousTotal)

                        ' La remise totale = remises lignes + remise globale
                        Dim remiseTotaleAvecGlobale As Decimal = remiseTotale + remiseGlobaleReelle

                        ' 5. Mettre à jour la facture avec les remises
                        Using cmd = New SqliteCommand("UPDATE factures SET remise = @remise, montant_ttc = montant_ttc - @remiseGlobale WHERE id_facture = @id", cn, tx)
                            ' remise records line discounts plus the applied global discount,
                            ' while only the global part is taken off montant_ttc as it stands on
                            ' the row.
                            cmd.Parameters.AddWithValue("@remise", remiseTotaleAvecGlobale)
                            cmd.Parameters.AddWithValue("@remiseGlobale", remiseGlobaleReelle)
                            cmd.Parameters.AddWithValue("@id", idFacture)
                            cmd.ExecuteNonQuery()
                        End Using

                        ' 6. Enregistrer le paiement
                        EnregistrerPaiement(cn, tx, idFacture)

                        ' Commit runs only after the payment step, so the invoice, its lines, its
                        ' discounts and its payment data are saved together or not at all.
                        tx.Commit()

                    Catch ex As Exception
                        Try
                            ' Rollback errors are swallowed so that the exception rethrown is the
                            ' one that caused the failure.
                            tx.Rollback()
                        Catch
                        End Try
                        Throw
                    End Try
                End Using
            End Using

            MessageBox.Show($"Vente enregistrée avec succès!" & vbCrLf &
                          $"Facture: {numeroFacture}",
                          "Succès", MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' Proposer l’impression
            Dim reponse = MessageBox.Show("Voulez-vous imprimer un document ?",
                                        "Impression", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' Printing runs before NouvelleVente because both printouts read panier, the totals
            ' and the credit fields still held by the form.
            If reponse = DialogResult.Yes Then
                ChoisirEtImprimer(idFacture, numeroFacture)
            End If

            ' Nettoyer pour une nouvelle vente
            NouvelleVente()

        Catch ex As Exception
            ' Reached by any failure of the save, including a rolled-back transaction; in that
            ' case the confirmation, printing and reset are skipped.
            MessageBox.Show("Erreur détectée : " & ex.Message,
                          "Débogage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '====================================
    ' FONCTIONS UTILITAIRES VENTE
    '====================================

    Private Function ModePaiementVersBD(libelle As String) As String
        ' "Mobile Money" maps to mobile_money and "Carte bancaire" to carte; any other label is
        ' just lowercased, so "Espèces" is stored as "espèces".
        If libelle = "Mobile Money" Then
            Return "mobile_money"
        Else
            Return libelle.ToLower().Replace("carte bancaire", "carte")
        End If
    End Function

    ''' <summary>
    ''' Returns Object so it can hand DBNull.Value straight to a SQL parameter; the printouts turn
    ''' DBNull back into an empty string.
    ''' </summary>
    Private Function ReferencePaiement() As Object
        If cmbModePaiement.Text = "Mobile Money" Then
            Dim numeroMobile As String = txtNumeroMobileMoney.Text.Trim()
            Dim reference As String = txtReference.Text.Trim()

            ' For Mobile Money the trimmed number is used alone, or joined to the trimmed
            ' reference with a dash when a reference was entered.
            If String.IsNullOrEmpty(reference) Then
                Return numeroMobile
            Else
                Return $"{numeroMobile} — {reference}"
            End If
        ElseIf String.IsNullOrEmpty(txtReference.Text) Then
            ' For other modes an empty reference is stored as NULL and any other text is stored as
            ' typed, without trimming.
            Return DBNull.Value
        Else
            Return txtReference.Text
        End If
    End Function

    Private Function GenererNumeroFacture(cn As SqliteConnection, tx As SqliteTransaction) As String
        Return VenteCommun.GenererNumeroFacture(cn, tx)
    End Function

    '====================================
    ' ENREGISTREMENT EN BASE DE DONNÉES
    '====================================

    Private Function CreerFacture(cn As SqliteConnection, tx As SqliteTransaction) As Integer
        ' The invoice number is generated inside the same transaction as the insert that uses it.
        Dim numeroFacture As String = GenererNumeroFacture(cn, tx)
        Dim modePaiementBD As String = If(_estCredit, _modePaiementAcompte, ModePaiementVersBD(cmbModePaiement.Text))
        ' Crédit : le solde restant dû = total - acompte versé
        Dim soldeDu As Decimal = If(_estCredit, Math.Max(0D, _totalTTC - _acompteCredit), 0D)

        ' Statut de travail automatique : si le panier contient au moins un
        ' service, la facture démarre à l'état 'commande' (livraison non signée).
        Dim aDuService As Boolean = panier.Any(Function(l) l.EstService)
        ' The cast to Object lets If return either the string or DBNull.Value; with no service in
        ' the cart statut_travail is NULL.
        Dim statutTravail As Object = If(aDuService, CType("commande", Object), DBNull.Value)

        ' The invoice starts as 'validée'; EnregistrerPaiement may raise it to 'payée'.
        ' datetime('now') is SQLite's current time in UTC.
        Dim sql As String = "INSERT INTO factures " &
                           "(numero_facture, id_client, id_utilisateur, mode_paiement, statut, date_facture, " &
                           "est_credit, solde_du, date_echeance, statut_travail, id_caisse) " &
                           "VALUES (@numero, @client, @utilisateur, @mode, 'validée', datetime('now'), " &
                           "        @estCredit, @soldeDu, @echeance, @statutTravail, @caisse)"

        Using cmd = New SqliteCommand(sql, cn, tx)
            cmd.Parameters.AddWithValue("@numero", numeroFacture)
            ' With no customer, or an Id of 0 or less, id_client is NULL, so a non-credit sale can
            ' be anonymous; credit sales have already required a customer.
            cmd.Parameters.AddWithValue("@client", If(clientActuel IsNot Nothing AndAlso clientActuel.Id > 0, clientActuel.Id, DBNull.Value))
            cmd.Parameters.AddWithValue("@utilisateur", utilisateurConnecte.UserId)
            cmd.Parameters.AddWithValue("@mode", modePaiementBD)
            cmd.Parameters.AddWithValue("@estCredit", If(_estCredit, 1, 0))
            cmd.Parameters.AddWithValue("@soldeDu", soldeDu)
            cmd.Parameters.AddWithValue("@echeance", If(_dateEcheanceCredit.HasValue, _dateEcheanceCredit.Value.ToString("yyyy-MM-dd"), CType(DBNull.Value, Object)))
            cmd.Parameters.AddWithValue("@statutTravail", statutTravail)
            cmd.Parameters.AddWithValue("@caisse", CaisseManager.IdCaissePourInsertion())
            cmd.ExecuteNonQuery()
        End Using

        ' last_insert_rowid is per connection, so reading it on the same connection right after
        ' the insert gives this invoice's id.
        Using cmd = New SqliteCommand("SELECT last_insert_rowid()", cn, tx)
            Return CInt(cmd.ExecuteScalar())
        End Using
    End Function

    Private Sub AjouterLigneFacture(cn As SqliteConnection, tx As SqliteTransaction, idFacture As Integer, ligne As LignePanier)
        VenteCommun.InsererLigneFacture(cn, tx, idFacture, ligne, utilisateurConnecte.UserId)
    End Sub

    ''' <summary>
    ''' The credit branch writes at most one payment row, for the deposit, and returns before the
    ''' normal path; the balance is recovered through receivables handling, not here.
    ''' </summary>
    Private Sub EnregistrerPaiement(cn As SqliteConnection, tx As SqliteTransaction, idFacture As Integer)
        If _estCredit Then
            ' Acompte versé à la vente (le cas échéant), puis facture laissée
            ' en statut 'validée' : le recouvrement se fait via la gestion des
            ' créances, pas par cette vente.
            If _acompteCredit > 0 Then
                ' For a deposit the amount received equals the deposit and change is 0; the
                ' reference is the raw text field, not ReferencePaiement.
                Using cmd = New SqliteCommand("INSERT INTO paiements " &
                                             "(id_facture, montant, mode_paiement, reference,  montant_percu, montant_rendu, date_paiement) " &
                                             "VALUES (@facture, @montant, @mode, @ref, @percu, 0, datetime('now'))", cn, tx)
                    cmd.Parameters.AddWithValue("@facture", idFacture)
                    cmd.Parameters.AddWithValue("@montant", _acompteCredit)
                    cmd.Parameters.AddWithValue("@mode", _modePaiementAcompte)
                    cmd.Parameters.AddWithValue("@ref", If(String.IsNullOrEmpty(txtReference.Text), CType(DBNull.Value, Object), txtReference.Text))
                    cmd.Parameters.AddWithValue("@percu", _acompteCredit)
                    cmd.ExecuteNonQuery()
                End Using
            End If
            ' Soldée intégralement d’entrée (acompte = total) : statut payée
            If Math.Max(0D, _totalTTC - _acompteCredit) <= 0 Then
                ' Same max(0, total − deposit) as CreerFacture's solde_du, so the 'payée' status
                ' and the stored zero balance agree.
                Using cmdSolde = New SqliteCommand("UPDATE factures SET statut = 'payée' WHERE id_facture = @id", cn, tx)
                    cmdSolde.Parameters.AddWithValue("@id", idFacture)
                    cmdSolde.ExecuteNonQuery()
                End Using
            End If
            Return
        End If

        ' Only the exact label "Espèces" counts as cash: it stores _montantPercu and _rendu as
        ' entered, while card, cheque, transfer or Mobile Money stores the total as received and 0
        ' as change.
        Dim especes As Boolean = (cmbModePaiement.Text = "Espèces")
        Dim montantPercu As Decimal = If(especes, _montantPercu, _totalTTC)
        Dim rendu As Decimal = If(especes, _rendu, 0D)

        Dim sql As String = "INSERT INTO paiements " &
                           "(id_facture, montant, mode_paiement, reference, " &
                           " montant_percu, montant_rendu, date_paiement) " &
                           "VALUES (@facture, @montant, @mode, @ref, " &
                           "        @percu, @rendu, datetime('now'))"

        Using cmd = New SqliteCommand(sql, cn, tx)
            cmd.Parameters.AddWithValue("@facture", idFacture)
            cmd.Parameters.AddWithValue("@montant", _totalTTC)
            cmd.Parameters.AddWithValue("@mode", ModePaiementVersBD(cmbModePaiement.Text))
            cmd.Parameters.AddWithValue("@ref", ReferencePaiement())
            cmd.Parameters.AddWithValue("@percu", montantPercu)
            cmd.Parameters.AddWithValue("@rendu", rendu)
            cmd.ExecuteNonQuery()
        End Using

        ' A non-credit sale is always fully paid, so after its single payment row the invoice
        ' moves to 'payée'.
        Using cmdSolde = New SqliteCommand("UPDATE factures SET statut = 'payée' WHERE id_facture = @id", cn, tx)
            cmdSolde.Parameters.AddWithValue("@id", idFacture)
            cmdSolde.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Reads back the number CreerFacture just stored, through the same transaction so the
    ''' uncommitted row is visible; the F- form is used only when no number is found.
    ''' </summary>
    Private Function ObtenirNumeroFacture(cn As SqliteConnection, tx As SqliteTransaction, idFacture As Integer) As String
        Using cmd = New SqliteCommand("SELECT numero_facture FROM factures WHERE id_facture = @id", cn, tx)
            cmd.Parameters.AddWithValue("@id", idFacture)
            Dim result = cmd.ExecuteScalar()
            If result IsNot Nothing AndAlso result IsNot DBNull.Value Then
                Return result.ToString()
            End If
        End Using
        Return "F-" & idFacture.ToString()
    End Function

    '====================================
    ' IMPRESSION
    '====================================

    Private Sub ChoisirEtImprimer(idFacture As Integer, numeroFacture As String)
        ' Nothing means the cashier cancelled, so nothing prints; any value other than "facture"
        ' or "bordereau" prints the receipt.
        Dim type = ChoisirTypeDocument()
        If type Is Nothing Then Return
        Select Case type
            Case "facture"
                ' The delivery slip reuses the A4 invoice form with ModeBordereau set.
                ImprimerFactureA4(idFacture, numeroFacture)
            Case "bordereau"
                ImprimerFactureA4(idFacture, numeroFacture, modeBordereau:=True)
            Case Else
                ImprimerTicket(idFacture, numeroFacture)
        End Select
    End Sub

    ' Demande au caissier quel document imprimer. Retourne "ticket", "facture",
    ' "bordereau" ou Nothing en cas d’annulation.
    Private Function ChoisirTypeDocument() As String
        Using form As New Form()
            form.Text = "Type de document — ZalriVel"
            form.Size = New Size(440, 280)
            form.FormBorderStyle = FormBorderStyle.FixedDialog
            form.StartPosition = FormStartPosition.CenterParent
            form.MaximizeBox = False
            form.MinimizeBox = False

            Dim police As New Font("Segoe UI", 10, FontStyle.Bold)
            Dim polRegular As New Font("Segoe UI", 9)

            Dim lblQuestion As New Label() With {
                .Text = "Quel type de document souhaitez-vous imprimer ?",
                .Location = New Point(16, 16), .AutoSize = True, .Font = police}

            ' The receipt is preselected, so confirming without a change returns "ticket".
            Dim radTicket As New RadioButton() With {
                .Text = "Ticket de caisse  (imprimante thermique — format étroit)",
                .Location = New Point(28, 56), .AutoSize = True, .Font = polRegular, .Checked = True}
            Dim radFacture As New RadioButton() With {
                .Text = "Facture A4  (imprimante bureau ou laser — format A4)",
                .Location = New Point(28, 88), .AutoSize = True, .Font = polRegular}
            Dim radBordereau As New RadioButton() With {
                .Text = "Bordereau de livraison  (format A4 — sans les prix)",
                .Location = New Point(28, 120), .AutoSize = True, .Font = polRegular}

            Dim btnOk As New Button() With {
                .Text = "Continuer »", .DialogResult = DialogResult.OK,
                .Location = New Point(240, 200), .Size = New Size(90, 30)}
            Dim btnAnn As New Button() With {
                .Text = "Annuler", .DialogResult = DialogResult.Cancel,
                .Location = New Point(338, 200), .Size = New Size(80, 30)}

            ' Enter and Escape answer the dialog; only OK goes on to read the radio buttons,
            ' checked in the order invoice, slip, then receipt by default.
            form.AcceptButton = btnOk
            form.CancelButton = btnAnn
            form.Controls.AddRange(New Control() {lblQuestion, radTicket, radFacture, radBordereau, btnOk, btnAnn})

            If form.ShowDialog() <> DialogResult.OK Then Return Nothing
            If radFacture.Checked Then Return "facture"
            If radBordereau.Checked Then Return "bordereau"
            Return "ticket"
        End Using
    End Function

    Private Sub ImprimerFactureA4(idFacture As Integer, numeroFacture As String, Optional modeBordereau As Boolean = False)
        Dim boutique = BoutiqueInfoModule.Charger()
        Using facture = New FrmFactureA4()
            facture.ModeBordereau = modeBordereau
            facture.InfosBoutique = boutique
            facture.InfosClient = clientActuel
            ' A new list is built from the cart, so the invoice form's list is separate from
            ' panier, which NouvelleVente resets afterwards.
            facture.LignesPanier = New List(Of LignePanier)(panier)
            facture.TotalHT = _totalHT
            facture.TotalTVA = _totalTVA
            facture.TotalTTC = _totalTTC

            ' Remise totale à afficher sur la facture
            Dim remiseTotale = LireRemiseGlobale()
            For Each ligne In panier
                remiseTotale += ligne.Remise
            Next
            facture.Remise = remiseTotale

            facture.ModePaiement = cmbModePaiement.Text
            Dim refValue = ReferencePaiement()
            facture.Reference = If(refValue Is DBNull.Value, "", CType(refValue, String))
            facture.NumeroFacture = numeroFacture
            facture.MontantPercu = _montantPercu
            facture.Rendu = _rendu
            facture.EstCredit = _estCredit
            ' Same balance formula as the solde_du written by CreerFacture.
            facture.SoldeDu = Math.Max(0D, _totalTTC - _acompteCredit)
            facture.DateEcheance = _dateEcheanceCredit

            facture.ShowDialog()
        End Using
    End Sub

    Private Sub ImprimerTicket(idFacture As Integer, numeroFacture As String)
        Dim boutique = BoutiqueInfoModule.Charger()
        Dim refValue = ReferencePaiement()
        Dim refStr As String = If(refValue Is DBNull.Value, "", CType(refValue, String))
        ' Receipt text is built from the form's in-memory totals, payment details, credit terms,
        ' global discount and reference, then handed to ImpressionHelper with the invoice number.
        Dim texte = ImpressionHelper.GenererTicketTexte(boutique, DateTime.Now, numeroFacture,
                                                         clientActuel, panier,
                                                         _totalHT, _totalTVA, _totalTTC,
                                                         cmbModePaiement.Text, _montantPercu, _rendu,
                                                         _estCredit, _acompteCredit, _dateEcheanceCredit,
                                                         LireRemiseGlobale(), refStr)
        ImpressionHelper.AfficherTicket(texte, numeroFacture)
    End Sub

    '====================================
    ' GESTION DES ÉVÉNEMENTS
    '====================================

    Private Sub btnNouvelleVente_Click(sender As Object, e As EventArgs) Handles btnNouvelleVente.Click
        ' Resets the screen for a new sale through the same routine called after a successful
        ' save.
        NouvelleVente()
    End Sub

    Private Sub btnRechercherProduit_Click(sender As Object, e As EventArgs) Handles btnRechercherProduit.Click
        RechercherProduit()
    End Sub

    ''' <summary>
    ''' Ouvre le QR Code du produit actuellement chargé dans le champ code.
    ''' L’image peut être sauvegardée depuis la fenêtre.
    ''' </summary>
    Private Sub btnQRCode_Click(sender As Object, e As EventArgs) Handles btnQRCode.Click
        ' Both a non-empty code and a Tag on the code field are required; otherwise only an
        ' information message is shown.
        If txtCodeProduit.Tag Is Nothing OrElse String.IsNullOrWhiteSpace(txtCodeProduit.Text) Then
            MessageBox.Show("Veuillez d'abord rechercher un produit.", "QR Code", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Using frm As New FrmQRCode()
            frm.CodeProduit = txtCodeProduit.Text.Trim()
            frm.NomProduit = txtNomProduit.Text.Trim()
            frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Preview from the current cart before it is saved: invoice id 0 and a placeholder number are
    ''' passed, and ChoisirEtImprimer itself writes nothing to the database.
    ''' </summary>
    Private Sub btnImprimer_Click(sender As Object, e As EventArgs) Handles btnImprimer.Click
        If panier.Count > 0 Then
            ChoisirEtImprimer(0, "APERÇU TEMPORAIRE")
        Else
            MessageBox.Show("Le panier est vide", "Impression", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub btnRechercherClient_Click(sender As Object, e As EventArgs) Handles btnRechercherClient.Click
        Using frm As New FrmRechercheClient()
            ' The current customer changes only when the search dialog returns OK.
            If frm.ShowDialog() = DialogResult.OK Then
                clientActuel = frm.ClientSelectionne
                AfficherClient()
            End If
        End Using
    End Sub

    Private Sub btnAjouterProduit_Click(sender As Object, e As EventArgs) Handles btnAjouterProduit.Click
        ' AjouterAuPanier runs only when the quantity check returns True; otherwise the cart is
        ' left as it is.
        If Not ValiderQuantiteSaisie() Then Return
        AjouterAuPanier()
    End Sub


End Class
