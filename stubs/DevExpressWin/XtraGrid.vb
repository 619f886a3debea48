' Stand-in for DevExpress WinForms (DevExpress.XtraGrid: GridControl, views and columns), written for this
' project from how its code uses these members. This is not DevExpress's code.
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace DevExpress.XtraGrid

    Public Class ViewCollection
        Inherits List(Of BaseView)
    End Class

    ''' <summary>
    ''' A DataGridView showing the main view's visible columns (VisibleIndex order, header = Caption or
    ''' FieldName) over DataSource. Columns are rebuilt on EndInit of the grid or of its view.
    ''' </summary>
    Public Class GridControl
        Inherits DataGridView
        Implements ISupportInitialize
        Public Property MainView As BaseView
        Public ReadOnly Property ViewCollection As New ViewCollection()

        Public Sub New()
            AutoGenerateColumns = False
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            RebuildColumns()
        End Sub

        Friend Sub RebuildColumns()
            Dim view = TryCast(MainView, GridView)
            Columns.Clear()
            If view Is Nothing Then Return
            Me.ReadOnly = view.OptionsBehavior.ReadOnly
            Dim props As PropertyDescriptorCollection = Nothing
            If DataSource IsNot Nothing Then props = ListBindingHelper.GetListItemProperties(DataSource)
            For Each col In view.Columns.Where(Function(c) c.Visible AndAlso c.VisibleIndex >= 0).OrderBy(Function(c) c.VisibleIndex)
                Dim dc As New DataGridViewTextBoxColumn() With {.Name = col.Name, .HeaderText = If(String.IsNullOrEmpty(col.Caption), col.FieldName, col.Caption)}
                If col.Width > 0 Then dc.Width = col.Width
                If props IsNot Nothing AndAlso Not String.IsNullOrEmpty(col.FieldName) AndAlso props.Find(col.FieldName, False) IsNot Nothing Then dc.DataPropertyName = col.FieldName
                ' Only DateTime display formats reach the cells in this stub, while DevExpress
                ' also applies numeric and custom DisplayFormat settings.
                If col.DisplayFormat.FormatType = Global.DevExpress.Utils.FormatType.DateTime Then dc.DefaultCellStyle.Format = col.DisplayFormat.FormatString
                Columns.Add(dc)
            Next
            If DataSource IsNot Nothing Then
                Dim ds = DataSource
                DataSource = Nothing
                DataSource = ds
            End If
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If Columns.Count = 0 Then RebuildColumns()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Class GridColumnCollection
        Inherits List(Of GridColumn)
    End Class

    Public Class GridColumn
        Public Property FieldName As String = ""
        Public Property Caption As String = ""
        Public Property Name As String = ""
        ''' <summary>
        ''' Visible and VisibleIndex are independent here, so a column shows only with Visible =
        ''' True and VisibleIndex &gt;= 0; in DevExpress each of the two properties updates the
        ''' other.
        ''' </summary>
        Public Property Visible As Boolean
        Public Property VisibleIndex As Integer = -1
        Public Property Width As Integer
        Public ReadOnly Property DisplayFormat As New Global.DevExpress.Utils.FormatInfo()
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    Public Class BaseView
        Implements ISupportInitialize
        Public Property Name As String = ""
        Public Property GridControl As GridControl

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If GridControl IsNot Nothing AndAlso GridControl.MainView Is Me Then GridControl.RebuildColumns()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Class GridOptionsBehavior
        ''' <summary>
        ''' AllowAddRows and AllowDeleteRows are ignored in this stub, whose grid constructor always
        ''' turns off adding and deleting rows; in DevExpress they govern both.
        ''' </summary>
        Public Property AllowAddRows As Global.DevExpress.Utils.DefaultBoolean
        Public Property AllowDeleteRows As Global.DevExpress.Utils.DefaultBoolean
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class GridOptionsView
        Public Property ShowGroupPanel As Boolean = True
    End Class

    Public Class GridView
        Inherits BaseView
        Private focused As Integer = Integer.MinValue
        Public ReadOnly Property Columns As New GridColumnCollection()
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior()
        Public ReadOnly Property OptionsView As New GridOptionsView()
        ''' <summary>
        ''' Setting ActiveFilterCriteria or FindFilterText filters no rows in this stub, unlike
        ''' DevExpress, where both narrow the rows the view shows.
        ''' </summary>
        Public Property ActiveFilterCriteria As Global.DevExpress.Data.Filtering.CriteriaOperator
        Public Property FindFilterText As String = ""

        ''' <summary>The DataSource row at that index, or Nothing.</summary>
        Public Function GetRow(rowHandle As Integer) As Object
            If GridControl Is Nothing OrElse GridControl.DataSource Is Nothing Then Return Nothing
            Dim list = ListBindingHelper.GetList(GridControl.DataSource)
            Dim rows = TryCast(list, IList)
            If rows Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= rows.Count Then Return Nothing
            Return rows(rowHandle)
        End Function

        ''' <summary>The grid's current row index (Integer.MinValue when there is none).</summary>
        Public Property FocusedRowHandle As Integer
            Get
                If GridControl Is Nothing Then Return focused
                Return If(GridControl.CurrentRow Is Nothing, Integer.MinValue, GridControl.CurrentRow.Index)
            End Get
            Set(v As Integer)
                focused = v
                If GridControl Is Nothing OrElse v < 0 OrElse v >= GridControl.Rows.Count Then Return
                Dim cell = GridControl.Rows(v).Cells.Cast(Of DataGridViewCell)().FirstOrDefault(Function(c) c.Visible)
                If cell IsNot Nothing Then GridControl.CurrentCell = cell
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.BandedGrid
    Public Class AdvBandedGridView
        Inherits Global.DevExpress.XtraGrid.Views.Grid.GridView
    End Class
End Namespace
