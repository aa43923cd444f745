''' <summary>
''' Reads the shop's details from the single boutique_info row with id 1 and keeps them in a
''' module-level cache. Every later Charger call returns that same object until Invalider clears it.
''' Each column goes through ValStr, which falls back to a default value when the column is missing,
''' null or blank.
''' </summary>
Public Module BoutiqueInfoModule
    'Modèle Simple Cache ^ ^

    Private _cache As BoutiqueInfo = Nothing

    Public Function Charger() As BoutiqueInfo
        If _cache IsNot Nothing Then Return _cache

        Dim b As New BoutiqueInfo
        ' If the query fails, the fields keep their defaults and this object is returned without
        ' being cached, so the database is read again on the next call.
        Try
            Dim dt = DBConfig.ExecDataTable("SELECT * FROM boutique_info WHERE id = 1 LIMIT 1", Nothing)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim r = dt.Rows(0)
                b.NomBoutique = ValStr(r, "nom_boutique", "BrasavanPrint")
                b.Telephone = ValStr(r, "telephone", "")
                b.Telephone2 = ValStr(r, "telephone2", "")
                b.Email = ValStr(r, "email", "")
                b.Adresse = ValStr(r, "adresse", "")
                b.Ville = ValStr(r, "ville", "Ouagadougou")
                b.Pays = ValStr(r, "pays", "Burkina Faso")
                b.Rccm = ValStr(r, "rccm", "")
                b.Ifu = ValStr(r, "ifu", "")
                b.MessageRemerciement = ValStr(r, "message_remerciement", "MERCI DE VOTRE CONFIANCE !")
                b.PiedDePage = ValStr(r, "pied_de_page", "")
                ' The QR code is enabled only when the trimmed value is exactly "1". Null, blank
                ' or any other value leaves it off.
                b.FactureQrCodeActif = ValStr(r, "facture_qrcode_actif", "0") = "1"

            End If
        Catch
            Return b
        End Try

        _cache = b
        Return _cache
    End Function

    Public Sub Invalider()
        _cache = Nothing
    End Sub

    ''' <summary>
    ''' Whitespace is trimmed before the test, so "  " returns the default. A column that is not in
    ''' the row raises an error, which is caught, so it also returns the default.
    ''' </summary>
    Private Function ValStr(r As DataRow, col As String, defaut As String) As String
        Try
            If r.IsNull(col) Then Return defaut
            Dim v As String = r(col).ToString().Trim()
            Return If(String.IsNullOrEmpty(v), defaut, v)
        Catch
            Return defaut
        End Try
    End Function
End Module
