Imports System.Globalization
Imports Microsoft.Data.Sqlite

''' <summary>
''' Shared sales helpers for the invoice and quote screens: numbering, saving invoice lines with
''' their stock effects, and two modal dialogs that build or pick a product row. The numbering
''' functions and InsererLigneFacture run on the caller's open connection and transaction, so every
''' write for one invoice lands in that transaction. InsererLigneFacture sends services to
''' DecrementerConsommable and logs a product stock exit for everything else. Roll material is
''' worked out by MatiereRouleau, then NbExemplaires, then ConsommationLigne. The pre-sale warning
''' AvertissementConsommable and the real deduction both use that same path, and the dimensions
''' dialog calls MatiereRouleau for its live preview. The dialogs return a LignePanier or a DataRow,
''' or Nothing when the user cancels or no product matches.
''' </summary>
Public Module VenteCommun

    ' Locale française pour l'affichage des montants et quantités
    ' (séparateur décimal « , », groupement des milliers).
    Private ReadOnly CultureFr As CultureInfo = CultureInfo.CreateSpecificCulture("fr-FR")

    ' Génère un numéro de facture basé sur la date du jour : F + AAAAMMJJ + "-" + rang
    ' du jour sur 4 chiffres (ex. F20240115-0003), d'après le nombre de factures déjà
    ' émises ce jour-là.
    Public Function GenererNumeroFacture(cn As SqliteConnection, tx As SqliteTransaction) As String
        ' The prefix carries only today's date, so the rank restarts at 1 each day; the LIKE
        ' pattern prefix% matches every invoice number issued that day.
        Dim prefix = "F" & DateTime.Now.ToString("yyyyMMdd")
        ' The query returns the count plus one, so with two matching invoices already stored it
        ' yields 3. It runs inside the caller's transaction, so invoices inserted earlier in that
        ' transaction are counted too.
        Using cmd = New SqliteCommand("SELECT COALESCE(COUNT(*), 0) + 1 FROM factures WHERE numero_facture LIKE @p", cn, tx)
            cmd.Parameters.AddWithValue("@p", prefix & "%")
            Dim n = CInt(cmd.ExecuteScalar())
            ' D4 pads to at least four digits: rank 3 gives prefix-0003, while rank 12345 keeps
            ' all five digits.
            Return prefix & "-" & n.ToString("D4")
        End Using
    End Function

    ''' <summary>
    ''' Same scheme as invoice numbers, but the prefix holds only year and month, so quote ranks
    ''' restart each month as DEV-yyyyMM-0001, -0002 and so on.
    ''' </summary>
    Public Function GenererNumeroDevis(cn As SqliteConnection, tx As SqliteTransaction) As String
        Dim prefix = "DEV-" & DateTime.Now.ToString("yyyyMM")
        ' Counts quotes already numbered this month within the caller's transaction; the first
        ' quote of a month gets rank 1.
        Using cmd = New SqliteCommand("SELECT COALESCE(COUNT(*), 0) + 1 FROM devis WHERE numero_devis LIKE @p", cn, tx)
            cmd.Parameters.AddWithValue("@p", prefix & "%")
            Dim n = CInt(cmd.ExecuteScalar())
            Return prefix & "-" & n.ToString("D4")
        End Using
    End Function

    ' ============================================================================
    ' InsererLigneFacture — Enregistre une ligne de produit ET journalise la sortie
    ' de stock (ou la consommation du rouleau pour un service)
    ' Atomique : même transaction que la création de la facture
    ' ============================================================================
    Public Sub InsererLigneFacture(cn As SqliteConnection, tx As SqliteTransaction,
                                    idFacture As Integer, ligne As LignePanier, idUtilisateur As Integer)

        ' ── Étape 1 : Lire le stock AVANT d'insérer ────────────────────────
        ' Les services n'ont pas de stock propre : pas de lecture pour eux.
        Dim stockAvant As Decimal = 0
        ' Stock is read only for non-service lines. If the product row is missing or its stock is
        ' NULL, stockAvant stays 0 and the logged movement runs from 0 to minus the quantity.
        If Not ligne.EstService Then
            Using cmdStock As New SqliteCommand(
                "SELECT stock_actuel FROM produits WHERE id_produit = @id", cn, tx)
                cmdStock.Parameters.AddWithValue("@id", ligne.IdProduit)
                Dim result = cmdStock.ExecuteScalar()
                If result IsNot Nothing AndAlso result IsNot DBNull.Value Then
                    stockAvant = CDec(result)
                End If
            End Using
        End If

        ' ── Étape 2 : Insérer la ligne de facture ──────────────────────────
        ' Largeur/hauteur enregistrées (NULL si non renseignées).
        Dim sqlLF As String = "INSERT INTO lignes_facture " &
            "(id_facture, id_produit, quantite, prix_unitaire, taux_tva, " &
            " montant_ht, montant_tva, montant_ttc, remise, largeur, hauteur) " &
            "VALUES (@facture, @produit, @qte, @prix, @tva, @ht, @tva_montant, @ttc, @remise, @largeur, @hauteur)"
        ' Every command is created with cn and tx, so the line, the stock log and any consumable
        ' update commit or roll back with the invoice the caller is writing.
        Using cmdLF As New SqliteCommand(sqlLF, cn, tx)
            cmdLF.Parameters.AddWithValue("@facture", idFacture)
            cmdLF.Parameters.AddWithValue("@produit", ligne.IdProduit)
            cmdLF.Parameters.AddWithValue("@qte", ligne.Quantite)
            cmdLF.Parameters.AddWithValue("@prix", ligne.PrixUnitaire)
            cmdLF.Parameters.AddWithValue("@tva", ligne.TauxTVA)
            cmdLF.Parameters.AddWithValue("@ht", ligne.MontantHT)
            cmdLF.Parameters.AddWithValue("@tva_montant", ligne.MontantTVA)
            cmdLF.Parameters.AddWithValue("@ttc", ligne.MontantTTC)
            cmdLF.Parameters.AddWithValue("@remise", ligne.Remise)
            ' Zero or negative dimensions, as on ordinary articles, are stored as NULL rather than
            ' 0. The cast to Object lets the If choose between a Decimal and DBNull.
            cmdLF.Parameters.AddWithValue("@largeur", If(ligne.Largeur > 0, CType(ligne.Largeur, Object), DBNull.Value))
            cmdLF.Parameters.AddWithValue("@hauteur", If(ligne.Hauteur > 0, CType(ligne.Hauteur, Object), DBNull.Value))
            cmdLF.ExecuteNonQuery()
        End Using

        ' ── Étape 3 : Journaliser le mouvement de stock ────────────────────
        ' Un service consomme la matière du consommable rouleau lié au produit
        ' (multipliée par le % de chute), s'il y en a un.
        If ligne.EstService Then
            ' Services stop here: they get a consumable movement instead and never a
            ' mouvements_stock row.
            DecrementerConsommable(cn, tx, ligne, idFacture, idUtilisateur)
            Return
        End If

        ' The after-value is derived from the value read in step 1, not re-read: with 10 in stock
        ' and 3 sold, the log records 10 then 7. This method issues no UPDATE on produits.
        Dim stockApres As Decimal = stockAvant - ligne.Quantite

        Using cmdMvt As New SqliteCommand(
            "INSERT INTO mouvements_stock " &
            "  (id_produit, type_mouvement, quantite, quantite_avant, " &
            "   quantite_apres, id_facture, id_utilisateur, raison) " &
            "VALUES (@idp, 'sortie', @qte, @avant, @apres, @idf, @idu, @raison)", cn, tx)
            cmdMvt.Parameters.AddWithValue("@idp", ligne.IdProduit)
            cmdMvt.Parameters.AddWithValue("@qte", ligne.Quantite)
            cmdMvt.Parameters.AddWithValue("@avant", stockAvant)
            cmdMvt.Parameters.AddWithValue("@apres", stockApres)
            cmdMvt.Parameters.AddWithValue("@idf", idFacture)
            cmdMvt.Parameters.AddWithValue("@idu", idUtilisateur)
            ' The reason text embeds the numeric invoice id, not the generated invoice number.
            cmdMvt.Parameters.AddWithValue("@raison", "Vente — Facture " & idFacture.ToString())
            cmdMvt.ExecuteNonQuery()
        End Using
    End Sub

    ' ============================================================================
    ' MatiereRouleau — surface de matière réellement consommée sur un rouleau
    ' Item1 : surface (m²) ; Item2 : nombre de lés utilisés.
    '   - grand côté ≤ laize : pièce DEBOUT, 1 lé, surface = laize × petit côté
    '   - petit côté ≤ laize : pièce COUCHÉE, 1 lé, surface = laize × grand côté
    '   - sinon : débit en bandes (lés = plafond(côté ÷ laize)) sur l'axe qui
    '     consomme le moins de matière
    ' Si laize ou dimension non renseignée (≤ 0), repli sur largeur × hauteur.
    ' ============================================================================
    Public Function MatiereRouleau(w As Decimal, h As Decimal,
                                   laize As Decimal) As (Decimal, Integer)
        ' Fallback when the roll width or a dimension is missing: plain area with negative sides
        ' clamped to 0. For example, w = 2 and h = -1 gives 0 m² on one strip.
        If laize <= 0 OrElse w <= 0 OrElse h <= 0 Then
            Return (Math.Round(Math.Max(w, 0D) * Math.Max(h, 0D), 3), 1)
        End If
        ' Sorting the sides lets the checks below ignore which way round the job was entered.
        Dim petit As Decimal = Math.Min(w, h)
        Dim grand As Decimal = Math.Max(w, h)
        ' Example with laize 1.6: a 1.2 × 0.8 job fits upright and consumes the full width times
        ' the short side, 1.6 × 0.8 = 1.28 m².
        If grand <= laize Then
            ' Pièce debout : 1 lé, 1 seul petit côté consommé
            Return (Math.Round(laize * petit, 3), 1)
        End If
        ' Example with laize 1.6: a 3 × 1 job lies along the roll and consumes 1.6 × 3 = 4.8 m².
        ' The whole roll width is counted even where nothing is printed.
        If petit <= laize Then
            ' Pièce couchée : petit côté ≤ laize, débit en longueur sur 1 seul lé
            Return (Math.Round(laize * grand, 3), 1)
        End If
        ' Pièce plus large que la laize dans les deux sens : débit en bandes sur l'axe le moins coûteux
        Dim lesParLargeur As Integer = CInt(Math.Ceiling(w / laize))
        ' Both axes are tried. Strips cut across the width need ceiling(w / laize) strips of
        ' length h; the other way needs ceiling(h / laize) strips of length w.
        Dim couvertureLargeur As Decimal = lesParLargeur * laize * h
        Dim lesParHauteur As Integer = CInt(Math.Ceiling(h / laize))
        Dim couvertureHauteur As Decimal = lesParHauteur * laize * w
        ' Example with laize 1.6 and a 3 × 2 job: the width axis costs 2 × 1.6 × 2 = 6.4 m² and
        ' the height axis 2 × 1.6 × 3 = 9.6 m², so (6.4, 2) is returned. A tie favours the width
        ' axis.
        If couvertureLargeur <= couvertureHauteur Then
            Return (Math.Round(couvertureLargeur, 3), lesParLargeur)
        End If
        Return (Math.Round(couvertureHauteur, 3), lesParHauteur)
    End Function

    ' Nombre d'exemplaires d'une ligne service m² : Qté = nb × (largeur × hauteur).
    Private Function NbExemplaires(ligne As LignePanier) As Integer
        ' The stored quantity is total m² (width × height × copies, rounded to 3 decimals), so
        ' dividing by one copy's area gives back the copy count.
        Dim surface As Decimal = ligne.Largeur * ligne.Hauteur
        If surface <= 0 Then Return 1
        ' Example: 1.2 × 0.8 = 0.96 m² per copy and a quantity of 3.84 give 4 copies. Rounding
        ' absorbs the 3-decimal rounding of the quantity, and the result is never below 1; lines
        ' without dimensions count as one copy.
        Return Math.Max(1, CInt(Math.Round(ligne.Quantite / surface)))
    End Function

    ' Matière réellement consommée par une ligne, chute de fabrication comprise.
    ' Service m² avec laize connue : matière rouleau d'un exemplaire × nombre
    ' d'exemplaires. Pour tout autre produit : la quantité vendue.
    Private Function ConsommationLigne(ligne As LignePanier, laize As Decimal, chute As Decimal) As Decimal
        Dim c As Decimal
        ' Only service_m2 lines with a known roll width and both dimensions use roll geometry.
        ' Every other line consumes its sold quantity as is, including a service_m2 line on a roll
        ' with no width.
        If ligne.TypeProduit = "service_m2" AndAlso laize > 0 AndAlso ligne.Largeur > 0 AndAlso ligne.Hauteur > 0 Then
            ' Example with laize 1.6: four copies of 1.2 × 0.8 consume 1.28 × 4 = 5.12 m² before
            ' waste.
            c = MatiereRouleau(ligne.Largeur, ligne.Hauteur, laize).Item1 * NbExemplaires(ligne)
        Else
            c = ligne.Quantite
        End If
        ' Waste is a percentage added on top: 5.12 m² with 10 % waste becomes 5.12 × 1.1 = 5.632
        ' m², rounded to 3 decimals. A zero or negative percentage leaves the figure unchanged.
        If chute > 0 Then
            c = Math.Round(c * (1D + chute / 100D), 3)
        End If
        Return c
    End Function

    ' Message d'avertissement anticipant la consommation d'un travail facturé sur
    ' un rouleau suivi en stock : rouleau épuisé, travail qui dépasse le reliquat,
    ' ou qui fait passer le rouleau sous son seuil d'alerte. Vide si rien à
    ' signaler ou si le produit n'est pas adossé à un consommable suivi.
    ' Appelée avant l'enregistrement : aucun stock n'est modifié.
    Public Function AvertissementConsommable(ligne As LignePanier) As String
        ' Only service lines can be backed by a roll, so articles and a Nothing line get the empty
        ' string, meaning no warning.
        If ligne Is Nothing OrElse Not ligne.EstService Then Return ""

        ' This read goes through DBConfig outside any transaction and only joins a consumable that
        ' is not deleted. NULL waste and roll width are turned into 0 so ConsommationLigne always
        ' receives numbers.
        Dim dt = DBConfig.ExecDataTable(
            "SELECT k.nom, k.unite, k.stock_actuel, k.seuil_alerte, " &
            "       COALESCE(k.chute_pourcent, 0) AS chute, COALESCE(k.largeur_rouleau, 0) AS laize " &
            "FROM produits p JOIN consommables k ON k.id_consommable = p.id_consommable " &
            "WHERE p.id_produit = @id AND k.is_deleted = 0",
            {DBConfig.P("@id", ligne.IdProduit)})
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return ""

        Dim r = dt.Rows(0)
        Dim nomK As String = r("nom").ToString()
        Dim unite As String = r("unite").ToString()
        Dim stock As Decimal = CDec(r("stock_actuel"))
        Dim seuil As Decimal = CDec(r("seuil_alerte"))
        ' This is the same formula DecrementerConsommable uses, so with the same roll data the
        ' quantity quoted here is the quantity saving will deduct.
        Dim conso As Decimal = ConsommationLigne(ligne, CDec(r("laize")), CDec(r("chute")))
        Dim reste As Decimal = stock - conso
        ' F formats values with two decimals in French style; for example, 4.368 shows as 4,37.
        Dim F = Function(v As Decimal) v.ToString("N2", CultureFr)

        ' Checks run from most to least serious, and only the first match is returned: an empty
        ' roll, then a job larger than what remains, then a remainder at or under the alert
        ' threshold.
        If stock <= 0 Then Return $"⚠ Le consommable « {nomK} » est épuisé (stock {F(stock)} {unite})." &
            vbCrLf & "Pense à le réapprovisionner (bouton « Réappro. » dans Gestion des consommables)."
        If reste < 0 Then Return $"⚠ Ce travail dépasse le stock restant de « {nomK} » : il reste {F(stock)} {unite}, " &
            $"ce travail en consomme {F(conso)}." & vbCrLf & "Le stock passera en négatif — réapprovisionne dès que possible."
        ' Example: stock 10, consumption 5.632 and threshold 5 leave 4.368, which is at or below
        ' 5, so the near-empty message is returned. A threshold of 0 disables this check.
        If seuil > 0 AndAlso reste <= seuil Then Return $"⚠ Après ce travail, il restera {F(reste)} {unite} de « {nomK} » " &
            $"(seuil d'alerte {F(seuil)}). Rouleau presque fini."
        Return ""
    End Function

    ' Décrémente le stock du consommable rouleau lié au produit (service m²),
    ' avec la matière réellement consommée (chute incluse), et journalise le
    ' mouvement. Toute la matière positive vendue est consommée, remise comprise.
    ' Silencieuse si le produit n'est pas adossé à un consommable.
    Private Sub DecrementerConsommable(cn As SqliteConnection, tx As SqliteTransaction,
                                       ligne As LignePanier, idFacture As Integer, idUtilisateur As Integer)
        ' idConso stays 0 when the product has no linked consumable. A NULL id or one of 0 or less
        ' ends the method without writing anything.
        Dim idConso As Integer = 0
        Using cmd As New SqliteCommand("SELECT id_consommable FROM produits WHERE id_produit = @id", cn, tx)
            cmd.Parameters.AddWithValue("@id", ligne.IdProduit)
            Dim r = cmd.ExecuteScalar()
            If r Is Nothing OrElse r Is DBNull.Value Then Return
            idConso = CInt(r)
        End Using
        If idConso <= 0 Then Return

        Dim chute As Decimal = 0
        Dim laize As Decimal = 0
        Dim avant As Decimal = 0
        ' The consumable must exist and not be deleted, otherwise nothing is deducted. Values are
        ' read as REAL through GetDouble and converted to Decimal, and a NULL waste percentage
        ' stays 0.
        Using cmd As New SqliteCommand(
            "SELECT chute_pourcent, COALESCE(largeur_rouleau, 0), COALESCE(stock_actuel, 0) FROM consommables WHERE id_consommable = @id AND is_deleted = 0", cn, tx)
            cmd.Parameters.AddWithValue("@id", idConso)
            Using rdr = cmd.ExecuteReader()
                If rdr.Read() Then
                    If Not rdr.IsDBNull(0) Then chute = CDec(rdr.GetDouble(0))
                    If Not rdr.IsDBNull(1) Then laize = CDec(rdr.GetDouble(1))
                    If Not rdr.IsDBNull(2) Then avant = CDec(rdr.GetDouble(2))
                Else
                    Return
                End If
            End Using
        End Using

        ' Discounts play no part here: consumption comes only from dimensions and quantity, so a
        ' heavily discounted line still deducts its full material.
        Dim qteConso As Decimal = ConsommationLigne(ligne, laize, chute)
        ' A result of zero or less, such as a line with quantity 0 and no dimensions, deducts and
        ' logs nothing.
        If qteConso <= 0 Then Return

        ' apres is computed from the value read above and is used only for the log. The UPDATE
        ' below subtracts from the stored value in SQL instead of writing apres.
        Dim apres As Decimal = avant - qteConso

        ' Nothing here stops the stock from going below zero, which the overdrawn-roll warning
        ' shown before saving already announces. last_modified gets the current time with
        ' milliseconds.
        Using cmd As New SqliteCommand(
            "UPDATE consommables SET stock_actuel  = stock_actuel - @qte, " &
            "    last_modified = strftime('%Y-%m-%dT%H:%M:%f','now') WHERE id_consommable = @id", cn, tx)
            cmd.Parameters.AddWithValue("@qte", qteConso)
            cmd.Parameters.AddWithValue("@id", idConso)
            cmd.ExecuteNonQuery()
        End Using

        Using cmd As New SqliteCommand(
            "INSERT INTO mouvements_consommable " &
            "(id_consommable, type_mouvement, quantite, stock_avant, stock_apres, " &
            " id_facture, id_produit, id_utilisateur, raison) " &
            "VALUES (@idc, 'sortie', @qte, @avant, @apres, @idf, @idp, @idu, @raison)", cn, tx)
            cmd.Parameters.AddWithValue("@idc", idConso)
            cmd.Parameters.AddWithValue("@qte", qteConso)
            cmd.Parameters.AddWithValue("@avant", avant)
            cmd.Parameters.AddWithValue("@apres", apres)
            ' Ids of 0 or less are logged as NULL, so a movement row can exist without an invoice
            ' or a user.
            cmd.Parameters.AddWithValue("@idf", If(idFacture > 0, CType(idFacture, Object), DBNull.Value))
            cmd.Parameters.AddWithValue("@idp", ligne.IdProduit)
            cmd.Parameters.AddWithValue("@idu", If(idUtilisateur > 0, CType(idUtilisateur, Object), DBNull.Value))
            cmd.Parameters.AddWithValue("@raison", "Vente — Facture " & idFacture.ToString())
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' ── Saisie libre d'un service au m² (devis + caisse) ──────────────────────
    ' Demande la largeur (m), la hauteur (m) et le nombre d'exemplaires d'un
    ' tirage, affiche le détail du calcul en temps réel (m², matière rouleau avec
    ' le nombre de lés si le travail est plus large que la laize), puis construit
    ' la ligne de facture correspondante. La quantité vendue est stockée en m² ;
    ' le libellé reprend les dimensions. Renvoie Nothing si l'utilisateur annule.
    Public Function DemanderLigneServiceM2(owner As IWin32Window, row As DataRow) As LignePanier
        ' The row must carry nom_produit, taux_tva, id_produit and code_produit. prix_m2 and
        ' id_consommable are optional and checked with Columns.Contains.
        Dim nom As String = row("nom_produit").ToString()
        Dim tauxTva As Decimal = CDec(row("taux_tva"))

        Dim prixM2 As Decimal = 0
        If row.Table.Columns.Contains("prix_m2") AndAlso Not row.IsNull("prix_m2") Then
            prixM2 = CDec(row("prix_m2"))
        End If
        ' A missing, NULL or non-positive price per m² blocks the sale before the dialog opens.
        If prixM2 <= 0 Then
            MessageBox.Show("Ce service n'a pas de prix au m² défini." & vbCrLf &
                            "Renseignez-le dans Gestion des produits avant de le vendre.",
                            "Prix au m² manquant", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        End If

        ' Laize du rouleau adossé au produit (0 ⇒ pas de calcul de matière rouleau)
        Dim resultat As (ok As Boolean, largeur As Decimal, hauteur As Decimal, exemplaires As Integer) = (False, 0D, 0D, 1)
        Dim laize As Decimal = 0
        ' The roll width is looked up only when the row links a consumable, and only from a
        ' consumable that is not deleted.
        If row.Table.Columns.Contains("id_consommable") AndAlso Not row.IsNull("id_consommable") Then
            ' Any exception in this lookup is swallowed and leaves laize at 0. That only hides the
            ' roll-material preview; pricing by area is unaffected.
            Try
                Dim dtK = DBConfig.ExecDataTable(
                    "SELECT COALESCE(largeur_rouleau, 0) AS laize FROM consommables " &
                    "WHERE id_consommable = @id AND is_deleted = 0",
                    {DBConfig.P("@id", CInt(row("id_consommable")))})
                If dtK IsNot Nothing AndAlso dtK.Rows.Count > 0 Then laize = CDec(dtK.Rows(0)("laize"))
            Catch
            End Try
        End If

        ' The dialog is built in code and disposed at the end of the Using block; only the
        ' captured resultat tuple outlives it.
        Using f As New Form()
            f.Text = "Service au m² — " & nom
            f.ClientSize = New Size(412, 344)
            f.FormBorderStyle = FormBorderStyle.FixedDialog
            f.StartPosition = FormStartPosition.CenterParent
            f.MaximizeBox = False
            f.MinimizeBox = False
            Dim F9 As New Font("Segoe UI", 9.0!)

            Dim lblTitre As New Label() With {
                .Text = nom & "  —  " & prixM2.ToString("N0", CultureFr) & " FCFA / m²",
                .Location = New Point(16, 14), .Size = New Size(380, 22),
                .Font = New Font("Segoe UI", 9.5!, FontStyle.Bold)}
            Dim lblL As New Label() With {.Text = "Largeur (m) :", .Location = New Point(16, 50),
                                          .AutoSize = True, .Font = F9}
            Dim txtL As New TextBox() With {.Location = New Point(16, 72), .Size = New Size(180, 26),
                                            .Font = F9, .TextAlign = HorizontalAlignment.Right}
            Dim lblH As New Label() With {.Text = "Hauteur (m) :", .Location = New Point(206, 50),
                                          .AutoSize = True, .Font = F9}
            Dim txtH As New TextBox() With {.Location = New Point(206, 72), .Size = New Size(180, 26),
                                            .Font = F9, .TextAlign = HorizontalAlignment.Right}
            Dim lblEx As New Label() With {.Text = "Nombre d'exemplaires :", .Location = New Point(16, 110),
                                           .AutoSize = True, .Font = F9}
            Dim txtEx As New TextBox() With {.Location = New Point(16, 132), .Size = New Size(180, 26),
                                             .Font = F9, .TextAlign = HorizontalAlignment.Right,
                                             .Text = "1"}
            Dim lblDetail As New Label() With {.Text = "", .Location = New Point(16, 172),
                                               .Size = New Size(380, 58), .Font = New Font("Segoe UI", 9.5!, FontStyle.Bold),
                                               .ForeColor = Color.FromArgb(40, 130, 76)}
            Dim lblErr As New Label() With {.Text = "", .Location = New Point(16, 234),
                                            .Size = New Size(380, 20), .Font = F9,
                                            .ForeColor = Color.Firebrick}

            ' Saisie numérique uniquement (chiffres + virgule)
            Dim filtreSaisie As KeyPressEventHandler =
                Sub(s2, e2)
                    ' From the keyboard only digits, the comma and Backspace get through. A typed
                    ' point is rejected, though parseSaisie also accepts one in pasted text.
                    If Not Char.IsDigit(e2.KeyChar) AndAlso e2.KeyChar <> ","c AndAlso e2.KeyChar <> ControlChars.Back Then e2.Handled = True
                End Sub
            AddHandler txtL.KeyPress, filtreSaisie
            AddHandler txtH.KeyPress, filtreSaisie
            AddHandler txtEx.KeyPress, filtreSaisie

            ' Lecture robuste (virgule ou point, indépendamment de la culture OS)
            Dim parseSaisie As Func(Of String, Decimal) =
                Function(texte As String) As Decimal
                    Dim x As Decimal = 0
                    ' The comma becomes a point and the text is parsed with the invariant culture,
                    ' so "1,5" gives 1.5 whatever the Windows locale. Text that fails to parse
                    ' gives 0, which the checks treat as missing.
                    Decimal.TryParse(texte.Trim().Replace(","c, "."c),
                                     NumberStyles.Any, CultureInfo.InvariantCulture, x)
                    Return x
                End Function

            Dim majDetail As EventHandler =
                Sub()
                    Dim ww As Decimal = parseSaisie(txtL.Text)
                    Dim hh As Decimal = parseSaisie(txtH.Text)
                    ' The preview counts at least one copy, even while the field is empty or 0.
                    Dim ex As Integer = CInt(Math.Max(1D, parseSaisie(txtEx.Text)))
                    If ww > 0 AndAlso hh > 0 Then
                        ' Example: 1.2 × 0.8 × 4 copies = 3.84 m², and at 5000 per m² the preview
                        ' shows 19 200 FCFA. The saved line uses the same rounding, so the preview
                        ' matches the saved amount.
                        Dim surface As Decimal = Math.Round(ww * hh * ex, 3)
                        Dim ht As Decimal = Math.Round(surface * prixM2, 2)
                        Dim txt As String = String.Format("Surface : {0:N3} m²   →   ", surface) & ht.ToString("N0", CultureFr) & " FCFA"
                        Dim plusieursLes As Boolean = False
                        If laize > 0 Then
                            Dim m = MatiereRouleau(ww, hh, laize)
                            ' Material is one copy's roll material times the copies, without
                            ' waste: with laize 1.6 the same job shows 1.28 × 4 = 5.12 m².
                            Dim matiere As Decimal = m.Item1 * ex
                            txt &= vbCrLf & String.Format("Matière rouleau : {0:N3} m²", matiere)
                            ' More than one strip means the job is wider than the roll in both
                            ' directions; the detail text then turns orange as a visual warning.
                            If m.Item2 > 1 Then
                                txt &= String.Format("  ·  {0} lés — travail plus large que la laize ({1:0.##} m)",
                                                     m.Item2, laize)
                                plusieursLes = True
                            End If
                        End If
                        lblDetail.Text = txt
                        lblDetail.ForeColor = If(plusieursLes, Color.FromArgb(190, 110, 20), Color.FromArgb(40, 130, 76))
                    Else
                        lblDetail.Text = ""
                    End If
                End Sub
            AddHandler txtL.TextChanged, majDetail
            AddHandler txtH.TextChanged, majDetail
            AddHandler txtEx.TextChanged, majDetail

            Dim btnOk As New Button() With {.Text = "Ajouter", .Location = New Point(184, 296),
                                            .Size = New Size(130, 32)}
            Dim btnAnnul As New Button() With {.Text = "Annuler", .Location = New Point(318, 296),
                                               .Size = New Size(80, 32), .DialogResult = DialogResult.Cancel}
            AddHandler btnOk.Click, Sub()
                                        Dim ww As Decimal = parseSaisie(txtL.Text)
                                        Dim hh As Decimal = parseSaisie(txtH.Text)
                                        ' Here the copy count is not raised to 1: an empty or 0
                                        ' field fails the check below, and a decimal entry is
                                        ' rounded by CInt.
                                        Dim ex As Integer = CInt(parseSaisie(txtEx.Text))
                                        ' Invalid input only fills lblErr and returns. btnOk has
                                        ' no DialogResult of its own, so the dialog stays open
                                        ' until the values pass.
                                        If ww <= 0 OrElse hh <= 0 Then
                                            lblErr.Text = "La largeur et la hauteur doivent être supérieures à 0."
                                            Return
                                        End If
                                        If ex <= 0 Then
                                            lblErr.Text = "Le nombre d'exemplaires doit être au moins 1."
                                            Return
                                        End If
                                        ' resultat.ok becomes True only here, so closing the
                                        ' window any other way makes the method return Nothing.
                                        resultat = (True, ww, hh, ex)
                                        f.DialogResult = DialogResult.OK
                                        f.Close()
                                    End Sub

            ' Enter runs the same validation as clicking Ajouter, and Escape acts as Annuler.
            f.AcceptButton = btnOk
            f.CancelButton = btnAnnul
            f.Controls.AddRange(New Control() {lblTitre, lblL, txtL, lblH, txtH,
                                               lblEx, txtEx,
                                               lblDetail, lblErr, btnOk, btnAnnul})
            f.ShowDialog(owner)
        End Using

        If Not resultat.ok Then Return Nothing

        ' The label uses French formatting with up to two decimals, such as "nom 1,2 m × 0,8 m × 4
        ' ex."; the copy suffix is left out for a single copy.
        Dim nomLigne As String = nom & " " & resultat.largeur.ToString("0.##", CultureFr) & " m × " &
                                 resultat.hauteur.ToString("0.##", CultureFr) & " m"
        If resultat.exemplaires > 1 Then
            nomLigne &= $" × {resultat.exemplaires} ex."
        End If
        ' Quantity holds the total area and PrixUnitaire the price per m². NbExemplaires later
        ' gets the copy count back from this quantity and the stored dimensions.
        Dim nouvelleLigne As New LignePanier() With {
            .IdProduit = CInt(row("id_produit")),
            .CodeProduit = row("code_produit").ToString(),
            .NomProduit = nomLigne,
            .TypeProduit = "service_m2",
            .Largeur = resultat.largeur,
            .Hauteur = resultat.hauteur,
            .Quantite = Math.Round(resultat.largeur * resultat.hauteur * resultat.exemplaires, 3),
            .PrixUnitaire = prixM2,
            .TauxTVA = tauxTva}
        ' Example: 3.84 m² at 5000 gives 19 200 HT. With TauxTVA 18, a percentage and hence
        ' divided by 100, VAT is 3 456 and TTC is 22 656.
        nouvelleLigne.MontantHT = Math.Round(nouvelleLigne.PrixUnitaire * nouvelleLigne.Quantite, 2)
        nouvelleLigne.MontantTVA = Math.Round(nouvelleLigne.MontantHT * (nouvelleLigne.TauxTVA / 100D), 2)
        nouvelleLigne.MontantTTC = nouvelleLigne.MontantHT + nouvelleLigne.MontantTVA
        Return nouvelleLigne
    End Function

    ' ── Recherche précise d’un produit ────────────────────────────────────────
    ' Renvoie le produit dont le code_produit est identique à la saisie. Sinon,
    ' cherche par sous-chaîne dans le code OU le nom (insensible à la casse) :
    ' un seul résultat renvoie directement la ligne, plusieurs ouvrent une
    ' fenêtre de sélection, aucun affiche un avertissement et renvoie Nothing.
    ' Les filtres de catégorie de la caisse courante s‘appliquent dans les trois
    ' branches : un produit qui n‘est pas vendable ici n‘est jamais renvoyé.
    Public Function RechercherProduitPourSaisie(owner As Form, saisie As String) As DataRow
        ' Surrounding spaces are removed first, and blank input returns Nothing without any
        ' message.
        saisie = saisie.Trim()
        If String.IsNullOrEmpty(saisie) Then Return Nothing

        ' filtreCat is an SQL fragment appended to the exact-code and substring queries. An empty
        ' string also decides that the not-found message leaves out the till hint.
        Dim filtreCat As String = CaisseManager.FiltreCategoriesSql("p")

        ' 1. Correspondance exacte sur le code
        Dim dt = DBConfig.ExecDataTable(
            "SELECT p.*, c.nom_categorie FROM produits p " &
            "LEFT JOIN categories c ON p.id_categorie = c.id_categorie " &
            "WHERE p.code_produit = @code AND p.is_deleted = 0" & filtreCat,
            {DBConfig.P("@code", saisie)})
        ' An exact code match wins even when other products contain the same text. If several rows
        ' share the code, the first one returned is used.
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then Return dt.Rows(0)

        ' 2. Recherche par sous-chaîne (code ou nom)
        Dim dt2 = DBConfig.ExecDataTable(
            "SELECT p.*, c.nom_categorie FROM produits p " &
            "LEFT JOIN categories c ON p.id_categorie = c.id_categorie " &
            "WHERE (p.code_produit LIKE @s OR p.nom_produit LIKE @s) " &
            "  AND p.is_deleted = 0 " & filtreCat & " ORDER BY p.nom_produit",
            {DBConfig.P("@s", "%" & saisie & "%")})

        ' A Nothing result and an empty table are handled alike: an exclamation sound, a warning
        ' box, then Nothing.
        If dt2 Is Nothing OrElse dt2.Rows.Count = 0 Then
            Media.SystemSounds.Exclamation.Play()
            Dim msg As String = $"Aucun produit trouvé pour « {saisie} »."
            If filtreCat <> "" Then
                msg &= vbCrLf & vbCrLf &
                       $"La caisse « {CaisseManager.NomCaisseCourante()} » ne vend que certaines " &
                       "catégories : ce produit relève peut-être d'une autre caisse."
            End If
            MessageBox.Show(msg, "Produit introuvable", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        End If

        ' A single substring match is returned directly, without opening a dialog.
        If dt2.Rows.Count = 1 Then Return dt2.Rows(0)

        ' 3. Plusieurs résultats → fenêtre de sélection
        Dim idSelectionne As Integer = 0

        ' The picker shows formatted copies of the matches. Only the chosen id leaves the dialog,
        ' through idSelectionne, which stays 0 if the user cancels or closes it.
        Using dlg As New Form()
            dlg.Text = $"Sélectionner un produit — {dt2.Rows.Count} résultat(s) pour « {saisie} »"
            dlg.Size = New Size(720, 400)
            dlg.MinimumSize = New Size(500, 300)
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.FormBorderStyle = FormBorderStyle.Sizable
            dlg.MaximizeBox = False
            dlg.BackColor = Color.FromArgb(245, 247, 254)
            dlg.Font = New Font("Segoe UI", 9.5!)

            Dim lbl As New Label() With {
                .Text = "Double-cliquez sur un produit pour le sélectionner :",
                .Dock = DockStyle.Top, .Height = 30,
                .ForeColor = Color.FromArgb(50, 70, 130),
                .Padding = New Padding(8, 6, 0, 0)}

            Dim dgv As New DataGridView() With {
                .Dock = DockStyle.Fill,
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                .MultiSelect = False,
                .ReadOnly = True,
                .AllowUserToAddRows = False,
                .AllowUserToDeleteRows = False,
                .RowHeadersVisible = False,
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
                .BackgroundColor = Color.White,
                .BorderStyle = BorderStyle.None}
            DgvHelper.AppliquerThemeClair(dgv)

            Dim dtAff As New DataTable()
            dtAff.Columns.Add("id_produit", GetType(Integer))
            dtAff.Columns.Add("Code", GetType(String))
            dtAff.Columns.Add("Nom du produit", GetType(String))
            dtAff.Columns.Add("Type", GetType(String))
            dtAff.Columns.Add("Prix", GetType(String))
            dtAff.Columns.Add("Stock", GetType(String))

            ' Each match becomes a display row: price per m² for service_m2, sale price otherwise,
            ' and stock with its unit only for articles. A missing or NULL type_produit counts as
            ' an article.
            For Each row As DataRow In dt2.Rows
                Dim typeProd As String = "article"
                If dt2.Columns.Contains("type_produit") AndAlso Not row.IsNull("type_produit") Then
                    typeProd = row("type_produit").ToString()
                End If
                Dim typeLabel As String
                Dim prixAff As String
                Dim stockAff As String
                If typeProd = "service_m2" Then
                    typeLabel = "Service m²"
                    ' A NULL prix_m2 shows as 0 F/m² instead of failing the conversion.
                    prixAff = CDec(If(row.IsNull("prix_m2"), 0D, row("prix_m2"))).ToString("N0", CultureFr) & " F/m²"
                    stockAff = "—"
                ElseIf typeProd = "service_unite" Then
                    typeLabel = "Service"
                    prixAff = CDec(row("prix_vente")).ToString("N0", CultureFr) & " F"
                    stockAff = "—"
                Else
                    typeLabel = "Article"
                    prixAff = CDec(row("prix_vente")).ToString("N0", CultureFr) & " F"
                    stockAff = row("stock_actuel").ToString() & " " & row("unite_mesure").ToString()
                End If
                dtAff.Rows.Add(CInt(row("id_produit")), row("code_produit").ToString(),
                               row("nom_produit").ToString(), typeLabel,
                               prixAff, stockAff)
            Next

            ' The grid creates its columns when DataSource is bound, so the id column can only be
            ' hidden once binding completes. The handler is attached before binding so it runs for
            ' this binding.
            AddHandler dgv.DataBindingComplete, Sub(s, ev)
                                                    If dgv.Columns.Contains("id_produit") Then dgv.Columns("id_produit").Visible = False
                                                End Sub
            dgv.DataSource = dtAff

            Dim pnlBtn As New Panel() With {.Dock = DockStyle.Bottom, .Height = 45, .Padding = New Padding(8, 6, 8, 6)}
            Dim btnOk As New Button() With {
                .Text = "✔  Sélectionner", .Dock = DockStyle.Right, .Width = 160,
                .BackColor = Color.FromArgb(67, 97, 238), .ForeColor = Color.White,
                .FlatStyle = FlatStyle.Flat, .Font = New Font("Segoe UI", 9.5!, FontStyle.Bold)}
            btnOk.FlatAppearance.BorderSize = 0
            Dim btnAnnul As New Button() With {
                .Text = "Annuler", .Dock = DockStyle.Right, .Width = 100,
                .BackColor = Color.FromArgb(230, 230, 240), .ForeColor = Color.FromArgb(60, 60, 80),
                .FlatStyle = FlatStyle.Flat}
            btnAnnul.FlatAppearance.BorderSize = 0
            pnlBtn.Controls.AddRange(New Control() {btnOk, btnAnnul})

            Dim validerSelection As Action = Sub()
                                                 If dgv.CurrentRow Is Nothing Then Return
                                                 ' The selected id is read from the hidden column,
                                                 ' which stays in the grid even though it is not
                                                 ' displayed.
                                                 Dim cIdHidden = dgv.CurrentRow.Cells("id_produit")
                                                 If cIdHidden.Value IsNot Nothing AndAlso
                                                    cIdHidden.Value IsNot DBNull.Value Then
                                                     idSelectionne = CInt(cIdHidden.Value)
                                                     ' Setting DialogResult on a modal form closes it, so
                                                     ' this line ends ShowDialog.
                                                     dlg.DialogResult = DialogResult.OK
                                                 End If
                                             End Sub

            ' Double-clicks on the header row, whose index is -1, are ignored.
            AddHandler dgv.CellDoubleClick, Sub(s, ev) If ev.RowIndex >= 0 Then validerSelection()
            AddHandler btnOk.Click, Sub(s, ev) validerSelection()
            AddHandler btnAnnul.Click, Sub() dlg.DialogResult = DialogResult.Cancel

            dlg.Controls.AddRange(New Control() {pnlBtn, dgv, lbl})
            dlg.ShowDialog(owner)
        End Using

        If idSelectionne <= 0 Then Return Nothing

        ' The display table holds only formatted text, so the full product row is read again by
        ' id. A product deleted since the search yields Nothing.
        Dim dtSel = DBConfig.ExecDataTable(
            "SELECT p.*, c.nom_categorie FROM produits p " &
            "LEFT JOIN categories c ON p.id_categorie = c.id_categorie " &
            "WHERE p.id_produit = @id AND p.is_deleted = 0",
            {DBConfig.P("@id", idSelectionne)})
        If dtSel Is Nothing OrElse dtSel.Rows.Count = 0 Then Return Nothing
        Return dtSel.Rows(0)
    End Function

End Module
