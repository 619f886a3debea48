' Stand-in for DevExpress WinForms (DevExpress.Utils, Skins, UserSkins, LookAndFeel), written for this
' project from how its code uses these members. This is not DevExpress's code.
Imports System.ComponentModel

Namespace DevExpress.Utils

    ''' <summary>
    ''' The values differ from DevExpress, where True is 0, False 1 and Default 2. Here Default is
    ''' 0, so an unset field or a stored number means Default, not True.
    ''' </summary>
    Public Enum DefaultBoolean
        [Default]
        [True]
        [False]
    End Enum

    ''' <summary>
    ''' Only Default and Center exist here. DevExpress also has Near and Far, so its Center has a
    ''' different number.
    ''' </summary>
    Public Enum HorzAlignment
        [Default]
        Center
    End Enum

    Public Enum VertAlignment
        [Default]
        Center
    End Enum

    Public Enum WordWrap
        [Default]
        Wrap
    End Enum

    Public Enum Locations
        [Default]
        Left
    End Enum

    Public Enum FormatType
        None
        DateTime
    End Enum

    Public Enum ToolTipAnchor
        [Default]
    End Enum

    Public Class KeyShortcut
        Public ReadOnly Property Key As Keys
        Public Sub New(key As Keys)
            Me.Key = key
        End Sub
    End Class

    Public Class FormatInfo
        Public Property FormatString As String = ""
        Public Property FormatType As FormatType
    End Class

    Public Class AppearanceOptions
        Public Property UseFont As Boolean
        Public Property UseTextOptions As Boolean
    End Class

    Public Class TextOptions
        Private ReadOnly owner As AppearanceObject
        Private h As HorzAlignment, v As VertAlignment, w As WordWrap
        Friend Sub New(owner As AppearanceObject)
            Me.owner = owner
        End Sub
        Public Property HAlignment As HorzAlignment
            Get
                Return h
            End Get
            Set(value As HorzAlignment)
                h = value : owner.Apply()
            End Set
        End Property
        Public Property VAlignment As VertAlignment
            Get
                Return v
            End Get
            Set(value As VertAlignment)
                v = value : owner.Apply()
            End Set
        End Property
        ''' <summary>
        ''' Kept, but Apply never reads it, so wrapping does not change here as it does in
        ''' DevExpress.
        ''' </summary>
        Public Property WordWrap As WordWrap
            Get
                Return w
            End Get
            Set(value As WordWrap)
                w = value : owner.Apply()
            End Set
        End Property
    End Class

    ''' <summary>Font delta and text options; applied to the owning control when there is one.</summary>
    Public Class AppearanceObject
        Private sizeDelta As Integer
        Private styleDelta As FontStyle = FontStyle.Regular
        Private baseFont As Font
        Private ownerControl As Control
        Public ReadOnly Property Options As New AppearanceOptions()
        Public ReadOnly Property TextOptions As TextOptions

        Public Sub New()
            TextOptions = New TextOptions(Me)
        End Sub

        Friend Property Owner As Control
            Get
                Return ownerControl
            End Get
            Set(value As Control)
                ownerControl = value : baseFont = Nothing : Apply()
            End Set
        End Property

        Public Property FontSizeDelta As Integer
            Get
                Return sizeDelta
            End Get
            Set(value As Integer)
                sizeDelta = value : Apply()
            End Set
        End Property

        Public Property FontStyleDelta As FontStyle
            Get
                Return styleDelta
            End Get
            Set(value As FontStyle)
                styleDelta = value : Apply()
            End Set
        End Property

        Friend Sub Apply()
            If ownerControl Is Nothing Then Return
            ' Setting both deltas back to zero and Regular skips this branch and leaves the
            ' changed font in place, where DevExpress goes back to the base font.
            If sizeDelta <> 0 OrElse styleDelta <> FontStyle.Regular Then
                If baseFont Is Nothing Then baseFont = ownerControl.Font
                ownerControl.Font = New Font(baseFont.FontFamily, Math.Max(1.0F, baseFont.Size + sizeDelta), baseFont.Style Or styleDelta)
            End If
            Dim lbl = TryCast(ownerControl, Label)
            If lbl IsNot Nothing AndAlso (TextOptions.HAlignment = HorzAlignment.Center OrElse TextOptions.VAlignment = VertAlignment.Center) Then
                Dim hc = TextOptions.HAlignment = HorzAlignment.Center, vc = TextOptions.VAlignment = VertAlignment.Center
                lbl.TextAlign = If(vc, If(hc, ContentAlignment.MiddleCenter, ContentAlignment.MiddleLeft), If(hc, ContentAlignment.TopCenter, ContentAlignment.TopLeft))
            End If
        End Sub
    End Class

    Public Class SerializableAppearanceObject
        Inherits AppearanceObject
    End Class

    Public NotInheritable Class ResourceImageHelperCore
        ''' <summary>Icon from the assembly's manifest resource of that name; Nothing if absent.</summary>
        Public Shared Function CreateIconFromResourcesEx(name As String, asm As System.Reflection.Assembly) As Icon
            Using s = asm.GetManifestResourceStream(name)
                If s Is Nothing Then Return Nothing
                Dim ms As New IO.MemoryStream()
                s.CopyTo(ms)
                ms.Position = 0
                Return New Icon(ms)
            End Using
        End Function
    End Class

End Namespace

Namespace DevExpress.Utils.Svg
    Public Class SvgImage
        Public Sub New()
        End Sub
    End Class
End Namespace

Namespace DevExpress.Utils.Taskbar.Core
    Public Enum TaskbarButtonProgressMode
        NoProgress
        Normal
    End Enum
End Namespace

Namespace DevExpress.Utils.Taskbar
    ''' <summary>Keeps the values only; the real taskbar belongs to the host.</summary>
    Public Class TaskbarAssistant
        Inherits Component
        Public Property ParentControl As Control
        Public Property ProgressCurrentValue As Integer
        Public Property ProgressMaximumValue As Integer
        Public Property ProgressMode As Core.TaskbarButtonProgressMode
    End Class
End Namespace

Namespace DevExpress.Skins
    Public NotInheritable Class SkinManager
        Private Shared formSkins As Boolean
        Public Shared Sub EnableFormSkins()
            formSkins = True
        End Sub
    End Class
End Namespace

Namespace DevExpress.UserSkins
    Public NotInheritable Class BonusSkins
        Private Shared registered As Boolean
        Public Shared Sub Register()
            registered = True
        End Sub
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    ''' <summary>Keeps the chosen skin name; nothing is drawn differently.</summary>
    Public Class UserLookAndFeel
        Public Shared ReadOnly Property [Default] As New UserLookAndFeel()
        Private chosenSkin As String = ""
        Public Sub SetSkinStyle(skinName As String)
            chosenSkin = skinName
        End Sub
    End Class
End Namespace
