' Checks the startup database step: the file on disk must not begin with SQLite's plain header,
' and each schema table must appear in sqlite_master.
Imports System.IO

Public Class DemarrageTests

    ' Étape base de données du démarrage : base chiffrée contenant les tables du schéma.
    <Fact>
    Public Sub Initialize_CreeUneBaseChiffreeAvecLeSchema()
        TestSupport.PreparerBase()

        Dim entete(15) As Byte
        Using fs As New FileStream(LocalDB.DbPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            fs.Read(entete, 0, 16)
        End Using
        ' An unencrypted SQLite file starts with this text, so its absence marks the file as
        ' encrypted.
        Assert.NotEqual("SQLite format 3", Text.Encoding.ASCII.GetString(entete, 0, 15))

        For Each table In {"utilisateurs", "produits", "factures", "lignes_facture", "paiements", "clients", "mouvements_stock"}
            Assert.Equal(1L, CLng(TestSupport.Scalar("SELECT COUNT(*) FROM sqlite_master WHERE type = 'table' AND name = @t", LocalDB.P("@t", table))))
        Next
    End Sub

End Class
