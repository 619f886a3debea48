' Stand-in for DevExpress XPO's data layer, written for this project from its callers. MS Access
' does not run here: the database is one XML file at the connection string's Data Source, with a
' Table element for each persistent class and a Row element for each object.
Imports System.IO
Imports System.Xml.Linq

Namespace DevExpress.Xpo.DB

    Public Enum AutoCreateOption
        DatabaseAndSchema
        None
    End Enum

    Public Enum SortingDirection
        Ascending
        Descending
    End Enum

    Public NotInheritable Class AccessConnectionProvider

        Public Shared Function GetConnectionString(ByVal database As String) As String
            Return GetConnectionString(database, String.Empty, String.Empty)
        End Function

        Public Shared Function GetConnectionString(ByVal database As String, ByVal userId As String, ByVal password As String) As String
            Return "XpoProvider=MSAccess;Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & database & ";User ID=" & userId & ";Password=" & password & ";"
        End Function

    End Class

End Namespace

Namespace DevExpress.Xpo

    Public Interface IDataLayer
        Inherits IDisposable
    End Interface

    Public NotInheritable Class XpoDefault

        Public Shared Property DataLayer As IDataLayer
        Public Shared Property Session As Session

        Public Shared Function GetDataLayer(ByVal connectionString As String, ByVal autoCreateOption As DB.AutoCreateOption) As IDataLayer
            Return New XmlDataLayer(connectionString, autoCreateOption)
        End Function

    End Class

    ''' <summary>
    ''' Rows are field name to invariant text. Every call reads or writes the whole file, under one
    ''' lock, so several layers and sessions over the same file stay in step.
    ''' </summary>
    Friend NotInheritable Class XmlDataLayer
        Implements IDataLayer

        Private Shared ReadOnly fileLock As New Object()
        Private ReadOnly _path As String
        Private ReadOnly _option As DB.AutoCreateOption

        Friend Sub New(ByVal connectionString As String, ByVal autoCreateOption As DB.AutoCreateOption)
            For Each part As String In connectionString.Split(";"c)
                If part.Trim().StartsWith("Data Source=", StringComparison.OrdinalIgnoreCase) Then _path = part.Substring(part.IndexOf("="c) + 1).Trim()
            Next
            If String.IsNullOrEmpty(_path) Then Throw New ArgumentException("The connection string names no Data Source.")
            _option = autoCreateOption
        End Sub

        Private Function Load() As XDocument
            If Not File.Exists(_path) Then
                If _option = DB.AutoCreateOption.None Then Throw New FileNotFoundException("The database does not exist.", _path)
                Directory.CreateDirectory(Path.GetDirectoryName(_path))
                Return New XDocument(New XElement("Database"))
            End If
            Return XDocument.Load(_path)
        End Function

        ''' <summary>
        ''' Line breaks are written as character references, so texts keep their carriage returns.
        ''' </summary>
        Private Sub Save(ByVal document As XDocument)
            Using writer As Xml.XmlWriter = Xml.XmlWriter.Create(_path, New Xml.XmlWriterSettings With {.Indent = True, .NewLineHandling = Xml.NewLineHandling.Entitize})
                document.Save(writer)
            End Using
        End Sub

        Private Function GetTable(ByVal document As XDocument, ByVal table As String) As XElement
            Dim found As XElement = document.Root.Elements("Table").FirstOrDefault(Function(t) t.Attribute("Name").Value = table)
            If found Is Nothing Then Throw New InvalidOperationException("Schema correction needed: the table '" & table & "' does not exist.")
            Return found
        End Function

        ''' <summary>
        ''' Adds the missing tables; only a layer that may create the schema does so.
        ''' </summary>
        Friend Sub UpdateSchema(ByVal tables As IEnumerable(Of String))
            SyncLock fileLock
                Dim document As XDocument = Load()
                For Each table As String In tables
                    If document.Root.Elements("Table").Any(Function(t) t.Attribute("Name").Value = table) Then Continue For
                    If _option = DB.AutoCreateOption.None Then GetTable(document, table)
                    document.Root.Add(New XElement("Table", New XAttribute("Name", table)))
                Next
                Save(document)
            End SyncLock
        End Sub

        Friend Function SelectRows(ByVal table As String) As List(Of Dictionary(Of String, String))
            SyncLock fileLock
                Return GetTable(Load(), table).Elements("Row").Select(
                    Function(r) r.Elements("Field").ToDictionary(Function(f) f.Attribute("Name").Value, Function(f) f.Value)).ToList()
            End SyncLock
        End Function

        ''' <summary>
        ''' Replaces the row with the same key, or adds it.
        ''' </summary>
        Friend Sub SaveRow(ByVal table As String, ByVal keyField As String, ByVal row As Dictionary(Of String, String))
            SyncLock fileLock
                Dim document As XDocument = Load()
                Dim tableElement As XElement = GetTable(document, table)
                Dim existing As XElement = tableElement.Elements("Row").FirstOrDefault(
                    Function(r) r.Elements("Field").Any(Function(f) f.Attribute("Name").Value = keyField AndAlso f.Value = row(keyField)))
                Dim element As New XElement("Row", row.Where(Function(pair) pair.Value IsNot Nothing).Select(Function(pair) New XElement("Field", New XAttribute("Name", pair.Key), pair.Value)))
                If existing Is Nothing Then tableElement.Add(element) Else existing.ReplaceWith(element)
                Save(document)
            End SyncLock
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
