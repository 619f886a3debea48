Imports caltevex.com

''' <summary>
''' The licence as the maker's licence server tells it. Every answer comes from the server; when it
''' can't be had, the licence counts as not connected and unconfirmed.
''' </summary>
Friend NotInheritable Class AppState

    Friend Enum ConnectionState
        NotConnected = 0
        Connected = 1
        Expired = 2
    End Enum

    Friend Shared Sub ConfigureErrorHandler()
        clsErrorHandler.ApplicationName = Startup.GetProductName()
    End Sub

    ''' <summary>
    ''' 0 when the server gives no type.
    ''' </summary>
    Friend Shared Function GetApplicationType() As Integer
        Try
            Return Integer.Parse(LicenseServer.Request("type"))
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Friend Shared Function su() As ConnectionState
        Try
            Return CType([Enum].Parse(GetType(ConnectionState), LicenseServer.Request("state")), ConnectionState)
        Catch ex As Exception
            Return ConnectionState.NotConnected
        End Try
    End Function

    ''' <summary>
    ''' The licence's expiry date; empty when the server gives none.
    ''' </summary>
    Friend Shared Function tf() As String
        Try
            Return LicenseServer.Request("expiry")
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The days left to the expiry; empty when the server gives none.
    ''' </summary>
    Friend Shared Function td() As String
        Try
            Return CStr((Date.Parse(tf()).Date - Today).Days)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The licence token; a refusal reaches the caller.
    ''' </summary>
    Friend Shared Function tg() As String
        Return LicenseServer.Request("token")
    End Function

    Friend Shared Function ti() As LicenseState
        Try
            Return CType([Enum].Parse(GetType(LicenseState), LicenseServer.Request("check")), LicenseState)
        Catch ex As Exception
            Return LicenseState.Unknown
        End Try
    End Function

    ''' <summary>
    ''' Disconnects this machine from the licence; a refusal reaches the caller.
    ''' </summary>
    Friend Shared Sub tj()
        LicenseServer.Request("disconnect")
    End Sub

End Class

Friend Enum LicenseState
    Unknown = 0
    Valid = 1
    Trial = 2
    Free = 3
    Revoked = 4
End Enum
