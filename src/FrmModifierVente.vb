Imports Microsoft.Data.Sqlite

''' <summary>
''' Modifies a saved sale, opened from the reports (frmRequetes → right-click → Modifier) once
''' ValiderVenteGerable has refused cancelled sales and sales with returns. The user can change a
''' line's quantity, remove a line, add a product and change the payment mode. Nothing is written
''' until Enregistrer, which saves everything in one transaction: stock comes back through the
''' lignes_facture triggers with an 'entree' movement, added lines go through
''' VenteCommun.InsererLigneFacture, then the totals, the global discount, the payment row and
''' solde_du are brought back in line. The dialog returns OK only after a successful save.
''' </summary>
Partial Public Class FrmModifierVente

    ''' <summary>Une ligne de la vente en cours de modification.</summary>
    Private Class LigneVente
        ' 0 = ligne ajoutée dans cet écran (pas encore en base).
        Public IdLigne As Integer
        ' Quantité enregistrée en base au chargement (0 pour une ligne ajoutée).
        Public QuantiteOrigine As Decimal
        Public Ligne As LignePanier
    End Class

    ' Valeurs stockées en base, dans l'ordre des libellés de cmbModePaiement.
    Private ReadOnly ModesBD() As String = {"espèces", "carte", "chèque", "virement", "mobile_money"}

    Private _numeroFacture As String
    Private _idFacture As Integer
    Private _estCredit As Boolean
    Private _statut As String
    ''' <summary>
    ''' Global discount as the sale screen applied it: the sum of the live lines minus the stored
    ''' montant_ttc. It is applied again, capped at the new subtotal, when the sale is saved.
    ''' </summary>
    Private _remiseGlobale As Decimal
    Private ReadOnly _lignes As New List(Of LigneVente)
    Private ReadOnly _lignesRetirees As New List(Of LigneVente)
    ' Vrai pendant le remplissage de la grille : les changements de cellule sont ignorés.
    Private _remplissage As Boolean

    ''' <summary>
    ''' False when the sale could not be loaded; the user has then already been told why and the
    ''' caller does not show the dialog.
    ''' </summary>
    Public ReadOnly Property ChargementOk As Boolean

    Public Sub New(numeroFacture As String)
        InitializeComponent()
        DgvHelper.AppliquerThemeClair(dgvLignes)
        _numeroFacture = numeroFacture
        ChargementOk = ChargerVente()
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    ' CHARGEMENT
    ' ══════════════════════════════════════════════════════════════════════════

    Private Function ChargerVente() As Boolean
        Try
            Dim dt = DBConfig.ExecDataTable(
                "SELECT f.id_facture, f.date_facture, f.mode_paiement, f.montant_ttc, f.statut, " &
                "       COALESCE(f.est_credit, 0) AS est_credit, " &
                "       TRIM(COALESCE(c.nom,'') || ' ' || COALESCE(c.prenom,'')) AS client " &
                "FROM factures f LEFT JOIN clients c ON c.id_client = f.id_client " &
                "WHERE f.numero_facture = @num AND f.is_deleted = 0",
                DBConfig.P("@num", _numeroFacture))
            If dt.Rows.Count = 0 Then
                MessageBox.Show("Facture introuvable ou supprimée : " & _numeroFacture, "Modifier la vente",
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            Dim f = dt.Rows(0)
            _idFacture = Convert.ToInt32(f("id_facture"))
            _estCredit = Convert.ToInt32(f("est_credit")) = 1
            _statut = f("statut").ToString()

            ' A line whose product row is gone keeps its stored values and counts as an article,
            ' as in SupprimerVenteSelectionnee.
            Dim dtL = DBConfig.ExecDataTable(
                "SELECT lf.id_ligne, lf.id_produit, COALESCE(p.code_produit,'') AS code_produit, " &
                "       COALESCE(p.nom_produit,'Produit supprimé') AS nom_produit, " &
                "       COALESCE(p.type_produit,'article') AS type_produit, " &
                "       lf.quantite, lf.prix_unitaire, lf.taux_tva, lf.montant_ht, lf.montant_tva, " &
                "       lf.montant_ttc, COALESCE(lf.remise,0) AS remise, " &
                "       COALESCE(lf.largeur,0) AS largeur, COALESCE(lf.hauteur,0) AS hauteur " &
                "FROM lignes_facture lf LEFT JOIN produits p ON p.id_produit = lf.id_produit " &
                "WHERE lf.id_facture = @id AND lf.is_deleted = 0 ORDER BY lf.id_ligne",
                DBConfig.P("@id", _idFacture))

            Dim sousTotal As Decimal = 0
            For Each r As DataRow In dtL.Rows
                Dim l As New LignePanier With {
                    .IdProduit = Convert.ToInt32(r("id_produit")),
                    .CodeProduit = r("code_produit").ToString(),
                    .NomProduit = r("nom_produit").ToString(),
                    .TypeProduit = r("type_produit").ToString(),
                    .Quantite = Convert.ToDecimal(r("quantite")),
                    .PrixUnitaire = Convert.ToDecimal(r("prix_unitaire")),
                    .TauxTVA = Convert.ToDecimal(r("taux_tva")),
                    .MontantHT = Convert.ToDecimal(r("montant_ht")),
                    .MontantTVA = Convert.ToDecimal(r("montant_tva")),
                    .MontantTTC = Convert.ToDecimal(r("montant_ttc")),
                    .Remise = Convert.ToDecimal(r("remise")),
                    .Largeur = Convert.ToDecimal(r("largeur")),
                    .Hauteur = Convert.ToDecimal(r("hauteur"))}
                sousTotal += l.MontantTTC
                _lignes.Add(New LigneVente With {.IdLigne = Convert.ToInt32(r("id_ligne")),
                                                 .QuantiteOrigine = l.Quantite, .Ligne = l})
            Next
            _remiseGlobale = Math.Max(0D, sousTotal - Convert.ToDecimal(f("montant_ttc")))

            ' An unknown stored mode leaves the first entry (Espèces) selected.
            cmbModePaiement.SelectedIndex = Math.Max(0, Array.IndexOf(ModesBD, f("mode_paiement").ToString()))
            lblTitrePrincipal.Text = "  ✏  Modifier la vente " & _numeroFacture
            lblInfoFacture.Text = f("date_facture").ToString() &
                                  If(f("client").ToString() <> "", "  —  " & f("client").ToString(), "") &
                                  If(_estCredit, "  —  Vente à crédit", "")
            AfficherLignes()
            Return True
        Catch ex As Exception
            MessageBox.Show("Erreur lors du chargement de la vente : " & ex.Message, "Erreur",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Private Sub AfficherLignes()
        _remplissage = True
        dgvLignes.Rows.Clear()
        For Each l In _lignes
            Dim i = dgvLignes.Rows.Add(l.Ligne.CodeProduit, l.Ligne.NomProduit, l.Ligne.Quantite,
                                       l.Ligne.PrixUnitaire, l.Ligne.Remise, l.Ligne.MontantTTC)
            dgvLignes.Rows(i).Tag = l
        Next
        _remplissage = False
        AfficherTotal()
    End Sub

    Private Sub AfficherTotal()
        Dim sousTotal As Decimal = _lignes.Sum(Function(l) l.Ligne.MontantTTC)
        Dim remise As Decimal = Math.Min(_remiseGlobale, sousTotal)
        Dim fr = Globalization.CultureInfo.CreateSpecificCulture("fr-FR")
        lblTotal.Text = If(remise > 0, $"Remise globale : {remise.ToString("N0", fr)} FCFA    ", "") &
                        $"Total TTC : {(sousTotal - remise).ToString("N0", fr)} FCFA"
    End Sub

    ' Même calcul que le panier de vente (FrmVente.RecalculerMontantsLigne).
    Private Sub RecalculerMontants(l As LignePanier)
        Dim montantBrut As Decimal = Math.Round(l.PrixUnitaire * l.Quantite, 2)
        l.Remise = Math.Min(Math.Max(l.Remise, 0D), montantBrut)
        l.MontantHT = montantBrut - l.Remise
        l.MontantTVA = Math.Round(l.MontantHT * (l.TauxTVA / 100D), 2)
        l.MontantTTC = l.MontantHT + l.MontantTVA
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    ' SAISIE
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub dgvLignes_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvLignes.CellValueChanged
        If _remplissage OrElse e.RowIndex < 0 OrElse e.ColumnIndex <> colQuantite.Index Then Return
        Dim row = dgvLignes.Rows(e.RowIndex)
        Dim l = DirectCast(row.Tag, LigneVente)
        Dim q As Decimal
        If row.Cells(colQuantite.Index).Value Is Nothing OrElse
           Not Decimal.TryParse(row.Cells(colQuantite.Index).Value.ToString(), q) OrElse q <= 0 Then
            MessageBox.Show("La quantité doit être supérieure à 0.", "Quantité invalide",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            q = l.Ligne.Quantite
        End If
        l.Ligne.Quantite = q
        RecalculerMontants(l.Ligne)
        _remplissage = True
        row.Cells(colQuantite.Index).Value = q
        row.Cells(colRemise.Index).Value = l.Ligne.Remise
        row.Cells(colTotal.Index).Value = l.Ligne.MontantTTC
        _remplissage = False
        AfficherTotal()
    End Sub

    Private Sub dgvLignes_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvLignes.DataError
        ' Texte non numérique dans la colonne quantité : la saisie est refusée sans exception.
        e.ThrowException = False
        MessageBox.Show("Saisissez une quantité numérique.", "Quantité invalide",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Private Sub btnRetirerLigne_Click(sender As Object, e As EventArgs) Handles btnRetirerLigne.Click
        If dgvLignes.CurrentRow Is Nothing Then Return
        If _lignes.Count = 1 Then
            MessageBox.Show("Une vente doit garder au moins une ligne." & vbCrLf &
                            "Pour l'annuler entièrement, utilisez « Supprimer la vente ».",
                            "Retirer la ligne", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Dim l = DirectCast(dgvLignes.CurrentRow.Tag, LigneVente)
        _lignes.Remove(l)
        ' A line added in this screen is simply dropped; a saved line is deleted on save.
        If l.IdLigne > 0 Then _lignesRetirees.Add(l)
        AfficherLignes()
    End Sub

    Private Sub btnAjouter_Click(sender As Object, e As EventArgs) Handles btnAjouter.Click
        ' Same lookup as the sale screen: exact code, then code or name, with the register's
        ' category filter.
        Dim row = VenteCommun.RechercherProduitPourSaisie(Me, txtProduit.Text)
        If row Is Nothing Then Return
        Dim typeProd As String = If(row.IsNull("type_produit"), "article", row("type_produit").ToString())

        Dim ligne As LignePanier
        If typeProd = "service_m2" Then
            ' Surface service: the dimensions dialog builds the line, as in the sale screen.
            ligne = VenteCommun.DemanderLigneServiceM2(Me, row)
            If ligne Is Nothing Then Return
        Else
            If typeProd = "article" AndAlso nudQuantite.Value > Convert.ToDecimal(row("stock_actuel")) Then
                MessageBox.Show($"Stock insuffisant. Quantité disponible : {Convert.ToDecimal(row("stock_actuel")):N0}",
                                "Stock insuffisant", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            ligne = New LignePanier With {
                .IdProduit = Convert.ToInt32(row("id_produit")),
                .CodeProduit = row("code_produit").ToString(),
                .NomProduit = row("nom_produit").ToString(),
                .TypeProduit = typeProd,
                .Quantite = nudQuantite.Value,
                .PrixUnitaire = Convert.ToDecimal(row("prix_vente")),
                .TauxTVA = Convert.ToDecimal(row("taux_tva"))}
            RecalculerMontants(ligne)
        End If
        _lignes.Add(New LigneVente With {.IdLigne = 0, .QuantiteOrigine = 0, .Ligne = ligne})
        AfficherLignes()
        txtProduit.Clear()
        nudQuantite.Value = 1
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    ' ENREGISTREMENT
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub btnEnregistrer_Click(sender As Object, e As EventArgs) Handles btnEnregistrer.Click
        dgvLignes.EndEdit()
        Dim idUser As Integer = SessionMananger.CurrentUser.UserId
        Dim modeBD As String = ModesBD(Math.Max(0, cmbModePaiement.SelectedIndex))
        Dim raison As String = "Modification vente — Facture " & _numeroFacture

        Try
            Using cn = LocalDB.OpenConnection()
                Using tx = cn.BeginTransaction()
                    Try
                        ' 1) lignes retirées : toute la quantité revient en stock
                        For Each l In _lignesRetirees
                            JournaliserStock(cn, tx, l.Ligne, l.QuantiteOrigine, raison, idUser)
                            SupprimerLigne(cn, tx, l.IdLigne)
                        Next

                        ' 2) quantités modifiées : la ligne est remplacée. trg_stock_restauration
                        '    rend l'ancienne quantité, trg_stock_sortie retire la nouvelle, et un
                        '    seul mouvement journalise la différence.
                        For Each l In _lignes.Where(Function(x) x.IdLigne > 0 AndAlso x.Ligne.Quantite <> x.QuantiteOrigine)
                            JournaliserStock(cn, tx, l.Ligne, l.QuantiteOrigine - l.Ligne.Quantite, raison, idUser)
                            SupprimerLigne(cn, tx, l.IdLigne)
                            InsererLigneRemplacement(cn, tx, l.Ligne)
                        Next

                        ' 3) lignes ajoutées : même chemin que l'écran de vente
                        For Each l In _lignes.Where(Function(x) x.IdLigne = 0)
                            VenteCommun.InsererLigneFacture(cn, tx, _idFacture, l.Ligne, idUser)
                        Next

                        ' 4) totaux + remise globale (comme FrmVente après le recalcul des
                        '    triggers) + mode de paiement
                        Dim ht, tva, ttc, remisesLignes As Decimal
                        Using cmd As New SqliteCommand(
                            "SELECT COALESCE(SUM(montant_ht),0), COALESCE(SUM(montant_tva),0), " &
                            "       COALESCE(SUM(montant_ttc),0), COALESCE(SUM(remise),0) " &
                            "FROM lignes_facture WHERE id_facture = @id AND is_deleted = 0", cn, tx)
                            cmd.Parameters.AddWithValue("@id", _idFacture)
                            Using rd = cmd.ExecuteReader()
                                rd.Read()
                                ht = CDec(rd.GetDouble(0)) : tva = CDec(rd.GetDouble(1))
                                ttc = CDec(rd.GetDouble(2)) : remisesLignes = CDec(rd.GetDouble(3))
                            End Using
                        End Using
                        Dim remiseGlobale As Decimal = Math.Min(_remiseGlobale, ttc)
                        Dim total As Decimal = ttc - remiseGlobale

                        ' 5) paiement : une vente au comptant est payée en entier, son paiement
                        '    suit le nouveau total (en espèces, le montant perçu est gardé s'il
                        '    suffit et la monnaie rendue est recalculée). À crédit, seul le mode
                        '    de l'acompte change.
                        Using cmd As New SqliteCommand(
                            If(_estCredit,
                               "UPDATE paiements SET mode_paiement = @mode WHERE id_facture = @id AND is_deleted = 0",
                               "UPDATE paiements SET montant = @total, mode_paiement = @mode, " &
                               "  montant_percu = CASE WHEN @mode = 'espèces' THEN MAX(COALESCE(montant_percu,0), @total) ELSE @total END, " &
                               "  montant_rendu = CASE WHEN @mode = 'espèces' THEN MAX(COALESCE(montant_percu,0), @total) - @total ELSE 0 END " &
                               "WHERE id_facture = @id AND is_deleted = 0"), cn, tx)
                            cmd.Parameters.AddWithValue("@mode", modeBD)
                            ' Passed as a Double: a Decimal is bound as text, which MAX() would
                            ' rank above any number.
                            cmd.Parameters.AddWithValue("@total", CDbl(total))
                            cmd.Parameters.AddWithValue("@id", _idFacture)
                            cmd.ExecuteNonQuery()
                        End Using

                        ' Solde dû d'une vente à crédit : total moins acompte et versements.
                        Dim soldeDu As Decimal = 0
                        Dim statut As String = _statut
                        If _estCredit Then
                            Using cmd As New SqliteCommand(
                                "SELECT (SELECT COALESCE(SUM(montant),0) FROM paiements WHERE id_facture = @id AND is_deleted = 0) + " &
                                "       (SELECT COALESCE(SUM(montant),0) FROM versements_credit WHERE id_facture = @id AND is_deleted = 0)",
                                cn, tx)
                                cmd.Parameters.AddWithValue("@id", _idFacture)
                                soldeDu = Math.Max(0D, total - Convert.ToDecimal(cmd.ExecuteScalar()))
                            End Using
                            statut = If(soldeDu > 0, "validée", "payée")
                        End If

                        Using cmd As New SqliteCommand(
                            "UPDATE factures SET montant_ht = @ht, montant_tva = @tva, montant_ttc = @ttc, " &
                            "       remise = @remise, mode_paiement = @mode, solde_du = @solde, statut = @statut, " &
                            "       notes = COALESCE(notes,'') || @note, " &
                            "       last_modified = strftime('%Y-%m-%dT%H:%M:%f','now') " &
                            "WHERE id_facture = @id", cn, tx)
                            cmd.Parameters.AddWithValue("@ht", ht)
                            cmd.Parameters.AddWithValue("@tva", tva)
                            cmd.Parameters.AddWithValue("@ttc", total)
                            cmd.Parameters.AddWithValue("@remise", remisesLignes + remiseGlobale)
                            cmd.Parameters.AddWithValue("@mode", modeBD)
                            cmd.Parameters.AddWithValue("@solde", soldeDu)
                            cmd.Parameters.AddWithValue("@statut", statut)
                            cmd.Parameters.AddWithValue("@note", vbCrLf & "Modifiée par " & SessionMananger.CurrentUser.Username &
                                                        " le " & DateTime.Now.ToString("dd/MM/yyyy HH:mm"))
                            cmd.Parameters.AddWithValue("@id", _idFacture)
                            cmd.ExecuteNonQuery()
                        End Using

                        tx.Commit()
                    Catch
                        Try : tx.Rollback() : Catch : End Try
                        Throw
                    End Try
                End Using
            End Using

            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            MessageBox.Show("Erreur lors de l'enregistrement : " & ex.Message, "Erreur",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Logs the stock movement of an article line: a positive quantity comes back ('entree'), a
    ''' negative one goes out ('sortie'). The triggers change stock_actuel themselves; services have
    ''' no stock and log nothing. Going out beyond the stock is refused, as in the sale screen.
    ''' </summary>
    Private Sub JournaliserStock(cn As SqliteConnection, tx As SqliteTransaction, ligne As LignePanier,
                                 quantite As Decimal, raison As String, idUser As Integer)
        If ligne.TypeProduit <> "article" OrElse quantite = 0 Then Return
        Dim avant As Decimal = 0
        Using cmd As New SqliteCommand("SELECT stock_actuel FROM produits WHERE id_produit = @id", cn, tx)
            cmd.Parameters.AddWithValue("@id", ligne.IdProduit)
            Dim v = cmd.ExecuteScalar()
            If v IsNot Nothing AndAlso v IsNot DBNull.Value Then avant = Convert.ToDecimal(v)
        End Using
        If quantite < 0 AndAlso -quantite > avant Then
            Throw New InvalidOperationException($"Stock insuffisant pour « {ligne.NomProduit} » : {avant:N2} disponible(s).")
        End If
        Using cmd As New SqliteCommand(
            "INSERT INTO mouvements_stock " &
            "  (id_produit, type_mouvement, quantite, quantite_avant, quantite_apres, id_facture, id_utilisateur, raison) " &
            "VALUES (@idp, @type, @qte, @avant, @apres, @idf, @idu, @raison)", cn, tx)
            cmd.Parameters.AddWithValue("@idp", ligne.IdProduit)
            cmd.Parameters.AddWithValue("@type", If(quantite > 0, "entree", "sortie"))
            cmd.Parameters.AddWithValue("@qte", Math.Abs(quantite))
            cmd.Parameters.AddWithValue("@avant", avant)
            cmd.Parameters.AddWithValue("@apres", avant + quantite)
            cmd.Parameters.AddWithValue("@idf", _idFacture)
            cmd.Parameters.AddWithValue("@idu", idUser)
            cmd.Parameters.AddWithValue("@raison", raison)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' Suppression logique : trg_stock_restauration remet la quantité en stock et recalcule les totaux.
    Private Sub SupprimerLigne(cn As SqliteConnection, tx As SqliteTransaction, idLigne As Integer)
        Using cmd As New SqliteCommand(
            "UPDATE lignes_facture SET is_deleted = 1, last_modified = strftime('%Y-%m-%dT%H:%M:%f','now') " &
            "WHERE id_ligne = @id", cn, tx)
            cmd.Parameters.AddWithValue("@id", idLigne)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' Nouvelle ligne à la quantité modifiée : trg_stock_sortie retire cette quantité du stock.
    Private Sub InsererLigneRemplacement(cn As SqliteConnection, tx As SqliteTransaction, ligne As LignePanier)
        Using cmd As New SqliteCommand(
            "INSERT INTO lignes_facture " &
            "(id_facture, id_produit, quantite, prix_unitaire, taux_tva, montant_ht, montant_tva, montant_ttc, remise, largeur, hauteur) " &
            "VALUES (@facture, @produit, @qte, @prix, @tva, @ht, @tva_montant, @ttc, @remise, @largeur, @hauteur)", cn, tx)
            cmd.Parameters.AddWithValue("@facture", _idFacture)
            cmd.Parameters.AddWithValue("@produit", ligne.IdProduit)
            cmd.Parameters.AddWithValue("@qte", ligne.Quantite)
            cmd.Parameters.AddWithValue("@prix", ligne.PrixUnitaire)
            cmd.Parameters.AddWithValue("@tva", ligne.TauxTVA)
            cmd.Parameters.AddWithValue("@ht", ligne.MontantHT)
            cmd.Parameters.AddWithValue("@tva_montant", ligne.MontantTVA)
            cmd.Parameters.AddWithValue("@ttc", ligne.MontantTTC)
            cmd.Parameters.AddWithValue("@remise", ligne.Remise)
            cmd.Parameters.AddWithValue("@largeur", If(ligne.Largeur > 0, CType(ligne.Largeur, Object), DBNull.Value))
            cmd.Parameters.AddWithValue("@hauteur", If(ligne.Hauteur > 0, CType(ligne.Hauteur, Object), DBNull.Value))
            cmd.ExecuteNonQuery()
        End Using
    End Sub

End Class
