''' <summary>
''' Informations d'un client BrasavanPrint.
''' </summary>
Public Class ClientInfo
    Public Property Id As Integer = 0
    ''' <summary>
    ''' LibelleClient compares this value case-insensitively, and any value other than "société" or
    ''' "inconnu", misspellings included, is labelled as a private person.
    ''' </summary>
    Public Property Type As String = "particulier" ' particulier, société, inconnu
    Public Property Nom As String = ""
    Public Property Prenom As String = ""
    Public Property Societe As String = ""
    Public Property Rccm As String = ""
    Public Property Ifu As String = ""
    Public Property ContactSociete As String = ""
    Public Property Telephone As String = ""
    Public Property Telephone2 As String = ""   ' ← Champ 2 (optionnel)
    Public Property Email As String = ""
    Public Property Adresse As String = ""
    Public Property Ville As String = ""
    Public Property Pays As String = "Burkina Faso"
    Public Property FidelitePoints As Integer = 0
    Public Property RemiseHabituelle As Decimal = 0
    Public Property PlafondCredit As Decimal = 0   ' ← Montant max de crédit
    Public Property Notes As String = ""
    Public Property EstActif As Boolean = True

    ''' <summary>Retourne un libellé d'affichage selon le type de client.</summary>
    Public ReadOnly Property LibelleClient As String
        Get
            ' Type must not be Nothing here, because ToLowerInvariant is called on it directly.
            Select Case Type.ToLowerInvariant
                Case "société"
                    ' A company label falls back from Societe to Nom, then to a fixed text; for
                    ' example, a blank Societe and Nom "Dupont" give "Dupont".
                    Return If(Not String.IsNullOrWhiteSpace(Societe), Societe, If(Not String.IsNullOrWhiteSpace(Nom), Nom, "Société inconnue"))
                Case "inconnu"
                    Return "Client de passage"
                Case Else
                    ' Trim removes the joining space when one part is empty: Nom "Dupont" with
                    ' Prenom "" gives "Dupont", and both empty give "Particulier".
                    Dim n = (Nom & " " & Prenom).Trim()
                    Return If(String.IsNullOrWhiteSpace(n), "Particulier", n)
            End Select
        End Get
    End Property
End Class
