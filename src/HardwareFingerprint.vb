Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.Win32

''' <summary>
''' Every identifier built here is the lowercase hex SHA-256 of four parts joined by "|":
''' upper-cased machine name, one MAC, the C: volume serial and the Windows MachineGuid. A change in
''' any one part gives a completely different 64-character id.
''' </summary>
Public Module HardwareFingerprint

    ''' <summary>
    ''' Declare Auto binds the Unicode variant of the API. The 256 sizes passed in the call below
    ''' are the capacities of the two StringBuilder buffers.
    ''' </summary>
    Private Declare Auto Function GetVolumeInformation Lib "kernel32.dll" (
        rootPath As String, volumeName As StringBuilder, volumeNameSize As Integer,
        ByRef serialNumber As UInteger, ByRef maxComponentLen As UInteger,
        ByRef fileSystemFlags As UInteger, fileSystemName As StringBuilder,
        fileSystemNameSize As Integer) As Boolean

    ' Préfixes OUI des machines virtuelles (VMware, VirtualBox, Hyper-V, etc.)
    Private ReadOnly VIRTUAL_MAC_PREFIXES As String() = {
        "00155D", "005056", "000C29", "000569", "001C14",
        "080027", "0A0027", "0003FF", "00FF", "001C42",
        "525400", "5254", "020000"}

    ' Mots-clés dans le nom/description d'une carte virtuelle
    Private ReadOnly VIRTUAL_NAME_KEYWORDS As String() = {
        "virtual", "vethernet", "hyper-v", "hyper v",
        "vmware", "virtualbox", "vbox", "tap-", "tap windows",
        "openvpn", "tunnel", "pseudo", "bluetooth",
        "docker", "wsl", "vpn", "loopback", "miniport"}

    ''' <summary>Identifiant machine principal (nom machine + MAC physique stable + serial disque + GUID Windows).</summary>
    Public Function GetMachineId() As String
        ' Gives the same id as the first entry of GetMachineIdCandidates, provided the adapter
        ' list does not change between the two calls.
        Return BuildMachineId(GetStableMacAddress())
    End Function

    ''' <summary>
    ''' Variantes d'identifiant machine prises en charge pour compenser un changement de carte réseau.
    ''' </summary>
    Public Function GetMachineIdCandidates() As String()
        ' Order matters: the stable MAC comes first, then every MAC including virtual ones, then
        ' the "NOMAC" fallback. A caller trying the candidates in order therefore meets the
        ' current id first.
        Dim macCandidates As New List(Of String)()
        macCandidates.Add(GetStableMacAddress())
        macCandidates.AddRange(GetAllMacAddresses(includeVirtual:=True))
        macCandidates.Add("NOMAC")

        Dim ids As New List(Of String)()
        Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each mac In macCandidates
            Dim machineId = BuildMachineId(mac)
            ' Duplicates are removed on the hashed id while list order is kept. The stable MAC
            ' always reappears in the full list, so it yields one entry, not two. Example: one
            ' physical adapter plus one Hyper-V adapter gives [id(physical), id(00155D...),
            ' id(NOMAC)].
            If seen.Add(machineId) Then
                ids.Add(machineId)
            End If
        Next
        Return ids.ToArray()
    End Function

    Private Function BuildMachineId(mac As String) As String
        Dim raw As New StringBuilder()
        ' Upper-casing means a machine name that differs only in letter case still produces the
        ' same hash.
        raw.Append(Environment.MachineName.ToUpperInvariant())
        raw.Append("|")
        raw.Append(mac)
        raw.Append("|")
        raw.Append(GetVolumeSerial("C:\"))
        raw.Append("|")
        raw.Append(GetMachineGuid())

        Using sha As SHA256 = SHA256.Create()
            Return BytesToHex(sha.ComputeHash(Encoding.UTF8.GetBytes(raw.ToString())))
        End Using
    End Function

    ''' <summary>
    ''' MAC stable : priorité aux cartes physiques.
    ''' Exclut les cartes virtuelles (VPN, Hyper-V, VMware, TAP, Bluetooth...)
    ''' pour éviter qu'un changement de carte n'invalide la licence.
    ''' </summary>
    Private Function GetStableMacAddress() As String
        ' Physical adapters win; virtual ones are used only when no physical adapter qualifies.
        ' "NOMAC" is the same token GetMachineIdCandidates adds, so the two paths agree on a
        ' machine with no usable adapter.
        Dim physical = GetAllMacAddresses(includeVirtual:=False)
        If physical.Count > 0 Then Return physical(0)

        Dim all = GetAllMacAddresses(includeVirtual:=True)
        If all.Count > 0 Then Return all(0)

        Return "NOMAC"
    End Function

    Private Function GetAllMacAddresses(includeVirtual As Boolean) As List(Of String)
        Dim macs As New List(Of String)()
        Try
            ' Any exception ends the enumeration, but the MACs gathered so far are still sorted
            ' and returned.
            For Each ni As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                If ni.NetworkInterfaceType = NetworkInterfaceType.Loopback OrElse
                   ni.NetworkInterfaceType = NetworkInterfaceType.Tunnel Then Continue For

                Dim bytes = ni.GetPhysicalAddress().GetAddressBytes()
                ' Only 6-byte (EUI-48) addresses are kept. Empty addresses and other lengths are
                ' skipped.
                If bytes.Length <> 6 Then Continue For

                ' BitConverter yields "AA-BB-..." in uppercase; removing the dashes gives the 12
                ' hex digits that the prefix table and the "000000000000" check compare against.
                Dim macStr = BitConverter.ToString(bytes).Replace("-", "")
                If macStr = "000000000000" Then Continue For

                If Not includeVirtual AndAlso IsVirtualAdapter(ni, macStr) Then Continue For

                ' Contains prevents duplicates when two interfaces report the same address.
                If Not macs.Contains(macStr) Then
                    macs.Add(macStr)
                End If
            Next
        Catch
        End Try
        ' Tri alphabétique = ordre déterministe (toujours le même premier résultat).
        macs.Sort(StringComparer.Ordinal)
        Return macs
    End Function

    Private Function IsVirtualAdapter(ni As NetworkInterface, macStr As String) As Boolean
        For Each prefix In VIRTUAL_MAC_PREFIXES
            ' Prefixes are checked before names, ignoring case. The four-digit entries "00FF" and
            ' "5254" match any MAC that starts with those digits.
            If macStr.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        ' Keywords are matched as substrings of name and description together, lower-cased. For
        ' example, "vpn" also matches an adapter described as "OpenVPN".
        Dim nameLower = (ni.Name & " " & ni.Description).ToLowerInvariant()
        For Each kw In VIRTUAL_NAME_KEYWORDS
            If nameLower.Contains(kw) Then Return True
        Next
        Return False
    End Function

    Private Function GetVolumeSerial(driveLetter As String) As String
        Try
            Dim serialNum As UInteger = 0, maxLen As UInteger = 0, flags As UInteger = 0
            Dim volName As New StringBuilder(256)
            Dim fsName As New StringBuilder(256)
            If GetVolumeInformation(driveLetter, volName, 256, serialNum, maxLen, flags, fsName, 256) Then
                ' "X8" gives eight uppercase hex digits padded with zeros, e.g. 0x1A2B becomes
                ' "00001A2B".
                Return serialNum.ToString("X8")
            End If
        Catch
        End Try
        ' The fallback tokens keep the id computable when a lookup fails, but they change its
        ' value compared with a successful lookup.
        Return "NOSERIAL"
    End Function

    Private Function GetMachineGuid() As String
        Try
            Using key As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(
                    "SOFTWARE\Microsoft\Cryptography")
                If key IsNot Nothing Then
                    Dim val = key.GetValue("MachineGuid")
                    ' Upper-cased so that letter case in the registry value cannot alter the hash.
                    If val IsNot Nothing Then Return val.ToString().ToUpperInvariant()
                End If
            End Using
        Catch
        End Try
        Return "NOGUID"
    End Function

    Private Function BytesToHex(bytes As Byte()) As String
        ' Two lowercase hex digits per byte, so a 32-byte SHA-256 hash becomes 64 characters.
        Dim sb As New StringBuilder(bytes.Length * 2)
        For Each b In bytes
            sb.Append(b.ToString("x2"))
        Next
        Return sb.ToString()
    End Function

End Module
