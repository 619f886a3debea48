' Stand-in for DevExpress WinForms (DevExpress.XtraBars.Alerter: AlertControl), written for this project
' from how its code uses these members. This is not DevExpress's code.
Imports System.ComponentModel

Namespace DevExpress.XtraBars.Alerter

    Public Class AlertInfo
        Public Property Caption As String
        Public Property Text As String
        Public Property Image As Image
        Public Sub New(caption As String, text As String, image As Image)
            Me.Caption = caption : Me.Text = text : Me.Image = image
        End Sub
    End Class

    Public Class AlertButton
        Friend IsDown As Boolean
        Public Sub SetDown(down As Boolean)
            IsDown = down
        End Sub
    End Class

    Public Class AlertButtonCollection
        Public ReadOnly Property PinButton As New AlertButton()
    End Class

    Public Class AlertFormLoadEventArgs
        Inherits EventArgs
        Public ReadOnly Property AlertForm As Form
        Public ReadOnly Property Buttons As New AlertButtonCollection()
        Public Sub New(alertForm As Form)
            Me.AlertForm = alertForm
        End Sub
    End Class

    Public Delegate Sub AlertFormLoadEventHandler(sender As Object, e As AlertFormLoadEventArgs)

    ''' <summary>
    ''' Show opens a small non-modal TopMost window (no taskbar button) at the bottom-right of the screen;
    ''' it closes by itself after 5 seconds unless the pin button was set down in FormLoad.
    ''' </summary>
    Public Class AlertControl
        Inherits Component
        Public Property AllowHtmlText As Boolean
        Public Event FormLoad As AlertFormLoadEventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub Show(owner As Form, info As AlertInfo)
            Dim text = If(info.Text, "")
            ' Tags are stripped, not rendered: DevExpress draws the HTML formatting, while this
            ' stub shows plain text.
            If AllowHtmlText Then text = System.Text.RegularExpressions.Regex.Replace(text, "<[^>]+>", "")
            Dim f As New AlertWindow() With {.Text = If(info.Caption, "")}
            Dim pic As New PictureBox() With {.Image = info.Image, .SizeMode = PictureBoxSizeMode.Zoom, .Bounds = New Rectangle(8, 8, 48, 48)}
            Dim cap As New Label() With {.Text = If(info.Caption, ""), .Font = New Font(f.Font, FontStyle.Bold), .Bounds = New Rectangle(64, 8, 260, 18)}
            Dim body As New Label() With {.Text = text, .Bounds = New Rectangle(64, 28, 260, 60)}
            f.Controls.AddRange(New Control() {pic, cap, body})
            Dim args As New AlertFormLoadEventArgs(f)
            RaiseEvent FormLoad(Me, args)
            Dim area = If(owner IsNot Nothing, Screen.FromControl(owner), Screen.PrimaryScreen).WorkingArea
            Dim open = Application.OpenForms.OfType(Of AlertWindow)().Count()
            f.Location = New Point(area.Right - f.Width - 8, area.Bottom - (f.Height + 8) * (open + 1))
            ' No pin button is shown, so only FormLoad handlers can keep the window open. In
            ' DevExpress the user can pin it too.
            If Not args.Buttons.PinButton.IsDown Then
                Dim t As New Timer() With {.Interval = 5000}
                AddHandler t.Tick, Sub(s, e)
                                       t.Dispose()
                                       f.Close()
                                   End Sub
                AddHandler f.FormClosed, Sub(s, e) t.Dispose()
                t.Start()
            End If
            f.Show()
        End Sub

        Private Class AlertWindow
            Inherits Form
            Public Sub New()
                FormBorderStyle = FormBorderStyle.FixedToolWindow
                ShowInTaskbar = False
                TopMost = True
                StartPosition = FormStartPosition.Manual
                ClientSize = New Size(332, 96)
            End Sub
            Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
                Get
                    Return True
                End Get
            End Property
        End Class
    End Class

End Namespace
