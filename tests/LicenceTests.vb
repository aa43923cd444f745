Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports LicenseServer

''' <summary>
''' La porte de licence : statut sans fichier et avec un fichier corrompu, activation contre le
''' serveur de licence de remplacement (démarré ici sur un port libre) ou sans serveur, et le test
''' de connexion de l'administration. Aucune clé ni aucun fichier de licence n'est créé.
''' </summary>
Public Class LicenceTests
    Implements IDisposable

    ' Pas de PreparerBase : au démarrage, la licence est vérifiée avant la base et la connexion.
    Public Sub New()
        Directory.CreateDirectory(LocalDB.DataDir)
        LicenseManager.CachedLicense = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        LicenseManager.CachedLicense = Nothing
    End Sub

    ''' <summary>Fait pointer le réglage LicenseServerUrl (My.Settings) vers 127.0.0.1:port.</summary>
    Private Shared Sub PointerServeur(port As Integer)
        Dim t = GetType(LicenseManager).Assembly.GetType("EvnoFen.My.MySettings")
        Dim reglages = CType(t.GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        reglages("LicenseServerUrl") = $"http://127.0.0.1:{port}/licenses/api/"
    End Sub

    Private Shared Function PortLibre() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    <Fact>
    Public Sub SansFichier_NonActivee_EtLActivationSOuvre()
        Assert.False(File.Exists(LicenseManager.LicenseFilePath))
        Assert.Equal(LicenseStatus.NotActivated, LicenseManager.GetCurrentLicense().Status)
        Assert.False(LicenseManager.IsLicenseValid())
        ' Le formulaire que le démarrage ouvre pour ce statut.
        Using frm As New FrmActivation()
            Assert.Contains(Tous(frm), Function(c) c.Text.StartsWith("Aucune licence active"))
        End Using
    End Sub

    <Fact>
    Public Sub FichierCorrompu_InvalidKey_EtClearLicenseLeSupprime()
        Try
            File.WriteAllBytes(LicenseManager.LicenseFilePath, Enumerable.Repeat(CByte(&H5A), 64).ToArray())
            Assert.Equal(LicenseStatus.InvalidKey, LicenseManager.GetCurrentLicense().Status)
            LicenseManager.ClearLicense()
            Assert.False(File.Exists(LicenseManager.LicenseFilePath))
            Assert.Equal(LicenseStatus.NotActivated, LicenseManager.GetCurrentLicense().Status)
        Finally
            File.Delete(LicenseManager.LicenseFilePath)
        End Try
    End Sub

    <Fact>
    Public Sub Activation_ContreLeServeur_RefuseeAvecSonMessage()
        Dim port = PortLibre()
        Dim serveur = ServeurLicence.Demarrer(port)
        Try
            PointerServeur(port)
            Dim erreur As String = ""
            Assert.Null(LicenseManager.Activate("GBTQ-04000-00000-00000-00000", "Boutique Test", erreur))
            Assert.Equal(ServeurLicence.MESSAGE_REFUS, erreur)
            Assert.False(File.Exists(LicenseManager.LicenseFilePath))
        Finally
            serveur.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub CleInvalide_SansServeur_Refusee()
        PointerServeur(PortLibre())             ' personne n'écoute : vérification hors-ligne
        Dim erreur As String = ""
        Assert.Null(LicenseManager.Activate("GBTQ-ZZZZZ-ZZZZZ-ZZZZZ-ZZZZZ", "Boutique Test", erreur))
        Assert.Contains("hors-ligne", erreur)
        Assert.Equal(LicenseStatus.NotActivated, LicenseManager.GetCurrentLicense().Status)
    End Sub

    <Fact>
    Public Sub Admin_Tester_AfficheLeRefus()
        Dim port = PortLibre()
        Dim serveur = ServeurLicence.Demarrer(port)
        Try
            PointerServeur(port)
            Using frm As New FrmAdminLicense()
                frm.Show()
                ' Mono's WindowsFormsSynchronizationContext posts to the thread of the run's first
                ' control, which need not be this test's: Tester's await comes back on the pool.
                Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
                Dim statut = Tous(frm).OfType(Of StatusStrip)().First().Items.OfType(Of ToolStripStatusLabel)().First()
                Tous(frm).OfType(Of Button)().First(Function(b) b.Text.Contains("Tester")).PerformClick()
                Dim fin = Date.Now.AddSeconds(20)
                While Not statut.Text.StartsWith("❌") AndAlso Date.Now < fin
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                End While
                Assert.Equal("❌ Connexion échouée : " & ServeurLicence.MESSAGE_REFUS, statut.Text)
                Assert.Contains(Tous(frm), Function(c) c.Text = "Déconnecté")
            End Using
        Finally
            serveur.Stop()
        End Try
    End Sub

End Class
