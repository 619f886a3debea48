' Each settings class passes a fixed resource section name to ProfileBase. ExtendedSettings goes
' through ExtendedSettingsBase, which offers a default name or a caller-given one.
#Region "Configurazioni"
Public NotInheritable Class PrimarySettings
    Inherits ProfileBase

    Public Sub New()
        MyBase.New(StringResources.GetString(-393312212))
    End Sub
End Class

Public NotInheritable Class SecondarySettings
    Inherits ProfileBase

    Public Sub New()
        MyBase.New(StringResources.GetString(-393307251))
    End Sub
End Class

Public NotInheritable Class ExtendedSettings
    Inherits ExtendedSettingsBase

    Public Sub New()
        MyBase.New(StringResources.GetString(-393310305))
    End Sub
End Class

Public NotInheritable Class BasicSettings
    Inherits ProfileBase

    Public Sub New()
        MyBase.New(StringResources.GetString(-393313257))
    End Sub
End Class

Public Class ExtendedSettingsBase
    Inherits ProfileBase

    Public Sub New()
        MyBase.New(StringResources.GetString(-393310281))
    End Sub

    ''' <summary>
    ''' Lets subclasses such as ExtendedSettings replace the default name.
    ''' </summary>
    Public Sub New(sectionName As String)
        MyBase.New(sectionName)
    End Sub
End Class

#End Region
