' Stand-in for DevExpress WinForms (DevExpress.XtraEditors: forms, message box, buttons, labels and
' editors), written for this project from how its code uses these members. This is not DevExpress's code.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    Public Enum ScrollUIMode
        [Default]
        Touch
    End Enum

    ''' <summary>
    ''' DevExpress also has None. Here AutoSizeMode is only stored, so a Vertical label neither
    ''' wraps nor grows in height as DevExpress's does.
    ''' </summary>
    Public Enum LabelAutoSizeMode
        [Default]
        Horizontal
        Vertical
    End Enum

    ''' <summary>Process-wide settings: the values are kept, nothing else.</summary>
    Public NotInheritable Class WindowsFormsSettings
        Public Shared Property AllowPixelScrolling As DefaultBoolean
        Public Shared Property ScrollUIMode As ScrollUIMode
        Public Shared Property DefaultFont As Font
        Public Shared Property DefaultMenuFont As Font
        Public Shared Property TouchScaleFactor As Single = 1.0F
        Private Shared dpiAware As Boolean
        Public Shared Sub SetDPIAware()
            dpiAware = True
        End Sub
    End Class

    Public NotInheritable Class XtraMessageBox
        Public Shared Function Show(text As String) As DialogResult
            Return MessageBox.Show(text)
        End Function
        ''' <summary>
        ''' A plain Windows message box, not DevExpress's skinned dialog.
        ''' </summary>
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function
    End Class

    Public Class FormIconOptions
        Private ReadOnly owner As Form
        Friend Sub New(owner As Form)
            Me.owner = owner
        End Sub
        Public Property Icon As Icon
            Get
                Return owner.Icon
            End Get
            Set(value As Icon)
                If value IsNot Nothing Then owner.Icon = value
            End Set
        End Property
    End Class

    Public Class XtraForm
        Inherits Form
        Public ReadOnly Property IconOptions As FormIconOptions
        Public Sub New()
            IconOptions = New FormIconOptions(Me)
        End Sub
    End Class

    Public Class SimpleButtonImageOptions
        Private ReadOnly owner As ButtonBase
        Friend Sub New(owner As ButtonBase)
            Me.owner = owner
        End Sub
        Public Property Image As Image
            Get
                Return owner.Image
            End Get
            Set(value As Image)
                owner.Image = value
            End Set
        End Property
    End Class

    Public Class SimpleButton
        Inherits Button
        Public ReadOnly Property ImageOptions As SimpleButtonImageOptions
        ''' <summary>
        ''' StyleController, here and on the other editors, is only stored, and no appearance is
        ''' taken from it, unlike DevExpress.
        ''' </summary>
        Public Property StyleController As Object
        Public Sub New()
            ImageOptions = New SimpleButtonImageOptions(Me)
            ImageAlign = ContentAlignment.MiddleLeft
            TextImageRelation = TextImageRelation.ImageBeforeText
        End Sub
    End Class

    Public Class LabelControl
        Inherits Label
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public Property AutoSizeMode As LabelAutoSizeMode
        ''' <summary>
        ''' Only stored: HTML tags in Text appear literally, where DevExpress renders them as
        ''' formatting.
        ''' </summary>
        Public Property AllowHtmlString As Boolean
        Public Property StyleController As Object
        Public Sub New()
            Appearance.Owner = Me
        End Sub
    End Class

    ''' <summary>A text box with its buttons on the right; a click on a button raises ButtonClick.</summary>
    Public Class ButtonEdit
        Inherits Control
        Private ReadOnly box As New TextBox() With {.Dock = DockStyle.Fill}
        Private ReadOnly repo As RepositoryItemButtonEdit
        Private value As Object
        Private settingValue As Boolean
        Public Property StyleController As Object
        Public Event ButtonClick(sender As Object, e As ButtonPressedEventArgs)

        Public Sub New()
            Me.New(New RepositoryItemButtonEdit())
        End Sub

        Protected Sub New(properties As RepositoryItemButtonEdit)
            repo = properties
            repo.Owner = Me
            Controls.Add(box)
            AddHandler box.TextChanged, Sub(s, e)
                                            If Not settingValue Then value = box.Text
                                            OnTextChanged(e)
                                        End Sub
        End Sub

        Public ReadOnly Property Properties As RepositoryItemButtonEdit
            Get
                Return repo
            End Get
        End Property

        Public Overrides Property Text As String
            Get
                Return box.Text
            End Get
            Set(v As String)
                box.Text = v
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return value
            End Get
            Set(v As Object)
                value = v
                settingValue = True
                box.Text = If(v Is Nothing, "", v.ToString())
                settingValue = False
            End Set
        End Property

        Friend Sub ApplyProperties()
            ' HideTextEditor only makes the box read-only, while DevExpress hides the text area
            ' itself.
            box.ReadOnly = repo.TextEditStyle = TextEditStyles.HideTextEditor
            For i = Controls.Count - 1 To 0 Step -1
                If Controls(i) IsNot box Then Controls(i).Dispose()
            Next
            For Each eb In repo.Buttons
                If Not eb.Visible Then Continue For
                Dim b As New Button() With {.Dock = DockStyle.Right, .Width = If(eb.Width > 0, eb.Width, 24), .Enabled = eb.Enabled, .TabStop = False,
                    .Text = If(String.IsNullOrEmpty(eb.Caption), If(eb.Kind = ButtonPredefines.Combo, "v", "..."), eb.Caption)}
                Dim captured = eb
                AddHandler b.Click, Sub(s, e) RaiseEvent ButtonClick(Me, New ButtonPressedEventArgs(captured))
                Controls.Add(b)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The popup and look-up editors have no drop-down: their Combo button only raises ButtonClick,
    ''' where DevExpress opens the popup.
    ''' </summary>
    Public Class PopupBaseEdit
        Inherits ButtonEdit
        Public Sub New()
            MyBase.New(New RepositoryItemPopupBase())
        End Sub
        Protected Sub New(properties As RepositoryItemPopupBase)
            MyBase.New(properties)
        End Sub
        Public Shadows ReadOnly Property Properties As RepositoryItemPopupBase
            Get
                Return CType(MyBase.Properties, RepositoryItemPopupBase)
            End Get
        End Property
    End Class

    Public Class GridLookUpEdit
        Inherits PopupBaseEdit
        Public Sub New()
            MyBase.New(New RepositoryItemGridLookUpEdit())
        End Sub
        Public Shadows ReadOnly Property Properties As RepositoryItemGridLookUpEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemGridLookUpEdit)
            End Get
        End Property
    End Class

    Public Class LookUpEdit
        Inherits PopupBaseEdit
        Public Sub New()
            MyBase.New(New RepositoryItemLookUpEdit())
        End Sub
        Public Shadows ReadOnly Property Properties As RepositoryItemLookUpEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemLookUpEdit)
            End Get
        End Property
    End Class

    ''' <summary>A time picker; EditValue takes a Date or a TimeSpan (today at that time) and gives a Date.</summary>
    Public Class TimeEdit
        Inherits DateTimePicker
        Public ReadOnly Property Properties As New RepositoryItemTimeEdit()
        Public Property StyleController As Object
        Public Sub New()
            Format = DateTimePickerFormat.Time
            ShowUpDown = True
            Properties.Owner = Me
        End Sub
        Public Property EditValue As Object
            Get
                Return Value
            End Get
            Set(v As Object)
                ' Nothing or DBNull leaves the previous time in place, where a DevExpress TimeEdit
                ' would be cleared.
                If TypeOf v Is TimeSpan Then
                    Value = Date.Today.Add(CType(v, TimeSpan))
                ElseIf v IsNot Nothing AndAlso Not IsDBNull(v) Then
                    Value = CDate(v)
                End If
            End Set
        End Property
        Public Property Time As Date
            Get
                Return Value
            End Get
            Set(v As Date)
                Value = v
            End Set
        End Property
    End Class

    ''' <summary>A check box whose text is OnText/OffText; Toggled is raised when IsOn changes.</summary>
    Public Class ToggleSwitch
        Inherits CheckBox
        Public ReadOnly Property Properties As New RepositoryItemToggleSwitch()
        Public Property StyleController As Object
        Public Event Toggled As EventHandler
        Public Sub New()
            ' Setting the owner does not call UpdateText, so Text stays empty until IsOn changes
            ' or OnText or OffText is set. DevExpress shows the off text from the start.
            Properties.Owner = Me
        End Sub
        Public Property IsOn As Boolean
            Get
                Return Checked
            End Get
            Set(v As Boolean)
                Checked = v
            End Set
        End Property
        Friend Sub UpdateText()
            Text = If(Checked, Properties.OnText, Properties.OffText)
        End Sub
        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            MyBase.OnCheckedChanged(e)
            UpdateText()
            RaiseEvent Toggled(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ProgressBarControl
        Inherits ProgressBar
        Public ReadOnly Property Properties As New RepositoryItemProgressBar()
        Public Property StyleController As Object
        ''' <summary>
        ''' Only stored: no progress appears on the taskbar button, unlike DevExpress.
        ''' </summary>
        Public Property ShowProgressInTaskBar As Boolean
        Public Sub New()
            Properties.Owner = Me
        End Sub
        Public Property EditValue As Object
            Get
                Return Value
            End Get
            Set(v As Object)
                Dim n As Integer = If(v Is Nothing OrElse IsDBNull(v), 0, CInt(v))
                Value = Math.Max(Minimum, Math.Min(Maximum, n))
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    Public Enum TimeEditStyle
        [Default]
        TouchUI
    End Enum

    Public Class RepositoryItem
        Implements ISupportInitialize
        Public ReadOnly Property Appearance As New AppearanceObject()
        Private ownerControl As Control
        Friend Property Owner As Control
            Get
                Return ownerControl
            End Get
            Set(v As Control)
                ownerControl = v : Appearance.Owner = v
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class EditorButtonCollection
        Inherits List(Of EditorButton)
        Private ReadOnly owner As RepositoryItemButtonEdit
        Friend Sub New(owner As RepositoryItemButtonEdit)
            Me.owner = owner
        End Sub
        ''' <summary>
        ''' Only AddRange refreshes the editor. Add and the other inherited List members change the
        ''' list without rebuilding the buttons, whereas DevExpress updates on any change.
        ''' </summary>
        Public Shadows Sub AddRange(buttons As EditorButton())
            MyBase.AddRange(buttons)
            owner.Changed()
        End Sub
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItem
        Private style As TextEditStyles
        Public ReadOnly Property Buttons As EditorButtonCollection
        Public Sub New()
            Buttons = New EditorButtonCollection(Me)
        End Sub
        Public Property TextEditStyle As TextEditStyles
            Get
                Return style
            End Get
            Set(v As TextEditStyles)
                style = v : Changed()
            End Set
        End Property
        Friend Sub Changed()
            Dim edit = TryCast(Owner, ButtonEdit)
            If edit IsNot Nothing Then edit.ApplyProperties()
        End Sub
    End Class

    Public Class RepositoryItemTimeEdit
        Inherits RepositoryItemButtonEdit
        Public Property TimeEditStyle As TimeEditStyle
        Public Property ValidateOnEnterKey As Boolean
    End Class

    Public Class RepositoryItemPopupBase
        Inherits RepositoryItemButtonEdit
        Public Property PopupFormSize As Size
    End Class

    ''' <summary>
    ''' The program gives its look-up editors no data source, so no key finds a row.
    ''' </summary>
    Public Class RepositoryItemGridLookUpEdit
        Inherits RepositoryItemPopupBase
        Public Function GetRowByKeyValue(keyValue As Object) As Object
            Return Nothing
        End Function
    End Class

    Public Class RepositoryItemLookUpEdit
        Inherits RepositoryItemPopupBase
        Public Function GetDataSourceRowByKeyValue(keyValue As Object) As Object
            Return Nothing
        End Function
    End Class

    Public Class RepositoryItemToggleSwitch
        Inherits RepositoryItem
        Private onT As String = "On", offT As String = "Off"
        Public Property OnText As String
            Get
                Return onT
            End Get
            Set(v As String)
                onT = v : Refresh()
            End Set
        End Property
        Public Property OffText As String
            Get
                Return offT
            End Get
            Set(v As String)
                offT = v : Refresh()
            End Set
        End Property
        Private Sub Refresh()
            Dim t = TryCast(Owner, ToggleSwitch)
            If t IsNot Nothing Then t.UpdateText()
        End Sub
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem
        Private viewStyle As ProgressViewStyle
        ''' <summary>
        ''' PercentView and ShowTitle are only stored, so the bar shows no text, where DevExpress
        ''' draws the value or percentage.
        ''' </summary>
        Public Property PercentView As Boolean
        Public Property ShowTitle As Boolean
        Private ReadOnly Property Bar As ProgressBar
            Get
                Return CType(Owner, ProgressBar)
            End Get
        End Property
        ''' <summary>
        ''' Maximum and Step live on the owning bar, so using them before an owner is set fails with
        ''' a null reference. DevExpress keeps them in the item itself.
        ''' </summary>
        Public Property Maximum As Integer
            Get
                Return Bar.Maximum
            End Get
            Set(v As Integer)
                Bar.Maximum = v
            End Set
        End Property
        Public Property [Step] As Integer
            Get
                Return Bar.Step
            End Get
            Set(v As Integer)
                Bar.Step = v
            End Set
        End Property
        Public Property ProgressViewStyle As ProgressViewStyle
            Get
                Return viewStyle
            End Get
            Set(v As ProgressViewStyle)
                viewStyle = v
                Bar.Style = If(v = ProgressViewStyle.Broken, ProgressBarStyle.Blocks, ProgressBarStyle.Continuous)
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum ButtonPredefines
        Glyph
        Combo
    End Enum

    Public Enum TextEditStyles
        Standard
        HideTextEditor
    End Enum

    Public Enum ProgressViewStyle
        Solid
        Broken
    End Enum

    Public Class EditorButtonImageOptions
        Public Property SvgImage As DevExpress.Utils.Svg.SvgImage
        Public Property SvgImageSize As Size
    End Class

    Public Class EditorButton
        Public ReadOnly Property Kind As ButtonPredefines
        Public ReadOnly Property Caption As String = ""
        Public ReadOnly Property Width As Integer = -1
        Public ReadOnly Property Enabled As Boolean = True
        Public ReadOnly Property Visible As Boolean = True
        Public ReadOnly Property ImageOptions As New EditorButtonImageOptions()

        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub

        ''' <summary>
        ''' isDefaultButton, shortcut, the four appearances, toolTip, tag, superTip and
        ''' toolTipAnchor are ignored here, while DevExpress keeps and uses them.
        ''' </summary>
        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean, isDefaultButton As Boolean,
                       imageOptions As EditorButtonImageOptions, shortcut As KeyShortcut, appearance As AppearanceObject, appearanceHovered As AppearanceObject,
                       appearancePressed As AppearanceObject, appearanceDisabled As AppearanceObject, toolTip As String, tag As Object, superTip As Object,
                       toolTipAnchor As ToolTipAnchor)
            Me.Kind = kind
            Me.Caption = If(caption, "")
            Me.Width = width
            Me.Enabled = enabled
            Me.Visible = visible
            If imageOptions IsNot Nothing Then Me.ImageOptions = imageOptions
        End Sub
    End Class

    Public Class ButtonPressedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Button As EditorButton
        Public Sub New(button As EditorButton)
            Me.Button = button
        End Sub
    End Class

    Public Class ConvertEditValueEventArgs
        Inherits EventArgs
        Public Property Value As Object
        Public Property Handled As Boolean
        Public Sub New(value As Object)
            Me.Value = value
        End Sub
    End Class

End Namespace
