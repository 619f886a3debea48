' Stand-in for the licence server of the maker's library caltevex.com. The real server can't be
' had, so this one refuses every request.
Namespace caltevex.com

    Public NotInheritable Class LicenseServer

        Public Shared Function Request(ByVal command As String) As String
            Throw New LicenseRefusedException(command)
        End Function

    End Class

    Public Class LicenseRefusedException
        Inherits Exception

        Public Sub New(ByVal command As String)
            MyBase.New("The licence server refused the request: " & command)
        End Sub
    End Class

End Namespace
