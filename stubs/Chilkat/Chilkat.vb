' Stand-in for the Chilkat components, written for this project from its callers. Unlocking is
' a licence check of Chilkat's: no unlock code is valid here, so UnlockComponent always
' refuses; the other members only hold their values.
Namespace Chilkat

    Public Class Rsa
        Public Function UnlockComponent(ByVal unlockCode As String) As Boolean
            Return False
        End Function

        Public Function ImportPublicKey(ByVal keyXml As String) As Boolean
            Return False
        End Function
    End Class

    Public Class PublicKey
        Implements IDisposable

        Public ReadOnly Property LastErrorText As String = String.Empty

        Public Function LoadOpenSslPem(ByVal pem As String) As Boolean
            Return False
        End Function

        Public Function GetXml() As String
            Return String.Empty
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class MailMan
        Public Property SmtpHost As String
        Public Property SmtpPort As Integer
        Public Property SmtpAuthMethod As String
        Public Property StartTLS As Boolean
        Public Property SmtpSsl As Boolean
        Public Property SmtpUsername As String
        Public Property SmtpPassword As String

        Public Function UnlockComponent(ByVal unlockCode As String) As Boolean
            Return False
        End Function
    End Class

End Namespace
