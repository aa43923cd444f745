Imports Microsoft.Data.Sqlite

' The tests share the one local database of the program (LocalDB.DbPath), so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Puts the tests behind the licence gate: the database as the start leaves it, and a logged-in user.</summary>
Public Module TestSupport

    Private _ready As Boolean

    ''' <summary>The start's database step (without the cloud import), then an administrator logged in.</summary>
    Public Sub PreparerBase(Optional role As String = "admin")
        If Not _ready Then
            DatabaseInitializer.Initialize(False)
            PosteSeed.AppliquerDecalage()
            _ready = True
        End If
        SessionMananger.CurrentUser = New UserInfo With {.UserId = 1, .Username = "test", .Role = role, .Poste = "1"}
    End Sub

    Public Function Scalar(sql As String, ParamArray parametres As SqliteParameter()) As Object
        Return LocalDB.ExecScalar(sql, parametres)
    End Function

    Public Sub Exec(sql As String, ParamArray parametres As SqliteParameter())
        LocalDB.ExecNonQuery(sql, parametres)
    End Sub

End Module
