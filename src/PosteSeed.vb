''' <summary>
''' Module de décalage des séquences AUTOINCREMENT par numéro de poste,
''' pour éviter les collisions d'IDs quand plusieurs instances de l'app
''' sont branchées sur le même dépôt MySQL/OneDrive.
'''
''' POSTE 1 : conserve son comportement historique — aucun ID décalé, aucun
''' changement pour les licences existantes.
'''
''' POSTE N (N≥2) : bloc disjoint de 1 000 000 IDs par poste.
'''   factures sur poste 2     → id démarre à 1 000 001
'''   factures sur poste 3     → id démarre à 2 000 001
'''   paiements sur poste 2    → id démarre à 1 000 001
'''   depenses sur poste 3     → id démarre à 2 000 001
''' 1 M d'IDs par poste et par table.
''' </summary>
Public Module PosteSeed

    ''' <summary>
    ''' Width of each station's ID range. SQLite gives an AUTOINCREMENT table seq + 1 as its next
    ''' ID, so station 2 starts at 1,000,001.
    ''' </summary>
    Private Const BLOC_PAR_POSTE As Long = 1_000_000

    ''' <summary>
    ''' These strings are matched against the name column of sqlite_sequence. A table left out of
    ''' this list keeps counting from its own current sequence on every station.
    ''' </summary>
    Friend ReadOnly TABLES_A_DECALER() As String = {
        "boutique_info", "categories", "fournisseurs", "utilisateurs",
        "clients", "produits", "factures", "lignes_facture",
        "paiements", "mouvements_stock", "historique_prix",
        "approvisionnements", "lignes_approvisionnement",
        "versements_credit", "retours_vente", "lignes_retour",
        "depenses", "consommables", "mouvements_consommable",
        "devis", "lignes_devis",
        "caisses", "caisses_utilisateurs", "caisses_categories"
    }

    ''' <summary>
    ''' Lit le numéro de poste de la licence active et décale la séquence
    ''' AUTOINCREMENT de chaque table si on est sur poste ≥ 2.
    ''' No-op pour le poste 1 (préserve le comportement legacy).
    ''' Idempotent — appelable autant de fois qu'on veut sans effet de bord.
    ''' </summary>
    Public Sub AppliquerDecalage()
        ' If the licence lookup or the database fails, no sequence is touched and the error does
        ' not reach the caller.
        Try
            Dim lic = LicenseManager.GetCurrentLicense()
            ' A missing licence or a station number below 2 returns before any database access.
            If lic Is Nothing OrElse lic.NumeroPoste < 2 Then Return

            ' For example, station 3 gives (3 − 1) × 1,000,000 = 2,000,000, so that station's next
            ' ID is 2,000,001. The 1L keeps the subtraction in Long.
            Dim offset As Long = (lic.NumeroPoste - 1L) * BLOC_PAR_POSTE

            For Each t In TABLES_A_DECALER
                ' A failure on one table is swallowed, and the loop moves on to the next table.
                Try
                    ' UPDATE conditionnelle : on ne décale QUE si la séquence
                    ' courante est inférieure à l'offset cible. Le SET sur
                    ' sqlite_sequence ne touche QUE l'auto-increment suivant.
                    Dim n = LocalDB.ExecNonQuery(
                        "UPDATE sqlite_sequence SET seq = @s " &
                        "WHERE name = @t AND seq < @s",
                        LocalDB.P("@s", offset),
                        LocalDB.P("@t", t))
                    ' Si la ligne n'existe pas (table jamais peuplée), on l'insère
                    If n = 0 Then
                        ' Zero rows updated means either the sequence is already at or past the
                        ' offset, or the table has no sequence row yet. The count tells these two
                        ' cases apart, so a sequence that is already ahead is never lowered or
                        ' given a second row.
                        Dim existing = LocalDB.ExecScalar(
                            "SELECT COUNT(*) FROM sqlite_sequence WHERE name = @t",
                            LocalDB.P("@t", t))
                        If existing IsNot Nothing AndAlso CInt(Convert.ToInt32(existing)) = 0 Then
                            ' Seeding the row at the offset makes the first insert into a
                            ' never-used table get offset + 1.
                            LocalDB.ExecNonQuery(
                                "INSERT INTO sqlite_sequence (name, seq) VALUES (@t, @s)",
                                LocalDB.P("@t", t),
                                LocalDB.P("@s", offset))
                        End If
                    End If
                Catch
                End Try
            Next
        Catch
            ' Pas de licence ou DB pas prête : aucun décalage appliqué,
            ' le poste 1 fonctionne normalement.
        End Try
    End Sub
End Module
