''' <summary>
''' Each key class only passes a resource string to ProfileBase; two classes with the same number
''' would pass the same name.
''' </summary>
Public NotInheritable Class LocalizedTextKey
    Inherits ProfileBase
    ''' <summary>
    ''' With no parameters, a caller can't choose the name; this class alone fixes it.
    ''' </summary>
    Public Sub New()
        ' GetString runs on every construction, so each new instance looks the name up again.
        MyBase.New(StringResources.GetString(-393313922))
    End Sub
End Class

''' <summary>
''' NotInheritable stops a subclass from passing a different name under this type.
''' </summary>
Public NotInheritable Class ConfigKeyName
    Inherits ProfileBase
    Public Sub New()
        MyBase.New(StringResources.GetString(-393314042))
    End Sub
End Class

Public NotInheritable Class ThemeSettingKey
    Inherits ProfileBase
    Public Sub New()
        MyBase.New(StringResources.GetString(-393312334))
    End Sub
End Class

Public NotInheritable Class FormatSettingKey
    Inherits ProfileBase
    Public Sub New()
        MyBase.New(StringResources.GetString(-393312008))
    End Sub
End Class

Public NotInheritable Class DisplayKeyName
    Inherits ProfileBase
    Public Sub New()
        MyBase.New(StringResources.GetString(-393313709))
    End Sub
End Class

Public NotInheritable Class ExportKeyName
    Inherits ProfileBase
    Public Sub New()
        MyBase.New(StringResources.GetString(-393311573))
    End Sub
End Class

Public NotInheritable Class CacheKeyName
    Inherits ProfileBase
    Public Sub New()
        ' The integer alone decides which name this key gets.
        MyBase.New(StringResources.GetString(-393310794))
    End Sub
End Class
