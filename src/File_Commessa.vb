''' <summary>
''' One file to archive: its path on disk and the folder it takes inside the archive.
''' </summary>
Public NotInheritable Class File_Commessa

    Friend ReadOnly newFileName As String
    Friend ReadOnly AppName As String

    Public Sub New(ByVal newFileName As String, ByVal AppName As String)
        Me.newFileName = newFileName
        Me.AppName = AppName
    End Sub

End Class
