''' <summary>
''' Sous-requêtes SQL partagées par les onglets de rapport.
''' Centralise le calcul des retours (toutes tables de mouvement)
''' pour éviter la duplication entre fact/art/cli/cat/fou/emp.
''' </summary>
Public Module RapportsSql

    ''' <summary>
    ''' Sous-requête qui agrège les retours par facture d'origine.
    ''' Joint lignes_retour → retours_vente et exclut les mouvements soft-deleted
    ''' (annulation d'un retour ⇒ le ticket original reprend ses chiffres normaux).
    ''' </summary>
    Public Function SqlRetoursParFacture() As String
        ' Returns a parenthesised derived table for a FROM or JOIN with an alias. It holds one row
        ' per id_facture that has at least one live return line, so invoices with no returns get
        ' no row. A return counts only if both the line and its header are not deleted. For
        ' example, live lines of 10 and 5 TTC against invoice 7 give ret_ttc 15.
        Return "(SELECT rv.id_facture, " &
               "        COALESCE(SUM(lr.montant_ht),0)  AS ret_ht, " &
               "        COALESCE(SUM(lr.montant_tva),0) AS ret_tva, " &
               "        COALESCE(SUM(lr.montant_ttc),0) AS ret_ttc " &
               " FROM lignes_retour lr " &
               " JOIN retours_vente rv ON rv.id_retour = lr.id_retour " &
               " WHERE lr.is_deleted = 0 AND rv.is_deleted = 0 " &
               " GROUP BY rv.id_facture)"
    End Function

    ''' <summary>
    ''' Sous-requête qui agrège les retours par ligne de facture.
    ''' Pratique pour les calculs produit/catégorie/fournisseur ligne par ligne.
    ''' </summary>
    Public Function SqlRetoursParLigne() As String
        ' Uses the same deletion filters but groups by invoice line and adds the returned
        ' quantity. For example, returns of 2 and then 1 unit against one line give qte_ret 3.
        ' Here retours_vente is joined only for its is_deleted flag.
        Return "(SELECT lr.id_ligne_facture, " &
               "        COALESCE(SUM(lr.quantite_retournee),0) AS qte_ret, " &
               "        COALESCE(SUM(lr.montant_ht),0)  AS ret_ht, " &
               "        COALESCE(SUM(lr.montant_tva),0) AS ret_tva, " &
               "        COALESCE(SUM(lr.montant_ttc),0) AS ret_ttc " &
               " FROM lignes_retour lr " &
               " JOIN retours_vente rv ON rv.id_retour = lr.id_retour " &
               " WHERE lr.is_deleted = 0 AND rv.is_deleted = 0 " &
               " GROUP BY lr.id_ligne_facture)"
    End Function

End Module
