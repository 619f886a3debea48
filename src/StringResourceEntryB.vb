''' <summary>
''' A sealed ProfileBase subclass whose only member passes the base constructor a fixed argument.
''' </summary>
Public NotInheritable Class StringResourceEntryB
    Inherits ProfileBase

    Public Sub New()
        MyBase.New("")
    End Sub

End Class
