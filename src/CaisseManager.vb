Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Keeps track of the cash register the session works on and turns multi-register mode into SQL
''' fragments and checks. ModeMultiCaisse reads the flag from boutique_info once and caches it;
''' DefinirModeMultiCaisse writes the flag and clears that cache. CaisseCourante is set at login by
''' InitialiserSession or before a sale by VerifierCaissePourVente. Both use the role-based
''' CaissesAutorisees and open the ChoisirCaisse dialog when the user has several registers. The
''' insertion, category and product helpers read CaisseCourante. While the mode is off or no
''' register is chosen, they return DBNull, an empty string or True, which leaves the data
''' unrestricted.
''' </summary>
Public Module CaisseManager

    ' 0 = aucune caisse (mode mono-caisse, ou aucune caisse sélectionnée).
    Public Const AUCUNE_CAISSE As Integer = 0

    ' ─────────────────────────────────────────────────────────────────────────
    ' CACHE du drapeau « mode multi-caisses ».
    ' ─────────────────────────────────────────────────────────────────────────
    Private _modeCache As Boolean? = Nothing

    ' ═════════════════════════════════════════════════════════════════════════
    '  1) CAISSE COURANTE
    ' ═════════════════════════════════════════════════════════════════════════

    ' Id de la caisse sur laquelle on travaille.
    Public Property CaisseCourante As Integer = AUCUNE_CAISSE

    ' ═════════════════════════════════════════════════════════════════════════
    '  2) INTERRUPTEUR
    '     Les commandes SQL passent par LocalDB.ExecScalar / ExecNonQuery.
    ' ═════════════════════════════════════════════════════════════════════════

    ' True si le multi-caisse est actif.
    ' Résultat mis en cache ; InvaliderCache() le recharge.
    Public Function ModeMultiCaisse() As Boolean
        ' The cache is filled only when the read succeeds, so a failed read is tried again on the
        ' next call.
        If _modeCache.HasValue Then Return _modeCache.Value

        Dim actif As Boolean = False
        Try
            Dim v = LocalDB.ExecScalar("SELECT COALESCE(mode_multicaisse, 0) FROM boutique_info WHERE id = 1 LIMIT 1", Nothing)
            If v IsNot Nothing AndAlso v IsNot DBNull.Value Then
                ' Only the value 1 turns the mode on. A null column becomes 0 through COALESCE,
                ' and a missing row leaves actif False.
                actif = Convert.ToInt32(v) = 1
            End If
        Catch
            Return False
        End Try
        _modeCache = actif
        Return actif
    End Function

    ' Invalide le cache du drapeau (à appeler après modification).
    Public Sub InvaliderCache()
        _modeCache = Nothing
    End Sub

    ' Active ou désactive le mode (colonne mode_multicaisse de boutique_info).
    ' Désactiver remet la caisse courante à « Aucune caisse » (comportement
    ' mono-caisse complet et le flux de démarrage repart proprement).
    ' LÈVE InvalidOperationException si la ligne boutique_info est introuvable
    ' (le mode n'aurait sinon pas pu être enregistré : on ne bascule pas à
    ' l'aveugle).
    Public Sub DefinirModeMultiCaisse(actif As Boolean)
        ' This creates the id 1 row if it does not exist yet, so the UPDATE below normally always
        ' finds a row to change.
        LocalDB.ExecNonQuery("INSERT OR IGNORE INTO boutique_info (id) VALUES (1)", Nothing)
        Dim n = LocalDB.ExecNonQuery(
            "UPDATE boutique_info SET mode_multicaisse = @m,   last_modified = strftime('%Y-%m-%dT%H:%M:%f','now') WHERE id = 1",
            {LocalDB.P("@m", If(actif, 1, 0))})
        ' The exception is raised before the cache is cleared and before the register is reset, so
        ' memory is left as it was when nothing was written.
        If n = 0 Then
            Throw New InvalidOperationException(
                "La ligne boutique_info (id = 1) est introuvable : le mode caisse n'a pas pu être enregistré.")
        End If
        ' The cache must be cleared so the next ModeMultiCaisse call reads the new value instead
        ' of the old one.
        InvaliderCache()
        If Not actif Then CaisseCourante = AUCUNE_CAISSE
    End Sub

    ' ═════════════════════════════════════════════════════════════════════════
    '  3) FILTRE PAR RÔLE — caisses que l'utilisateur a le DROIT d'utiliser
    ' ═════════════════════════════════════════════════════════════════════════

    ' True si l'utilisateur courant peut travailler sur toutes les caisses.
    Public Function PeutVoirToutesCaisses() As Boolean
        Dim u = SessionMananger.CurrentUser
        ' With no user logged in, or a user with no role, nobody is treated as able to see every
        ' register.
        If u Is Nothing OrElse String.IsNullOrEmpty(u.Role) Then Return False
        ' The role is trimmed and lower-cased, so " Admin " matches "admin".
        Dim r = u.Role.Trim().ToLowerInvariant()
        Return r = "admin" OrElse r = "gerant"
    End Function

    ' Toutes les caisses actives (choix embarqués / fonctions gérant).
    Public Function ToutesLesCaisses() As DataTable
        ' A null actif counts as active, while rows flagged is_deleted are left out.
        Return DBConfig.ExecDataTable(
            "SELECT id_caisse, nom_caisse FROM caisses WHERE is_deleted = 0 AND COALESCE(actif, 1) = 1 ORDER BY nom_caisse",
            Nothing)
    End Function

    ' Caisses accessibles par l'utilisateur courant.
    Public Function CaissesAutorisees() As DataTable
        ' Admin and gerant users get every active register without any check of
        ' caisses_utilisateurs.
        If PeutVoirToutesCaisses() Then Return ToutesLesCaisses()

        Dim u = SessionMananger.CurrentUser
        If u Is Nothing Then Return New DataTable()

        ' The assignment link and the register must both be undeleted, and the register must be
        ' active. DISTINCT keeps a register that has several assignment rows from appearing twice.
        Return DBConfig.ExecDataTable(
            "SELECT DISTINCT c.id_caisse, c.nom_caisse FROM caisses c JOIN caisses_utilisateurs cu ON cu.id_caisse = c.id_caisse WHERE cu.id_utilisateur = @u AND cu.is_deleted = 0   AND c.is_deleted = 0 AND COALESCE(c.actif, 1) = 1 ORDER BY c.nom_caisse",
            {DBConfig.P("@u", u.UserId)})
    End Function

    ' ═════════════════════════════════════════════════════════════════════════
    '  4) CONTEXTE D'AFFICHAGE — libellé de la caisse courante
    '     (alias historique : NomCaisseCourante)
    ' ═════════════════════════════════════════════════════════════════════════

    ' Nom d'une caisse par id (vide si inconnue ou aucune).
    Public Function NomCaisse(idCaisse As Integer) As String
        ' Zero or negative ids return an empty string without querying the database.
        If idCaisse <= 0 Then Return ""
        Try
            ' This lookup does not filter on is_deleted or actif, so a deleted register still
            ' returns its name.
            Dim v = LocalDB.ExecScalar("SELECT nom_caisse FROM caisses WHERE id_caisse = @id",
                                       {LocalDB.P("@id", idCaisse)})
            If v IsNot Nothing AndAlso v IsNot DBNull.Value Then Return v.ToString()
        Catch
        End Try
        Return ""
    End Function

    ' Nom de la caisse sur laquelle on travaille (chaîne vide si aucune).
    Public Function NomCaisseCourante() As String
        Return NomCaisse(CaisseCourante)
    End Function

    ' ═════════════════════════════════════════════════════════════════════════
    '  5) INITIALISATION DE SESSION
    ' ═════════════════════════════════════════════════════════════════════════
    Public Sub InitialiserSession(owner As Form)
        ' Aucune sélection par défaut : caisse 0 = statut « aucune caisse ».
        CaisseCourante = AUCUNE_CAISSE

        ' 1) Mode mono-caisse (désactivé) ou gérant/admin : rien à faire.
        If Not ModeMultiCaisse() Then Return
        ' Admin and gerant users stay on register 0, and FiltreCaisseSql shows them every invoice.
        If PeutVoirToutesCaisses() Then Return

        ' Any error leaves CaisseCourante at 0, and VerifierCaissePourVente will ask again before
        ' a sale.
        Try
            ' 2) Caisses autorisées.
            Dim dt = CaissesAutorisees()
            ' With no allowed register, the session stays on 0. VerifierCaissePourVente will show
            ' the blocking message later.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return

            If dt.Rows.Count = 1 Then
                ' 3) Une seule caisse autorisée : sélection automatique.
                CaisseCourante = CInt(dt.Rows(0)("id_caisse"))
            Else
                ' 4) Plusieurs caisses : choix OBLIGATOIRE immédiat.
                CaisseCourante = ChoisirCaisse(owner, dt)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns the chosen id_caisse, or 0 when the dialog is closed without Valider. The window has
    ''' no cancel button, so the title-bar close is the only way out without choosing.
    ''' </summary>
    Private Function ChoisirCaisse(owner As Form, dt As DataTable) As Integer
        Dim resultat As Integer = 0
        Using f As New Form()
            f.Text = "Choisir la caisse"
            f.Size = New Size(400, 210)
            f.StartPosition = FormStartPosition.CenterParent
            f.FormBorderStyle = FormBorderStyle.FixedDialog
            f.MaximizeBox = False
            f.MinimizeBox = False
            f.BackColor = Color.FromArgb(245, 247, 254)
            f.Font = New Font("Segoe UI", 9.5F)

            Dim lbl As New Label() With {
                .Text = "Sur quelle caisse travaillez-vous ?",
                .Location = New Point(18, 20),
                .Size = New Size(350, 22),
                .ForeColor = Color.FromArgb(50, 70, 130),
                .Font = New Font("Segoe UI", 10.0F, FontStyle.Bold)
            }

            ' The DropDownList style rules out typed text, and binding the DataTable with
            ' ValueMember makes SelectedValue the id_caisse of the chosen row.
            Dim cb As New ComboBox() With {
                .Location = New Point(18, 55),
                .Size = New Size(350, 26),
                .DropDownStyle = ComboBoxStyle.DropDownList,
                .DisplayMember = "nom_caisse",
                .ValueMember = "id_caisse",
                .DataSource = dt
            }

            Dim btnOk As New Button() With {
                .Text = "✔  Valider",
                .Location = New Point(208, 105),
                .Size = New Size(160, 36),
                .BackColor = Color.FromArgb(67, 97, 238),
                .ForeColor = Color.White,
                .FlatStyle = FlatStyle.Flat,
                .Font = New Font("Segoe UI", 9.5F, FontStyle.Bold),
                .DialogResult = DialogResult.OK
            }
            btnOk.FlatAppearance.BorderSize = 0

            f.Controls.AddRange({lbl, cb, btnOk})
            ' Pressing Enter validates the current choice, just like a click on the button.
            f.AcceptButton = btnOk

            ' If the dialog is closed any other way, it does not return OK, so resultat stays 0.
            If f.ShowDialog(owner) = DialogResult.OK AndAlso cb.SelectedValue IsNot Nothing Then
                resultat = CInt(cb.SelectedValue)
            End If
        End Using
        Return resultat
    End Function

    ' Garantit une caisse valide avant l'affichage d'un écran transactionnel.
    Public Function VerifierCaissePourVente(owner As Form) As Boolean
        ' 1) Mode mono-caisse : OK mais aucune restriction.
        If Not ModeMultiCaisse() Then Return True

        ' 5) Une caisse est déjà choisie : OK.
        If CaisseCourante > 0 Then Return True

        ' This point is reached only in multi-register mode when no register has been chosen yet.
        Dim dt = CaissesAutorisees()

        ' 2) Aucune caisse autorisée : blocage explicite.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            ' For admin or gerant users, an empty list means no active register exists at all. For
            ' other users, it means they are not assigned to any register.
            If PeutVoirToutesCaisses() Then
                MessageBox.Show(
                    "Aucune caisse n'a encore été créée." & vbCrLf & vbCrLf &
                    "Créez-en une dans Paramètres → Maintenance → « Gérer les caisses… ».",
                    "Aucune caisse", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                MessageBox.Show(
                    "Vous n'êtes affecté à aucune caisse." & vbCrLf & vbCrLf &
                    "Le mode multi-caisses est activé : demandez à l'administrateur " &
                    "de vous affecter à une caisse (Paramètres → Caisses).",
                    "Aucune caisse", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            ' Returning False tells the caller not to open the sales screen.
            Return False
        End If

        ' 3) Cas d'une seule caisse autorisée : sélection automatique.
        If dt.Rows.Count = 1 Then
            ' The register is chosen silently, and the next call returns True at the
            ' CaisseCourante > 0 test.
            CaisseCourante = CInt(dt.Rows(0)("id_caisse"))
            Return True
        End If

        ' 4) Cas de plusieurs caisses autorisées : sélection OBLIGATOIRE.
        CaisseCourante = ChoisirCaisse(owner, dt)
        ' If the dialog is closed without Valider, ChoisirCaisse returns 0, so this returns False
        ' and CaisseCourante stays 0.
        Return CaisseCourante > 0
    End Function

    ' ═════════════════════════════════════════════════════════════════════════
    '  7) HELPER D'INSERTION
    ' ═════════════════════════════════════════════════════════════════════════

    Public Function IdCaissePourInsertion() As Object
        ' When the mode is off or no register is chosen, this returns DBNull.Value, so the new
        ' row's register column is written as NULL. In multi-register mode with register 4 chosen,
        ' it returns 4.
        If Not ModeMultiCaisse() OrElse CaisseCourante <= 0 Then Return DBNull.Value
        Return CaisseCourante
    End Function

    ' ═════════════════════════════════════════════════════════════════════════
    '  8) FILTRE PAR CATÉGORIES AUTORISÉES
    '     Quand le multi-caisse est actif, la caisse courante ne peut vendre
    '     QUE les catégories qui lui sont affectées (caisses_categories).
    ' ═════════════════════════════════════════════════════════════════════════

    Public Function CategoriesAutorisees(idCaisse As Integer) As List(Of Integer)
        Dim res As New List(Of Integer)
        ' With no register, this returns an empty list, which the callers below treat as "no
        ' category restriction".
        If idCaisse <= 0 Then Return res
        Try
            Dim dt = DBConfig.ExecDataTable(
                "SELECT DISTINCT id_categorie FROM caisses_categories WHERE id_caisse = @c AND is_deleted = 0",
                {DBConfig.P("@c", idCaisse)})
            If dt IsNot Nothing Then
                For Each r As DataRow In dt.Rows
                    ' Null category ids are skipped. If the query fails, the list stays empty, so
                    ' every category is allowed.
                    If Not r.IsNull("id_categorie") Then res.Add(CInt(r("id_categorie")))
                Next
            End If
        Catch
        End Try
        Return res
    End Function

    Public Function FiltreCategoriesSql(aliasProduits As String) As String
        ' An empty string appends nothing to the caller's WHERE clause, so every product stays
        ' visible.
        If Not ModeMultiCaisse() OrElse CaisseCourante <= 0 Then Return ""
        Dim ids = CategoriesAutorisees(CaisseCourante)
        ' A register with no category assigned is not restricted at all.
        If ids.Count = 0 Then Return ""
        ' For alias "p" with categories 2 and 5, this returns " AND p.id_categorie IN (2,5)". The
        ' list holds only integers read from the table.
        Return $" AND {aliasProduits}.id_categorie IN ({String.Join(",", ids)})"
    End Function

    Public Function ProduitVendable(idProduit As Integer) As Boolean
        ' Every fallback in this function returns True, so a product is refused only when its
        ' known category is missing from a non-empty list.
        If Not ModeMultiCaisse() OrElse CaisseCourante <= 0 Then Return True
        Dim ids = CategoriesAutorisees(CaisseCourante)
        If ids.Count = 0 Then Return True
        Try
            Dim v = LocalDB.ExecScalar(
                "SELECT id_categorie FROM produits WHERE id_produit = @id",
                {LocalDB.P("@id", idProduit)})
            ' An unknown product, or a product without a category, is allowed.
            If v Is Nothing OrElse v Is DBNull.Value Then Return True
            Return ids.Contains(Convert.ToInt32(v))
        Catch
            Return True
        End Try
    End Function

    ' ═════════════════════════════════════════════════════════════════════════
    '  6) FILTRE PAR CAISSE DES LISTES & COMPTEURS
    ' ═════════════════════════════════════════════════════════════════════════
    ' Espace global de factures autorisé seulement aux rôles gérant / admin.
    Public Function FiltreCaisseSql(aliasFactures As String, idCaisse As Integer) As String
        ' The idCaisse passed in is used, not CaisseCourante. The caller chooses which register to
        ' filter on.
        If Not ModeMultiCaisse() Then Return ""          ' ÉTAPE 1 : mono-caisse → aucun filtre

        ' ⚙️ ÉTAPE 2 : une caisse précise → filtrage strict par la caisse.
        If idCaisse > 0 Then
            ' For alias "f" and register 3, this returns " AND f.id_caisse = 3". The role is not
            ' checked, so any user gets the invoices of the register passed in.
            Return $" AND {aliasFactures}.id_caisse = {idCaisse}"
        End If

        ' ⚙️ ÉTAPE 3 : pas encore de caisse choisie (idCaisse = 0).
        If PeutVoirToutesCaisses() Then Return ""        ' ÉTAPE 4 : gérant/admin → espace global
        ' ÉTAPE 5 : limité aux caisses autorisées.
        Dim dt = CaissesAutorisees()
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            ' Aucune caisse autorisée : liste vide par défaut (jamais une fuite).
            Return $" AND {aliasFactures}.id_caisse IS NULL AND 1 = 0"
        End If
        Dim ids As New List(Of Integer)
        For Each r As DataRow In dt.Rows
            ids.Add(CInt(r("id_caisse")))
        Next
        ' For alias "f" and allowed registers 1 and 4, this returns " AND f.id_caisse IN (1,4)".
        ' Invoices with a NULL id_caisse are left out.
        Return $" AND {aliasFactures}.id_caisse IN ({String.Join(",", ids)})"
    End Function

End Module
