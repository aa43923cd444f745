' Gives the rest of the program one place for database access. The SQL helpers pass straight
' through to LocalDB's SQLite methods, while the MySQL members build a connection string from the
' current license and open or probe a server with it. MySqlConnectionString is rebuilt on every
' read, so CanReachMySQL and OpenMySqlWithRetry use the license's current cloud settings. Writes
' that hit a locked SQLite file are retried with growing pauses.
Imports System.Data
Imports Microsoft.Data.Sqlite
Imports MySql.Data.MySqlClient
Imports System.Threading

Module DBConfig
    ' Compatibilité avec les modules qui attendent un fournisseur MySQL,
    ' mais l’application bascule sur SQLite.

    ' ===== MySQL (connexion cloud directe) =====
    Public ReadOnly Property MySqlConnectionString As String
        Get
            ' These defaults stay when there is no license, when a field is blank, or when reading
            ' the license throws; an empty database, user or password goes into the string as it
            ' is.
            Dim host As String = "127.0.0.1"
            Dim port As String = "3306"
            Dim database As String = ""
            Dim user As String = ""
            Dim password As String = ""

            ' Any exception here is swallowed, so the property never throws and keeps whatever
            ' values were assigned before the failure.
            Try
                Dim lic = LicenseManager.GetCurrentLicense()
                If lic IsNot Nothing Then
                    If Not String.IsNullOrWhiteSpace(lic.CloudHost) Then host = lic.CloudHost
                    If Not String.IsNullOrWhiteSpace(lic.CloudPort) Then port = lic.CloudPort
                    If Not String.IsNullOrWhiteSpace(lic.CloudDatabase) Then database = lic.CloudDatabase
                    If Not String.IsNullOrWhiteSpace(lic.CloudUser) Then user = lic.CloudUser
                    If Not String.IsNullOrWhiteSpace(lic.CloudPassword) Then password = lic.CloudPassword
                End If
            Catch
            End Try

            Return $"Server={host};Port={port};Database={database};User ID={user};Password={password};" &
                   "Protocol=Tcp;Pooling=true;MinimumPoolSize=0;MaximumPoolSize=10;" &
                   "ConnectionTimeout=8;DefaultCommandTimeout=30;"
        End Get
    End Property

    ' ===== SQLite helpers (proxy vers LocalDB) =====
    Public Function P(name As String, value As Object) As SqliteParameter
        Return LocalDB.P(name, value)
    End Function

    ' Surcharge compatible avec vos anciens appels SQL (params MySql)
    Public Function P(name As String, t As MySqlDbType, value As Object) As SqliteParameter
        ' The MySqlDbType argument is ignored, and the parameter is built by LocalDB.P from name
        ' and value alone.
        Return LocalDB.P(name, value)
    End Function

    Public Function ExecDataTable(sql As String,
                                  Optional parameters As IEnumerable(Of SqliteParameter) = Nothing) As DataTable
        Return LocalDB.ExecDataTable(sql, parameters)
    End Function

    Public Function ExecDataTable(sql As String, ParamArray parameters As SqliteParameter()) As DataTable
        Return LocalDB.ExecDataTable(sql, parameters)
    End Function

    ''' <summary>
    ''' Only SQLite's busy error (code 5) is retried; any other failure propagates at once. With the
    ''' default maxRetries of 3, the statement runs up to four times, sleeping 200, 400 and 600 ms
    ''' between tries, and the fourth busy error is rethrown.
    ''' </summary>
    Public Function ExecNonQueryWithRetry(sql As String,
                                          Optional parameters As IEnumerable(Of SqliteParameter) = Nothing,
                                          Optional maxRetries As Integer = 3) As Integer
        Dim attempts As Integer = 0
        Do
            Try
                Return LocalDB.ExecNonQuery(sql, parameters)
            Catch ex As SqliteException When ex.SqliteErrorCode = 5
                attempts += 1
                If attempts > maxRetries Then Throw
                Thread.Sleep(200 * attempts)
            End Try
        Loop
    End Function

    ' (optionnel) exposer un "test de connexion"
    Public Function CanReachDb(Optional timeoutSeconds As Integer = 2) As Boolean
        ' Ici on teste seulement l’accès local
        Return LocalDB.CanReachDb()
    End Function

    Public Function CanReachMySQL(Optional timeoutSeconds As Integer = 3) As Boolean
        Try
            ' The caller's timeout is appended as a further ConnectionTimeout entry after the one
            ' already in the base string.
            Dim cs As String = MySqlConnectionString &
                               $"ConnectionTimeout={timeoutSeconds};"
            Using cn As New MySqlConnection(cs)
                cn.Open()
                ' A trivial SELECT checks that the session can run a command, and any exception
                ' from opening or querying returns False instead of propagating.
                Using probe As New MySqlCommand("SELECT 1", cn)
                    probe.CommandTimeout = timeoutSeconds
                    probe.ExecuteScalar()
                End Using
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    ' ---- Connexion MySQL "avec retry" (non utilisé en mode local mais prêt à l’emploi) ----
    Public Function OpenMySqlWithRetry(Optional maxAttempts As Integer = 3) As MySqlConnection
        Dim delaysMs As Integer() = {500, 1000, 2000}
        Dim lastError As Exception = Nothing

        ' The number of tries is maxAttempts clamped to 1..3 by the delay table. For example,
        ' maxAttempts 5 gives three tries with 500 and 1000 ms pauses, and 0 still gives one try.
        ' No pause follows the last try.
        For attempt As Integer = 0 To Math.Max(1, Math.Min(maxAttempts, delaysMs.Length)) - 1
            Try
                Dim cn As New MySqlConnection(MySqlConnectionString)
                cn.Open()
                Return cn
            Catch ex As Exception
                lastError = ex
                If attempt < Math.Max(1, Math.Min(maxAttempts, delaysMs.Length)) - 1 Then
                    Thread.Sleep(delaysMs(attempt))
                End If
            End Try
        Next

        ' This is reached only when every try failed, and the last exception becomes the inner
        ' exception.
        Throw New ApplicationException("Impossible de joindre MySQL après plusieurs tentatives.", lastError)
    End Function

    ' ---- Paramètres MySQL ----
    Public Function PMySql(name As String, value As Object) As MySqlParameter
        ' A Nothing value is turned into DBNull.Value, so it is sent as SQL NULL.
        Dim v = If(value Is Nothing, DBNull.Value, value)
        Return New MySqlParameter(name, v)
    End Function
End Module
