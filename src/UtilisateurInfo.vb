''' <summary>Informations d'un utilisateur connecté.</summary>
Public Class UtilisateurInfo
    Public Property Id As Integer
    Public Property Nom As String
    Public Property Prenom As String
    ''' <summary>
    ''' Role is free text, and nothing here limits it to a fixed set of values.
    ''' </summary>
    Public Property Role As String
End Class
