Imports System.IO
Imports System.Net.Http
Imports System.Text.Json

''' <summary>
''' Gestion de la licence de cette machine.
'''
''' FICHIER LOCAL
'''   license.dat à côté de la base (LocalDB.DataDir), chiffré par LicenseCrypto pour l'identifiant
'''   machine (HardwareFingerprint). Il contient le LicenseInfo en JSON.
'''
''' SERVEUR
'''   My.Settings.LicenseServerUrl & "activate.php" / "validate.php" : POST de formulaire,
'''   réponse JSON {"success":…, "message":…, champs de la licence}.
'''   L'activation et les re-vérifications passent d'abord par le serveur ; la vérification
'''   hors-ligne (LicenseCrypto.ValidateLicenseKey) ne sert que s'il est injoignable.
'''   Un refus du serveur est définitif.
''' </summary>
Public NotInheritable Class LicenseManager

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Licence en mémoire, lue par GetCurrentLicense. Le programme ne la remplit que par la lecture
    ''' du fichier ; Nothing force une relecture. Les tests y déposent un LicenseInfo en mémoire
    ''' (jamais un fichier ni une clé).
    ''' </summary>
    Public Shared Property CachedLicense As LicenseInfo

    Public Shared ReadOnly Property LicenseFilePath As String
        Get
            Return Path.Combine(LocalDB.DataDir, "license.dat")
        End Get
    End Property

    ' ═══════════════════════════════════════════════════════════════════════════
    '  LECTURE
    ' ═══════════════════════════════════════════════════════════════════════════

    ''' <summary>Jamais Nothing, ne lève jamais d'exception ; lue depuis le cache après la première fois.</summary>
    Public Shared Function GetCurrentLicense() As LicenseInfo
        Dim info = CachedLicense
        If info Is Nothing Then
            info = LoadFromFile()
            CachedLicense = info
        End If
        Return info
    End Function

    ''' <summary>Vérification silencieuse au démarrage : re-vérifie en ligne si possible.</summary>
    Public Shared Function IsLicenseValid() As Boolean
        Dim msg As String = "", st As LicenseStatus
        ValidateOnlineMandatory(msg, st)
        Dim s = GetCurrentLicense().Status
        Return s = LicenseStatus.Valid OrElse s = LicenseStatus.GracePeriod
    End Function

    ''' <summary>Supprime la licence enregistrée (fichier corrompu, etc.).</summary>
    Public Shared Sub ClearLicense()
        Try
            If File.Exists(LicenseFilePath) Then File.Delete(LicenseFilePath)
        Catch
        End Try
        CachedLicense = Nothing
    End Sub

    ''' <summary>Lit et évalue le fichier de licence ; le statut dit ce qui ne va pas.</summary>
    Private Shared Function LoadFromFile() As LicenseInfo
        Try
            If Not File.Exists(LicenseFilePath) Then Return New LicenseInfo With {.Status = LicenseStatus.NotActivated}
            Dim data As Byte() = File.ReadAllBytes(LicenseFilePath)
            Dim ids = HardwareFingerprint.GetMachineIdCandidates()
            ' Un changement de carte réseau change l'identifiant : on essaie chaque variante.
            For Each id In ids
                Dim info As LicenseInfo = Nothing
                Try
                    info = JsonSerializer.Deserialize(Of LicenseInfo)(LicenseCrypto.DecryptLicenseFile(data, id))
                Catch
                End Try
                If info IsNot Nothing Then
                    info.Status = Evaluer(info, ids)
                    Return info
                End If
            Next
        Catch
        End Try
        Return New LicenseInfo With {.Status = LicenseStatus.InvalidKey}
    End Function

    Private Shared Function Evaluer(info As LicenseInfo, ids As String()) As LicenseStatus
        If LicenseCrypto.ValidateLicenseKey(info.LicenseKey) Is Nothing Then Return LicenseStatus.InvalidKey
        If info.RevokedFlag Then Return LicenseStatus.Revoked
        If Not ids.Contains(info.MachineId) OrElse
           (info.ServerMachineId <> "" AndAlso Not ids.Contains(info.ServerMachineId)) Then Return LicenseStatus.MachineMismatch
        ' Horloge en retard de plus de 2 jours sur la dernière vérification en ligne.
        If info.ClockFraudFlag OrElse info.LastOnlineCheck > Date.Now.AddDays(2) Then Return LicenseStatus.ClockFraud
        If info.IsExpired Then Return LicenseStatus.Expired
        ' Jamais vérifiée en ligne : mode hors-ligne.
        If info.LastOnlineCheck = Date.MinValue Then Return LicenseStatus.GracePeriod
        Return LicenseStatus.Valid
    End Function

    Private Shared Sub SaveToFile(info As LicenseInfo)
        Directory.CreateDirectory(LocalDB.DataDir)
        File.WriteAllBytes(LicenseFilePath,
            LicenseCrypto.EncryptLicenseFile(JsonSerializer.Serialize(info), HardwareFingerprint.GetMachineId()))
        CachedLicense = Nothing
    End Sub

    ' ═══════════════════════════════════════════════════════════════════════════
    '  ACTIVATION / VÉRIFICATION
    ' ═══════════════════════════════════════════════════════════════════════════

    ''' <summary>Active une clé : en ligne d'abord, hors-ligne seulement si le serveur est injoignable.</summary>
    Public Shared Function Activate(key As String, customerName As String, ByRef errorMessage As String) As LicenseInfo
        errorMessage = ""
        Try
            Dim machineId = HardwareFingerprint.GetMachineId()
            Dim resp = AppelerServeur("activate.php", New Dictionary(Of String, String) From {
                {"action", "activate"}, {"license_key", key}, {"customer_name", customerName}, {"machine_id", machineId}})

            Dim info As LicenseInfo
            If resp.HasValue Then
                If Not LireBool(resp.Value, "success") Then
                    errorMessage = If(LireTexte(resp.Value, "message"), "Activation refusée par le serveur de licence.")
                    Return Nothing
                End If
                info = New LicenseInfo With {.LicenseKey = key.Trim().ToUpperInvariant(), .CustomerName = customerName}
                AppliquerReponse(info, resp.Value)
                info.LastOnlineCheck = Date.Now
            Else
                ' Serveur injoignable : activation hors-ligne.
                info = LicenseCrypto.ValidateLicenseKey(key)
                If info Is Nothing Then
                    errorMessage = "Clé de licence invalide (serveur de licence injoignable, vérification hors-ligne)."
                    Return Nothing
                End If
                info.CustomerName = customerName
            End If

            If info.IsExpired Then
                errorMessage = $"Cette licence a expiré le {info.ExpiryDate:dd/MM/yyyy}."
                info.Status = LicenseStatus.Expired
                Return info
            End If
            info.MachineId = machineId
            info.ActivatedAt = Date.Now
            info.Status = LicenseStatus.Valid
            SaveToFile(info)
            Return info
        Catch ex As Exception
            errorMessage = "Erreur lors de l'activation : " & ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Re-vérifie en ligne la licence enregistrée et enregistre le résultat. False si rien n'est
    ''' enregistré, si le serveur est injoignable ou s'il refuse (refus définitif : licence révoquée).
    ''' </summary>
    Public Shared Function ValidateOnlineMandatory(ByRef message As String, ByRef status As LicenseStatus) As Boolean
        message = ""
        Try
            ' Seule la licence du fichier est vérifiée, jamais celle déposée en mémoire.
            Dim info = LoadFromFile()
            status = info.Status
            If info.Status = LicenseStatus.NotActivated OrElse info.Status = LicenseStatus.InvalidKey Then
                message = "Aucune licence enregistrée à vérifier."
                Return False
            End If

            Dim resp = AppelerServeur("validate.php", New Dictionary(Of String, String) From {
                {"action", "validate"}, {"license_key", info.LicenseKey}, {"machine_id", HardwareFingerprint.GetMachineId()}})
            If Not resp.HasValue Then
                message = "Serveur de licence injoignable — vérification en ligne impossible."
                Return False
            End If

            If LireBool(resp.Value, "success") Then
                AppliquerReponse(info, resp.Value)
                info.LastOnlineCheck = Date.Now
                info.ClockFraudFlag = False
                message = If(LireTexte(resp.Value, "message"), "")
            Else
                info.RevokedFlag = True
                message = If(LireTexte(resp.Value, "message"), "Licence refusée par le serveur de licence.")
            End If
            SaveToFile(info)
            status = GetCurrentLicense().Status
            Return status = LicenseStatus.Valid
        Catch ex As Exception
            message = "Erreur lors de la vérification en ligne : " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>Re-vérification en arrière-plan ; ne lève jamais, rend la main tout de suite sans licence enregistrée.</summary>
    Public Shared Function RefreshLicenseFromServer() As Task
        If Not File.Exists(LicenseFilePath) Then Return Task.CompletedTask
        Return Task.Run(Sub()
                            Dim msg As String = "", st As LicenseStatus
                            ValidateOnlineMandatory(msg, st)
                        End Sub)
    End Function

    ' ═══════════════════════════════════════════════════════════════════════════
    '  SERVEUR
    ' ═══════════════════════════════════════════════════════════════════════════

    ''' <summary>POST de formulaire au serveur de licence ; Nothing si le serveur est injoignable.</summary>
    Private Shared Function AppelerServeur(endpoint As String, champs As Dictionary(Of String, String)) As JsonElement?
        Try
            Dim url = My.Settings.LicenseServerUrl & endpoint
            ' Task.Run : pas de contexte d'interface à attendre, donc pas de blocage du thread UI.
            Dim corps = Task.Run(Async Function()
                                     Using client As New HttpClient With {.Timeout = TimeSpan.FromSeconds(10)}
                                         Dim r = Await client.PostAsync(url, New FormUrlEncodedContent(champs))
                                         Return Await r.Content.ReadAsStringAsync()
                                     End Using
                                 End Function).Result
            Return JsonDocument.Parse(corps).RootElement
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>Recopie dans info les champs de licence renvoyés par le serveur.</summary>
    Private Shared Sub AppliquerReponse(info As LicenseInfo, r As JsonElement)
        Dim s As String
        s = LireTexte(r, "license_type")
        If s IsNot Nothing Then info.LicenseType = If(s = "definitive", LicenseType.Definitive, LicenseType.Periodic)
        s = LireTexte(r, "customer_name") : If Not String.IsNullOrEmpty(s) Then info.CustomerName = s
        s = LireTexte(r, "customer_id") : If s IsNot Nothing Then Integer.TryParse(s, info.CustomerId)
        s = LireTexte(r, "product_name") : If s IsNot Nothing Then info.ProductName = s
        s = LireTexte(r, "expiry_date") : If s IsNot Nothing Then info.ExpiryDate = If(s = "", Nothing, CType(Date.Parse(s), Date?))
        s = LireTexte(r, "machine_id") : If s IsNot Nothing Then info.ServerMachineId = s
        s = LireTexte(r, "numero_poste") : If s IsNot Nothing Then Integer.TryParse(s, info.NumeroPoste)
        s = LireTexte(r, "server_time") : If Not String.IsNullOrEmpty(s) Then info.LastServerTime = Date.Parse(s)
        s = LireTexte(r, "cloud_host") : If s IsNot Nothing Then info.CloudHost = s
        s = LireTexte(r, "cloud_port") : If Not String.IsNullOrEmpty(s) Then info.CloudPort = s
        s = LireTexte(r, "cloud_database") : If s IsNot Nothing Then info.CloudDatabase = s
        s = LireTexte(r, "cloud_user") : If s IsNot Nothing Then info.CloudUser = s
        s = LireTexte(r, "cloud_password") : If s IsNot Nothing Then info.CloudPassword = s
    End Sub

    ''' <summary>Texte d'un champ (nombre compris) ; Nothing s'il manque ou vaut null.</summary>
    Private Shared Function LireTexte(r As JsonElement, nom As String) As String
        Dim v As JsonElement
        If r.ValueKind <> JsonValueKind.Object OrElse Not r.TryGetProperty(nom, v) Then Return Nothing
        Select Case v.ValueKind
            Case JsonValueKind.String : Return v.GetString()
            Case JsonValueKind.Null, JsonValueKind.Undefined : Return Nothing
            Case Else : Return v.GetRawText()
        End Select
    End Function

    Private Shared Function LireBool(r As JsonElement, nom As String) As Boolean
        Dim v As JsonElement
        Return r.ValueKind = JsonValueKind.Object AndAlso r.TryGetProperty(nom, v) AndAlso
               v.ValueKind = JsonValueKind.True
    End Function

End Class
