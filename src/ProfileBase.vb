''' <summary>
''' Base of the settings profiles: each profile only names the settings section it reads.
''' </summary>
Public Class ProfileBase

    Protected ReadOnly SectionName As String

    Public Sub New(ByVal sectionName As String)
        Me.SectionName = sectionName
    End Sub

End Class
