Imports Microsoft.Data.Sqlite
Imports System.IO

''' <summary>
''' Every public entry point reaches the database through OpenConnection, which runs
''' EnsureStorageReady first, so the folder setup, migration and encryption always happen before any
''' query or backup.
''' </summary>
Public Module LocalDB
    ' ===========================================================
    '  Base SQLite locale chiffrée
    '  ----------------------------
    '  - Dossier   : %ProgramData%\ZalriVel\   (accessible à
    '                tous les comptes Windows — multi-utilisateur)
    '  - Fichier    : boutique.db, CHIFFRÉE (SQLCipher). Ouverte et
    '                fermée à chaque opération : aucune connexion
    '                n'est conservée en mémoire.
    '  - Clé         : voir DbCrypto.
    '  - Sauvegarde locale : dossier `Documents\ZalriVel\`.
    ' ===========================================================

    ' Dossier racine unique, identique pour tous les comptes Windows.
    Private ReadOnly DB_DIR As String =
        Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                     "ZalriVel")

    ''' <summary>Chemin réel de la base de données (lecture seule)</summary>
    Public ReadOnly Property DbPath As String
        Get
            ' Rebuilt from DB_DIR on each read; migration, encryption, queries and backups all use
            ' this same path.
            Return Path.Combine(DB_DIR, "boutique.db")
        End Get
    End Property

    ''' <summary>Dossier racine unique ZalriVel\ (partagé entre comptes)</summary>
    Public ReadOnly Property DataDir As String
        Get
            Return DB_DIR
        End Get
    End Property

    ''' <summary>Chaîne de connexion à la base chiffrée</summary>
    Public ReadOnly Property ConnectionString As String
        Get
            ' Read on every OpenConnection, so DbCrypto.GetOrCreateDbKey is called each time; the
            ' Password keyword makes the provider key the connection, and Foreign Keys=True turns
            ' on constraint checks when it opens.
            Return $"Data Source={DbPath};Foreign Keys=True;Password={DbCrypto.GetOrCreateDbKey(DB_DIR)};"
        End Get
    End Property

    'Anciens emplacements éventuels depuis lesquels une base peut être
    'récupérée lors d'une migration. Laisser vide s'il n'y a jamais eu
    'de migration à effectuer.
    Private ReadOnly OLD_DB_CANDIDATES As String() = {}

    ''' <summary>
    ''' Set only after every setup step has finished without throwing; if encryption throws, it
    ''' stays False and the next call retries the whole setup.
    ''' </summary>
    Private _storageReady As Boolean = False
    Private ReadOnly _storageLock As New Object()

    ''' <summary>
    ''' Prépare le répertoire de stockage unique une seule fois par processus :
    ''' crée %ProgramData%\ZalriVel, lui accorde les droits d'écriture pour TOUS
    ''' les comptes Windows (BUILTIN\Utilisateurs), migre une éventuelle ancienne
    ''' base, puis chiffre une base héritée encore en clair. Thread-safe.
    ''' </summary>
    Private Sub EnsureStorageReady()
        ' Double-checked lock: the unlocked test skips the lock once setup is done, and the second
        ' test inside the lock stops two threads from both running setup.
        If _storageReady Then Return
        SyncLock _storageLock
            If _storageReady Then Return

            If Not Directory.Exists(DB_DIR) Then Directory.CreateDirectory(DB_DIR)

            ' Runs before migration and encryption, so files copied or created in the folder
            ' afterwards inherit the rule through ObjectInherit.
            GrantUsersModifyAcl(DB_DIR)
            MigrateOldDbIfNeeded()
            ' Comes after migration so a copied plaintext database is encrypted in the same pass;
            ' unlike the two steps above, it has no Try, so its exceptions reach the caller of
            ' OpenConnection.
            EncryptPlainDbIfNeeded()

            _storageReady = True
        End SyncLock
    End Sub

    'Accorde à BUILTIN\Utilisateurs les droits de modification sur le dossier,
    'pour que TOUT compte (même simple utilisateur) puisse créer/lire la base.
    'Étant appelé avant la migration, tous les comptes voient la base créée
    'par le premier lancement.
    'Échecs silencieux : l'ACL peut être absente mais l'app reste fonctionnelle.
    Private Sub GrantUsersModifyAcl(ByVal dir As String)
        Try
            Dim dirInfo = New IO.DirectoryInfo(dir)
            Dim acl = dirInfo.GetAccessControl()
            ' S-1-5-32-545 = BUILTIN\Utilisateurs (valide dans toute langue Windows).
            Dim users = New Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.BuiltinUsersSid, Nothing)
            ' Grants Modify on the folder itself (PropagationFlags.None) and, through the
            ' inheritance flags, on every subfolder and file under it.
            acl.AddAccessRule(New Security.AccessControl.FileSystemAccessRule(
                users,
                Security.AccessControl.FileSystemRights.Modify,
                Security.AccessControl.InheritanceFlags.ContainerInherit Or Security.AccessControl.InheritanceFlags.ObjectInherit,
                Security.AccessControl.PropagationFlags.None,
                Security.AccessControl.AccessControlType.Allow))
            dirInfo.SetAccessControl(acl)
        Catch
            'Sans conséquence
        End Try
    End Sub

    ' Copie l'ancienne base vers le nouvel emplacement (une seule fois).
    Private Sub MigrateOldDbIfNeeded()
        Try
            ' Together with overwrite=False below, an existing database is never replaced by an
            ' old one.
            If File.Exists(DbPath) Then Return            ' déjà à jour
            ' With the candidate array empty, this loop never runs and the method does nothing.
            For Each oldPath In OLD_DB_CANDIDATES
                If File.Exists(oldPath) Then
                    File.Copy(oldPath, DbPath, False)
                    ' The -wal and -shm companions are copied too, so pages held only in the
                    ' write-ahead log are not lost.
                    For Each suffix In {"-wal", "-shm"}
                        If File.Exists(oldPath & suffix) Then
                            File.Copy(oldPath & suffix, DbPath & suffix, False)
                        End If
                    Next
                    ' Only the first existing candidate, in array order, is migrated.
                    Return
                End If
            Next
        Catch
            ' sans conséquence : on démarre avec une base vide
        End Try
    End Sub

    ' Chiffre une base héritée encore en clair (format ancien) via
    ' sqlcipher_export : la base en cours est migrée dans une copie temporaire
    ' chiffrée, puis on remplace le fichier en clair. Idempotent.
    Private Sub EncryptPlainDbIfNeeded()
        ' On first launch there is no file yet; the first keyed connection then creates it
        ' encrypted.
        If Not File.Exists(DbPath) Then Return
        ' An encrypted file does not start with the plain SQLite header, so a second run stops
        ' here; this is what makes the method idempotent.
        If Not IsPlaintextSqlite(DbPath) Then Return

        Dim key = DbCrypto.GetOrCreateDbKey(DB_DIR)
        Dim tmp = DbPath & ".enc-tmp"
        ' A leftover temp file from an interrupted run is removed first, otherwise ATTACH would
        ' open it as an existing database.
        If File.Exists(tmp) Then File.Delete(tmp)

        ' Migration en clair : consolide le WAL, puis exporte chiffré.
        Using plainConn As New SqliteConnection($"Data Source={DbPath}")
            ' No password, so the file is read as plain SQLite.
            plainConn.Open()
            Using cmd = plainConn.CreateCommand()
                ' TRUNCATE folds the WAL into the main file and empties it, so the export sees
                ' every committed row and the -wal/-shm files deleted later hold nothing.
                cmd.CommandText = "PRAGMA wal_checkpoint(TRUNCATE);"
                cmd.ExecuteNonQuery()
                ' Doubling single quotes keeps a path like C:\O'Neil inside the SQL literal as
                ' 'C:\O''Neil'.
                Dim escapedTmp = tmp.Replace("'", "''")
                ' ATTACH with KEY creates the encrypted file under alias enc, sqlcipher_export
                ' copies schema and data from main into it, and DETACH releases it so it can be
                ' moved.
                cmd.CommandText =
                    $"ATTACH DATABASE '{escapedTmp}' AS enc KEY '{key}'; " &
                    "SELECT sqlcipher_export('enc'); DETACH DATABASE enc;"
                cmd.ExecuteNonQuery()
            End Using
        End Using

        ' Relâche tous les descripteurs restants avant le remplacement.
        SqliteConnection.ClearAllPools()
        File.Delete(DbPath)
        ' The -wal and -shm files belong to the plaintext database and would not match the
        ' encrypted file.
        For Each s In {"-wal", "-shm"}
            If File.Exists(DbPath & s) Then File.Delete(DbPath & s)
        Next
        ' From here on IsPlaintextSqlite returns False for DbPath.
        File.Move(tmp, DbPath)
    End Sub

    ''' <summary>
    ''' A plaintext SQLite file begins with the 16-byte header "SQLite format 3" plus a NUL; a
    ''' missing, unreadable or shorter file returns False and is never exported, and
    ''' FileShare.ReadWrite lets the check run while another connection holds the file.
    ''' </summary>
    Private Function IsPlaintextSqlite(ByVal path_ As String) As Boolean
        Try
            Dim header(15) As Byte
            Using fs As New FileStream(path_, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                If fs.Read(header, 0, 16) < 16 Then Return False
            End Using
            Return System.Text.Encoding.ASCII.GetString(header, 0, 15) = "SQLite format 3"
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Ouvre une connexion chiffrée et applique les pragmas d'usage
    ''' (WAL, clés étrangères). À utiliser via `Using`.
    ''' </summary>
    Public Function OpenConnection() As Microsoft.Data.Sqlite.SqliteConnection
        EnsureStorageReady()
        Dim conn As New Microsoft.Data.Sqlite.SqliteConnection(ConnectionString)
        Try
            conn.Open()
            ' WAL mode is stored in the file, so repeating it on each open keeps the same mode.
            Using cmd As New Microsoft.Data.Sqlite.SqliteCommand(
                "PRAGMA journal_mode=WAL; PRAGMA foreign_keys=ON;", conn)
                cmd.ExecuteNonQuery()
            End Using
        Catch
            conn.Dispose()
            Throw
        End Try
        ' The caller owns the open connection and must dispose it.
        Return conn
    End Function

    Public Function P(name As String, value As Object) As SqliteParameter
        Dim sqlValue As Object = If(value Is Nothing OrElse (TypeOf value Is String AndAlso String.IsNullOrEmpty(CType(value, String))), CObj(DBNull.Value), value)
        Return New SqliteParameter(name, If(sqlValue Is Nothing, CObj(DBNull.Value), CObj(sqlValue)))
    End Function

    ''' <summary>
    ''' Only Nothing becomes NULL; an empty string is stored as '', for columns where empty text
    ''' must differ from NULL.
    ''' </summary>
    Public Function PStrict(name As String, value As Object) As SqliteParameter
        Return New SqliteParameter(name, If(value Is Nothing, DBNull.Value, CType(value, Object)))
    End Function

    ''' <summary>
    ''' Copies the full result into a detached DataTable so the connection can close before the
    ''' caller reads the rows.
    ''' </summary>
    Public Function ExecDataTable(sql As String, Optional parameters As IEnumerable(Of SqliteParameter) = Nothing) As DataTable
        Using conn = OpenConnection()
            Using cmd As New Microsoft.Data.Sqlite.SqliteCommand(sql, conn)
                If parameters IsNot Nothing Then
                    For Each prm In parameters
                        cmd.Parameters.Add(prm)
                    Next
                End If

                Using reader = cmd.ExecuteReader()
                    Dim dt As New DataTable()
                    For i = 0 To reader.FieldCount - 1
                        Dim colType As Type = reader.GetFieldType(i)
                        ' Byte() columns are declared as Object, so the column accepts any value
                        ' the reader returns for it.
                        If colType Is GetType(Byte()) Then
                            colType = GetType(Object)
                        End If
                        ' Columns are keyed by result name, so a query returning two columns with
                        ' the same name makes Columns.Add throw DuplicateNameException.
                        dt.Columns.Add(reader.GetName(i), colType)
                    Next

                    ' BeginLoadData suspends notifications and constraint checks until
                    ' EndLoadData, while rows are added one by one.
                    dt.BeginLoadData()
                    While reader.Read()
                        Dim row = dt.NewRow()
                        For i = 0 To reader.FieldCount - 1
                            row(i) = If(reader.IsDBNull(i), CObj(DBNull.Value), CObj(reader.GetValue(i)))
                        Next
                        dt.Rows.Add(row)
                    End While
                    dt.EndLoadData()
                    Return dt
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Each call opens its own connection, so separate calls never share a transaction; use
    ''' ExecTransaction when several writes must succeed or fail together.
    ''' </summary>
    Public Function ExecNonQuery(sql As String, Optional parameters As IEnumerable(Of SqliteParameter) = Nothing) As Integer
        Using conn = OpenConnection()
            Using cmd As New Microsoft.Data.Sqlite.SqliteCommand(sql, conn)
                If parameters IsNot Nothing Then
                    For Each prm In parameters
                        cmd.Parameters.Add(prm)
                    Next
                End If
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, Nothing when there are no rows, and DBNull when
    ''' that value is NULL.
    ''' </summary>
    Public Function ExecDataTable(sql As String, ParamArray parameters As SqliteParameter()) As DataTable
        Return ExecDataTable(sql, CType(parameters, IEnumerable(Of SqliteParameter)))
    End Function

    Public Function ExecNonQuery(sql As String, ParamArray parameters As SqliteParameter()) As Integer
        Return ExecNonQuery(sql, CType(parameters, IEnumerable(Of SqliteParameter)))
    End Function

    Public Function ExecScalar(sql As String, ParamArray parameters As SqliteParameter()) As Object
        Return ExecScalar(sql, CType(parameters, IEnumerable(Of SqliteParameter)))
    End Function

    Public Function ExecScalar(sql As String, Optional parameters As IEnumerable(Of SqliteParameter) = Nothing) As Object
        Using conn = OpenConnection()
            Using cmd As New Microsoft.Data.Sqlite.SqliteCommand(sql, conn)
                If parameters IsNot Nothing Then
                    For Each prm In parameters
                        cmd.Parameters.Add(prm)
                    Next
                End If
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Runs unparameterised statements in order on one connection; the first failure rolls back
    ''' every earlier statement, and an empty list commits an empty transaction.
    ''' </summary>
    Public Sub ExecTransaction(sqls As IEnumerable(Of String))
        Using conn = OpenConnection()
            Using tx = conn.BeginTransaction()
                Try
                    For Each s In sqls
                        Using cmd As New Microsoft.Data.Sqlite.SqliteCommand(s, conn, tx)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    tx.Commit()
                Catch
                    tx.Rollback()
                    ' A bare Throw rethrows the original exception with its stack trace.
                    Throw
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Indique si la base locale existe (false = première utilisation).
    ''' </summary>
    Public Function IsInitialized() As Boolean
        ' Setup errors are swallowed, so the result depends only on whether the file exists: an
        ' existing file whose encryption failed still returns True.
        Try
            EnsureStorageReady()
        Catch
            ' Ignoré ici : File.Exists retournera false
        End Try
        Return File.Exists(DbPath)
    End Function

    Public ReadOnly Property BackupDir As String
        Get
            ' Per-account Documents folder, unlike the shared database folder.
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ZalriVel")
        End Get
    End Property

    ' La base est chiffrée au repos : l'« export chiffré » est donc simplement
    ' une copie du fichier de base (déjà chiffré).
    ''' <summary>
    ''' Copie le fichier chiffré de la base vers Documents\ZalriVel\.
    ''' </summary>
    Public Function SauvegarderBase() As String
        ' Running setup first means a plaintext database is encrypted before it is copied.
        EnsureStorageReady()

        If Not File.Exists(DbPath) Then
            Throw New FileNotFoundException("La base de données n'existe pas encore.")
        End If

        Try
            Using conn = OpenConnection()
                ' The checkpoint moves WAL content into the .db file, since only that file is
                ' copied; if it fails, the copy may lack changes still held in the WAL.
                Using cmd = New Microsoft.Data.Sqlite.SqliteCommand("PRAGMA wal_checkpoint(TRUNCATE);", conn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch
            ' Si le checkpoint échoue, on continue quand même la copie.
        End Try

        ' Closing pooled connections releases the file before the copy.
        Microsoft.Data.Sqlite.SqliteConnection.ClearAllPools()

        If Not Directory.Exists(BackupDir) Then
            Directory.CreateDirectory(BackupDir)
        End If

        ' Names are precise to the second, so two backups in the same second share one name and,
        ' with overwrite=True below, the second replaces the first.
        Dim fileName As String = "boutique_" & DateTime.Now.ToString("yyyy-MM-dd_HH-mm-ss") & ".db"
        Dim targetPath As String = Path.Combine(BackupDir, fileName)

        File.Copy(DbPath, targetPath, True)

        Return targetPath
    End Function

    ''' <summary>
    ''' Any failure during setup, key retrieval, opening or the test query returns False; a
    ''' successful first call also runs setup, which may migrate or encrypt the database.
    ''' </summary>
    Public Function CanReachDb() As Boolean
        Try
            Using conn = OpenConnection()
                Using cmd = New Microsoft.Data.Sqlite.SqliteCommand("SELECT 1", conn)
                    cmd.ExecuteScalar()
                End Using
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function
End Module
