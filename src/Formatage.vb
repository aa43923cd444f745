''' <summary>
''' Lecture tolérante des montants saisis au clavier.
''' </summary>
Public Module Formatage

    ''' <summary>
    ''' Spaces are removed and dots become commas before parsing with fr-FR, so "1 000.5" reads as
    ''' 1000.5; unparsable text gives 0.
    ''' </summary>
    Public Function LireMontant(texte As String) As Decimal
        Dim val As Decimal = 0
        Decimal.TryParse(If(texte, "").Trim().Replace(" ", "").Replace(".", ","), Globalization.NumberStyles.Any,
                         Globalization.CultureInfo.GetCultureInfo("fr-FR"), val)
        Return val
    End Function

End Module
