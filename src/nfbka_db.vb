Imports DevExpress.Xpo

''' <summary>
''' The agent's own database: one persistent class a table, the key the gid (or, for settings, the
''' name).
''' </summary>
Namespace nfbka_db

    ''' <summary>
    ''' A chunked upload: the upload session, the chunks done and whether it is finished.
    ''' </summary>
    Public Class ongoingTasks
        Inherits XPLiteObject

        Public Sub New(ByVal session As Session)
            MyBase.New(session)
        End Sub

        <Key>
        Public Property gid As Guid
        Public Property dataCreazione As DateTime
        Public Property dataUltimaModifica As DateTime
        Public Property remoteFile As String
        Public Property localFile As String
        Public Property dbSession As String
        Public Property nDone As Integer
        Public Property chunkSize As Integer
        Public Property completed As Boolean
        Public Property descrizione As String
    End Class

    ''' <summary>
    ''' One backup run, shown in the log grid.
    ''' </summary>
    Public Class log
        Inherits XPLiteObject

        Public Sub New(ByVal session As Session)
            MyBase.New(session)
        End Sub

        <Key>
        Public Property gid As Guid
        Public Property dataCreazione As DateTime
        Public Property dataUltimaModifica As DateTime
        Public Property remoteFile As String
        Public Property dataInizio As DateTime
        Public Property dataFine As DateTime
        Public Property stato As String
        Public Property descrizione As String
    End Class

    ''' <summary>
    ''' An error recorded by clsErrorHandler.
    ''' </summary>
    Public Class innerLog
        Inherits XPLiteObject

        Public Sub New(ByVal session As Session)
            MyBase.New(session)
        End Sub

        <Key>
        Public Property gid As Guid
        Public Property dataCreazione As DateTime
        Public Property origine As String
        Public Property descrizione As String
    End Class

    ''' <summary>
    ''' A value kept by SettingsStore.
    ''' </summary>
    Public Class settings
        Inherits XPLiteObject

        Public Sub New(ByVal session As Session)
            MyBase.New(session)
        End Sub

        <Key>
        Public Property nome As String
        Public Property valore As String
    End Class

End Namespace
