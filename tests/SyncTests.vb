' Runs the cloud synchronisation end to end against a MariaDB server reached with the host, port,
' database and credentials read once from the environment. The constructor runs before each test
' and does four things. It prepares the local database, installs an in-memory licence whose cloud
' settings point at that server, makes sure user 1 exists, and drops every synced table on the
' cloud. It then resets the sync timestamps. Tests build rows locally with NouveauProduit and
' NouvelleVente, or write to the cloud directly through Cloud, and run SyncService through
' Synchroniser, which turns its completion or failure event into a tuple. DemarrerSurBaseVide
' deletes the local database files so that DatabaseInitializer rebuilds the database from the
' cloud, and Dispose clears the cached licence.
Imports Microsoft.Data.Sqlite
Imports MySql.Data.MySqlClient

''' <summary>
''' Synchronisation cloud contre la MariaDB locale qui tient lieu de serveur cloud (démarrée avant
''' les tests ; hôte, port, base, utilisateur et mot de passe pris dans EVNOFEN_CLOUD_*, sinon
''' 127.0.0.1:3306, evnofen_cloud, evnofen/evnofen). La licence est un LicenseInfo en mémoire dont
''' les réglages cloud pointent sur cette MariaDB. Chaque test part d'un cloud vide.
''' </summary>
Public Class SyncTests
    Implements IDisposable

    ''' <summary>
    ''' A variable that is set but empty counts as unset, so a missing value and a blank value both
    ''' fall back to the default.
    ''' </summary>
    Private Shared Function Env(nom As String, defaut As String) As String
        Dim v = Environment.GetEnvironmentVariable(nom)
        Return If(String.IsNullOrEmpty(v), defaut, v)
    End Function

    ''' <summary>
    ''' These fields are read once, when the class is first used, so changing the environment during
    ''' a run has no effect on them.
    ''' </summary>
    Private Shared ReadOnly Hote As String = Env("EVNOFEN_CLOUD_HOST", "127.0.0.1")
    Private Shared ReadOnly Port As String = Env("EVNOFEN_CLOUD_PORT", "3306")
    Private Shared ReadOnly Base As String = Env("EVNOFEN_CLOUD_DATABASE", "evnofen_cloud")
    Private Shared ReadOnly Utilisateur As String = Env("EVNOFEN_CLOUD_USER", "evnofen")
    Private Shared ReadOnly MotDePasse As String = Env("EVNOFEN_CLOUD_PASSWORD", "evnofen")

    ''' <summary>
    ''' xUnit creates a new instance for every test, so this setup runs before each one.
    ''' </summary>
    Public Sub New()
        TestSupport.PreparerBase()
        DonnerLicence(Port)
        ' NouvelleVente and the invoices written straight to the cloud use id_utilisateur 1.
        ' INSERT OR IGNORE leaves an existing user 1 as it is.
        TestSupport.Exec("INSERT OR IGNORE INTO utilisateurs (user_id, username, password, role) VALUES (1, 'sync_test', 'x', 'admin')")
        ' Each synced table is dropped, so no row from an earlier test can be pulled into this
        ' one.
        Using cn = OuvrirCloud()
            For Each table In Tables
                Using cmd As New MySqlCommand($"DROP TABLE IF EXISTS `{table}`", cn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        ' As the reset test asserts, after this call every local row counts as unsynced, so a
        ' test's first sync pushes everything to the empty cloud.
        SyncService.ResetSyncTimestamps()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        LicenseManager.CachedLicense = Nothing
    End Sub

    ''' <summary>
    ''' The port is a parameter so the unreachable-cloud test can change only the port and keep
    ''' every other cloud setting.
    ''' </summary>
    Private Shared Sub DonnerLicence(portCloud As String)
        LicenseManager.CachedLicense = New LicenseInfo With {
            .Status = LicenseStatus.Valid, .CloudHost = Hote, .CloudPort = portCloud,
            .CloudDatabase = Base, .CloudUser = Utilisateur, .CloudPassword = MotDePasse}
    End Sub

    ' Les tables synchronisées : PosteSeed.TABLES_A_DECALER (Friend dans le programme).
    Private Shared ReadOnly Tables As String() = CType(GetType(PosteSeed).GetField("TABLES_A_DECALER",
        Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), String())

    ''' <summary>
    ''' The connection always uses the Port field, not the port given to DonnerLicence. Cloud
    ''' therefore still reaches the server after the licence points at port 9. The caller owns the
    ''' open connection and must dispose it.
    ''' </summary>
    Private Shared Function OuvrirCloud() As MySqlConnection
        Dim cn As New MySqlConnection($"Server={Hote};Port={Port};Database={Base};User ID={Utilisateur};Password={MotDePasse};")
        cn.Open()
        Return cn
    End Function

    Private Shared Function Cloud(sql As String, ParamArray p As Object()) As Object
        Using cn = OuvrirCloud()
            Using cmd As New MySqlCommand(sql, cn)
                For i = 0 To p.Length - 1
                    cmd.Parameters.AddWithValue("@" & i, p(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' This is a UTC timestamp with milliseconds, in the format used for the last_modified values
    ''' that the tests write to the cloud.
    ''' </summary>
    Private Shared Function Maintenant() As String
        Return DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ss.fff")
    End Function

    ''' <summary>
    ''' The 8-character GUID suffix makes the code unique, so the new id can be read back by code.
    ''' The product goes into the lowest existing category id, with a purchase price of 100 and a
    ''' sale price of 150.
    ''' </summary>
    Private Shared Function NouveauProduit(stock As Integer) As Long
        Dim code = "SYNC-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        TestSupport.Exec("INSERT INTO produits (id_categorie, code_produit, nom_produit, prix_achat, prix_vente, stock_actuel) " &
                         "VALUES ((SELECT MIN(id_categorie) FROM categories), @c, 'Papier A4', 100, 150, @s)",
                         LocalDB.P("@c", code), LocalDB.P("@s", stock))
        Return CLng(TestSupport.Scalar("SELECT id_produit FROM produits WHERE code_produit = @c", LocalDB.P("@c", code)))
    End Function

    ''' <summary>Une vente comme l'écrit l'écran de vente : facture numérotée puis ligne par VenteCommun.</summary>
    Private Shared Function NouvelleVente(idProduit As Long, qte As Integer) As Long
        ' The invoice number is generated and the invoice and its line are inserted in one
        ' transaction. If anything throws before Commit, disposing the transaction rolls all of it
        ' back.
        Using cn = LocalDB.OpenConnection()
            Using tx = cn.BeginTransaction()
                Dim idFacture As Long
                Using cmd As New SqliteCommand("INSERT INTO factures (numero_facture, id_utilisateur, statut) VALUES (@n, 1, 'payée'); SELECT last_insert_rowid();", cn, tx)
                    cmd.Parameters.AddWithValue("@n", VenteCommun.GenererNumeroFacture(cn, tx))
                    idFacture = CLng(cmd.ExecuteScalar())
                End Using
                ' The line has no tax: 150 per unit, so HT equals TTC (2 units give 300). Nothing
                ' here changes the stock, yet the tests expect it to drop by qte after the commit
                ' (10 becomes 8 for two units).
                VenteCommun.InsererLigneFacture(cn, tx, CInt(idFacture), New LignePanier With {
                    .IdProduit = CInt(idProduit), .Quantite = qte, .PrixUnitaire = 150,
                    .MontantHT = 150 * qte, .MontantTTC = 150 * qte}, 1)
                tx.Commit()
                Return idFacture
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The stock is returned as a Double so it compares directly with literals such as 8.0.
    ''' </summary>
    Private Shared Function Stock(idProduit As Long) As Double
        Return CDbl(TestSupport.Scalar("SELECT stock_actuel FROM produits WHERE id_produit = @id", LocalDB.P("@id", idProduit)))
    End Function

    ''' <summary>Lance SyncAsync et rend son événement de fin.</summary>
    Private Shared Async Function Synchroniser() As Task(Of (ok As Boolean, pushed As Integer, pulled As Integer, message As String))
        ' The tuple starts at its defaults (ok False, zero counts, no message), so if neither
        ' event fires the result reads as a failure.
        Dim fin As (ok As Boolean, pushed As Integer, pulled As Integer, message As String) = Nothing
        ' p is the number of rows pushed and r the number pulled. Only the last event raised
        ' before SyncAsync returns ends up in the result.
        Dim termine As SyncService.SyncCompletedEventHandler = Sub(p, r) fin = (True, p, r, Nothing)
        Dim echoue As SyncService.SyncFailedEventHandler = Sub(m) fin = (False, 0, 0, m)
        AddHandler SyncService.SyncCompleted, termine
        AddHandler SyncService.SyncFailed, echoue
        Try
            ' The handlers are attached to shared events, so the Finally block detaches them even
            ' when SyncAsync throws. Otherwise a later test would still write into this closure.
            Await SyncService.SyncAsync().ConfigureAwait(False)
        Finally
            RemoveHandler SyncService.SyncCompleted, termine
            RemoveHandler SyncService.SyncFailed, echoue
        End Try
        Return fin
    End Function

    ''' <summary>
    ''' Ten units in stock and a local sale of two: the cloud must hold stock 8, the same invoice
    ''' number, the line and exactly one stock movement for the invoice.
    ''' </summary>
    <Fact>
    Public Async Function Sync_EnvoieProduitEtVente_AvecHistoriqueOk() As Task
        Dim idProduit = NouveauProduit(10)
        Dim idFacture = NouvelleVente(idProduit, 2)

        Dim fin = Await Synchroniser()

        Assert.True(fin.ok, fin.message)
        Assert.Equal(8.0, CDbl(Cloud("SELECT stock_actuel FROM produits WHERE id_produit = @0", idProduit)))
        Assert.Equal(TestSupport.Scalar("SELECT numero_facture FROM factures WHERE id_facture = @id", LocalDB.P("@id", idFacture)),
                     Cloud("SELECT numero_facture FROM factures WHERE id_facture = @0", idFacture))
        Assert.Equal(2.0, CDbl(Cloud("SELECT quantite FROM lignes_facture WHERE id_facture = @0", idFacture)))
        Assert.Equal(1L, CLng(Cloud("SELECT COUNT(*) FROM mouvements_stock WHERE id_facture = @0", idFacture)))
        ' The first row of GetSyncHistory(1) is compared with this run: status ok and the same
        ' pushed count as the completion event.
        Dim h = SyncService.GetSyncHistory(1).Rows(0)
        Assert.Equal("ok", h("statut"))
        Assert.Equal(CLng(fin.pushed), CLng(h("pushed")))
        Assert.Equal(0, SyncService.CountUnsyncedLocalChanges())
    End Function

    ''' <summary>
    ''' This test simulates a sale made on another station and received through the cloud.
    ''' </summary>
    <Fact>
    Public Async Function Sync_RecoitUneVenteDuCloud_SansDeplacerLeStockDeuxFois() As Task
        Dim idProduit = NouveauProduit(10)
        NouvelleVente(idProduit, 2)
        Assert.True((Await Synchroniser()).ok)

        ' Un autre poste vend 3 unités : sa facture, sa ligne et le stock qu'il a déjà décompté.
        Dim idFacture = CLng(TestSupport.Scalar("SELECT MAX(id_facture) FROM factures")) + 1000000
        Dim idLigne = CLng(TestSupport.Scalar("SELECT MAX(id_ligne) FROM lignes_facture")) + 1000000
        Dim lm = Maintenant()
        Cloud("INSERT INTO factures (id_facture, numero_facture, id_utilisateur, statut, montant_ht, montant_tva, montant_ttc, last_modified, is_deleted) VALUES (@0, @1, 1, 'payée', 450, 0, 450, @2, 0)",
              idFacture, "P2-" & idFacture, lm)
        Cloud("INSERT INTO lignes_facture (id_ligne, id_facture, id_produit, quantite, prix_unitaire, taux_tva, montant_ht, montant_tva, montant_ttc, last_modified, is_deleted) VALUES (@0, @1, @2, 3, 150, 0, 450, 0, 450, @3, 0)",
              idLigne, idFacture, idProduit, lm)
        ' The other station has already taken its 3 units off the stock: 10 - 2 - 3 = 5.
        Cloud("UPDATE produits SET stock_actuel = 5, last_modified = @1 WHERE id_produit = @0", idProduit, lm)

        Dim fin = Await Synchroniser()

        Assert.True(fin.ok, fin.message)
        ' Three rows are pulled: the invoice, its line and the product.
        Assert.Equal(3, fin.pulled)
        ' The stock must stay at the 5 the cloud sent, not 5 - 3 = 2, so receiving a sale line
        ' must not take the quantity off the stock again.
        Assert.Equal(5.0, Stock(idProduit))
        Assert.Equal(3.0, CDbl(TestSupport.Scalar("SELECT quantite FROM lignes_facture WHERE id_ligne = @id", LocalDB.P("@id", idLigne))))
        ' Les lignes reçues ne reviennent pas comme modifications locales…
        Assert.Equal(0, SyncService.CountUnsyncedLocalChanges())
        Assert.Equal(0, (Await Synchroniser()).pushed)
        ' …et les triggers sont rétablis : une vente locale décompte toujours le stock.
        NouvelleVente(idProduit, 1)
        ' 5 - 1 = 4: after the pull, a local sale still lowers the stock.
        Assert.Equal(4.0, Stock(idProduit))
    End Function

    <Fact>
    Public Async Function ResetSyncTimestamps_LeSyncSuivantRenvoieTout() As Task
        NouveauProduit(1)
        Assert.True((Await Synchroniser()).ok)
        Assert.Equal(0, (Await Synchroniser()).pushed)
        Cloud("DELETE FROM produits")

        SyncService.ResetSyncTimestamps()
        ' COUNT(*) comes back as a Long. The sum covers the local rows of every synced table.
        Dim toutes = Tables.Sum(Function(t) CInt(CLng(TestSupport.Scalar($"SELECT COUNT(*) FROM {t}"))))
        Assert.Equal(toutes, SyncService.CountUnsyncedLocalChanges())
        Dim fin = Await Synchroniser()

        Assert.True(fin.ok, fin.message)
        Assert.Equal(toutes, fin.pushed)
        Assert.Equal(0, fin.pulled)
        Assert.Equal(CLng(TestSupport.Scalar("SELECT COUNT(*) FROM produits")), CLng(Cloud("SELECT COUNT(*) FROM produits")))
    End Function

    <Fact>
    Public Async Function Sync_CloudInjoignable_SyncFailedEtLigneErreur() As Task
        ' Only the licence changes port. OuvrirCloud still reaches the real server.
        DonnerLicence("9")   ' rien n'écoute sur 127.0.0.1:9

        Dim fin = Await Synchroniser()

        Assert.False(fin.ok)
        Assert.Contains("MySQL", fin.message)
        Dim h = SyncService.GetSyncHistory(1).Rows(0)
        Assert.Equal("erreur", h("statut"))
        Assert.Equal(fin.message, h("message"))
        ' After a failure the service must not be left in a syncing state.
        Assert.False(SyncService.IsSyncing)
        Assert.False(Await SyncService.CanReachSyncApiAsync(2))
    End Function

    <Fact>
    Public Async Function PullAllFromCloud_RemplaceLesLignesLocales() As Task
        Dim idProduit = NouveauProduit(10)
        Assert.True((Await Synchroniser()).ok)
        Cloud("UPDATE produits SET nom_produit = 'Papier A3' WHERE id_produit = @0", idProduit)
        Dim horsCloud = NouveauProduit(1)

        Dim n = Await SyncService.PullAllFromCloudAsync()

        ' The count returned is the total number of rows across the cloud's synced tables.
        Assert.Equal(Tables.Sum(Function(t) CInt(CLng(Cloud($"SELECT COUNT(*) FROM `{t}`")))), n)
        Assert.Equal("Papier A3", TestSupport.Scalar("SELECT nom_produit FROM produits WHERE id_produit = @id", LocalDB.P("@id", idProduit)))
        Assert.Equal(0L, CLng(TestSupport.Scalar("SELECT COUNT(*) FROM produits WHERE id_produit = @id", LocalDB.P("@id", horsCloud))))
        Assert.Equal(10.0, Stock(idProduit))
        Assert.Equal(0, SyncService.CountUnsyncedLocalChanges())
        Assert.Equal("ok", SyncService.GetSyncHistory(1).Rows(0)("statut"))
    End Function

    ' Premier démarrage d'un nouveau poste (base absente, cloud joignable) : DatabaseInitializer
    ' importe le cloud. Le stock importé est déjà net des ventes, et une facture garde sa remise.
    <Fact>
    Public Async Function PremierDemarrage_ImporteLeCloud_SansDecompterLesVentesDeuxFois() As Task
        ' The invoice is discounted after it is written: 2 × 150 = 300, minus 50, gives a
        ' montant_ttc of 250.
        Dim idProduit = NouveauProduit(10)
        Dim idFacture = NouvelleVente(idProduit, 2)
        TestSupport.Exec("UPDATE factures SET remise = 50, montant_ttc = montant_ttc - 50 WHERE id_facture = @id", LocalDB.P("@id", idFacture))
        Assert.True((Await Synchroniser()).ok)

        ' After the rebuild, the stock must read 8 as imported (not 8 - 2 = 6), and the invoice
        ' must keep its 250.
        DemarrerSurBaseVide()

        Assert.Equal(8.0, Stock(idProduit))
        Assert.Equal(250.0, CDbl(TestSupport.Scalar("SELECT montant_ttc FROM factures WHERE id_facture = @id", LocalDB.P("@id", idFacture))))
        Assert.Equal(2.0, CDbl(TestSupport.Scalar("SELECT quantite FROM lignes_facture WHERE id_facture = @id", LocalDB.P("@id", idFacture))))
    End Function

    ''' <summary>Nouveau poste : base locale absente, le démarrage la crée et importe le cloud.</summary>
    Private Shared Sub DemarrerSurBaseVide()
        ' Pooled SQLite connections are released so the files can be deleted. The name pattern
        ' also removes companion files that start with the database file name.
        SqliteConnection.ClearAllPools()
        For Each f In IO.Directory.GetFiles(IO.Path.GetDirectoryName(LocalDB.DbPath), IO.Path.GetFileName(LocalDB.DbPath) & "*")
            IO.File.Delete(f)
        Next
        ' Unlike PreparerBase, which calls Initialize(False), this call takes no argument, and the
        ' startup includes the cloud import.
        DatabaseInitializer.Initialize()
    End Sub

    ' L'import garde chaque colonne (produit au m² lié à son consommable, ligne supprimée), et la
    ' première synchronisation du nouveau poste n'envoie rien : la ligne du cloud reste la même.
    <Fact>
    Public Async Function PremierDemarrage_GardeLesColonnes_EtNeRenvoieRienAuCloud() As Task
        ' The test builds a per-m² service at 5000 linked to a consumable with a roll width of
        ' 3.2, plus a second product that is soft-deleted.
        TestSupport.Exec("INSERT INTO consommables (nom, largeur_rouleau) VALUES ('Bâche 440 g', 3.2)")
        Dim idConso = CLng(TestSupport.Scalar("SELECT MAX(id_consommable) FROM consommables"))
        Dim idProduit = NouveauProduit(0)
        TestSupport.Exec("UPDATE produits SET type_produit = 'service_m2', prix_m2 = 5000, id_consommable = @c WHERE id_produit = @id",
                         LocalDB.P("@c", idConso), LocalDB.P("@id", idProduit))
        Dim idSupprime = NouveauProduit(1)
        TestSupport.Exec("UPDATE produits SET is_deleted = 1 WHERE id_produit = @id", LocalDB.P("@id", idSupprime))
        Assert.True((Await Synchroniser()).ok)
        ' The column values are joined with '|' and last_modified is included, so the string
        ' changes if the new station writes that row back to the cloud.
        Dim ligneCloud = Function() Cloud("SELECT CONCAT_WS('|', type_produit, prix_m2, id_consommable, last_modified) FROM produits WHERE id_produit = @0", idProduit)
        Dim avant = ligneCloud()

        DemarrerSurBaseVide()

        Dim produit = LocalDB.ExecDataTable("SELECT type_produit, prix_m2, id_consommable FROM produits WHERE id_produit = @id", LocalDB.P("@id", idProduit)).Rows(0)
        ' Convert.ToString compares the values whatever type SQLite returns them as.
        Assert.Equal({"service_m2", "5000", idConso.ToString()}, produit.ItemArray.Select(Function(v) Convert.ToString(v)).ToArray())
        Assert.Equal(3.2, CDbl(TestSupport.Scalar("SELECT largeur_rouleau FROM consommables WHERE id_consommable = @id", LocalDB.P("@id", idConso))))
        Assert.Equal(1L, CLng(TestSupport.Scalar("SELECT is_deleted FROM produits WHERE id_produit = @id", LocalDB.P("@id", idSupprime))))
        Dim fin = Await Synchroniser()
        Assert.True(fin.ok, fin.message)
        Assert.Equal(0, fin.pushed)
        Assert.Equal(avant, ligneCloud())
    End Function

    ''' <summary>
    ''' FrmSync comme Form1 l'affiche puis le remplace (Dispose) : « Synchroniser maintenant », le
    ''' journal, l'historique et la case de synchronisation automatique ; le service survit à l'écran.
    ''' </summary>
    <Fact>
    Public Sub FrmSync_SynchroniserMaintenant_JournalHistoriqueEtAuto()
        ' A product with stock 3 must reach the cloud through the screen's button.
        Dim idProduit = NouveauProduit(3)
        Using frm As New FrmSync()
            ' Controls are found by Name at any depth.
            Dim trouver = Function(nom As String) frm.Controls.Find(nom, True)(0)
            Dim journal = DirectCast(trouver("txtLog"), RichTextBox)
            frm.Show()
            ' Pumping messages once lets the screen finish loading before its state is checked.
            Application.DoEvents()
            ' La case est cochée à l'ouverture : la synchronisation automatique tourne.
            Assert.True(SyncService.IsRunning)

            DirectCast(trouver("btnSyncNow"), Button).PerformClick()
            ' The log text alone is not enough: the test also waits for the service to leave its
            ' syncing state.
            Attendre(Function() journal.Text.Contains("Sync terminée") AndAlso Not SyncService.IsSyncing)

            Assert.Equal(3.0, CDbl(Cloud("SELECT stock_actuel FROM produits WHERE id_produit = @0", idProduit)))
            Dim ligne = DirectCast(trouver("dgvHistorique"), DataGridView).Rows(0)
            Assert.Equal("ok", ligne.Cells("colStatut").Value)
            ' The grid shows the pushed count as text, so it is compared with the history value
            ' converted to a string.
            Assert.Equal(SyncService.GetSyncHistory(1).Rows(0)("pushed").ToString(), ligne.Cells("colPush").Value)

            DirectCast(trouver("chkAutoSync"), CheckBox).Checked = False
            Assert.False(SyncService.IsRunning)
            Assert.Contains("Synchronisation automatique désactivée.", journal.Text)
        End Using
        ' Écran remplacé sans Close : la synchronisation suivante se termine quand même.
        Dim suivante = Synchroniser()
        ' Attendre pumps messages while waiting instead of blocking on Result, and Result is read
        ' only once the task has completed.
        Attendre(Function() suivante.IsCompleted)
        Assert.True(suivante.Result.ok)
    End Sub

    ''' <summary>
    ''' The check runs every 20 ms, pumping Windows Forms messages so screen events and timer ticks
    ''' keep running, for at most 30 seconds. The condition is then asserted one last time, so a
    ''' timeout fails with "délai dépassé".
    ''' </summary>
    Private Shared Sub Attendre(condition As Func(Of Boolean))
        Dim limite = DateTime.Now.AddSeconds(30)
        While Not condition() AndAlso DateTime.Now < limite
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(condition(), "délai dépassé")
    End Sub

End Class
