Imports System.Threading
Imports Microsoft.Data.Sqlite
Imports MySql.Data.MySqlClient

''' <summary>
''' Synchronisation bidirectionnelle de la base SQLite locale avec la base MySQL du cloud
''' (DBConfig.MySqlConnectionString, construite depuis les champs Cloud* de la licence).
'''
''' TABLES  : celles de PosteSeed.TABLES_A_DECALER. Chaque poste a son bloc d'IDs, les lignes se
'''           correspondent donc par clé primaire. Côté cloud : mêmes tables et mêmes colonnes que
'''           le schéma local, créées si elles manquent (CreerSchemaCloud).
''' ENVOI   : lignes locales dont last_modified > _sync_meta 'last_push' (à défaut 'last_import_mysql',
'''           l'import du premier démarrage : les lignes importées ne repartent pas vers le cloud).
''' RÉCEPTION : lignes du cloud dont last_modified > _sync_meta 'last_pull'.
'''           Dans les deux sens, la version la plus récente (last_modified) l'emporte.
'''           Les lignes reçues sont écrites triggers suspendus : elles gardent leur last_modified
'''           (elles ne reviennent pas comme modifications locales) et ne déplacent pas le stock une
'''           seconde fois (trg_stock_sortie, trg_stock_restauration, trg_stock_retour).
''' HISTORIQUE : chaque passage écrit une ligne sync_history ('ok' ou 'erreur').
''' </summary>
Public Module SyncService

    ' Les événements peuvent être levés hors du thread de l'interface (FrmSync passe par InvokeUI).
    Public Event SyncStarted()
    Public Event SyncCompleted(totalPushed As Integer, totalPulled As Integer)
    Public Event SyncFailed(errorMessage As String)
    Public Event SyncStatusChanged(message As String)

    ' Case « Sync automatique (5 min) » de FrmSync.
    Private ReadOnly INTERVALLE_AUTO As TimeSpan = TimeSpan.FromMinutes(5)

    ' Une seule synchronisation ou réimportation à la fois.
    Private ReadOnly _verrou As New SemaphoreSlim(1, 1)
    Private _minuterie As System.Threading.Timer
    Private ReadOnly _minuterieLock As New Object()

    ''' <summary>Vrai quand la licence porte un serveur cloud (LicenseInfo.HasBackupService).</summary>
    Public ReadOnly Property IsSyncEnabled As Boolean
        Get
            Return LicenseManager.GetCurrentLicense().HasBackupService
        End Get
    End Property

    ''' <summary>Synchronisation automatique active.</summary>
    Public ReadOnly Property IsRunning As Boolean
        Get
            Return _minuterie IsNot Nothing
        End Get
    End Property

    ''' <summary>Une synchronisation ou une réimportation est en cours.</summary>
    Public ReadOnly Property IsSyncing As Boolean
        Get
            Return _verrou.CurrentCount = 0
        End Get
    End Property

    ' =========================================================================
    '  SYNCHRONISATION AUTOMATIQUE
    ' =========================================================================

    Public Sub StartAutoSync()
        SyncLock _minuterieLock
            If _minuterie IsNot Nothing Then Return
            ' Premier passage dans 5 minutes, puis toutes les 5 minutes ; un passage qui tombe
            ' pendant une synchronisation en cours est sauté.
            _minuterie = New System.Threading.Timer(Sub(etat)
                                                        If Not IsSyncing Then SyncAsync()
                                                    End Sub, Nothing, INTERVALLE_AUTO, INTERVALLE_AUTO)
        End SyncLock
    End Sub

    Public Sub StopAutoSync()
        SyncLock _minuterieLock
            If _minuterie Is Nothing Then Return
            _minuterie.Dispose()
            _minuterie = Nothing
        End SyncLock
    End Sub

    ' =========================================================================
    '  SYNCHRONISATION
    ' =========================================================================

    ''' <summary>
    ''' Envoie puis reçoit. Ne lève jamais : se termine toujours par SyncCompleted ou SyncFailed,
    ''' après l'écriture de sa ligne d'historique. Un second appel attend la fin du premier.
    ''' </summary>
    Public Async Function SyncAsync() As Task
        ' ConfigureAwait(False) : la libération du verrou ne dépend pas de la file de messages de
        ' l'écran qui a lancé la synchronisation.
        Await _verrou.WaitAsync().ConfigureAwait(False)
        Try
            Await Task.Run(AddressOf Synchroniser).ConfigureAwait(False)
        Finally
            _verrou.Release()
        End Try
    End Function

    Private Sub Synchroniser()
        Dim pushed As Integer = 0
        Dim pulled As Integer = 0
        Try
            Notifier(SyncStartedEvent)
            If Not IsSyncEnabled Then Throw New InvalidOperationException("Service de sauvegarde cloud non inclus dans la licence.")
            ' Pris avant la lecture des lignes à envoyer : il devient le repère 'last_push'.
            Dim debut = MaintenantUtc()
            Notifier(SyncStatusChangedEvent, "Connexion au serveur cloud...")
            Using cnMy = DBConfig.OpenMySqlWithRetry()
                CreerSchemaCloud(cnMy)
                Notifier(SyncStatusChangedEvent, "Envoi des modifications locales...")
                pushed = Pousser(cnMy, debut)
                Notifier(SyncStatusChangedEvent, "Réception des modifications du cloud...")
                pulled = Tirer(cnMy, debut, False)
            End Using
        Catch ex As Exception
            Dim msg = MessageErreur(ex)
            EcrireHistorique(pushed, pulled, "erreur", msg)
            Notifier(SyncFailedEvent, msg)
            Return
        End Try
        EcrireHistorique(pushed, pulled, "ok", Nothing)
        Notifier(SyncCompletedEvent, pushed, pulled)
    End Sub

    ''' <summary>
    ''' Remplace les données locales par celles du cloud ; renvoie le nombre de lignes importées.
    ''' Un cloud sans aucune ligne ne touche à rien et renvoie 0. Lève en cas d'erreur.
    ''' </summary>
    Public Async Function PullAllFromCloudAsync() As Task(Of Integer)
        Await _verrou.WaitAsync().ConfigureAwait(False)
        Try
            Return Await Task.Run(Function() ToutReimporter()).ConfigureAwait(False)
        Finally
            _verrou.Release()
        End Try
    End Function

    Private Function ToutReimporter() As Integer
        Try
            If Not IsSyncEnabled Then Throw New InvalidOperationException("Service de sauvegarde cloud non inclus dans la licence.")
            Dim debut = MaintenantUtc()
            Dim n As Integer
            Using cnMy = DBConfig.OpenMySqlWithRetry()
                CreerSchemaCloud(cnMy)
                n = Tirer(cnMy, debut, True)
            End Using
            EcrireHistorique(0, n, "ok", "Réimportation complète depuis le cloud")
            Return n
        Catch ex As Exception
            EcrireHistorique(0, 0, "erreur", "Réimportation : " & MessageErreur(ex))
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Envoie les lignes locales modifiées depuis RepereEnvoi (toutes s'il n'y en a pas), dans une
    ''' seule transaction MySQL. Une ligne du cloud n'est remplacée que si elle n'est pas plus
    ''' récente que la ligne locale.
    ''' </summary>
    Private Function Pousser(cnMy As MySqlConnection, debut As String) As Integer
        Dim depuis = RepereEnvoi()
        Dim total As Integer = 0
        Using tx = cnMy.BeginTransaction()
            For Each table In PosteSeed.TABLES_A_DECALER
                Dim cle = ColonnesLocales(table).First(Function(c) c.pk).nom
                Dim n As Integer = 0
                Using cn = LocalDB.OpenConnection()
                    Using cmdLocal As New SqliteCommand($"SELECT * FROM {table} WHERE @d IS NULL OR last_modified > @d", cn)
                        cmdLocal.Parameters.Add(LocalDB.P("@d", depuis))
                        Using rd = cmdLocal.ExecuteReader()
                            Dim cols = Enumerable.Range(0, rd.FieldCount).Select(Function(i) rd.GetName(i)).ToList()
                            ' DELETE si la ligne du cloud n'est pas plus récente, puis INSERT IGNORE :
                            ' une ligne du cloud plus récente reste en place et rien n'est compté.
                            Dim sql = $"DELETE FROM `{table}` WHERE `{cle}` = @p{cols.IndexOf(cle)} " &
                                      $"AND (last_modified IS NULL OR last_modified <= @p{cols.IndexOf("last_modified")}); " &
                                      $"INSERT IGNORE INTO `{table}` ({String.Join(", ", cols.Select(Function(c) $"`{c}`"))}) " &
                                      $"VALUES ({String.Join(", ", cols.Select(Function(c, i) "@p" & i))})"
                            While rd.Read()
                                Using cmd As New MySqlCommand(sql, cnMy, tx)
                                    For i = 0 To cols.Count - 1
                                        cmd.Parameters.Add(DBConfig.PMySql("@p" & i, rd.GetValue(i)))
                                    Next
                                    If cmd.ExecuteNonQuery() > 0 Then n += 1
                                End Using
                            End While
                        End Using
                    End Using
                End Using
                If n > 0 Then Notifier(SyncStatusChangedEvent, $"  ↑ {table} : {n}")
                total += n
            Next
            tx.Commit()
        End Using
        EcrireMeta("last_push", debut)
        Return total
    End Function

    ''' <summary>
    ''' Reçoit les lignes du cloud modifiées depuis 'last_pull' (complet : toutes, et les tables
    ''' locales sont vidées avant). Tout est lu avant d'ouvrir la transaction locale, qui bloque
    ''' les écritures de la caisse le temps de l'écriture.
    ''' </summary>
    Private Function Tirer(cnMy As MySqlConnection, debut As String, complet As Boolean) As Integer
        Dim depuis = If(complet, Nothing, LireMeta("last_pull"))
        Dim plusRecent As String = depuis
        Dim lots As New List(Of KeyValuePair(Of String, DataTable))
        For Each table In PosteSeed.TABLES_A_DECALER
            Dim dt As New DataTable()
            Using cmd As New MySqlCommand($"SELECT * FROM `{table}` WHERE @d IS NULL OR last_modified > @d", cnMy)
                cmd.Parameters.Add(DBConfig.PMySql("@d", depuis))
                Using da As New MySqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
            For Each r As DataRow In dt.Rows
                Dim lm = If(r("last_modified") Is DBNull.Value, Nothing, CStr(r("last_modified")))
                If lm IsNot Nothing AndAlso (plusRecent Is Nothing OrElse String.CompareOrdinal(lm, plusRecent) > 0) Then plusRecent = lm
            Next
            lots.Add(New KeyValuePair(Of String, DataTable)(table, dt))
        Next
        ' Cloud vide : la réimportation ne vide pas la base locale.
        If complet AndAlso lots.Sum(Function(l) l.Value.Rows.Count) = 0 Then Return 0
        Dim colonnes = PosteSeed.TABLES_A_DECALER.ToDictionary(Function(t) t, Function(t) ColonnesLocales(t))

        Dim total As Integer = 0
        Using cn = LocalDB.OpenConnection()
            ' Hors transaction (le PRAGMA y serait sans effet) : un parent peut arriver après ses
            ' lignes filles, la table des parents venant plus loin dans la liste.
            Using cmd As New SqliteCommand("PRAGMA foreign_keys = OFF", cn)
                cmd.ExecuteNonQuery()
            End Using
            Using tx = cn.BeginTransaction()
                ' Les triggers sont supprimés puis recréés à l'identique dans la même transaction :
                ' aucune autre connexion ne les voit absents, et une erreur les rétablit (rollback).
                Dim triggers As New List(Of KeyValuePair(Of String, String))
                Using cmd As New SqliteCommand("SELECT name, sql FROM sqlite_master WHERE type = 'trigger'", cn, tx)
                    Using rd = cmd.ExecuteReader()
                        While rd.Read()
                            triggers.Add(New KeyValuePair(Of String, String)(rd.GetString(0), rd.GetString(1)))
                        End While
                    End Using
                End Using
                For Each trg In triggers
                    ExecLocal(cn, tx, $"DROP TRIGGER ""{trg.Key}""")
                Next

                For Each lot In lots
                    Dim table = lot.Key
                    If complet Then ExecLocal(cn, tx, $"DELETE FROM {table}")
                    Dim cols = colonnes(table).Where(Function(c) lot.Value.Columns.Contains(c.nom)).ToList()
                    Dim cle = cols.First(Function(c) c.pk).nom
                    ' La ligne locale n'est remplacée que si celle du cloud est plus récente.
                    Dim sql = $"INSERT INTO {table} ({String.Join(", ", cols.Select(Function(c) c.nom))}) " &
                              $"VALUES ({String.Join(", ", cols.Select(Function(c, i) "@p" & i))}) " &
                              $"ON CONFLICT({cle}) DO UPDATE SET " &
                              String.Join(", ", cols.Where(Function(c) Not c.pk).Select(Function(c) $"{c.nom} = excluded.{c.nom}")) &
                              $" WHERE {table}.last_modified IS NULL OR @lm > {table}.last_modified"
                    Dim n As Integer = 0
                    For Each r As DataRow In lot.Value.Rows
                        Using cmd As New SqliteCommand(sql, cn, tx)
                            For i = 0 To cols.Count - 1
                                Dim v = r(cols(i).nom)
                                ' Une ligne datée après le début de ce passage (autre poste qui
                                ' envoyait en même temps, horloge en avance) est enregistrée à
                                ' la date du début : elle n'est pas renvoyée au prochain passage.
                                If cols(i).nom = "last_modified" AndAlso v IsNot DBNull.Value AndAlso
                                   String.CompareOrdinal(CStr(v), debut) > 0 Then v = debut
                                cmd.Parameters.Add(LocalDB.PStrict("@p" & i, v))
                            Next
                            cmd.Parameters.Add(LocalDB.PStrict("@lm", r("last_modified")))
                            n += cmd.ExecuteNonQuery()
                        End Using
                    Next
                    If n > 0 Then Notifier(SyncStatusChangedEvent, $"  ↓ {table} : {n}")
                    total += n
                Next

                For Each trg In triggers
                    ExecLocal(cn, tx, trg.Value)
                Next
                tx.Commit()
            End Using
        End Using
        If plusRecent IsNot Nothing Then EcrireMeta("last_pull", plusRecent)
        ' Après une réimportation, la base locale est celle du cloud : rien n'est à renvoyer.
        If complet Then EcrireMeta("last_push", debut)
        Return total
    End Function

    ''' <summary>
    ''' Crée dans la base cloud les tables absentes, et les colonnes absentes des tables déjà là,
    ''' avec les colonnes du schéma local : INTEGER → BIGINT, REAL → DOUBLE, le reste en TEXT.
    ''' </summary>
    Private Sub CreerSchemaCloud(cnMy As MySqlConnection)
        Dim existantes As New HashSet(Of String)
        Using cmd As New MySqlCommand("SELECT CONCAT(TABLE_NAME, '.', COLUMN_NAME) FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE()", cnMy)
            Using rd = cmd.ExecuteReader()
                While rd.Read()
                    existantes.Add(rd.GetString(0))
                End While
            End Using
        End Using
        For Each table In PosteSeed.TABLES_A_DECALER
            Dim cols = ColonnesLocales(table)
            Dim ddl As String
            If Not existantes.Any(Function(x) x.StartsWith(table & ".")) Then
                ddl = $"CREATE TABLE `{table}` (" &
                      String.Join(", ", cols.Select(Function(c) $"`{c.nom}` {TypeMySql(c.type)}")) &
                      $", PRIMARY KEY (`{cols.First(Function(c) c.pk).nom}`))"
            Else
                Dim manquantes = cols.Where(Function(c) Not existantes.Contains(table & "." & c.nom)).ToList()
                If manquantes.Count = 0 Then Continue For
                ddl = $"ALTER TABLE `{table}` " &
                      String.Join(", ", manquantes.Select(Function(c) $"ADD COLUMN `{c.nom}` {TypeMySql(c.type)}"))
            End If
            Using cmd As New MySqlCommand(ddl, cnMy)
                cmd.ExecuteNonQuery()
            End Using
        Next
    End Sub

    Private Function TypeMySql(typeSqlite As String) As String
        Select Case typeSqlite.ToUpperInvariant()
            Case "INTEGER" : Return "BIGINT"
            Case "REAL" : Return "DOUBLE"
            Case Else : Return "TEXT"
        End Select
    End Function

    Private Function ColonnesLocales(table As String) As List(Of (nom As String, type As String, pk As Boolean))
        Dim dt = LocalDB.ExecDataTable("SELECT name, type, pk FROM pragma_table_info(@t) ORDER BY cid", LocalDB.P("@t", table))
        Return dt.Rows.Cast(Of DataRow)().
            Select(Function(r) (CStr(r("name")), CStr(r("type")), CLng(r("pk")) > 0)).ToList()
    End Function

    ' =========================================================================
    '  ÉTAT, HISTORIQUE, CONNEXION
    ' =========================================================================

    ''' <summary>Historique le plus récent d'abord.</summary>
    Public Function GetSyncHistory(limit As Integer) As DataTable
        Return LocalDB.ExecDataTable(
            "SELECT date_utc, pushed, pulled, total, statut, message FROM sync_history " &
            "ORDER BY date_utc DESC, id DESC LIMIT @n", LocalDB.P("@n", limit))
    End Function

    ''' <summary>Date UTC (yyyy-MM-ddTHH:mm:ss) du dernier passage réussi ; 1970-01-01T00:00:00 s'il n'y en a pas.</summary>
    Public Function GetLastSyncDate() As String
        Dim v = LocalDB.ExecScalar("SELECT MAX(date_utc) FROM sync_history WHERE statut = 'ok'")
        Return If(v Is Nothing OrElse v Is DBNull.Value, "1970-01-01T00:00:00", CStr(v))
    End Function

    ''' <summary>Le prochain passage renvoie (et relit) toutes les lignes.</summary>
    Public Sub ResetSyncTimestamps()
        LocalDB.ExecNonQuery("DELETE FROM _sync_meta WHERE cle IN ('last_push', 'last_pull', 'last_import_mysql')")
    End Sub

    ''' <summary>Nombre de lignes locales que le prochain passage enverrait.</summary>
    Public Function CountUnsyncedLocalChanges() As Integer
        Dim depuis = RepereEnvoi()
        Dim n As Integer = 0
        For Each table In PosteSeed.TABLES_A_DECALER
            n += CInt(LocalDB.ExecScalar($"SELECT COUNT(*) FROM {table} WHERE @d IS NULL OR last_modified > @d", LocalDB.P("@d", depuis)))
        Next
        Return n
    End Function

    ''' <summary>Ne lève jamais : False sans service cloud dans la licence ou serveur injoignable.</summary>
    Public Function CanReachSyncApiAsync(timeoutSeconds As Integer) As Task(Of Boolean)
        Return Task.Run(Function() IsSyncEnabled AndAlso DBConfig.CanReachMySQL(timeoutSeconds))
    End Function

    Private Sub EcrireHistorique(pushed As Integer, pulled As Integer, statut As String, message As String)
        Try
            LocalDB.ExecNonQuery(
                "INSERT INTO sync_history (pushed, pulled, total, statut, message) VALUES (@pu, @pl, @t, @s, @m)",
                LocalDB.P("@pu", pushed), LocalDB.P("@pl", pulled), LocalDB.P("@t", pushed + pulled),
                LocalDB.P("@s", statut), LocalDB.P("@m", message))
        Catch
            ' L'historique illisible n'empêche pas l'événement de fin.
        End Try
    End Sub

    ''' <summary>'last_push', ou à défaut la fin de l'import du premier démarrage (DatabaseInitializer).</summary>
    Private Function RepereEnvoi() As String
        Return If(LireMeta("last_push"), LireMeta("last_import_mysql"))
    End Function

    Private Function LireMeta(cle As String) As String
        Dim v = LocalDB.ExecScalar("SELECT valeur FROM _sync_meta WHERE cle = @c", LocalDB.P("@c", cle))
        Return If(v Is Nothing OrElse v Is DBNull.Value, Nothing, CStr(v))
    End Function

    Private Sub EcrireMeta(cle As String, valeur As String)
        LocalDB.ExecNonQuery("INSERT OR REPLACE INTO _sync_meta (cle, valeur) VALUES (@c, @v)",
                             LocalDB.P("@c", cle), LocalDB.P("@v", valeur))
    End Sub

    ' Même format que les last_modified écrits par les triggers.
    Private Function MaintenantUtc() As String
        Return CStr(LocalDB.ExecScalar("SELECT strftime('%Y-%m-%dT%H:%M:%f', 'now')"))
    End Function

    ''' <summary>
    ''' Lève un événement abonné par abonné : l'exception d'un abonné (formulaire touché depuis ce
    ''' thread pendant son ouverture, par exemple) n'arrête ni la synchronisation ni les autres.
    ''' </summary>
    Private Sub Notifier(evenement As [Delegate], ParamArray args As Object())
        If evenement Is Nothing Then Return
        For Each abonne In evenement.GetInvocationList()
            Try
                abonne.DynamicInvoke(args)
            Catch
            End Try
        Next
    End Sub

    Private Sub ExecLocal(cn As SqliteConnection, tx As SqliteTransaction, sql As String)
        Using cmd As New SqliteCommand(sql, cn, tx)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function MessageErreur(ex As Exception) As String
        Return If(ex.InnerException Is Nothing, ex.Message, ex.Message & " " & ex.InnerException.Message)
    End Function

End Module
