' Reads an SQL script embedded in the assembly and runs it against the local SQLite database as a
' single command inside one transaction, so demo data is committed only if the whole script
' succeeds.
Imports Microsoft.Data.Sqlite
Imports System.IO
Imports System.Reflection

Public Module SeedDataImporter

    ''' <summary>
    ''' Must match the resource's manifest name, which is built from the default namespace and the
    ''' file name.
    ''' </summary>
    Private Const RESOURCE_NAME As String = "ZalriVel.SeedImprimerie.sql"

    Public Sub ImporterDonneesDemo()

        Dim sqlScript As String

        Using stream As Stream = Assembly.GetExecutingAssembly().
                GetManifestResourceStream(RESOURCE_NAME)
            If stream Is Nothing Then
                Throw New FileNotFoundException(
                    "Ressource introuvable : " & RESOURCE_NAME)
            End If
            Using reader As New StreamReader(stream, System.Text.Encoding.UTF8)
                sqlScript = reader.ReadToEnd()
            End Using
        End Using

        Using cn As SqliteConnection = LocalDB.OpenConnection()
            Using tx As SqliteTransaction = cn.BeginTransaction()
                Using cmd As New SqliteCommand(sqlScript, cn, tx)
                    ' Microsoft.Data.Sqlite runs every statement in the script; if one fails,
                    ' Commit is never reached and disposing the transaction rolls it back.
                    cmd.ExecuteNonQuery()
                End Using
                tx.Commit()
            End Using
        End Using
    End Sub

End Module
