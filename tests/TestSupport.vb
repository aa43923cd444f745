Imports System.Reflection
Imports Microsoft.Data.Sqlite

' The tests share the one local database of the program (LocalDB.DbPath), so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Puts the tests behind the licence gate: the database as the start leaves it, and a logged-in user.</summary>
Public Module TestSupport

    Private _ready As Boolean

    ''' <summary>
    ''' The start's database step (without the cloud import), then a user of that role logged in,
    ''' as Frmlogin leaves the session.
    ''' </summary>
    Public Sub PreparerBase(Optional role As String = "admin")
        If Not _ready Then
            DatabaseInitializer.Initialize(False)
            PosteSeed.AppliquerDecalage()
            _ready = True
        End If
        Dim nom = "test_" & role
        Exec("INSERT OR IGNORE INTO utilisateurs (username, password, role, poste) VALUES (@u, 'x', @r, '1')",
             LocalDB.P("@u", nom), LocalDB.P("@r", role))
        Dim id = CInt(Scalar("SELECT user_id FROM utilisateurs WHERE username = @u", LocalDB.P("@u", nom)))
        SessionMananger.CurrentUser = New UserInfo With {.UserId = id, .Username = nom, .Role = role, .Poste = "1"}
    End Sub

    Public Function Scalar(sql As String, ParamArray parametres As SqliteParameter()) As Object
        Return LocalDB.ExecScalar(sql, parametres)
    End Function

    Public Sub Exec(sql As String, ParamArray parametres As SqliteParameter())
        LocalDB.ExecNonQuery(sql, parametres)
    End Sub

    ''' <summary>A stocked article in a category of its own; returns its id.</summary>
    Public Function CreerProduit(code As String, prix As Decimal, stock As Decimal) As Integer
        Exec("INSERT OR IGNORE INTO categories (nom_categorie) VALUES ('Tests')")
        Exec("INSERT INTO produits (id_categorie, code_produit, nom_produit, prix_vente, stock_actuel) " &
             "VALUES ((SELECT id_categorie FROM categories WHERE nom_categorie = 'Tests'), @c, @n, @p, @s)",
             LocalDB.P("@c", code), LocalDB.P("@n", "Produit " & code), LocalDB.P("@p", prix), LocalDB.P("@s", stock))
        Return CInt(Scalar("SELECT id_produit FROM produits WHERE code_produit = @c", LocalDB.P("@c", code)))
    End Function

    ''' <summary>Calls a member of the program that is not public (an event handler, a private step).</summary>
    Public Function Appeler(cible As Object, nom As String, ParamArray args As Object()) As Object
        Dim m = cible.GetType().GetMethods(BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).
            First(Function(x) x.Name = nom AndAlso x.GetParameters().Length = args.Length)
        Try
            Return m.Invoke(If(m.IsStatic, Nothing, cible), args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>A private field of a screen built in code (its controls have no Name).</summary>
    Public Function Champ(Of T)(cible As Object, nom As String) As T
        Return DirectCast(cible.GetType().GetField(nom, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(cible), T)
    End Function

    ''' <summary>A control and all the controls inside it.</summary>
    Public Function Tous(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Tous(x)))
    End Function

    ''' <summary>A control of a form, found by name at any depth.</summary>
    Public Function Ctl(Of T As Control)(parent As Control, nom As String) As T
        Return DirectCast(parent.Controls.Find(nom, True).First(), T)
    End Function

End Module

''' <summary>
''' Answers, while a test runs, the message boxes and modal windows that the program's code opens,
''' as a user would: each message box is recorded and answered by Reponse (Yes by default), each
''' other new modal window is handed to Fenetre (closed by default). Mono's timer does not tick
''' again while Fenetre runs: a dialog that Fenetre itself opens needs a DialoguesAuto of its own.
''' </summary>
Public Class DialoguesAuto
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Reponse As Func(Of String, DialogResult) = Function(texte) DialogResult.Yes
    Public Fenetre As Action(Of Form) = Sub(f) f.Close()
    Private ReadOnly _timer As New Timer With {.Interval = 100}
    Private ReadOnly _connues As New HashSet(Of Form)

    Public Sub New()
        For Each f As Form In Application.OpenForms
            _connues.Add(f)
        Next
        AddHandler _timer.Tick, AddressOf Repondre
        _timer.Start()
    End Sub

    Private Sub Repondre(sender As Object, e As EventArgs)
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Dim texte = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                Messages.Add(texte)
                f.DialogResult = Reponse(texte)
                f.Close()
            ElseIf f.Modal AndAlso _connues.Add(f) Then
                Fenetre(f)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class
