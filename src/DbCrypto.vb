' Supplies the database key as a 64-character lowercase hex string. The raw 32 random bytes are
' stored in boutique.key only in DPAPI-sealed form, with machine scope and extra entropy, so the
' file unseals only on the machine that wrote it. The first successful call reads or creates the
' key, and the result is cached for the process under a lock, so concurrent callers share one key.
Imports System.Security.Cryptography

Public Module DbCrypto

    ' Entropie supplémentaire transmise à DPAPI.
    Private ReadOnly APP_ENTROPY As Byte() = System.Text.Encoding.UTF8.GetBytes("<APP_ENTROPY_PLACEHOLDER>")

    ''' <summary>
    ''' Once this is set, it is returned for every later call, whatever dataDir is passed.
    ''' </summary>
    Private _cachedKey As String = Nothing
    Private ReadOnly _lock As New Object()

    Public Function GetOrCreateDbKey(dataDir As String) As String
        SyncLock _lock
            If _cachedKey IsNot Nothing Then Return _cachedKey

            Dim keyPath = IO.Path.Combine(dataDir, "boutique.key")

            If IO.File.Exists(keyPath) Then
                Dim encrypted = IO.File.ReadAllBytes(keyPath)
                Dim decrypted As Byte()
                Try
                    decrypted = ProtectedData.Unprotect(encrypted, APP_ENTROPY, DataProtectionScope.LocalMachine)
                Catch ex As CryptographicException
                    Throw New InvalidOperationException(
                        "Impossible de déchiffrer la clé de la base de données. " &
                        "Le fichier boutique.key provient probablement d'un autre ordinateur. " &
                        "Restaurez les données via la synchronisation Cloud.", ex)
                End Try
                _cachedKey = BytesToHex(decrypted)
                Return _cachedKey
            End If

            'Nouvelle installation / migration : génère une clé CSPRNG et la scelle via DPAPI
            If Not IO.Directory.Exists(dataDir) Then IO.Directory.CreateDirectory(dataDir)
            Dim rawKey(31) As Byte
            Security.Cryptography.RandomNumberGenerator.Create().GetBytes(rawKey)
            Dim sealedKey = ProtectedData.Protect(rawKey, APP_ENTROPY, DataProtectionScope.LocalMachine)
            IO.File.WriteAllBytes(keyPath, sealedKey)
            _cachedKey = BytesToHex(rawKey)
            Return _cachedKey
        End SyncLock
    End Function

    Private Function BytesToHex(bytes As Byte()) As String
        Dim sb As New System.Text.StringBuilder(bytes.Length * 2)
        For Each b In bytes
            ' Each byte gives two lowercase hex digits, so a byte of 10 becomes "0a".
            sb.Append(b.ToString("x2"))
        Next
        Return sb.ToString()
    End Function

End Module
