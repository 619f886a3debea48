' Stand-in for DevExpress XPO's collections, written for this project from its callers: the
' objects of one class, filtered, sorted and cut to the top N, bindable for a grid.
Imports System.ComponentModel

Namespace DevExpress.Xpo

    Public Class SortProperty
        Public ReadOnly Property PropertyName As String
        Public ReadOnly Property Direction As DB.SortingDirection

        Public Sub New(ByVal propertyName As String, ByVal direction As DB.SortingDirection)
            Me.PropertyName = propertyName
            Me.Direction = direction
        End Sub
    End Class

    Public Class SortingCollection
        Inherits List(Of SortProperty)
    End Class

    Friend Module CollectionLoader

        ''' <summary>
        ''' A sort on a property the class lacks is passed over; a top of 0 keeps all.
        ''' </summary>
        Friend Function Load(ByVal session As Session, ByVal objectType As Type, ByVal criteria As Data.Filtering.CriteriaOperator, ByVal sorting As IEnumerable(Of SortProperty), ByVal top As Integer) As List(Of Object)
            Dim items As IEnumerable(Of Object) = session.LoadObjects(objectType).Where(Function(o) criteria Is Nothing OrElse criteria.Fit(o))
            Dim ordered As IOrderedEnumerable(Of Object) = Nothing
            For Each sort As SortProperty In sorting
                Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(objectType).Find(sort.PropertyName, False)
                If prop Is Nothing Then Continue For
                Dim keySelector As Func(Of Object, Object) = Function(o) prop.GetValue(o)
                If ordered Is Nothing Then
                    ordered = If(sort.Direction = DB.SortingDirection.Descending, items.OrderByDescending(keySelector), items.OrderBy(keySelector))
                Else
                    ordered = If(sort.Direction = DB.SortingDirection.Descending, ordered.ThenByDescending(keySelector), ordered.ThenBy(keySelector))
                End If
            Next
            If ordered IsNot Nothing Then items = ordered
            If top > 0 Then items = items.Take(top)
            Return items.ToList()
        End Function

    End Module

    ''' <summary>
    ''' Loads at EndInit and at Reload, and tells bound controls with a reset.
    ''' </summary>
    Public Class XPCollection
        Inherits BindingList(Of Object)
        Implements ITypedList, ISupportInitialize

        Public Property ObjectType As Type
        Public Property Session As Session
        Public Property TopReturnedObjects As Integer
        Public ReadOnly Property Sorting As New SortingCollection()

        ''' <summary>
        ''' The container is not used, unlike the real component, which adds itself to it.
        ''' </summary>
        Public Sub New(ByVal container As IContainer)
            AllowNew = False
            AllowEdit = False
            AllowRemove = False
        End Sub

        Public Sub Reload()
            RaiseListChangedEvents = False
            Clear()
            ' No criteria is passed, since this stub has no Criteria property as the real one
            ' does, so every object of the class loads.
            For Each item As Object In CollectionLoader.Load(Session, ObjectType, Nothing, Sorting, TopReturnedObjects)
                Add(item)
            Next
            RaiseListChangedEvents = True
            ResetBindings()
        End Sub

        Public Function GetItemProperties(ByVal listAccessors As PropertyDescriptor()) As PropertyDescriptorCollection Implements ITypedList.GetItemProperties
            Return TypeDescriptor.GetProperties(ObjectType)
        End Function

        Public Function GetListName(ByVal listAccessors As PropertyDescriptor()) As String Implements ITypedList.GetListName
            Return ObjectType.Name
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Reload()
        End Sub

    End Class

    Public Class XPCollection(Of T)
        Inherits List(Of T)

        Public Sub New(ByVal session As Session, ByVal criteria As Data.Filtering.CriteriaOperator)
            ' Objects are read at once here, where the real collection loads on first access, so
            ' objects saved after construction are missed.
            MyBase.New(CollectionLoader.Load(session, GetType(T), criteria, New SortProperty() {}, 0).Cast(Of T)())
        End Sub

    End Class

End Namespace
