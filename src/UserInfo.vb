''' <summary>
''' Plain data holder for a user id, username, role and Poste value.
''' </summary>
Public Class UserInfo
    Public Property UserId As Integer
    Public Property Username As String
    Public Property Role As String
    Public Property Poste As String
End Class
