Imports Microsoft.Data.Sqlite
Imports MySql.Data.MySqlClient

''' <summary>
''' Initialise la base SQLite locale et gère l'import depuis MySQL.
''' 
''' COMPORTEMENT :
''' Initialize()             → applique les migrations, crée les tables SQLite si elles
'''                           n'existent pas. Si SQLite vient d'être créée, importe depuis MySQL.
''' ImportFromMySQL()        → importe (INSERT OR REPLACE) les données de MySQL dans
'''                           la base SQLite, dans une seule transaction.
''' </summary>
Public Module DatabaseInitializer

    ''' <summary>
    ''' Compared by CreateSchema with the schema_version value stored in _sync_meta. When the stored
    ''' number is at least this one, CreateSchema returns without running anything. Raising it makes
    ''' every existing database run CreateSchema once more. Its statements all use IF NOT EXISTS, so
    ''' existing tables keep their old columns and CHECK text, and such changes still need a step
    ''' like those in EnsureAdditionalTables or the catalogue rewrites.
    ''' </summary>
    Private Const SCHEMA_VERSION As Integer = 1   ' v1 : schéma initial complet

    ' =========================================================================
    '  INITIALISATION PRINCIPALE
    ' =========================================================================

    Public Sub Initialize(Optional doImportMySQL As Boolean = True)
        ' Read before the catalogue rewrites, CreateSchema and EnsureAdditionalTables change
        ' anything. The import decision further down therefore depends on the database as it was
        ' at startup, not on tables this method has just created.
        Dim sqliteJustCreated As Boolean = Not LocalDB.IsInitialized()

        ' Correction automatique : supprimer du catalogue sqlite_master les entrées
        ' orphelines 'utilisateurs_old' laissées par une ancienne migration, et
        ' corriger les déclarations qui y font encore référence.
        ' Cette étape se produit avant CreateSchema().
        FixOrphanedUtilisateursOldReferences()

        ' Migration « imprimeur » dans la contrainte CHECK role des bases existantes.
        MigrateRoleImprimeur()

        ' Créer le schéma SQLite (sans toucher aux données existantes)
        CreateSchema()

        ' Créer les tables additionnelles (v1.1+) — idempotent
        EnsureAdditionalTables()

        ' Migration « mobile_money » des CHECK constraints in-line, que CreateSchema (IF NOT
        ' EXISTS) ne met pas à jour : après lui, pour couvrir aussi une base toute neuve.
        MigrateModePaiementMobileMoney()

        ' Si SQLite vient d'être créée → importer depuis MySQL
        If sqliteJustCreated AndAlso doImportMySQL Then
            ' Any exception from the reachability check or from ImportFromMySQL ends here,
            ' including the wrapped one ImportFromMySQL throws after rolling back its transaction.
            ' A failed import therefore never stops start-up, and the local tables stay exactly as
            ' the schema steps left them.
            Try
                ' The import runs only when this check returns True. ImportFromMySQL still opens
                ' its own test connection and throws if that fails.
                If DBConfig.CanReachMySQL(3) Then
                    ' Runs last, after CreateSchema and EnsureAdditionalTables, so every table the
                    ' import writes to already exists in its current layout.
                    ImportFromMySQL()
                End If
            Catch ex As Exception
                ' MySQL inaccessible — SQLite vide, l'app continue offline
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Rewrites catalogue text that still names utilisateurs_old. The rebuild in
    ''' EnsureAdditionalTables renames utilisateurs to utilisateurs_old before dropping it. With
    ''' SQLite's default settings, ALTER TABLE RENAME also rewrites the REFERENCES clauses of other
    ''' tables to the new name, so those clauses can be left naming a dropped table. This runs first
    ''' in Initialize, on its own connection, and any error is swallowed.
    ''' </summary>
    Private Sub FixOrphanedUtilisateursOldReferences()
        ' Every error, including one raised after writable_schema was switched on, ends in the
        ' empty Catch; the connection is disposed by its Using block either way.
        Try
            Using cn As New SqliteConnection(LocalDB.ConnectionString)
                cn.Open()
                ' True when at least one catalogue row belongs to utilisateurs_old; decides
                ' whether the two rewrites below run.
                Dim hasOrphan As Boolean
                ' Activer writable_schema pour pouvoir lire / modifier sqlite_master
                ' sans que SQLite n'effectue de validation
                Using cmd As New SqliteCommand("PRAGMA writable_schema = ON;", cn)
                    ' The flag applies to this connection only, so every catalogue edit below must
                    ' go through cn.
                    cmd.ExecuteNonQuery()
                End Using
                ' tbl_name holds the owning table for index and trigger rows as well as for the
                ' table row itself, so the count covers utilisateurs_old together with anything
                ' attached to it. On a database with none, both rewrites are skipped.
                Using cmd As New SqliteCommand("SELECT COUNT(*) FROM sqlite_master WHERE tbl_name='utilisateurs_old'", cn)
                    hasOrphan = Convert.ToInt64(cmd.ExecuteScalar()) > 0
                End Using
                If hasOrphan Then
                    ' Corriger les déclarations qui référencent encore l'ancien nom
                    Using cmd As New SqliteCommand(
                        "UPDATE sqlite_master SET sql = REPLACE(sql, 'utilisateurs_old', 'utilisateurs') " &
                        "WHERE type='table' AND name <> 'utilisateurs_old' " &
                        "AND sql LIKE '%utilisateurs_old%';", cn)
                        ' Only rows of type 'table' other than utilisateurs_old are rewritten, and
                        ' REPLACE changes every occurrence in the text. For example, a clause
                        ' REFERENCES utilisateurs_old(user_id) becomes REFERENCES
                        ' utilisateurs(user_id), which points again at the rebuilt table. The LIKE
                        ' condition leaves other rows untouched.
                        cmd.ExecuteNonQuery()
                    End Using
                    ' Supprimer toutes les lignes du catalogue qui concernent l'ancien nom
                    Using cmd As New SqliteCommand(
                        "DELETE FROM sqlite_master WHERE tbl_name='utilisateurs_old';", cn)
                        ' Removes the table row and every index or trigger row whose tbl_name is
                        ' utilisateurs_old. Triggers defined on other tables are not matched by
                        ' this condition.
                        cmd.ExecuteNonQuery()
                    End Using
                End If
                ' RESET switches writable_schema off and makes SQLite reload the schema from the
                ' edited catalogue. It runs whether or not anything was changed.
                Using cmd As New SqliteCommand("PRAGMA writable_schema = RESET;", cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ' Ignorer les erreurs — la migration normale prend le relais
        End Try
    End Sub

    ''' <summary>
    ''' Migration pour les bases existantes (avant l'ajout de « mobile_money » aux
    ''' contraintes CHECK du schéma) : met à jour la contrainte in-line dans
    ''' factures, paiements, versements_credit et retours_vente.
    ''' </summary>
    Private Sub MigrateModePaiementMobileMoney()
        ' Errors are swallowed, so a database whose stored CHECK text differs from the patterns
        ' simply keeps its old constraint.
        Try
            Using cn As New SqliteConnection(LocalDB.ConnectionString)
                ' Without a transaction, each UPDATE below commits on its own. A failure partway
                ' leaves the tables already rewritten in their new form.
                cn.Open() ' Connexion directe, sans transaction

                ' SQLite refuses the UPDATEs on sqlite_master below unless this connection-level
                ' flag is on.
                Using cmd As New SqliteCommand("PRAGMA writable_schema = ON;", cn)
                    cmd.ExecuteNonQuery()
                End Using

                ' (table, séquence CHECK actuelle, séquence CHECK nouvelle)
                ' NOTE : « espèces » DOIT correspondre exactement au schéma écrit
                ' (avec accent é, pas la variante décomposée e+combined acute).
                Dim patterns() As (tbl As String, oldSql As String, newSql As String) = {
                    ("factures",
                     "CHECK(mode_paiement IN ('espèces','carte','chèque','virement'))",
                     "CHECK(mode_paiement IN ('espèces','carte','chèque','virement','mobile_money'))"),
                    ("paiements",
                     "CHECK(mode_paiement IN ('espèces','carte','chèque','virement'))",
                     "CHECK(mode_paiement IN ('espèces','carte','chèque','virement','mobile_money'))"),
                    ("versements_credit",
                     "CHECK(mode_paiement IN ('espèces','carte','chèque','virement'))",
                     "CHECK(mode_paiement IN ('espèces','carte','chèque','virement','mobile_money'))"),
                    ("retours_vente",
                     "CHECK(mode_remboursement IN ('espèces','carte','chèque','virement','avoir','reduction_credit'))",
                     "CHECK(mode_remboursement IN ('espèces','carte','chèque','virement','mobile_money','avoir','reduction_credit'))")
                }

                ' Each tuple names one table, the exact CHECK text written in its stored CREATE
                ' statement, and the text that replaces it. The replacement does not contain the
                ' old text, since 'virement' is followed by ,'mobile_money' instead of )), so a
                ' second run finds nothing to match.
                For Each pat In patterns
                    ' LIKE acts only as a filter. It ignores ASCII case and treats _ as a
                    ' wildcard, while REPLACE matches byte for byte, so a row that passes LIKE
                    ' without holding the exact text is written back unchanged. A stored statement
                    ' written with different spacing, such as CHECK (mode_paiement, never matches.
                    Using cmd As New SqliteCommand(
                        "UPDATE sqlite_master SET sql = REPLACE(sql, @old, @new) " &
                        "WHERE type = 'table' AND name = @tbl " &
                        "AND sql LIKE '%' || @old || '%'", cn)
                        ' The same text is bound for the LIKE pattern and for REPLACE, so both
                        ' look for one string.
                        cmd.Parameters.AddWithValue("@old", pat.oldSql)
                        cmd.Parameters.AddWithValue("@new", pat.newSql)
                        cmd.Parameters.AddWithValue("@tbl", pat.tbl)
                        ' The returned count of changed rows is discarded; zero is normal for a
                        ' table already migrated or absent.
                        cmd.ExecuteNonQuery()
                    End Using
                Next

                ' Turns the flag off and reloads the schema on this connection, so the new CHECK
                ' text takes effect for it.
                Using cmd As New SqliteCommand("PRAGMA writable_schema = RESET;", cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            ' Libérer toutes les connexions du pool pour que la prochaine connexion
            ' re-lise le schéma à jour (inoffensif si pas de pool actif)
            Microsoft.Data.Sqlite.SqliteConnection.ClearAllPools()
        Catch
            ' Migration optionnelle — CreateSchema prend le relais pour les bases existantes
        End Try
    End Sub

    ''' <summary>
    ''' Migration pour ajouter le rôle « imprimeur » à la table utilisateurs des
    ''' bases existantes. Met à jour le sqlite_master directement.
    ''' </summary>
    Private Sub MigrateRoleImprimeur()
        ' Any error ends in the empty Catch, which leaves the role constraint as it was.
        Try
            Using cn As New SqliteConnection(LocalDB.ConnectionString)
                cn.Open()
                ' Same technique as MigrateModePaiementMobileMoney: the flag allows the catalogue
                ' edit, and it is reset once the single UPDATE has run.
                Using cmd As New SqliteCommand("PRAGMA writable_schema = ON;", cn)
                    cmd.ExecuteNonQuery()
                End Using
                ' Only the utilisateurs row holding the exact three-role CHECK is rewritten. For
                ' example, CHECK(role IN ('admin','gerant','caissier')) becomes CHECK(role IN
                ' ('admin','gerant','caissier','imprimeur')). A table still in the 'Admin','User'
                ' form does not match; EnsureAdditionalTables rebuilds it later instead.
                Using cmd As New SqliteCommand(
                    "UPDATE sqlite_master SET sql = REPLACE(sql, @old, @new) " &
                    "WHERE type = 'table' AND name = 'utilisateurs' " &
                    "AND sql LIKE '%' || @old || '%'", cn)
                    cmd.Parameters.AddWithValue("@old", "CHECK(role IN ('admin','gerant','caissier'))")
                    ' The new text does not contain the old one, because 'caissier' is followed by
                    ' ,'imprimeur' instead of )), so running this again changes nothing.
                    cmd.Parameters.AddWithValue("@new", "CHECK(role IN ('admin','gerant','caissier','imprimeur'))")
                    cmd.ExecuteNonQuery()
                End Using
                ' Reset turns writable_schema off and reloads the schema for this connection.
                Using cmd As New SqliteCommand("PRAGMA writable_schema = RESET;", cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            ' Connections opened afterwards by CreateSchema and EnsureAdditionalTables may come
            ' from the pool. Clearing it makes them start from the rewritten schema instead of one
            ' loaded before the edit.
            Microsoft.Data.Sqlite.SqliteConnection.ClearAllPools()
        Catch ' Migration optionnelle — CreateSchema prend le relais pour les bases existantes
        End Try
    End Sub

    ''' <summary>
    ''' Crée les tables supplémentaires (v1.1+) si absentes.
    ''' Idempotent — peut être appelé plusieurs fois sans risque.
    ''' </summary>
    Private Sub EnsureAdditionalTables()
        ' This outer Catch only receives errors from opening the connection or starting the
        ' transaction, or from the rollback itself. Failures inside the transaction are caught and
        ' rolled back below without being rethrown, so nothing from this method reaches
        ' Initialize.
        Try
            ' Every statement in this method runs on this one connection and transaction.
            Using cn = LocalDB.OpenConnection()
                ' All creations and migrations share one transaction. An unguarded statement that
                ' fails rolls back everything done here, including tables created earlier in the
                ' method. The ALTER TABLE steps wrapped in their own Try only skip themselves.
                Using tx = cn.BeginTransaction()
                    Try
                        ' ── Table utilisateurs (idempotent, utilisée à l'inscription) ──
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS utilisateurs (
                                user_id         INTEGER PRIMARY KEY AUTOINCREMENT,
                                username        TEXT    NOT NULL UNIQUE,
                                password        TEXT    NOT NULL,
                                email           TEXT    UNIQUE,
                                role            TEXT    NOT NULL DEFAULT 'caissier'
                                                CHECK(role IN ('admin','gerant','caissier','imprimeur')),
                                poste           TEXT,
                                create_at       TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                last_modified   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                is_deleted      INTEGER DEFAULT 0
                            )")

                        ' Migration : convertir l'ancien schéma de rôle obsolète
                        ' (CHECK role IN ('Admin','User')) à celui attendu par l'app
                        ' (CHECK role IN ('admin','gerant','caissier','imprimeur') + mapping de casse)
                        Try
                            ' Stays Nothing when utilisateurs has no catalogue row, which skips
                            ' the rebuild.
                            Dim oldSchema As String = Nothing
                            ' Reads the stored CREATE text inside the current transaction, so it
                            ' sees the table just created above when it was absent before.
                            Using cmdSchema As New SqliteCommand(
                                "SELECT sql FROM sqlite_master WHERE type='table' AND name='utilisateurs'",
                                cn, tx)
                                Dim schemaObj = cmdSchema.ExecuteScalar()
                                If schemaObj IsNot Nothing Then oldSchema = schemaObj.ToString()
                            End Using
                            ' String.Contains is an ordinal, case-sensitive match, so only the old
                            ' two-role form matches. The current text lists 'admin','gerant' and
                            ' is never rebuilt by this branch.
                            If oldSchema IsNot Nothing AndAlso oldSchema.Contains("'Admin','User'") Then
                                ' With SQLite's default settings, this rename also rewrites
                                ' REFERENCES clauses in other tables to name utilisateurs_old.
                                ' Once that table is dropped below, those clauses are what
                                ' FixOrphanedUtilisateursOldReferences turns back into
                                ' utilisateurs at the next start.
                                ExecDDL(cn, tx, "ALTER TABLE utilisateurs RENAME TO utilisateurs_old")
                                ' The new table repeats the current definition exactly, so its
                                ' role CHECK matches the text MigrateRoleImprimeur produces.
                                ExecDDL(cn, tx, "
                                    CREATE TABLE utilisateurs (
                                        user_id         INTEGER PRIMARY KEY AUTOINCREMENT,
                                        username        TEXT    NOT NULL UNIQUE,
                                        password        TEXT    NOT NULL,
                                        email           TEXT    UNIQUE,
                                        role            TEXT    NOT NULL DEFAULT 'caissier'
                                                        CHECK(role IN ('admin','gerant','caissier','imprimeur')),
                                        poste           TEXT,
                                        create_at       TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                        last_modified   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                        is_deleted      INTEGER DEFAULT 0
                                    )")
                                ' user_id values are copied unchanged, so rows in other tables
                                ' keep pointing at the same users. Roles map by lower case:
                                ' 'Admin' or 'ADMIN' becomes 'admin'. 'User', any other value and
                                ' NULL become 'caissier', because LOWER(NULL) compared with
                                ' 'admin' is not true. Every copied role therefore satisfies the
                                ' new CHECK.
                                ExecDDL(cn, tx, "
                                    INSERT INTO utilisateurs (user_id, username, password, email, role, poste, create_at, last_modified, is_deleted)
                                    SELECT user_id, username, password, email,
                                           CASE WHEN LOWER(role) = 'admin' THEN 'admin' ELSE 'caissier' END,
                                           poste, create_at, last_modified, is_deleted
                                    FROM utilisateurs_old")
                                ' Drops the renamed copy once its rows are in the new table; its
                                ' indexes and triggers go with it.
                                ExecDDL(cn, tx, "DROP TABLE utilisateurs_old")
                            End If
                        Catch
                            ' Table déjà dans le bon format ou DB vide
                        End Try

                        ' Fires after any UPDATE and stamps last_modified on the same row through
                        ' rowid. With SQLite's recursive_triggers setting off, its default, the
                        ' inner UPDATE does not fire this trigger again.
                        ExecDDL(cn, tx, "
                            CREATE TRIGGER IF NOT EXISTS trg_utilisateurs_modified
                            AFTER UPDATE ON utilisateurs
                            FOR EACH ROW
                            BEGIN
                                UPDATE utilisateurs SET last_modified = strftime('%Y-%m-%dT%H:%M:%f', 'now')
                                WHERE rowid = NEW.rowid;
                            END")
                        ' Purchase orders: statut starts at 'brouillon' and accepts only the three
                        ' listed values. id_fournisseur may be NULL, but id_utilisateur may not.
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS approvisionnements (
                                id_approvisionnement  INTEGER PRIMARY KEY AUTOINCREMENT,
                                numero_appro          TEXT    NOT NULL UNIQUE,
                                id_fournisseur        INTEGER,
                                id_utilisateur        INTEGER NOT NULL,
                                date_appro            TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                date_reception        TEXT,
                                statut                TEXT    DEFAULT 'brouillon'
                                                      CHECK(statut IN ('brouillon','reçu','annulé')),
                                montant_total         REAL    DEFAULT 0,
                                notes                 TEXT,
                                last_modified         TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                is_deleted            INTEGER DEFAULT 0,
                                FOREIGN KEY (id_fournisseur) REFERENCES fournisseurs(id_fournisseur),
                                FOREIGN KEY (id_utilisateur) REFERENCES utilisateurs(user_id)
                            )")

                        ' Lines of a purchase order, linked through id_approvisionnement. Ordered
                        ' and received quantities are separate REAL columns, so fractional amounts
                        ' and partial receipts can be stored.
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS lignes_approvisionnement (
                                id_ligne_appro        INTEGER PRIMARY KEY AUTOINCREMENT,
                                id_approvisionnement  INTEGER NOT NULL,
                                id_produit            INTEGER NOT NULL,
                                quantite_commandee    REAL    NOT NULL DEFAULT 0,
                                quantite_recue        REAL    DEFAULT 0,
                                prix_achat_unitaire   REAL    DEFAULT 0,
                                montant_total         REAL    DEFAULT 0,
                                last_modified         TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                is_deleted            INTEGER DEFAULT 0,
                                FOREIGN KEY (id_approvisionnement) REFERENCES approvisionnements(id_approvisionnement),
                                FOREIGN KEY (id_produit)           REFERENCES produits(id_produit)
                            )")

                        ' The date_appro DESC index supports newest-first sorting of purchase
                        ' orders.
                        ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_appro_date    ON approvisionnements(date_appro DESC)")
                        ' Serves lookups of one purchase order's lines by id_approvisionnement.
                        ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_lignes_appro  ON lignes_approvisionnement(id_approvisionnement)")

                        ' ── Historique des synchronisations ──
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS sync_history (
                                id          INTEGER PRIMARY KEY AUTOINCREMENT,
                                date_utc    TEXT    NOT NULL DEFAULT (strftime('%Y-%m-%dT%H:%M:%S', 'now')),
                                pushed      INTEGER DEFAULT 0,
                                pulled      INTEGER DEFAULT 0,
                                total       INTEGER DEFAULT 0,
                                statut      TEXT    DEFAULT 'ok',
                                message     TEXT
                            )")
                        ' sync_history stores date_utc to the second, without the milliseconds the
                        ' other timestamps carry; this index orders it newest first.
                        ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_sync_history_date ON sync_history(date_utc DESC)")

                        ' Migration : ajouter colonnes montant_percu / montant_rendu à paiements
                        Dim colsPaiements() As String = {
                            "montant_percu REAL DEFAULT 0",
                            "montant_rendu REAL DEFAULT 0"}
                        ' ALTER TABLE ADD COLUMN fails when the column already exists or the table
                        ' is missing. The Try around each column swallows only that statement's
                        ' error, so reruns pass through and the transaction continues.
                        For Each col In colsPaiements
                            Try
                                ExecDDL(cn, tx, "ALTER TABLE paiements ADD COLUMN " & col)
                            Catch
                            End Try
                        Next

                        ' Migration : ajouter est_credit / solde_du à factures si pas encore fait
                        Dim colsFactures() As String = {
                            "est_credit INTEGER DEFAULT 0",
                            "solde_du REAL DEFAULT 0"}
                        ' Same pattern for factures. ADD COLUMN fills existing invoices from the
                        ' default, so they read est_credit 0 and solde_du 0.
                        For Each col In colsFactures
                            Try
                                ExecDDL(cn, tx, "ALTER TABLE factures ADD COLUMN " & col)
                            Catch
                            End Try
                        Next

                        ' Migration : statut_travail + date_livraison_prevue
                        Dim colsWorkflow() As String = {
                            "statut_travail TEXT",
                            "date_livraison_prevue TEXT"}
                        ' These two columns have no default, so invoices that existed before read
                        ' NULL in both.
                        For Each col In colsWorkflow
                            Try
                                ExecDDL(cn, tx, "ALTER TABLE factures ADD COLUMN " & col)
                            Catch
                            End Try
                        Next

                        ' Migration : colonne remise dans lignes_facture
                        Try
                            ' Rows already in lignes_facture get remise 0 from the column default.
                            ExecDDL(cn, tx, "ALTER TABLE lignes_facture ADD COLUMN remise REAL DEFAULT 0")
                        Catch
                        End Try

                        ' Migration : colonne facture_qrcode_actif dans boutique_info
                        Try
                            ' An existing boutique_info row receives 0 from the default.
                            ExecDDL(cn, tx, "ALTER TABLE boutique_info ADD COLUMN facture_qrcode_actif INTEGER DEFAULT 0")
                        Catch
                        End Try

                        ' ── Versements crédit ──
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS versements_credit (
                                id_versement   INTEGER PRIMARY KEY AUTOINCREMENT,
                                id_facture     INTEGER NOT NULL,
                                montant        REAL    NOT NULL,
                                mode_paiement  TEXT    NOT NULL DEFAULT 'espèces'
                                               CHECK(mode_paiement IN ('espèces','carte','chèque','virement','mobile_money')),
                                date_versement TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                id_utilisateur INTEGER,
                                notes          TEXT,
                                last_modified  TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                is_deleted     INTEGER DEFAULT 0,
                                FOREIGN KEY (id_facture)     REFERENCES factures(id_facture),
                                FOREIGN KEY (id_utilisateur) REFERENCES utilisateurs(user_id)
                            )")

                        ' ── Retours vente ──
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS retours_vente (
                                id_retour          INTEGER PRIMARY KEY AUTOINCREMENT,
                                numero_retour      TEXT    UNIQUE,
                                id_facture         INTEGER NOT NULL,
                                id_utilisateur     INTEGER,
                                date_retour        TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                motif              TEXT,
                                mode_remboursement TEXT
                                               CHECK(mode_remboursement IN ('espèces','carte','chèque','virement','mobile_money','avoir','reduction_credit')),
                                montant_total      REAL    DEFAULT 0,
                                last_modified      TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                is_deleted         INTEGER DEFAULT 0,
                                FOREIGN KEY (id_facture)     REFERENCES factures(id_facture),
                                FOREIGN KEY (id_utilisateur) REFERENCES utilisateurs(user_id)
                            )")

                        ' Each returned line points to the sold invoice line through
                        ' id_ligne_facture and repeats the product and amounts. Its is_deleted
                        ' value decides whether the stock trigger on insert runs.
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS lignes_retour (
                                id_ligne_retour    INTEGER PRIMARY KEY AUTOINCREMENT,
                                id_retour          INTEGER NOT NULL,
                                id_ligne_facture   INTEGER NOT NULL,
                                id_produit         INTEGER NOT NULL,
                                quantite_retournee REAL    NOT NULL DEFAULT 0,
                                montant_ht         REAL    DEFAULT 0,
                                montant_tva        REAL    DEFAULT 0,
                                montant_ttc        REAL    DEFAULT 0,
                                last_modified      TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                is_deleted         INTEGER DEFAULT 0,
                                FOREIGN KEY (id_retour)        REFERENCES retours_vente(id_retour),
                                FOREIGN KEY (id_ligne_facture) REFERENCES lignes_facture(id_ligne),
                                FOREIGN KEY (id_produit)       REFERENCES produits(id_produit)
                            )")

                        ' Trigger : remise en stock lors d'un retour vente
                        ExecDDL(cn, tx, "
                            CREATE TRIGGER IF NOT EXISTS trg_stock_retour
                            AFTER INSERT ON lignes_retour
                            WHEN NEW.is_deleted = 0
                            BEGIN
                                UPDATE produits
                                SET stock_actuel = stock_actuel + NEW.quantite_retournee,
                                    last_modified = strftime('%Y-%m-%dT%H:%M:%f','now')
                                WHERE id_produit = NEW.id_produit;
                            END")

                        ' ── Migration v2.0 : Consommables + types produit ──
                        ExecDDL(cn, tx, "INSERT OR IGNORE INTO categories (nom_categorie, description) VALUES ('Commande spéciale', 'Articles vendus sur commande, non stockés en boutique')")

                        ' type_produit defaults to 'article', and ADD COLUMN fills existing
                        ' products with that default, so older rows count as stocked articles for
                        ' the filtered stock triggers. The column is added before
                        ' MigrerTriggersStockServices runs, since its triggers test this column.
                        Dim colsProduits() As String = {
                            "type_produit TEXT DEFAULT 'article'",
                            "prix_m2 REAL DEFAULT 0"
                        }
                        For Each col In colsProduits
                            Try
                                ExecDDL(cn, tx, "ALTER TABLE produits ADD COLUMN " & col)
                            Catch
                            End Try
                        Next

                        ' largeur and hauteur have no default, so existing invoice lines keep NULL
                        ' dimensions.
                        Dim colsLigneFacture() As String = {
                            "largeur REAL",
                            "hauteur REAL"
                        }
                        For Each col In colsLigneFacture
                            Try
                                ExecDDL(cn, tx, "ALTER TABLE lignes_facture ADD COLUMN " & col)
                            Catch
                            End Try
                        Next

                        ' Migration : corriger les triggers de stock pour ignorer les produits non stockés
                        MigrerTriggersStockServices(cn, tx)

                        ' unite accepts only 'm²' and 'unité', with 'm²' as default. Stored values
                        ' must use exactly these characters, including the superscript two and the
                        ' accent.
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS consommables (
                                id_consommable   INTEGER PRIMARY KEY AUTOINCREMENT,
                                nom              TEXT    NOT NULL,
                                unite            TEXT    DEFAULT 'm²'
                                                 CHECK(unite IN ('m²','unité')),
                                stock_actuel     REAL    DEFAULT 0,
                                seuil_alerte     REAL    DEFAULT 0,
                                chute_pourcent   REAL    DEFAULT 0,
                                largeur_rouleau  REAL    DEFAULT 0,
                                longueur_rouleau REAL    DEFAULT 0,
                                unites_par_paquet REAL   DEFAULT 0,
                                notes            TEXT,
                                actif            INTEGER DEFAULT 1,
                                last_modified    TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                is_deleted       INTEGER DEFAULT 0
                            )")

                        ' Ajouter les colonnes techniques si la table existait déjà (idempotent)
                        Dim colsConso() As String = {
                            "largeur_rouleau REAL DEFAULT 0",
                            "longueur_rouleau REAL DEFAULT 0",
                            "unites_par_paquet REAL DEFAULT 0"
                        }
                        ' On a table just created with these columns, every ALTER fails as a
                        ' duplicate and is swallowed. On an older table without them, each column
                        ' is added with default 0, which existing rows take.
                        For Each col In colsConso
                            Try
                                ExecDDL(cn, tx, "ALTER TABLE consommables ADD COLUMN " & col)
                            Catch
                            End Try
                        Next

                        ' Ajouter id_consommable aux produits (lien produit standard → consommable)
                        Try
                            ' A nullable link from a product to a consommables row. It is declared
                            ' without a foreign key, so SQLite does not check it against
                            ' consommables.
                            ExecDDL(cn, tx, "ALTER TABLE produits ADD COLUMN id_consommable INTEGER")
                        Catch
                        End Try

                        ' Quotes: statut starts at 'brouillon' and accepts only the five listed
                        ' values. id_facture is nullable and declared without a foreign key, so a
                        ' quote can exist without an invoice.
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS devis (
                                id_devis       INTEGER PRIMARY KEY AUTOINCREMENT,
                                numero_devis   TEXT    NOT NULL UNIQUE,
                                id_client      INTEGER,
                                id_utilisateur INTEGER NOT NULL,
                                date_devis     TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                date_validite  TEXT,
                                statut         TEXT    DEFAULT 'brouillon'
                                               CHECK(statut IN ('brouillon','envoyé','accepté','expiré','annulé')),
                                montant_ht     REAL    DEFAULT 0,
                                montant_tva    REAL    DEFAULT 0,
                                montant_ttc    REAL    DEFAULT 0,
                                remise         REAL    DEFAULT 0,
                                notes          TEXT,
                                id_facture     INTEGER,
                                last_modified  TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                is_deleted     INTEGER DEFAULT 0,
                                FOREIGN KEY (id_client)      REFERENCES clients(id_client),
                                FOREIGN KEY (id_utilisateur) REFERENCES utilisateurs(user_id)
                            )")

                        ' Quote lines mirror invoice lines, including remise and the optional
                        ' largeur and hauteur. id_devis and id_produit are checked as foreign keys
                        ' only when SQLite foreign key enforcement is on.
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS lignes_devis (
                                id_ligne_devis INTEGER PRIMARY KEY AUTOINCREMENT,
                                id_devis       INTEGER NOT NULL,
                                id_produit     INTEGER NOT NULL,
                                quantite       REAL    NOT NULL DEFAULT 0,
                                prix_unitaire  REAL    NOT NULL DEFAULT 0,
                                taux_tva       REAL    DEFAULT 0,
                                montant_ht     REAL    DEFAULT 0,
                                montant_tva    REAL    DEFAULT 0,
                                montant_ttc    REAL    DEFAULT 0,
                                remise         REAL    DEFAULT 0,
                                largeur        REAL,
                                hauteur        REAL,
                                last_modified  TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                is_deleted     INTEGER DEFAULT 0,
                                FOREIGN KEY (id_devis)   REFERENCES devis(id_devis),
                                FOREIGN KEY (id_produit) REFERENCES produits(id_produit)
                            )")

                        ' These indexes serve listing quotes newest first, filtering them by
                        ' status, and reading one quote's lines.
                        ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_devis_date    ON devis(date_devis DESC)")
                        ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_devis_statut  ON devis(statut)")
                        ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_lignes_devis  ON lignes_devis(id_devis)")

                        ' Movement log for consumables: stock_avant and stock_apres record the
                        ' level around each movement, and type_mouvement accepts only 'sortie',
                        ' 'entree' or 'ajustement'. Only id_consommable is a declared foreign key;
                        ' id_facture, id_produit and id_utilisateur are plain integers.
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS mouvements_consommable (
                                id_mouvement    INTEGER PRIMARY KEY AUTOINCREMENT,
                                id_consommable  INTEGER NOT NULL,
                                type_mouvement  TEXT    NOT NULL
                                                CHECK(type_mouvement IN ('sortie','entree','ajustement')),
                                quantite        REAL    NOT NULL DEFAULT 0,
                                stock_avant     REAL    DEFAULT 0,
                                stock_apres     REAL    DEFAULT 0,
                                id_facture      INTEGER,
                                id_produit      INTEGER,
                                id_utilisateur  INTEGER,
                                date_mouvement  TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                raison          TEXT,
                                last_modified   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                is_deleted      INTEGER DEFAULT 0,
                                FOREIGN KEY (id_consommable) REFERENCES consommables(id_consommable)
                            )")

                        ' One index serves lookups by consumable and the next serves newest-first
                        ' ordering by date.
                        ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_mvt_conso_id   ON mouvements_consommable(id_consommable)")
                        ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_mvt_conso_date ON mouvements_consommable(date_mouvement DESC)")

                        ' Trigger last_modified pour les nouvelles tables
                        For Each tblName In {"devis", "lignes_devis", "consommables", "mouvements_consommable"}
                            ' The three placeholders all receive the same name. For example,
                            ' "devis" yields trigger trg_devis_modified on devis, which updates
                            ' devis. The names come from the fixed array above. IF NOT EXISTS
                            ' keeps any existing trigger of that name unchanged.
                            ExecDDL(cn, tx, String.Format("
                                CREATE TRIGGER IF NOT EXISTS trg_{0}_modified
                                AFTER UPDATE ON {1}
                                FOR EACH ROW
                                BEGIN
                                    UPDATE {2} SET last_modified = strftime('%Y-%m-%dT%H:%M:%f', 'now')
                                    WHERE rowid = NEW.rowid;
                                END", tblName, tblName, tblName))
                        Next

                        ' ─── Dépenses ───
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS depenses (
                                id_depense     INTEGER PRIMARY KEY AUTOINCREMENT,
                                categorie      TEXT    NOT NULL,
                                montant        REAL    NOT NULL DEFAULT 0,
                                description    TEXT,
                                id_reference   INTEGER,
                                date_depense   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                id_utilisateur INTEGER,
                                last_modified  TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                is_deleted     INTEGER DEFAULT 0,
                                FOREIGN KEY (id_utilisateur) REFERENCES utilisateurs(user_id)
                            )")

                        ' ─── Multi-Caisses ───
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS caisses (
                                id_caisse     INTEGER PRIMARY KEY AUTOINCREMENT,
                                nom_caisse    TEXT    NOT NULL,
                                description   TEXT,
                                actif         INTEGER DEFAULT 1,
                                date_creation TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                last_modified TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                is_deleted    INTEGER DEFAULT 0
                            )")

                        ' Links users to cash registers. No UNIQUE constraint is declared, so the
                        ' same pair can be stored more than once.
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS caisses_utilisateurs (
                                id_caisse_utilisateur INTEGER PRIMARY KEY AUTOINCREMENT,
                                id_caisse             INTEGER NOT NULL,
                                id_utilisateur        INTEGER NOT NULL,
                                last_modified         TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                is_deleted            INTEGER DEFAULT 0,
                                FOREIGN KEY (id_caisse)      REFERENCES caisses(id_caisse),
                                FOREIGN KEY (id_utilisateur) REFERENCES utilisateurs(user_id)
                            )")

                        ' Links cash registers to categories in the same way, also without a
                        ' UNIQUE constraint on the pair.
                        ExecDDL(cn, tx, "
                            CREATE TABLE IF NOT EXISTS caisses_categories (
                                id_caisse_categorie INTEGER PRIMARY KEY AUTOINCREMENT,
                                id_caisse           INTEGER NOT NULL,
                                id_categorie        INTEGER NOT NULL,
                                last_modified       TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                                is_deleted          INTEGER DEFAULT 0,
                                FOREIGN KEY (id_caisse)    REFERENCES caisses(id_caisse),
                                FOREIGN KEY (id_categorie) REFERENCES categories(id_categorie)
                            )")

                        ' Users are looked up by id_utilisateur in caisses_utilisateurs, and
                        ' categories by id_caisse in caisses_categories.
                        ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_caisses_user  ON caisses_utilisateurs(id_utilisateur)")
                        ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_caisses_cat   ON caisses_categories(id_caisse)")

                        ' Migration : colonne id_caisse sur factures & devis
                        Try
                            ' Existing invoices get NULL in id_caisse, since the column has no
                            ' default.
                            ExecDDL(cn, tx, "ALTER TABLE factures ADD COLUMN id_caisse INTEGER")
                        Catch
                        End Try
                        Try
                            ' devis exists at this point, because it is created earlier in the
                            ' same transaction.
                            ExecDDL(cn, tx, "ALTER TABLE devis ADD COLUMN id_caisse INTEGER")
                        Catch
                        End Try
                        ' This statement is not wrapped in its own Try. If factures lacks
                        ' id_caisse, it fails and the whole transaction is rolled back.
                        ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_factures_caisse ON factures(id_caisse)")

                        ' Migration : mode_multicaisse dans boutique_info
                        Try
                            ' Adds the flag with default 0, which existing rows take.
                            ExecDDL(cn, tx, "ALTER TABLE boutique_info ADD COLUMN mode_multicaisse INTEGER DEFAULT 0")
                        Catch
                        End Try
                        ' Rows present when the column was added already read 0 from its default.
                        ' This UPDATE also sets 0 on rows that hold an explicit NULL.
                        ExecDDL(cn, tx, "UPDATE boutique_info SET mode_multicaisse = 0 WHERE mode_multicaisse IS NULL")

                        ' Triggers last_modified pour les tables caisses
                        For Each tblName In {"caisses", "caisses_utilisateurs", "caisses_categories"}
                            ' Same template as for the quote tables: caisses, caisses_utilisateurs
                            ' and caisses_categories get trg_caisses_modified and its two
                            ' siblings.
                            ExecDDL(cn, tx, String.Format("
                                CREATE TRIGGER IF NOT EXISTS trg_{0}_modified
                                AFTER UPDATE ON {1}
                                FOR EACH ROW
                                BEGIN
                                    UPDATE {2} SET last_modified = strftime('%Y-%m-%dT%H:%M:%f', 'now')
                                    WHERE rowid = NEW.rowid;
                                END", tblName, tblName, tblName))
                        Next

                        ' Commits every table, column, index and trigger of this method together.
                        tx.Commit()
                    Catch
                        ' The exception is not rethrown. On failure, none of the changes from this
                        ' method are kept, and the caller is not told.
                        tx.Rollback()
                    End Try
                End Using
            End Using
        Catch
            ' Silencieux : les erreurs de migration sont ignorées
        End Try
    End Sub

    ''' <summary>
    ''' Migration v2.0 : met à jour les triggers de stock pour qu'ils ne modifient
    ''' que le stock des produits de type 'article'.
    ''' </summary>
    Private Sub MigrerTriggersStockServices(cn As SqliteConnection, tx As SqliteTransaction)
        ' Un trigger doit être recréé s'il existe et que son SQL NE contient PAS
        ' 'type_produit' (c'est-à-dire l'ancienne version sans filtre).
        Dim triggerSansFiltre = Function(nom As String) As Boolean
                                    ' Reads the stored trigger text through the caller's
                                    ' connection and transaction, so triggers created or replaced
                                    ' earlier in the same transaction are visible.
                                    Using cmd As New SqliteCommand("SELECT sql FROM sqlite_master WHERE type='trigger' AND name=@n", cn, tx)
                                        cmd.Parameters.AddWithValue("@n", nom)
                                        Dim result = cmd.ExecuteScalar()
                                        ' True only when the trigger exists and its text lacks
                                        ' 'type_produit'. A missing trigger gives Nothing and
                                        ' returns False, so this routine never creates an absent
                                        ' trigger. After a replacement the text contains the
                                        ' filter, so the next run returns False and leaves it
                                        ' alone.
                                        Return result IsNot Nothing AndAlso result IsNot DBNull.Value AndAlso Not result.ToString().Contains("type_produit")
                                    End Using
                                End Function

        ' ── trg_stock_sortie ──
        If triggerSansFiltre("trg_stock_sortie") Then
            ' The test above has shown that the trigger exists. Dropping it first lets the plain
            ' CREATE TRIGGER below run; with IF NOT EXISTS, the old text would be kept instead.
            ExecDDL(cn, tx, "DROP TRIGGER IF EXISTS trg_stock_sortie")
            ' Same body as CreateSchema's version, except that stock falls only for products whose
            ' type_produit is 'article' or NULL, through COALESCE; invoice totals are recomputed
            ' for every line. Example: selling 3 units of a product whose type is not 'article'
            ' leaves its stock_actuel unchanged, while the invoice totals still include the line.
            ExecDDL(cn, tx, "
                CREATE TRIGGER trg_stock_sortie
                AFTER INSERT ON lignes_facture
                FOR EACH ROW
                BEGIN
                    UPDATE produits
                    SET stock_actuel  = stock_actuel - NEW.quantite,
                        last_modified = strftime('%Y-%m-%dT%H:%M:%f', 'now')
                    WHERE id_produit = NEW.id_produit
                      AND COALESCE(type_produit, 'article') = 'article';

                    UPDATE factures
                    SET montant_ht  = (SELECT COALESCE(SUM(montant_ht), 0)  FROM lignes_facture WHERE id_facture = NEW.id_facture AND is_deleted = 0),
                        montant_tva = (SELECT COALESCE(SUM(montant_tva), 0) FROM lignes_facture WHERE id_facture = NEW.id_facture AND is_deleted = 0),
                        montant_ttc = (SELECT COALESCE(SUM(montant_ttc), 0) FROM lignes_facture WHERE id_facture = NEW.id_facture AND is_deleted = 0),
                        last_modified = strftime('%Y-%m-%dT%H:%M:%f', 'now')
                    WHERE id_facture = NEW.id_facture;
                END")
        End If

        ' ── trg_stock_restauration ──
        If triggerSansFiltre("trg_stock_restauration") Then
            ' Same replacement for the soft-delete trigger, under the same condition.
            ExecDDL(cn, tx, "DROP TRIGGER IF EXISTS trg_stock_restauration")
            ' Fires only when is_deleted changes from 0 to 1, so deleting a line twice restores
            ' its stock once. The restore is limited to 'article' products, like the sale trigger,
            ' and the totals are recomputed from the lines still not deleted.
            ExecDDL(cn, tx, "
                CREATE TRIGGER trg_stock_restauration
                AFTER UPDATE ON lignes_facture
                WHEN NEW.is_deleted = 1 AND OLD.is_deleted = 0
                BEGIN
                    UPDATE produits
                    SET stock_actuel  = stock_actuel + OLD.quantite,
                        last_modified = strftime('%Y-%m-%dT%H:%M:%f', 'now')
                    WHERE id_produit = OLD.id_produit
                      AND COALESCE(type_produit, 'article') = 'article';

                    UPDATE factures
                    SET montant_ht  = (SELECT COALESCE(SUM(montant_ht), 0)  FROM lignes_facture WHERE id_facture = OLD.id_facture AND is_deleted = 0),
                        montant_tva = (SELECT COALESCE(SUM(montant_tva), 0) FROM lignes_facture WHERE id_facture = OLD.id_facture AND is_deleted = 0),
                        montant_ttc = (SELECT COALESCE(SUM(montant_ttc), 0) FROM lignes_facture WHERE id_facture = OLD.id_facture AND is_deleted = 0),
                        last_modified = strftime('%Y-%m-%dT%H:%M:%f', 'now')
                    WHERE id_facture = OLD.id_facture;
                END")
        End If

        ' ── trg_stock_retour ──
        If triggerSansFiltre("trg_stock_retour") Then
            ' EnsureAdditionalTables creates trg_stock_retour without the filter just before
            ' calling this routine. On a database that lacked it, the trigger is therefore created
            ' and then replaced here, within the same transaction.
            ExecDDL(cn, tx, "DROP TRIGGER IF EXISTS trg_stock_retour")
            ' Returned quantities are added back only for products whose type is 'article' or
            ' NULL.
            ExecDDL(cn, tx, "
                CREATE TRIGGER trg_stock_retour
                AFTER INSERT ON lignes_retour
                WHEN NEW.is_deleted = 0
                BEGIN
                    UPDATE produits
                    SET stock_actuel = stock_actuel + NEW.quantite_retournee,
                        last_modified = strftime('%Y-%m-%dT%H:%M:%f','now')
                    WHERE id_produit = NEW.id_produit
                      AND COALESCE(type_produit, 'article') = 'article';
                END")
        End If
    End Sub

    ' =========================================================================
    '  CRÉATION DU SCHÉMA (tables, index, triggers, vues)
    ' =========================================================================
    Private Sub CreateSchema()
        ' Opens its own connection; the version check and all schema statements share one
        ' transaction.
        Using cn = LocalDB.OpenConnection()
            Using tx = cn.BeginTransaction()
                Try
                    ' GetSchemaVersion returns 0 when _sync_meta or its schema_version row is
                    ' missing or unreadable, so a new database always goes through the full
                    ' creation.
                    Dim version = GetSchemaVersion(cn, tx)
                    ' Example: a stored value of '1' gives 1, which is not below SCHEMA_VERSION 1,
                    ' so the method stops here.
                    If version >= SCHEMA_VERSION Then
                        ' Nothing has been written yet, so rolling back only ends the transaction
                        ' before returning.
                        tx.Rollback()
                        Return ' schéma déjà à jour
                    End If

                    ' ─── Table boutique_info (paramètres boutique, une seule ligne) ───
                    ExecDDL(cn, tx, "
                        CREATE TABLE IF NOT EXISTS boutique_info (
                            id                  INTEGER NOT NULL DEFAULT 1,
                            nom_boutique        TEXT    NOT NULL DEFAULT 'BrasavanPrint',
                            telephone           TEXT    DEFAULT '',
                            telephone2          TEXT    DEFAULT '',
                            email               TEXT    DEFAULT '',
                            adresse             TEXT    DEFAULT '',
                            ville               TEXT    DEFAULT 'Ouagadougou',
                            pays                TEXT    DEFAULT 'Burkina Faso',
                            rccm                TEXT    DEFAULT '',
                            ifu                 TEXT    DEFAULT '',
                            message_remerciement TEXT   DEFAULT 'MERCI DE VOTRE CONFIANCE !',
                            pied_de_page        TEXT    DEFAULT '',
                            last_modified       TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            PRIMARY KEY (id)
                        )")

                    ' ─── Table categories ───
                    ExecDDL(cn, tx, "
                        CREATE TABLE IF NOT EXISTS categories (
                            id_categorie    INTEGER PRIMARY KEY AUTOINCREMENT,
                            nom_categorie   TEXT    NOT NULL UNIQUE,
                            description     TEXT,
                            date_creation   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            last_modified   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            is_deleted      INTEGER DEFAULT 0
                        )")

                    ' ─── Table clients ───
                    ' NOTE : id_client est le PK (AUTOINCREMENT en SQLite)
                    ExecDDL(cn, tx, "
                        CREATE TABLE IF NOT EXISTS clients (
                            id_client           INTEGER PRIMARY KEY AUTOINCREMENT,
                            type_client         TEXT    NOT NULL DEFAULT 'particulier'
                                                CHECK(type_client IN ('particulier','société','inconnu','')),
                            nom                 TEXT,
                            prenom              TEXT,
                            societe             TEXT,
                            rccm                TEXT,
                            ifu                 TEXT,
                            contact_societe     TEXT,
                            email               TEXT,
                            telephone           TEXT,
                            telephone2          TEXT,
                            adresse             TEXT,
                            ville               TEXT,
                            code_postal         TEXT,
                            pays                TEXT    DEFAULT 'Burkina Faso',
                            date_creation       TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            date_modification   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            fidelite_points     INTEGER DEFAULT 0,
                            remise_habituelle   REAL    DEFAULT 0.00,
                            plafond_credit      REAL    DEFAULT 0.00,
                            notes               TEXT,
                            est_actif           INTEGER DEFAULT 1,
                            last_modified       TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            is_deleted          INTEGER DEFAULT 0
                        )")

                    ' ─── Table fournisseurs ───
                    ExecDDL(cn, tx, "
                        CREATE TABLE IF NOT EXISTS fournisseurs (
                            id_fournisseur  INTEGER PRIMARY KEY AUTOINCREMENT,
                            nom_fournisseur TEXT    NOT NULL,
                            contact         TEXT,
                            telephone       TEXT,
                            email           TEXT,
                            adresse         TEXT,
                            ville           TEXT,
                            code_postal     TEXT,
                            pays            TEXT,
                            date_creation   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            last_modified   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            is_deleted      INTEGER DEFAULT 0
                        )")

                    ' ─── Table produits ───
                    ExecDDL(cn, tx, "
                        CREATE TABLE IF NOT EXISTS produits (
                            id_produit      INTEGER PRIMARY KEY AUTOINCREMENT,
                            id_categorie    INTEGER NOT NULL,
                            id_fournisseur  INTEGER,
                            code_produit    TEXT    NOT NULL UNIQUE,
                            nom_produit     TEXT    NOT NULL,
                            description     TEXT,
                            prix_achat      REAL    NOT NULL DEFAULT 0,
                            prix_vente      REAL    NOT NULL DEFAULT 0,
                            taux_tva        REAL    DEFAULT 0.00,
                            unite_mesure    TEXT    DEFAULT 'unité',
                            stock_actuel    REAL    DEFAULT 0.000,
                            stock_minimum   REAL    DEFAULT 0.000,
                            perissable      INTEGER DEFAULT 0,
                            date_peremption TEXT,
                            date_creation   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            actif           INTEGER DEFAULT 1,
                            last_modified   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            is_deleted      INTEGER DEFAULT 0,
                            FOREIGN KEY (id_categorie)   REFERENCES categories(id_categorie),
                            FOREIGN KEY (id_fournisseur) REFERENCES fournisseurs(id_fournisseur)
                        )")

                    ' ─── Table factures ───
                    ExecDDL(cn, tx, "
                        CREATE TABLE IF NOT EXISTS factures (
                            id_facture      INTEGER PRIMARY KEY AUTOINCREMENT,
                            numero_facture  TEXT    NOT NULL UNIQUE,
                            id_client       INTEGER,
                            id_utilisateur  INTEGER NOT NULL,
                            date_facture    TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            date_echeance   TEXT,
                            statut          TEXT    DEFAULT 'brouillon'
                                            CHECK(statut IN ('brouillon','validée','payée','annulée')),
                            mode_paiement   TEXT    DEFAULT 'espèces'
                                            CHECK(mode_paiement IN ('espèces','carte','chèque','virement')),
                            montant_ht      REAL    DEFAULT 0.00,
                            montant_tva     REAL    DEFAULT 0.00,
                            montant_ttc     REAL    DEFAULT 0.00,
                            remise          REAL    DEFAULT 0.00,
                            notes           TEXT,
                            last_modified   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            is_deleted      INTEGER DEFAULT 0,
                            FOREIGN KEY (id_client)      REFERENCES clients(id_client),
                            FOREIGN KEY (id_utilisateur) REFERENCES utilisateurs(user_id)
                        )")

                    ' ─── Table lignes_facture ───
                    ExecDDL(cn, tx, "
                        CREATE TABLE IF NOT EXISTS lignes_facture (
                            id_ligne        INTEGER PRIMARY KEY AUTOINCREMENT,
                            id_facture      INTEGER NOT NULL,
                            id_produit      INTEGER NOT NULL,
                            quantite        REAL    NOT NULL,
                            prix_unitaire   REAL    NOT NULL,
                            taux_tva        REAL    NOT NULL DEFAULT 0,
                            montant_ht      REAL    NOT NULL,
                            montant_tva     REAL    NOT NULL DEFAULT 0,
                            montant_ttc     REAL    NOT NULL,
                            last_modified   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            is_deleted      INTEGER DEFAULT 0,
                            FOREIGN KEY (id_facture) REFERENCES factures(id_facture),
                            FOREIGN KEY (id_produit) REFERENCES produits(id_produit)
                        )")

                    ' ─── Table paiements ───
                    ExecDDL(cn, tx, "
                        CREATE TABLE IF NOT EXISTS paiements (
                            id_paiement     INTEGER PRIMARY KEY AUTOINCREMENT,
                            id_facture      INTEGER NOT NULL,
                            montant         REAL    NOT NULL,
                            mode_paiement   TEXT    NOT NULL DEFAULT 'espèces'
                                            CHECK(mode_paiement IN ('espèces','carte','chèque','virement')),
                            date_paiement   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            reference       TEXT,
                            notes           TEXT,
                            last_modified   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            is_deleted      INTEGER DEFAULT 0,
                            FOREIGN KEY (id_facture) REFERENCES factures(id_facture)
                        )")

                    ' ─── Table mouvements_stock ───
                    ExecDDL(cn, tx, "
                        CREATE TABLE IF NOT EXISTS mouvements_stock (
                            id_mouvement    INTEGER PRIMARY KEY AUTOINCREMENT,
                            id_produit      INTEGER NOT NULL,
                            type_mouvement  TEXT    NOT NULL
                                            CHECK(type_mouvement IN ('entree','sortie','ajustement','perte')),
                            quantite        REAL    NOT NULL,
                            quantite_avant  REAL    NOT NULL,
                            quantite_apres  REAL    NOT NULL,
                            id_facture      INTEGER,
                            id_utilisateur  INTEGER NOT NULL,
                            date_mouvement  TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            raison          TEXT,
                            last_modified   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            is_deleted      INTEGER DEFAULT 0,
                            FOREIGN KEY (id_produit)     REFERENCES produits(id_produit),
                            FOREIGN KEY (id_utilisateur) REFERENCES utilisateurs(user_id)
                        )")

                    ' ─── Table historique_prix ───
                    ExecDDL(cn, tx, "
                        CREATE TABLE IF NOT EXISTS historique_prix (
                            id_historique   INTEGER PRIMARY KEY AUTOINCREMENT,
                            id_produit      INTEGER NOT NULL,
                            ancien_prix     REAL    NOT NULL,
                            nouveau_prix    REAL    NOT NULL,
                            date_changement TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            id_utilisateur  INTEGER NOT NULL,
                            raison          TEXT,
                            last_modified   TEXT    DEFAULT (strftime('%Y-%m-%dT%H:%M:%f', 'now')),
                            is_deleted      INTEGER DEFAULT 0
                        )")

                    ' ─── Table _sync_meta (métadonnées de synchronisation) ───
                    ExecDDL(cn, tx, "
                        CREATE TABLE IF NOT EXISTS _sync_meta (
                            cle     TEXT PRIMARY KEY,
                            valeur  TEXT
                        )")

                    ' ─── Index ───
                    ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_factures_date    ON factures(date_facture)")
                    ' Supports filtering invoices by statut, the column the reporting views below
                    ' filter on.
                    ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_factures_statut  ON factures(statut)")
                    ' Used by the per-invoice SUM subqueries in the stock triggers, which filter
                    ' lignes_facture by id_facture.
                    ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_lignes_facture   ON lignes_facture(id_facture)")
                    ' Serves reading one product's stock movements.
                    ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_mouv_produit     ON mouvements_stock(id_produit)")
                    ' Serves finding clients by their main phone number.
                    ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_clients_tel      ON clients(telephone)")
                    ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_produits_code    ON produits(code_produit)")
                    ' Indexes factures by last_modified, the column the update trigger stamps on
                    ' every change.
                    ExecDDL(cn, tx, "CREATE INDEX IF NOT EXISTS idx_sync_modified    ON factures(last_modified)")

                    ' ─── Triggers last_modified ───
                    For Each tblName In {"categories", "clients", "fournisseurs", "produits",
                                         "factures", "lignes_facture", "paiements", "mouvements_stock"}
                        ' Same template as elsewhere: each listed table gets a trigger named trg_
                        ' plus the table name plus _modified, stamping last_modified. Because of
                        ' IF NOT EXISTS, a trigger already present under that name is kept as is.
                        ExecDDL(cn, tx, String.Format("
                            CREATE TRIGGER IF NOT EXISTS trg_{0}_modified
                            AFTER UPDATE ON {1}
                            FOR EACH ROW
                            BEGIN
                                UPDATE {2} SET last_modified = strftime('%Y-%m-%dT%H:%M:%f', 'now')
                                WHERE rowid = NEW.rowid;
                            END", tblName, tblName, tblName))
                    Next

                    ' ─── Triggers métier ───
                    ' Numéro de facture obligatoire : abandon de l'insertion si NULL ou vide
                    ExecDDL(cn, tx, "
                        CREATE TRIGGER IF NOT EXISTS trg_facture_numero
                        BEFORE INSERT ON factures
                        FOR EACH ROW
                        WHEN NEW.numero_facture IS NULL OR NEW.numero_facture = ''
                        BEGIN
                            SELECT RAISE(ABORT, 'numero_facture requis');
                        END")

                    ' Déduction stock + recalcul totaux sur INSERT lignes_facture
                    ExecDDL(cn, tx, "
                        CREATE TRIGGER IF NOT EXISTS trg_stock_sortie
                        AFTER INSERT ON lignes_facture
                        FOR EACH ROW
                        BEGIN
                            UPDATE produits
                            SET stock_actuel  = stock_actuel - NEW.quantite,
                                last_modified = strftime('%Y-%m-%dT%H:%M:%f', 'now')
                            WHERE id_produit = NEW.id_produit;

                            UPDATE factures
                            SET montant_ht  = (SELECT COALESCE(SUM(montant_ht), 0)  FROM lignes_facture WHERE id_facture = NEW.id_facture AND is_deleted = 0),
                                montant_tva = (SELECT COALESCE(SUM(montant_tva), 0) FROM lignes_facture WHERE id_facture = NEW.id_facture AND is_deleted = 0),
                                montant_ttc = (SELECT COALESCE(SUM(montant_ttc), 0) FROM lignes_facture WHERE id_facture = NEW.id_facture AND is_deleted = 0),
                                last_modified = strftime('%Y-%m-%dT%H:%M:%f', 'now')
                            WHERE id_facture = NEW.id_facture;
                        END")

                    ' Restauration stock + recalcul totaux sur soft delete lignes_facture
                    ExecDDL(cn, tx, "
                        CREATE TRIGGER IF NOT EXISTS trg_stock_restauration
                        AFTER UPDATE ON lignes_facture
                        WHEN NEW.is_deleted = 1 AND OLD.is_deleted = 0
                        BEGIN
                            UPDATE produits
                            SET stock_actuel  = stock_actuel + OLD.quantite,
                                last_modified = strftime('%Y-%m-%dT%H:%M:%f', 'now')
                            WHERE id_produit = OLD.id_produit;

                            UPDATE factures
                            SET montant_ht  = (SELECT COALESCE(SUM(montant_ht), 0)  FROM lignes_facture WHERE id_facture = OLD.id_facture AND is_deleted = 0),
                                montant_tva = (SELECT COALESCE(SUM(montant_tva), 0) FROM lignes_facture WHERE id_facture = OLD.id_facture AND is_deleted = 0),
                                montant_ttc = (SELECT COALESCE(SUM(montant_ttc), 0) FROM lignes_facture WHERE id_facture = OLD.id_facture AND is_deleted = 0),
                                last_modified = strftime('%Y-%m-%dT%H:%M:%f', 'now')
                            WHERE id_facture = OLD.id_facture;
                        END")

                    ' ─── Vues analytiques ───
                    ExecDDL(cn, tx, "
                        CREATE VIEW IF NOT EXISTS vue_ca_journalier AS
                        SELECT date(date_facture) AS date_vente,
                               COUNT(DISTINCT id_facture) AS nombre_factures,
                               SUM(montant_ht)  AS total_ht,
                               SUM(montant_tva) AS total_tva,
                               SUM(montant_ttc) AS total_ttc
                        FROM factures
                        WHERE statut IN ('validée','payée') AND is_deleted = 0
                        GROUP BY date(date_facture)")

                    ' The inner joins drop products with no sold line, products whose category row
                    ' is missing, and lines or invoices marked deleted. Only 'validée' and 'payée'
                    ' invoices count. The ORDER BY sorts by quantity sold, not by revenue.
                    ExecDDL(cn, tx, "
                        CREATE VIEW IF NOT EXISTS vue_top_produits AS
                        SELECT p.id_produit, p.nom_produit, c.nom_categorie,
                               SUM(lf.quantite)    AS quantite_vendue,
                               SUM(lf.montant_ttc) AS chiffre_affaires
                        FROM produits p
                        JOIN categories c      ON c.id_categorie = p.id_categorie
                        JOIN lignes_facture lf ON lf.id_produit  = p.id_produit AND lf.is_deleted = 0
                        JOIN factures f         ON f.id_facture   = lf.id_facture AND f.is_deleted = 0
                        WHERE f.statut IN ('validée','payée')
                        GROUP BY p.id_produit, p.nom_produit, c.nom_categorie
                        ORDER BY quantite_vendue DESC")

                    ' Lists perishable products still in stock whose expiry date is past, today,
                    ' or up to seven days ahead. jours_restants is truncated toward zero. A date
                    ' three days ahead, read at midday UTC, gives 2.5 and shows 2; a date half a
                    ' day past gives -0.5 and shows 0.
                    ExecDDL(cn, tx, "
                        CREATE VIEW IF NOT EXISTS vue_produits_perimes AS
                        SELECT p.id_produit, p.code_produit, p.nom_produit,
                               p.date_peremption,
                               CAST((julianday(p.date_peremption) - julianday('now')) AS INTEGER) AS jours_restants,
                               p.stock_actuel, c.nom_categorie
                        FROM produits p
                        JOIN categories c ON c.id_categorie = p.id_categorie
                        WHERE p.perissable = 1
                          AND p.date_peremption IS NOT NULL
                          AND date(p.date_peremption) <= date('now', '+7 days')
                          AND p.stock_actuel > 0
                          AND p.is_deleted = 0")

                    ' The invoice filters sit in the LEFT JOIN's ON clause, so clients with no
                    ' qualifying invoice still appear, with ca_total 0, nb_factures 0 and
                    ' derniere_visite NULL. libelle_client joins nom and prenom for 'particulier',
                    ' where a missing prenom leaves only nom after TRIM. For 'société' it takes
                    ' societe, then nom, then a dash. For 'inconnu' or an empty type it shows
                    ' 'Client de passage'.
                    ExecDDL(cn, tx, "
                        CREATE VIEW IF NOT EXISTS vue_clients_complets AS
                        SELECT c.id_client, c.type_client,
                               CASE c.type_client
                                   WHEN 'particulier' THEN TRIM(COALESCE(c.nom,'') || ' ' || COALESCE(c.prenom,''))
                                   WHEN 'société'     THEN COALESCE(c.societe, c.nom, '—')
                                   ELSE 'Client de passage'
                               END AS libelle_client,
                               c.nom, c.prenom, c.societe, c.rccm, c.ifu, c.contact_societe,
                               c.telephone, c.telephone2, c.email, c.adresse, c.ville, c.pays,
                               c.fidelite_points, c.remise_habituelle, c.plafond_credit,
                               COALESCE(SUM(f.montant_ttc), 0) AS ca_total,
                               COUNT(f.id_facture) AS nb_factures,
                               MAX(f.date_facture)  AS derniere_visite,
                               c.est_actif, c.notes, c.date_creation, c.date_modification
                        FROM clients c
                        LEFT JOIN factures f ON f.id_client = c.id_client
                                             AND f.statut IN ('validée','payée')
                                             AND f.is_deleted = 0
                        WHERE c.is_deleted = 0
                        GROUP BY c.id_client")

                    ' ─── Version du schéma ───
                    ExecDDL(cn, tx, $"
                        INSERT OR REPLACE INTO _sync_meta (cle, valeur)
                        VALUES ('schema_version', '{SCHEMA_VERSION}')")

                    ' The schema_version row is written inside this transaction, so the next start
                    ' skips CreateSchema only if everything here committed.
                    tx.Commit()
                Catch ex As Exception
                    ' Unlike the migration steps, this failure is rethrown with the original as
                    ' InnerException. It propagates out of Initialize and stops it before
                    ' EnsureAdditionalTables and the import.
                    tx.Rollback()
                    Throw New Exception("Erreur création schéma SQLite : " & ex.Message, ex)
                End Try
            End Using
        End Using
    End Sub

    ' =========================================================================
    '  IMPORT DEPUIS MYSQL
    '  Importe (INSERT OR REPLACE) toutes les tables principales depuis MySQL
    ' =========================================================================
    Public Sub ImportFromMySQL()
        ' ── Vérifier que MySQL est accessible ──
        ' Le test se fait via une connexion directe MySqlConnection.
        Try
            ' Opened and disposed at once, so an unreachable server raises the exception below
            ' before any local transaction starts.
            Using cnTest As New MySqlConnection(DBConfig.MySqlConnectionString)
                cnTest.Open()
            End Using
        Catch ex As Exception
            ' The original exception is kept as InnerException and its message is appended.
            ' Callers of this Public method receive it, while Initialize swallows it.
            Throw New Exception(
                "Connexion MySQL directe impossible (port 3306 souvent bloqué par l'hébergeur). " &
                "Utilisez la réimportation via le cloud (FrmSync). " &
                "Détail : " & ex.Message, ex)
        End Try

        ' All imported tables are written through this single connection and transaction. Either
        ' the whole import commits or none of it does, apart from tables that ImportTable stops
        ' copying on error.
        Using cnSqlite = LocalDB.OpenConnection()
            Using tx = cnSqlite.BeginTransaction()
                ' Tables are imported parents first: categories, fournisseurs and consommables before
                ' produits, utilisateurs and clients before factures, and factures before their
                ' payments; invoice lines come first (see below). Each INSERT OR REPLACE deletes any
                ' local row sharing the key or a unique value and then inserts the MySQL row.
                ' last_modified, not listed, takes the time of the import: SyncService pushes only
                ' rows changed after the 'last_import_mysql' stamp written below.
                Try
                    ' Clés étrangères vérifiées au COMMIT (foreign_keys = OFF est sans effet dans une
                    ' transaction) : les lignes de facture arrivent avant leurs parents
                    ExecDDL(cnSqlite, tx, "PRAGMA defer_foreign_keys = ON")

                    ' ─── Import boutique_info ───
                    ImportTable(cnSqlite, tx, "boutique_info",
                        "SELECT id, nom_boutique, telephone, telephone2, email, adresse, ville, pays, rccm, ifu, message_remerciement, pied_de_page, facture_qrcode_actif, mode_multicaisse FROM boutique_info",
                        "INSERT OR REPLACE INTO boutique_info (id, nom_boutique, telephone, telephone2, email, adresse, ville, pays, rccm, ifu, message_remerciement, pied_de_page, facture_qrcode_actif, mode_multicaisse) VALUES (@id,@nom_boutique,@telephone,@telephone2,@email,@adresse,@ville,@pays,@rccm,@ifu,@message_remerciement,@pied_de_page,@facture_qrcode_actif,@mode_multicaisse)",
                        {"id", "nom_boutique", "telephone", "telephone2", "email", "adresse", "ville", "pays", "rccm", "ifu", "message_remerciement", "pied_de_page", "facture_qrcode_actif", "mode_multicaisse"})

                    ' ─── Import categories ───
                    ImportTable(cnSqlite, tx, "categories",
                        "SELECT id_categorie, nom_categorie, description, date_creation, is_deleted FROM categories",
                        "INSERT OR REPLACE INTO categories (id_categorie, nom_categorie, description, date_creation, is_deleted) VALUES (@id_categorie,@nom_categorie,@description,@date_creation,@is_deleted)",
                        {"id_categorie", "nom_categorie", "description", "date_creation", "is_deleted"})

                    ' ─── Import fournisseurs ───
                    ImportTable(cnSqlite, tx, "fournisseurs",
                        "SELECT id_fournisseur, nom_fournisseur, contact, telephone, email, adresse, ville, code_postal, pays, date_creation, is_deleted FROM fournisseurs",
                        "INSERT OR REPLACE INTO fournisseurs (id_fournisseur, nom_fournisseur, contact, telephone, email, adresse, ville, code_postal, pays, date_creation, is_deleted) VALUES (@id_fournisseur,@nom_fournisseur,@contact,@telephone,@email,@adresse,@ville,@code_postal,@pays,@date_creation,@is_deleted)",
                        {"id_fournisseur", "nom_fournisseur", "contact", "telephone", "email", "adresse", "ville", "code_postal", "pays", "date_creation", "is_deleted"})

                    ' ─── Import utilisateurs (remplace les lignes existantes de même clé) ───
                    ImportTable(cnSqlite, tx, "utilisateurs",
                        "SELECT user_id, username, password, email, role, poste, create_at, is_deleted FROM utilisateurs",
                        "INSERT OR REPLACE INTO utilisateurs (user_id, username, password, email, role, poste, create_at, is_deleted) VALUES (@user_id,@username,@password,@email,@role,@poste,@create_at,@is_deleted)",
                        {"user_id", "username", "password", "email", "role", "poste", "create_at", "is_deleted"})

                    ' ─── Import clients ───
                    ImportTable(cnSqlite, tx, "clients",
                        "SELECT id_client, type_client, nom, prenom, societe, rccm, ifu, contact_societe, email, telephone, telephone2, adresse, ville, code_postal, pays, date_creation, date_modification, fidelite_points, remise_habituelle, plafond_credit, notes, est_actif, is_deleted FROM clients",
                        "INSERT OR REPLACE INTO clients (id_client, type_client, nom, prenom, societe, rccm, ifu, contact_societe, email, telephone, telephone2, adresse, ville, code_postal, pays, date_creation, date_modification, fidelite_points, remise_habituelle, plafond_credit, notes, est_actif, is_deleted) VALUES (@id_client,@type_client,@nom,@prenom,@societe,@rccm,@ifu,@contact_societe,@email,@telephone,@telephone2,@adresse,@ville,@code_postal,@pays,@date_creation,@date_modification,@fidelite_points,@remise_habituelle,@plafond_credit,@notes,@est_actif,@is_deleted)",
                        {"id_client", "type_client", "nom", "prenom", "societe", "rccm", "ifu", "contact_societe", "email", "telephone", "telephone2", "adresse", "ville", "code_postal", "pays", "date_creation", "date_modification", "fidelite_points", "remise_habituelle", "plafond_credit", "notes", "est_actif", "is_deleted"})

                    ' ─── Import consommables ───
                    ImportTable(cnSqlite, tx, "consommables",
                        "SELECT id_consommable, nom, unite, stock_actuel, seuil_alerte, chute_pourcent, largeur_rouleau, longueur_rouleau, unites_par_paquet, notes, actif, is_deleted FROM consommables",
                        "INSERT OR REPLACE INTO consommables (id_consommable, nom, unite, stock_actuel, seuil_alerte, chute_pourcent, largeur_rouleau, longueur_rouleau, unites_par_paquet, notes, actif, is_deleted) VALUES (@id_consommable,@nom,@unite,@stock_actuel,@seuil_alerte,@chute_pourcent,@largeur_rouleau,@longueur_rouleau,@unites_par_paquet,@notes,@actif,@is_deleted)",
                        {"id_consommable", "nom", "unite", "stock_actuel", "seuil_alerte", "chute_pourcent", "largeur_rouleau", "longueur_rouleau", "unites_par_paquet", "notes", "actif", "is_deleted"})

                    ' ─── Import lignes_facture ───
                    ' Avant produits et factures : trg_stock_sortie ne trouve encore ni le produit ni la
                    ' facture, dont le stock (déjà net des ventes) et les totaux (remise) viennent tels quels.
                    ImportTable(cnSqlite, tx, "lignes_facture",
                        "SELECT id_ligne, id_facture, id_produit, quantite, prix_unitaire, taux_tva, montant_ht, montant_tva, montant_ttc, remise, largeur, hauteur, is_deleted FROM lignes_facture",
                        "INSERT OR REPLACE INTO lignes_facture (id_ligne, id_facture, id_produit, quantite, prix_unitaire, taux_tva, montant_ht, montant_tva, montant_ttc, remise, largeur, hauteur, is_deleted) VALUES (@id_ligne,@id_facture,@id_produit,@quantite,@prix_unitaire,@taux_tva,@montant_ht,@montant_tva,@montant_ttc,@remise,@largeur,@hauteur,@is_deleted)",
                        {"id_ligne", "id_facture", "id_produit", "quantite", "prix_unitaire", "taux_tva", "montant_ht", "montant_tva", "montant_ttc", "remise", "largeur", "hauteur", "is_deleted"})

                    ' ─── Import produits ───
                    ImportTable(cnSqlite, tx, "produits",
                        "SELECT id_produit, id_categorie, id_fournisseur, code_produit, nom_produit, description, prix_achat, prix_vente, taux_tva, unite_mesure, stock_actuel, stock_minimum, perissable, date_peremption, date_creation, actif, type_produit, prix_m2, id_consommable, is_deleted FROM produits",
                        "INSERT OR REPLACE INTO produits (id_produit, id_categorie, id_fournisseur, code_produit, nom_produit, description, prix_achat, prix_vente, taux_tva, unite_mesure, stock_actuel, stock_minimum, perissable, date_peremption, date_creation, actif, type_produit, prix_m2, id_consommable, is_deleted) VALUES (@id_produit,@id_categorie,@id_fournisseur,@code_produit,@nom_produit,@description,@prix_achat,@prix_vente,@taux_tva,@unite_mesure,@stock_actuel,@stock_minimum,@perissable,@date_peremption,@date_creation,@actif,@type_produit,@prix_m2,@id_consommable,@is_deleted)",
                        {"id_produit", "id_categorie", "id_fournisseur", "code_produit", "nom_produit", "description", "prix_achat", "prix_vente", "taux_tva", "unite_mesure", "stock_actuel", "stock_minimum", "perissable", "date_peremption", "date_creation", "actif", "type_produit", "prix_m2", "id_consommable", "is_deleted"})

                    ' ─── Import factures ───
                    ImportTable(cnSqlite, tx, "factures",
                        "SELECT id_facture, numero_facture, id_client, id_utilisateur, date_facture, date_echeance, statut, mode_paiement, montant_ht, montant_tva, montant_ttc, remise, notes, est_credit, solde_du, statut_travail, date_livraison_prevue, id_caisse, is_deleted FROM factures",
                        "INSERT OR REPLACE INTO factures (id_facture, numero_facture, id_client, id_utilisateur, date_facture, date_echeance, statut, mode_paiement, montant_ht, montant_tva, montant_ttc, remise, notes, est_credit, solde_du, statut_travail, date_livraison_prevue, id_caisse, is_deleted) VALUES (@id_facture,@numero_facture,@id_client,@id_utilisateur,@date_facture,@date_echeance,@statut,@mode_paiement,@montant_ht,@montant_tva,@montant_ttc,@remise,@notes,@est_credit,@solde_du,@statut_travail,@date_livraison_prevue,@id_caisse,@is_deleted)",
                        {"id_facture", "numero_facture", "id_client", "id_utilisateur", "date_facture", "date_echeance", "statut", "mode_paiement", "montant_ht", "montant_tva", "montant_ttc", "remise", "notes", "est_credit", "solde_du", "statut_travail", "date_livraison_prevue", "id_caisse", "is_deleted"})

                    ' ─── Import paiements ───
                    ImportTable(cnSqlite, tx, "paiements",
                        "SELECT id_paiement, id_facture, montant, mode_paiement, date_paiement, reference, notes, montant_percu, montant_rendu, is_deleted FROM paiements",
                        "INSERT OR REPLACE INTO paiements (id_paiement, id_facture, montant, mode_paiement, date_paiement, reference, notes, montant_percu, montant_rendu, is_deleted) VALUES (@id_paiement,@id_facture,@montant,@mode_paiement,@date_paiement,@reference,@notes,@montant_percu,@montant_rendu,@is_deleted)",
                        {"id_paiement", "id_facture", "montant", "mode_paiement", "date_paiement", "reference", "notes", "montant_percu", "montant_rendu", "is_deleted"})

                    ' ─── Import mouvements_stock ───
                    ImportTable(cnSqlite, tx, "mouvements_stock",
                        "SELECT id_mouvement, id_produit, type_mouvement, quantite, quantite_avant, quantite_apres, id_facture, id_utilisateur, date_mouvement, raison, is_deleted FROM mouvements_stock",
                        "INSERT OR REPLACE INTO mouvements_stock (id_mouvement, id_produit, type_mouvement, quantite, quantite_avant, quantite_apres, id_facture, id_utilisateur, date_mouvement, raison, is_deleted) VALUES (@id_mouvement,@id_produit,@type_mouvement,@quantite,@quantite_avant,@quantite_apres,@id_facture,@id_utilisateur,@date_mouvement,@raison,@is_deleted)",
                        {"id_mouvement", "id_produit", "type_mouvement", "quantite", "quantite_avant", "quantite_apres", "id_facture", "id_utilisateur", "date_mouvement", "raison", "is_deleted"})

                    ' Réactiver FK
                    ExecDDL(cnSqlite, tx, "PRAGMA foreign_keys = ON")

                    ' Mettre à jour la date d'import
                    ExecDDL(cnSqlite, tx, $"
                        INSERT OR REPLACE INTO _sync_meta (cle, valeur)
                        VALUES ('last_import_mysql', '{DateTime.UtcNow:yyyy-MM-ddTHH:mm:ss.fff}')")

                    ' Commits every imported table together with the last_import_mysql stamp,
                    ' which is written in UTC.
                    tx.Commit()
                Catch ex As Exception
                    ' Only errors outside ImportTable reach here, because ImportTable swallows its
                    ' own. The rollback then discards every table imported so far.
                    tx.Rollback()
                    Throw New Exception("Erreur import MySQL → SQLite : " & ex.Message, ex)
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Copies one table: it reads the whole MySQL result into a DataTable on a separate connection,
    ''' closes that connection, then inserts each row locally through the caller's transaction.
    ''' columns must list every SELECT column, and each name must match a @ placeholder in
    ''' insertSql.
    ''' </summary>
    Private Sub ImportTable(sqliteCn As SqliteConnection, tx As SqliteTransaction,
                            tableName As String, selectSql As String,
                            insertSql As String, columns() As String)
        ' Any error, from MySQL or from an insert, silently ends the copy of this table. Rows
        ' inserted before the failing one stay in the caller's transaction and are committed with
        ' it.
        Try
            ' Holds the entire result in memory, so a large table is loaded completely before the
            ' first insert.
            Dim dt As New DataTable
            ' A new MySQL connection is opened for each table, separate from the connectivity
            ' test.
            Using cnMy As New MySqlConnection(DBConfig.MySqlConnectionString)
                cnMy.Open()
                Using cmd As New MySqlCommand(selectSql, cnMy)
                    Using da As New MySqlDataAdapter(cmd)
                        ' Fill runs the SELECT and adds one DataRow per source row, with column
                        ' names taken from the SELECT list.
                        da.Fill(dt)
                    End Using
                End Using
            End Using

            ' One pass per MySQL row, in the order the server returned them.
            For Each row As DataRow In dt.Rows
                ' A new command is built for each row, so parameters never carry over from one row
                ' to the next.
                Using cmd As New SqliteCommand(insertSql, sqliteCn, tx)
                    For Each col In columns
                        Dim val = row(col)
                        ' Parameter names are formed as "@" plus the column name, so the value of
                        ' column nom_boutique binds to @nom_boutique in insertSql. A MySQL NULL
                        ' arrives as DBNull.Value and is bound as SQL NULL. A name missing from
                        ' the DataTable makes row(col) throw, which ends this table's copy.
                        cmd.Parameters.AddWithValue("@" & col, If(val Is DBNull.Value, DBNull.Value, val))
                    Next
                    cmd.ExecuteNonQuery()
                End Using
            Next
        Catch ex As Exception
            ' Certaines tables ont peut-être des différences de schéma entre MySQL et SQLite
            ' On ignore l'erreur et on continue plutôt que de tout annuler
        End Try
    End Sub

    Private Sub ExecDDL(cn As SqliteConnection, tx As SqliteTransaction, sql As String)
        Using cmd As New SqliteCommand(sql.Trim(), cn, tx)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Returns 0 whenever the version cannot be read: a missing _sync_meta table makes the SELECT
    ''' throw, a missing row gives Nothing, and a stored NULL gives DBNull.
    ''' </summary>
    Private Function GetSchemaVersion(cn As SqliteConnection, tx As SqliteTransaction) As Integer
        Try
            Using cmd As New SqliteCommand("SELECT valeur FROM _sync_meta WHERE cle = 'schema_version'", cn, tx)
                Dim result = cmd.ExecuteScalar()
                If result Is Nothing OrElse result Is DBNull.Value Then Return 0
                ' CInt converts the stored text, so '1' gives 1. Text that is not a number throws,
                ' lands in the Catch and yields 0, which makes CreateSchema run again.
                Return CInt(result)
            End Using
        Catch
            Return 0
        End Try
    End Function

End Module
