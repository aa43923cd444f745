Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Moteur cryptographique de licence.
'''
''' CLÉ DE LICENCE  (format : GBTQ-XXXXX-XXXXX-XXXXX-XXXXX)
''' ──────────────────────────────────────────────────────────────────────────
''' Payload binaire 12 octets :
'''   Octet 0     : version (1)
'''   Octet 1     : type de licence  (1=Période, 2=Définitive)
'''   Octets 2-4  : CustomerId       (24 bits, max 16 777 215)
'''   Octets 5-6  : ExpiryDays       (16 bits = jours depuis 01/01/2024)
'''                 0 pour licence définitive
'''   Octet 7     : Random           (anti-collision)
'''   Octets 8-11 : HMAC-SHA256 tronqué, clé = MASTER_SECRET, données = octets 0-7
'''
''' La clé entière (12 octets = 96 bits) → Base32 (Crockford) → 20 chars
''' Format d'affichage : GBTQ-XXXXX-XXXXX-XXXXX-XXXXX
'''
''' CHIFFREMENT DU FICHIER MACHINE LOCALE
'''   AES, clé dérivée : HMAC-SHA256(MASTER_SECRET, "LICENSE_FILE_KEY:" || machineId)
'''   IV = 16 premiers octets du fichier chiffré
''' </summary>
Public Module LicenseCrypto

    ''' <summary>
    ''' A 32-symbol alphabet without I, L, O or U. A symbol's index is its 5-bit value. Base32Decode
    ''' rejects those four letters rather than mapping them to digits.
    ''' </summary>
    Private Const ALPHA As String = "0123456789ABCDEFGHJKMNPQRSTVWXYZ"

    ''' <summary>
    ''' The same bytes sign the licence keys and derive the file key. Changing them invalidates
    ''' every issued key and makes existing licence files unreadable.
    ''' </summary>
    Private ReadOnly MASTER_SECRET As Byte() =
        System.Text.Encoding.UTF8.GetBytes("REPLACE_WITH_LICENSE_MASTER_SECRET")

    ' Époque : 01/01/2024. Chaque incrément = 1 jour. Max 65535 jours ≈ 179 ans.
    Private ReadOnly EPOCH As New DateTime(2024, 1, 1)

    ' ═══════════════════════════════════════════════════════════════════════════
    '  1. GÉNÉRATION D'UNE CLÉ DE LICENCE
    ' ═══════════════════════════════════════════════════════════════════════════

    Public Function GenerateLicenseKey(customerId As Integer,
                                        licType As LicenseType,
                                        expiryDate As Date?) As String
        ' The upper bound is the largest value that fits in the three payload bytes (24 bits).
        If customerId < 0 OrElse customerId > 16_777_215 Then
            Throw New ArgumentOutOfRangeException(
                NameOf(customerId), "Doit être entre 0 et 16 777 215.")
        End If

        Dim payload As Byte() = New Byte(11) {}
        payload(0) = 1                           ' version
        ' The enum's numeric value is stored; ValidateLicenseKey accepts only 1 and 2.
        payload(1) = CByte(licType)
        ' Stored big-endian. Example: 70000 = 0x011170 gives bytes 0x01, 0x11, 0x70.
        payload(2) = CByte((customerId >> 16) And &HFF)
        payload(3) = CByte((customerId >> 8) And &HFF)
        payload(4) = CByte(customerId And &HFF)

        ' Jours depuis EPOCH
        Dim expiryDays As Integer = 0
        If licType = LicenseType.Periodic Then
            ' A periodic licence without a date defaults to one year from today. CInt rounds
            ' fractional days. Example: 1 January 2025 lies 366 days after the epoch (2024 is a
            ' leap year), stored as 0x01, 0x6E.
            Dim exp = If(expiryDate, Date.Today.AddYears(1))
            expiryDays = CInt((exp - EPOCH).TotalDays)
            ' Clamped to the 16-bit range: dates before the epoch become day 0, and days beyond
            ' 65535 saturate.
            If expiryDays < 0 Then expiryDays = 0
            If expiryDays > 65535 Then expiryDays = 65535
        End If
        ' Definitive licences keep 0 here.
        payload(5) = CByte((expiryDays >> 8) And &HFF)
        payload(6) = CByte(expiryDays And &HFF)

        ' Random anti-collision
        Dim rnd(0) As Byte
        ' The random byte gives 256 different valid keys for the same inputs.
        Using rng = RandomNumberGenerator.Create()
            rng.GetBytes(rnd)
        End Using
        payload(7) = rnd(0)

        ' HMAC tronqué sur octets 0-7
        Dim hmac = ComputeHmac(payload, 0, 8)
        payload(8) = hmac(0)
        payload(9) = hmac(1)
        payload(10) = hmac(2)
        payload(11) = hmac(3)

        ' Base32 → 20 chars → format affichage GBTQ-XXXXX-XXXXX-XXXXX-XXXXX
        Dim raw As String = Base32Encode(payload)
        ' 96 bits encode to 20 characters. Version 1 in byte 0 makes every generated key start
        ' with "GBTQ-04".
        Return $"GBTQ-{raw.Substring(0, 5)}-{raw.Substring(5, 5)}-{raw.Substring(10, 5)}-{raw.Substring(15, 5)}"
    End Function

    ' ═══════════════════════════════════════════════════════════════════════════
    '  2. VALIDATION D'UNE CLÉ DE LICENCE
    ' ═══════════════════════════════════════════════════════════════════════════

    Public Function ValidateLicenseKey(key As String) As LicenseInfo
        ' Every failure below returns Nothing instead of throwing.
        If String.IsNullOrWhiteSpace(key) Then Return Nothing

        ' Normalisation : supprimer tirets, espaces, préfixe
        Dim s As String = key.Trim().ToUpperInvariant().Replace("-", "").Replace(" ", "")
        ' The prefix is removed after the dashes, so keys typed with or without "GBTQ" and dashes
        ' are all accepted.
        If s.StartsWith("GBTQ", StringComparison.Ordinal) Then s = s.Substring(4)

        If s.Length <> 20 Then Return Nothing

        Dim payload As Byte()
        Try
            ' 20 characters carry 100 bits. Decoding keeps 12 bytes and drops the final
            ' character's four padding bits.
            payload = Base32Decode(s)
        Catch
            Return Nothing
        End Try
        If payload Is Nothing OrElse payload.Length < 12 Then Return Nothing

        If payload(0) <> 1 Then Return Nothing

        ' Vérification HMAC
        Dim expected = ComputeHmac(payload, 0, 8)
        ' The tag is recomputed over bytes 0-7 and compared byte by byte with the four stored
        ' bytes.
        If payload(8) <> expected(0) OrElse payload(9) <> expected(1) OrElse
           payload(10) <> expected(2) OrElse payload(11) <> expected(3) Then Return Nothing

        Dim info As New LicenseInfo()
        ' The key is stored trimmed and upper-cased but still with its dashes and prefix, not in
        ' the normalised form used above.
        info.LicenseKey = key.Trim().ToUpperInvariant()

        Select Case payload(1)
            Case 1 : info.LicenseType = LicenseType.Periodic
            Case 2 : info.LicenseType = LicenseType.Definitive
            Case Else : Return Nothing
        End Select

        ' Reverses the big-endian packing done in GenerateLicenseKey.
        info.CustomerId = (CInt(payload(2)) << 16) Or (CInt(payload(3)) << 8) Or CInt(payload(4))

        If info.LicenseType = LicenseType.Periodic Then
            ' Definitive licences leave ExpiryDate unset.
            Dim days As Integer = (CInt(payload(5)) << 8) Or CInt(payload(6))
            info.ExpiryDate = EPOCH.AddDays(days)
        End If

        ' The status comes from IsExpired on the info that has just been filled.
        info.Status = If(info.IsExpired, LicenseStatus.Expired, LicenseStatus.Active)
        Return info
    End Function

    ' ═══════════════════════════════════════════════════════════════════════════
    '  3. CHIFFREMENT / DÉCHIFFREMENT DU FICHIER LOCAL
    ' ═══════════════════════════════════════════════════════════════════════════

    Public Function EncryptLicenseFile(plainText As String, machineId As String) As Byte()
        ' The 32-byte HMAC output serves as an AES-256 key. DecryptLicenseFile must receive the
        ' same machineId.
        Dim fileKey As Byte() = DeriveFileKey(machineId)
        Using aes As Aes = Aes.Create()
            aes.Key = fileKey
            ' A fresh IV on every call means the same text encrypts differently each time. The IV
            ' is written in clear ahead of the ciphertext.
            aes.GenerateIV()
            Using ms As New MemoryStream()
                ms.Write(aes.IV, 0, aes.IV.Length)
                Using cs As New CryptoStream(ms, aes.CreateEncryptor(), CryptoStreamMode.Write)
                    Dim plain As Byte() = Encoding.UTF8.GetBytes(plainText)
                    cs.Write(plain, 0, plain.Length)
                    ' FlushFinalBlock writes the padded last block. With the default CBC/PKCS7
                    ' mode, 10 bytes of text give 16 IV bytes plus 16 cipher bytes, 32 in all.
                    cs.FlushFinalBlock()
                End Using
                ' MemoryStream.ToArray still works after disposing the CryptoStream has closed the
                ' stream.
                Return ms.ToArray()
            End Using
        End Using
    End Function

    Public Function DecryptLicenseFile(cipherData As Byte(), machineId As String) As String
        Dim fileKey As Byte() = DeriveFileKey(machineId)
        Using aes As Aes = Aes.Create()
            aes.Key = fileKey
            Dim iv(15) As Byte
            ' cipherData must hold at least the 16 IV bytes, or Array.Copy throws.
            Array.Copy(cipherData, 0, iv, 0, 16)
            aes.IV = iv
            Using ms As New MemoryStream(cipherData, 16, cipherData.Length - 16)
                Using cs As New CryptoStream(ms, aes.CreateDecryptor(), CryptoStreamMode.Read)
                    Using reader As New StreamReader(cs, Encoding.UTF8)
                        ' A different machineId derives a different key, so the original text
                        ' cannot be recovered from the file.
                        Return reader.ReadToEnd()
                    End Using
                End Using
            End Using
        End Using
    End Function

    Private Function DeriveFileKey(machineId As String) As Byte()
        Using h As New HMACSHA256(MASTER_SECRET)
            ' The label prefix keeps this use of the secret apart from the key tag, which is an
            ' HMAC over 8 raw bytes.
            Dim label As Byte() = Encoding.UTF8.GetBytes("LICENSE_FILE_KEY:" & machineId)
            Return h.ComputeHash(label)
        End Using
    End Function

    Private Function ComputeHmac(data As Byte(), offset As Integer, count As Integer) As Byte()
        Using h As New HMACSHA256(MASTER_SECRET)
            ' The requested range is copied out and hashed on its own; the full 32-byte hash is
            ' returned.
            Dim segment As Byte() = New Byte(count - 1) {}
            Array.Copy(data, offset, segment, 0, count)
            Return h.ComputeHash(segment)
        End Using
    End Function

    ' ═══════════════════════════════════════════════════════════════════════════
    '  ENCODAGE BASE32 CROCKFORD
    ' ═══════════════════════════════════════════════════════════════════════════

    Public Function Base32Encode(data As Byte()) As String
        Dim sb As New StringBuilder()
        Dim buffer As Integer = 0, bitCount As Integer = 0
        For Each b In data
            ' Each byte is shifted into the buffer, and the loop emits 5-bit groups from the top.
            ' In VB, >> binds tighter than And, so the mask applies after the shift.
            buffer = (buffer << 8) Or CInt(b)
            bitCount += 8
            While bitCount >= 5
                bitCount -= 5
                sb.Append(ALPHA(buffer >> bitCount And &H1F))
            End While
        Next
        ' Leftover bits are padded with zeros on the right. Example {0x01}: "0" is emitted, 001
        ' remains and becomes 00100, giving "04".
        If bitCount > 0 Then
            sb.Append(ALPHA(buffer << (5 - bitCount) And &H1F))
        End If
        Return sb.ToString()
    End Function

    Public Function Base32Decode(s As String) As Byte()
        Dim buffer As Integer = 0, bitCount As Integer = 0
        Dim result As New List(Of Byte)()
        For Each c As Char In s.ToUpperInvariant()
            ' Lowercase input is accepted. Any symbol outside the alphabet throws FormatException,
            ' which ValidateLicenseKey catches.
            Dim value As Integer = ALPHA.IndexOf(c)
            If value < 0 Then Throw New FormatException($"Caractère Base32 invalide : '{c}'")
            buffer = (buffer << 5) Or value
            bitCount += 5
            ' A byte is emitted each time 8 bits are available. Leftover bits are dropped, so 20
            ' characters give 12 bytes.
            If bitCount >= 8 Then
                bitCount -= 8
                result.Add(CByte((buffer >> bitCount) And &HFF))
            End If
        Next
        Return result.ToArray()
    End Function

End Module
