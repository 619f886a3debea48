''' <summary>
''' The status passed to StatusChangedHandler.
''' </summary>
Public Class StatusInfo
End Class
