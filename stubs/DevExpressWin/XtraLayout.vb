' Stand-in for DevExpress WinForms (DevExpress.XtraLayout: LayoutControl and its items), written for this
' project from how its designer files use these members. This is not DevExpress's code.
Imports System.ComponentModel

Namespace DevExpress.XtraLayout.Utils
    ''' <summary>
    ''' DevExpress's LayoutVisibility also has OnlyInCustomization and OnlyInRuntime, but this stub
    ''' knows only Always and Never.
    ''' </summary>
    Public Enum LayoutVisibility
        Always
        Never
    End Enum

    ''' <summary>Item padding, in the order left, right, top, bottom.</summary>
    Public Structure Padding
        Public Left As Integer, Right As Integer, Top As Integer, Bottom As Integer
        Public Sub New(left As Integer, right As Integer, top As Integer, bottom As Integer)
            Me.Left = left : Me.Right = right : Me.Top = top : Me.Bottom = bottom
        End Sub
    End Structure
End Namespace

Namespace DevExpress.XtraLayout

    Public Enum SizeConstraintsType
        [Default]
        Custom
    End Enum

    Public Class OptionsCustomizationForm
        Public Property DesignTimeCustomizationFormPositionAndSize As Rectangle
    End Class

    Public Class LayoutOptionsView
        Public Property HighlightFocusedItem As Boolean
    End Class

    Public Class LayoutItemCollection
        Inherits List(Of BaseLayoutItem)
    End Class

    Public Class BaseLayoutItem
        Implements ISupportInitialize
        Private vis As Utils.LayoutVisibility
        Friend Layout As LayoutControl
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property TextVisible As Boolean = True
        Public Property TextSize As Size
        ''' <summary>
        ''' TextLocation is ignored in this stub: a caption goes left of its control when there is
        ''' room, else above it. DevExpress puts the caption on the side TextLocation names.
        ''' </summary>
        Public Property TextLocation As Global.DevExpress.Utils.Locations
        Public Property TextToControlDistance As Integer = 5
        Public Property CustomizationFormText As String = ""
        Public Property Location As Point
        Public Property Size As Size
        ''' <summary>
        ''' MinSize and SizeConstraintsType have no effect in this stub, so items keep the sizes the
        ''' designer gave their controls; DevExpress enforces these constraints when it lays out
        ''' items.
        ''' </summary>
        Public Property MinSize As Size
        Public Property SizeConstraintsType As SizeConstraintsType
        Public Property Padding As New Utils.Padding(2, 2, 2, 2)
        Public Property AllowHotTrack As Boolean = True
        ''' <summary>
        ''' Captions here are plain Labels, so HTML tags show as literal text even when
        ''' AllowHtmlStringInCaption is True, unlike DevExpress, which renders them.
        ''' </summary>
        Public Property AllowHtmlStringInCaption As Boolean
        Public ReadOnly Property AppearanceItemCaption As New Global.DevExpress.Utils.AppearanceObject()

        ''' <summary>Never hides the item's controls (and, for a group, those of all its items); Always shows them again.</summary>
        Public Property Visibility As Utils.LayoutVisibility
            Get
                Return vis
            End Get
            Set(v As Utils.LayoutVisibility)
                vis = v
                ' A hidden item here only hides its controls and leaves a gap, whereas in
                ' DevExpress the layout rearranges so the remaining items take the freed space.
                If Layout IsNot Nothing Then Layout.ApplyVisibility(Me)
            End Set
        End Property

        Friend Property ParentItem As BaseLayoutItem

        Friend Function IsShown() As Boolean
            Dim it As BaseLayoutItem = Me
            While it IsNot Nothing
                If it.vis = Utils.LayoutVisibility.Never Then Return False
                it = it.ParentItem
            End While
            Return True
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class LayoutControlItem
        Inherits BaseLayoutItem
        Public Property Control As Control
        Friend Caption As Label
    End Class

    Public Class EmptySpaceItem
        Inherits BaseLayoutItem
    End Class

    Public Class SimpleLabelItem
        Inherits BaseLayoutItem
        Friend Caption As Label
    End Class

    Public Class LayoutControlGroup
        Inherits BaseLayoutItem
        Public ReadOnly Property Items As New LayoutItemCollection()
        Public Property EnableIndentsWithoutBorders As Global.DevExpress.Utils.DefaultBoolean
        ''' <summary>
        ''' No border or caption is drawn for a nested LayoutControlGroup in this stub, whatever
        ''' GroupBordersVisible says, while DevExpress draws them when it is True.
        ''' </summary>
        Public Property GroupBordersVisible As Boolean = True
        Friend Page As TabPage
    End Class

    ''' <summary>Shown as a TabControl with one TabPage per group (page text = group Text).</summary>
    Public Class TabbedControlGroup
        Inherits BaseLayoutItem
        Public ReadOnly Property TabPages As New LayoutItemCollection()
        Friend selected As LayoutControlGroup
        Friend Tabs As TabControl

        Public Property SelectedTabPage As LayoutControlGroup
            Get
                If Tabs IsNot Nothing AndAlso Tabs.SelectedTab IsNot Nothing Then Return CType(Tabs.SelectedTab.Tag, LayoutControlGroup)
                Return selected
            End Get
            Set(v As LayoutControlGroup)
                selected = v
                If Tabs IsNot Nothing AndAlso v IsNot Nothing AndAlso v.Page IsNot Nothing Then Tabs.SelectedTab = v.Page
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A panel holding the item controls where the designer placed them. On EndInit (or when its handle is
    ''' created) it walks Root: item captions become Labels left of their controls, SimpleLabelItems become
    ''' Labels, a TabbedControlGroup becomes a TabControl whose pages receive their items' controls, and
    ''' groups set to Never have their controls hidden.
    ''' </summary>
    Public Class LayoutControl
        Inherits Panel
        Implements ISupportInitialize
        Private built As Boolean
        Public Property Root As LayoutControlGroup
        Public Property AllowCustomization As Boolean = True
        Public ReadOnly Property OptionsCustomizationForm As New OptionsCustomizationForm()
        Public ReadOnly Property OptionsView As New LayoutOptionsView()

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            BuildLayout()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            BuildLayout()
            MyBase.OnHandleCreated(e)
        End Sub

        Private Sub BuildLayout()
            If built OrElse Root Is Nothing Then Return
            built = True
            SuspendLayout()
            Root.Layout = Me
            ' Items keep the positions the designer gave their controls and never move or resize
            ' with the panel in this stub, while DevExpress arranges and resizes items itself.
            Place(Root, Me, Point.Empty, New Point(10, 10))
            ApplyVisibility(Root)
            ResumeLayout(False)
        End Sub

        ' Top-left of a group's item area in LayoutControl coordinates, found from one of its controls.
        Private Shared Function Origin(group As LayoutControlGroup, fallback As Point) As Point
            For Each it In group.Items
                Dim ci = TryCast(it, LayoutControlItem)
                If ci IsNot Nothing AndAlso ci.Control IsNot Nothing Then
                    Return New Point(ci.Control.Left - ci.Location.X - ci.Padding.Left, ci.Control.Top - ci.Location.Y - ci.Padding.Top)
                End If
            Next
            Return fallback
        End Function

        ' shift = position of container's top-left in LayoutControl coordinates.
        Private Sub Place(group As LayoutControlGroup, container As Control, shift As Point, fallback As Point)
            Dim org = Origin(group, fallback)
            For Each it In group.Items
                it.Layout = Me
                it.ParentItem = group
                If TypeOf it Is LayoutControlItem Then
                    Dim ci = CType(it, LayoutControlItem)
                    If ci.Control Is Nothing Then Continue For
                    If container IsNot Me Then
                        ci.Control.Location = New Point(ci.Control.Left - shift.X, ci.Control.Top - shift.Y)
                        container.Controls.Add(ci.Control)
                    End If
                    If ci.TextVisible AndAlso Not String.IsNullOrEmpty(ci.Text) Then
                        Dim w = If(ci.TextSize.Width > 0, ci.TextSize.Width, TextRenderer.MeasureText(ci.Text, Font).Width)
                        Dim h = Math.Max(ci.TextSize.Height, 13) + 2
                        Dim x = ci.Control.Left - w - ci.TextToControlDistance
                        ' Left of the control when there is room, else above it, else not at all.
                        If x >= 0 Then
                            ci.Caption = New Label() With {.Text = ci.Text, .AutoSize = False, .Size = New Size(w, h)}
                            ci.Caption.Location = New Point(x, ci.Control.Top + Math.Max(0, (ci.Control.Height - h) \ 2))
                        ElseIf ci.Control.Top - h >= 0 Then
                            ci.Caption = New Label() With {.Text = ci.Text, .AutoSize = False, .Size = New Size(w, h), .Location = New Point(ci.Control.Left, ci.Control.Top - h)}
                        End If
                        If ci.Caption IsNot Nothing Then container.Controls.Add(ci.Caption)
                    End If
                ElseIf TypeOf it Is SimpleLabelItem Then
                    Dim si = CType(it, SimpleLabelItem)
                    si.Caption = New Label() With {.Text = si.Text, .AutoSize = si.TextSize.Width <= 0,
                        .Location = New Point(org.X + si.Location.X + si.Padding.Left - shift.X, org.Y + si.Location.Y + si.Padding.Top - shift.Y)}
                    If Not si.Caption.AutoSize Then si.Caption.Size = New Size(si.TextSize.Width, si.TextSize.Height + 2)
                    container.Controls.Add(si.Caption)
                ElseIf TypeOf it Is TabbedControlGroup Then
                    Dim tg = CType(it, TabbedControlGroup)
                    Dim tc As New TabControl() With {.Location = New Point(org.X + tg.Location.X - shift.X, org.Y + tg.Location.Y - shift.Y), .Size = tg.Size}
                    container.Controls.Add(tc)
                    tc.BringToFront()
                    ' Page content starts about 8 px right of and 23 px below the tab control's top-left.
                    Dim pageShift = New Point(shift.X + tc.Left + 8, shift.Y + tc.Top + 23)
                    For Each pg In tg.TabPages
                        Dim g = TryCast(pg, LayoutControlGroup)
                        If g Is Nothing Then Continue For
                        g.Layout = Me
                        g.ParentItem = tg
                        g.Page = New TabPage(g.Text) With {.Tag = g}
                        tc.TabPages.Add(g.Page)
                        Place(g, g.Page, pageShift, New Point(org.X + tg.Location.X + 12, org.Y + tg.Location.Y + 35))
                    Next
                    tg.Tabs = tc
                    tg.SelectedTabPage = tg.selected
                ElseIf TypeOf it Is LayoutControlGroup Then
                    Dim g = CType(it, LayoutControlGroup)
                    Place(g, container, shift, New Point(org.X + g.Location.X, org.Y + g.Location.Y))
                End If
            Next
        End Sub

        Friend Sub ApplyVisibility(item As BaseLayoutItem)
            If Not built Then Return
            Dim shown = item.IsShown()
            If TypeOf item Is LayoutControlItem Then
                Dim ci = CType(item, LayoutControlItem)
                If ci.Control IsNot Nothing Then ci.Control.Visible = shown
                If ci.Caption IsNot Nothing Then ci.Caption.Visible = shown
            ElseIf TypeOf item Is SimpleLabelItem Then
                Dim si = CType(item, SimpleLabelItem)
                If si.Caption IsNot Nothing Then si.Caption.Visible = shown
            ElseIf TypeOf item Is TabbedControlGroup Then
                Dim tg = CType(item, TabbedControlGroup)
                If tg.Tabs IsNot Nothing Then tg.Tabs.Visible = shown
                For Each pg In tg.TabPages
                    ApplyVisibility(pg)
                Next
            ElseIf TypeOf item Is LayoutControlGroup Then
                For Each it In CType(item, LayoutControlGroup).Items
                    ApplyVisibility(it)
                Next
            End If
        End Sub
    End Class

End Namespace
