' Stand-in for DNSettings of the maker's library caltevex.com, written for this project from
' its callers: settings kept as sections of key=value lines in one text file.
Imports System.IO

Namespace caltevex.com

    Public Class DNSettings

        Private ReadOnly _filePath As String

        Public Sub New(ByVal filePath As String)
            _filePath = filePath
        End Sub

        ''' <summary>
        ''' The stored text converted to the type of the default (enums and numbers included), or
        ''' the default when the key is absent or its text does not convert.
        ''' </summary>
        Public Function getValue(Of T)(ByVal key As String, ByVal defaultValue As T, ByVal section As String) As T
            Dim text As String = Nothing
            If Not Read().TryGetValue(section & vbTab & key, text) Then Return defaultValue
            Try
                Dim target As Type = GetType(T)
                If target.IsEnum Then Return CType([Enum].Parse(target, text), T)
                Return CType(Convert.ChangeType(text, target, Globalization.CultureInfo.InvariantCulture), T)
            Catch ex As Exception
                Return defaultValue
            End Try
        End Function

        Public Sub setValue(ByVal key As String, ByVal value As String, ByVal section As String)
            Dim values As Dictionary(Of String, String) = Read()
            values(section & vbTab & key) = If(value, String.Empty)
            Dim lines As New List(Of String)
            For Each group In values.GroupBy(Function(pair) pair.Key.Split(ControlChars.Tab)(0))
                lines.Add("[" & group.Key & "]")
                For Each pair In group
                    lines.Add(pair.Key.Substring(group.Key.Length + 1) & "=" & pair.Value)
                Next
            Next
            Directory.CreateDirectory(Path.GetDirectoryName(_filePath))
            File.WriteAllLines(_filePath, lines)
        End Sub

        Private Function Read() As Dictionary(Of String, String)
            Dim values As New Dictionary(Of String, String)
            If Not File.Exists(_filePath) Then Return values
            Dim section As String = String.Empty
            For Each line As String In File.ReadAllLines(_filePath)
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    section = line.Substring(1, line.Length - 2)
                ElseIf line.Contains("=") Then
                    Dim at As Integer = line.IndexOf("="c)
                    values(section & vbTab & line.Substring(0, at)) = line.Substring(at + 1)
                End If
            Next
            Return values
        End Function

    End Class

End Namespace
