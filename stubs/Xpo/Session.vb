' Stand-in for DevExpress XPO's Session and persistent objects, written for this project from its
' callers: objects are read from and saved to the data layer by their public properties.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection

Namespace DevExpress.Xpo

    <AttributeUsage(AttributeTargets.Property)>
    Public NotInheritable Class KeyAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' A persistent class derives from this, marks one property with Key and keeps its values in
    ''' public read-write properties, one column each.
    ''' </summary>
    Public MustInherit Class XPLiteObject

        Friend ReadOnly Session As Session

        Protected Sub New(ByVal session As Session)
            Me.Session = session
        End Sub

        Public Sub Save()
            Session.SaveObject(Me)
        End Sub

    End Class

    Public Class Session
        Inherits Component
        Implements ISupportInitialize

        Private _dataLayer As IDataLayer
        Private ReadOnly identityMap As New Dictionary(Of String, Object)
        Private schemaTypes As New List(Of Type)

        Public Property AutoCreateOption As DB.AutoCreateOption

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub New(ByVal dataLayer As IDataLayer)
            _dataLayer = dataLayer
        End Sub

        ''' <summary>
        ''' Without a layer of its own a session uses the default one.
        ''' </summary>
        Public ReadOnly Property DataLayer As IDataLayer
            Get
                Return If(_dataLayer, XpoDefault.DataLayer)
            End Get
        End Property

        Private ReadOnly Property Store As XmlDataLayer
            Get
                If DataLayer Is Nothing Then Throw New InvalidOperationException("No data layer is set.")
                Return DirectCast(DataLayer, XmlDataLayer)
            End Get
        End Property

        ''' <summary>
        ''' Creates the tables of every persistent class in the assemblies that the database lacks.
        ''' </summary>
        Public Sub UpdateSchema(ByVal ParamArray assemblies As Assembly())
            schemaTypes = assemblies.SelectMany(Function(a) a.GetTypes()).Where(Function(t) t.IsSubclassOf(GetType(XPLiteObject)) AndAlso Not t.IsAbstract).ToList()
            Store.UpdateSchema(schemaTypes.Select(Function(t) t.Name).Concat({"XPObjectType"}))
        End Sub

        ''' <summary>
        ''' Records each class of the last schema update under its full name in XPObjectType.
        ''' </summary>
        Public Sub CreateObjectTypeRecords()
            For Each t As Type In schemaTypes
                Store.SaveRow("XPObjectType", "TypeName", New Dictionary(Of String, String) From {{"TypeName", t.FullName}, {"AssemblyName", t.Assembly.GetName().Name}})
            Next
        End Sub

        Public Function GetObjectByKey(Of T)(ByVal key As Object) As T
            Dim keyColumn As PropertyInfo = KeyProperty(GetType(T))
            Return CType(LoadObjects(GetType(T)).FirstOrDefault(Function(o) Equals(keyColumn.GetValue(o), key)), T)
        End Function

        ''' <summary>
        ''' Count() gives the number of objects that fit the criteria; any other expression is
        ''' evaluated on its own.
        ''' </summary>
        Public Function Evaluate(ByVal objectType As Type, ByVal expression As Data.Filtering.CriteriaOperator, ByVal criteria As Data.Filtering.CriteriaOperator) As Object
            Dim fitting As List(Of Object) = LoadObjects(objectType).Where(Function(o) criteria Is Nothing OrElse criteria.Fit(o)).ToList()
            If TypeOf expression Is Data.Filtering.CountOperator Then Return fitting.Count
            Return expression.Evaluate(fitting.FirstOrDefault())
        End Function

        Public Sub DropIdentityMap()
            identityMap.Clear()
        End Sub

        Private Shared Function Columns(ByVal objectType As Type) As PropertyInfo()
            Return objectType.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.CanRead AndAlso p.CanWrite).ToArray()
        End Function

        Private Shared Function KeyProperty(ByVal objectType As Type) As PropertyInfo
            Return Columns(objectType).First(Function(p) p.IsDefined(GetType(KeyAttribute), True))
        End Function

        Private Shared Function MapKey(ByVal objectType As Type, ByVal key As String) As String
            Return objectType.FullName & "|" & key
        End Function

        ''' <summary>
        ''' Every object of the class, the ones already loaded in this session kept as they are.
        ''' </summary>
        Friend Function LoadObjects(ByVal objectType As Type) As List(Of Object)
            Dim result As New List(Of Object)
            Dim keyName As String = KeyProperty(objectType).Name
            Dim objectColumns As PropertyInfo() = Columns(objectType)
            For Each row In Store.SelectRows(objectType.Name)
                Dim item As Object = Nothing
                If Not identityMap.TryGetValue(MapKey(objectType, row(keyName)), item) Then
                    item = Activator.CreateInstance(objectType, Me)
                    For Each column As PropertyInfo In objectColumns
                        If row.ContainsKey(column.Name) Then column.SetValue(item, FromText(row(column.Name), column.PropertyType))
                    Next
                    identityMap(MapKey(objectType, row(keyName))) = item
                End If
                result.Add(item)
            Next
            Return result
        End Function

        Friend Sub SaveObject(ByVal item As Object)
            Dim objectType As Type = item.GetType()
            Dim row As Dictionary(Of String, String) = Columns(objectType).ToDictionary(Function(p) p.Name, Function(p) ToText(p.GetValue(item)))
            Dim keyName As String = KeyProperty(objectType).Name
            Store.SaveRow(objectType.Name, keyName, row)
            identityMap(MapKey(objectType, row(keyName))) = item
        End Sub

        Private Shared Function ToText(ByVal value As Object) As String
            If value Is Nothing Then Return Nothing
            If TypeOf value Is Date Then Return CDate(value).ToString("o", CultureInfo.InvariantCulture)
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function FromText(ByVal text As String, ByVal target As Type) As Object
            target = If(Nullable.GetUnderlyingType(target), target)
            If target Is GetType(Guid) Then Return Guid.Parse(text)
            If target Is GetType(Date) Then Return Date.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
            If target.IsEnum Then Return [Enum].Parse(target, text)
            Return Convert.ChangeType(text, target, CultureInfo.InvariantCulture)
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
