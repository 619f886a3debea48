''' <summary>
''' Stand-in for the program's hidden string table: each number is given back as its own text,
''' so settings keys, names and messages stay distinct without any decoding.
''' </summary>
Friend NotInheritable Class StringResources

    Friend Shared Function GetString(ByVal id As Integer) As String
        Return id.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
