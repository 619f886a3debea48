''' <summary>
''' The printed documents of the shop program lie in folders under its data subfolder.
''' </summary>
Friend NotInheritable Class PrintFolders

    Friend Shared Function GetBaseFolder() As String
        Return AppEnvironment.GetDataSubfolderPath()
    End Function

End Class
