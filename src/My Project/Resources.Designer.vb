Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  Strongly typed access to the strings in Resources.resx.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("synoTro.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Db_PASSWORD() As String
            Get
                Return ResourceManager.GetString("Db_PASSWORD")
            End Get
        End Property

        Friend ReadOnly Property Db_MAIN_FOLDER_NAME() As String
            Get
                Return ResourceManager.GetString("Db_MAIN_FOLDER_NAME")
            End Get
        End Property

        Friend ReadOnly Property Db_DB_FOLDER() As String
            Get
                Return ResourceManager.GetString("Db_DB_FOLDER")
            End Get
        End Property

        Friend ReadOnly Property Db_SUBFOLDER_NAME() As String
            Get
                Return ResourceManager.GetString("Db_SUBFOLDER_NAME")
            End Get
        End Property

        Friend ReadOnly Property Db_DB_NAME() As String
            Get
                Return ResourceManager.GetString("Db_DB_NAME")
            End Get
        End Property

        Friend ReadOnly Property EXCEL_FORMULA_REGEXP() As String
            Get
                Return ResourceManager.GetString("EXCEL_FORMULA_REGEXP")
            End Get
        End Property
    End Module
End Namespace
