Public Class LicenseInfo
    Public Property LicenseKey As String = String.Empty
    Public Property LicenseType As LicenseType = LicenseType.Periodic
    Public Property CustomerName As String = String.Empty
    Public Property CustomerId As Integer = 0
    Public Property ProductName As String = String.Empty
    ''' <summary>
    ''' Left empty, a non-definitive licence counts as expired with zero days remaining.
    ''' </summary>
    Public Property ExpiryDate As Date?
    Public Property MachineId As String = String.Empty
    Public Property ServerMachineId As String = String.Empty
    Public Property NumeroPoste As Integer = 0
    Public Property ActivatedAt As Date = Date.MinValue
    Public Property LastOnlineCheck As Date = Date.MinValue
    ''' <summary>
    ''' When set, its date part replaces the local clock as the reference day in IsExpired and
    ''' DaysRemaining.
    ''' </summary>
    Public Property LastServerTime As Date?
    Public Property Status As LicenseStatus = LicenseStatus.NotActivated
    Public Property RevokedFlag As Boolean = False
    Public Property ClockFraudFlag As Boolean = False
    ''' <summary>
    ''' A definitive licence never expires. Otherwise the licence expires only when the reference
    ''' day is strictly after ExpiryDate, so on the expiry day itself it is still valid.
    ''' </summary>
    Public ReadOnly Property IsExpired As Boolean
        Get
            If LicenseType = EvnoFen.LicenseType.Definitive Then Return False
            If Not ExpiryDate.HasValue Then Return True
            Dim ref As Date = If(LastServerTime.HasValue, LastServerTime.Value.Date, Date.Today)
            Return ref > ExpiryDate.Value
        End Get
    End Property
    ''' <summary>
    ''' Definitive licences report Integer.MaxValue. Negative spans clamp to 0, and CInt rounds
    ''' TotalDays to the nearest whole number: expiry on the 10th with a reference of the 7th gives
    ''' 3. On the expiry day this returns 0 while IsExpired is still False.
    ''' </summary>
    Public ReadOnly Property DaysRemaining As Integer
        Get
            If LicenseType = EvnoFen.LicenseType.Definitive Then Return Integer.MaxValue
            If Not ExpiryDate.HasValue Then Return 0
            Dim ref As Date = If(LastServerTime.HasValue, LastServerTime.Value.Date, Date.Today)
            Return Math.Max(0, CInt((ExpiryDate.Value - ref).TotalDays))
        End Get
    End Property
    Public ReadOnly Property TypeLabel As String
        Get
            Select Case LicenseType
                Case EvnoFen.LicenseType.Periodic : Return "Périodique"
                Case EvnoFen.LicenseType.Definitive : Return "Définitive (Permanente)"
                ' This covers any enum value other than the two handled above.
                Case Else : Return "Inconnue"
            End Select
        End Get
    End Property
    Public Property CloudHost As String = "" ' optionnel : autorise backup auto
    Public Property CloudPort As String = "3306"                ' MySQL port for cloud/server DB
    Public Property CloudDatabase As String = ""
    Public Property CloudUser As String = ""              ' cloud username (from licence)
    Public Property CloudPassword As String = ""         ' cloud password (from licence)
    ''' <summary>
    ''' Only CloudHost is checked, so the port, database and credentials may still be empty when
    ''' this is True.
    ''' </summary>
    Public ReadOnly Property HasBackupService As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(CloudHost)
        End Get
    End Property
    Public ReadOnly Property ExpiryLabel As String
        Get
            ' This check comes first so that the Integer.MaxValue from DaysRemaining is never
            ' shown.
            If LicenseType = EvnoFen.LicenseType.Definitive Then Return "Aucune expiration"
            If Not ExpiryDate.HasValue Then Return "—"
            If IsExpired Then Return "Expirée le " & ExpiryDate.Value.ToString("dd/MM/yyyy")
            ' On the expiry day itself this shows "(0 jour(s) restant)".
            Return ExpiryDate.Value.ToString("dd/MM/yyyy") & " (" & DaysRemaining & " jour(s) restant)"
        End Get
    End Property
End Class

Public Enum LicenseType
    Periodic = 1
    Definitive = 2
End Enum

Public Enum LicenseStatus
    NotActivated
    Valid
    GracePeriod
    Expired
    Revoked
    MachineMismatch
    InvalidKey
    ClockFraud
    ' LicenseCrypto's name for a licence that checks out: the same status as Valid.
    Active = Valid
End Enum
