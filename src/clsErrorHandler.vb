''' <summary>
''' Reports an error: records it in the innerLog table once the data layer is set, and, unless
''' silent, shows it in a box whose answer goes back to the caller.
''' </summary>
Public Class clsErrorHandler

    Friend Shared ApplicationName As String = String.Empty

    Private ReadOnly _source As String
    Private ReadOnly _exception As Exception
    Private ReadOnly _message As String

    Public Property Log As String = String.Empty

    Public Sub New(ByVal source As String, ByVal ex As Exception)
        Me.New(source, ex, String.Empty)
    End Sub

    Public Sub New(ByVal source As String, ByVal ex As Exception, ByVal message As String)
        _source = source
        _exception = ex
        _message = message
    End Sub

    Private Function Describe() As String
        Dim text As String = _message
        If _exception IsNot Nothing Then text &= vbCrLf & _exception.Message
        If Not String.IsNullOrEmpty(Log) Then text &= vbCrLf & Log
        Return text.Trim()
    End Function

    ''' <summary>
    ''' With okOnly the box only informs; otherwise it offers Abort, Retry and Ignore.
    ''' </summary>
    Public Function handleError(ByVal okOnly As Boolean) As DialogResult
        handleErrorSilently()
        Dim buttons As MessageBoxButtons = If(okOnly, MessageBoxButtons.OK, MessageBoxButtons.AbortRetryIgnore)
        Return DevExpress.XtraEditors.XtraMessageBox.Show(Describe(), ApplicationName & " - " & _source, buttons, MessageBoxIcon.Error)
    End Function

    ''' <summary>
    ''' Records only; a failure to record is passed over.
    ''' </summary>
    Public Sub handleErrorSilently()
        If DevExpress.Xpo.XpoDefault.DataLayer Is Nothing Then Return
        Try
            Using session As New DevExpress.Xpo.Session()
                Dim entry As New nfbka_db.innerLog(session) With {
                    .gid = Guid.NewGuid(),
                    .dataCreazione = DateTime.Now,
                    .origine = _source,
                    .descrizione = Describe() & If(_exception Is Nothing, String.Empty, vbCrLf & _exception.ToString())}
                entry.Save()
            End Using
        Catch ex As Exception
        End Try
    End Sub

End Class
