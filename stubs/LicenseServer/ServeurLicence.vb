Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

''' <summary>
''' Serveur de licence de remplacement : écoute sur 127.0.0.1 et répond à toute requête
''' (activation, vérification, actions admin ping/create/list/revoke/reactivate/delete)
''' par un refus JSON {"success":false,"message":"…"}. Il n'accorde jamais rien.
''' </summary>
Public Module ServeurLicence

    Public Const PORT_PAR_DEFAUT As Integer = 18470

    Public Const MESSAGE_REFUS As String =
        "Licence refusée : serveur de licence de démonstration, aucune licence n'est accordée."

    ''' <summary>Usage : LicenseServer.exe [port]  (18470 par défaut). Tourne jusqu'à son arrêt (Ctrl+C).</summary>
    Public Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), PORT_PAR_DEFAUT)
        Demarrer(port)
        Console.WriteLine($"Serveur de licence (refus systématique) à l'écoute sur http://127.0.0.1:{port}/")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>Démarre l'écoute sur le port donné ; les requêtes sont servies sur un thread de fond.</summary>
    Public Function Demarrer(port As Integer) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add($"http://127.0.0.1:{port}/")
        listener.Start()
        Dim t As New Thread(Sub() Servir(listener)) With {.IsBackground = True}
        t.Start()
        Return listener
    End Function

    Private Sub Servir(listener As HttpListener)
        While listener.IsListening
            Dim ctx As HttpListenerContext
            Try
                ctx = listener.GetContext()
            Catch
                Exit While                      ' écoute arrêtée
            End Try
            Try
                ' Le corps (formulaire) est lu puis ignoré : la réponse est toujours la même.
                Using r As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
                    r.ReadToEnd()
                End Using
                Console.WriteLine($"{Date.Now:HH:mm:ss} {ctx.Request.HttpMethod} {ctx.Request.Url.AbsolutePath} → refus")
                Dim corps As Byte() = Encoding.UTF8.GetBytes(
                    "{""success"":false,""message"":""" & MESSAGE_REFUS.Replace("""", "\""") & """}")
                ctx.Response.StatusCode = 200
                ctx.Response.ContentType = "application/json; charset=utf-8"
                ctx.Response.ContentLength64 = corps.Length
                ctx.Response.OutputStream.Write(corps, 0, corps.Length)
                ctx.Response.OutputStream.Close()
            Catch
            End Try
        End While
    End Sub

End Module
