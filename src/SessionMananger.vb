''' <summary>
''' Holds the signed-in user in one process-wide property, which stays Nothing until something
''' assigns it.
''' </summary>
Public Module SessionMananger

#Region "User session"

    Private _CurrentUser As UserInfo
    Public Property CurrentUser() As UserInfo
        Get
            Return _CurrentUser
        End Get
        Set(ByVal value As UserInfo)
            _CurrentUser = value
        End Set
    End Property
#End Region

End Module
