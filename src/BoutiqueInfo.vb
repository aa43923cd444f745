''' <summary>Informations de la boutique pour l'en-tête des factures.</summary>
Public Class BoutiqueInfo
    ''' <summary>
    ''' These defaults fill the invoice header until real shop details are assigned; Ville and Pays
    ''' also feed LigneAdresse below.
    ''' </summary>
    Public Property NomBoutique As String = "BrasavanPrint"
    Public Property Telephone As String = ""
    Public Property Telephone2 As String = ""
    Public Property Email As String = ""
    Public Property Adresse As String = ""
    Public Property Ville As String = "Ouagadougou"
    Public Property Pays As String = "Burkina Faso"
    Public Property Rccm As String = ""
    Public Property Ifu As String = ""
    Public Property MessageRemerciement As String = "MERCI DE VOTRE CONFIANCE !"
    Public Property PiedDePage As String = ""
    Public Property FactureQrCodeActif As Boolean = False

    ''' <summary>Ligne d'adresse construite à partir de Ville et Pays.</summary>
    Public ReadOnly Property LigneAdresse As String
        Get
            ' Blank or whitespace-only parts are skipped, so the separator never dangles: the
            ' defaults give "Ouagadougou — Burkina Faso", a blank Pays gives just "Ouagadougou",
            ' and both blank give an empty string.
            Dim parts As New List(Of String)
            If Not String.IsNullOrWhiteSpace(Ville) Then parts.Add(Ville)
            If Not String.IsNullOrWhiteSpace(Pays) Then parts.Add(Pays)
            Return String.Join(" — ", parts)
        End Get
    End Property
End Class
