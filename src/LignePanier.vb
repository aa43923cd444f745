''' <summary>Ligne du panier de vente.</summary>
Public Class LignePanier
    Public Property IdProduit As Integer
    Public Property CodeProduit As String
    Public Property NomProduit As String
    Public Property Quantite As Decimal
    Public Property PrixUnitaire As Decimal
    Public Property TauxTVA As Decimal
    ''' <summary>
    ''' The HT, TVA and TTC amounts are stored values, not computed here, so whoever fills the line
    ''' must keep them consistent with Quantite, PrixUnitaire, TauxTVA and Remise.
    ''' </summary>
    Public Property MontantHT As Decimal
    Public Property MontantTVA As Decimal
    Public Property MontantTTC As Decimal
    Public Property Remise As Decimal = 0
    Public Property EstCommandeSpeciale As Boolean = False
    Public Property TypeProduit As String = "article" ' "article", "service_m2", "service_unite"
    Public Property Largeur As Decimal = 0
    Public Property Hauteur As Decimal = 0

    Public ReadOnly Property EstService As Boolean
        Get
            ' The comparison is exact and case-sensitive, so "Service_m2" or any unlisted value is
            ' not treated as a service.
            Return TypeProduit = "service_m2" OrElse TypeProduit = "service_unite"
        End Get
    End Property
End Class
