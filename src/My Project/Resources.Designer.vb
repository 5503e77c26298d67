Namespace My.Resources

    ''' <summary>
    ''' The program's own resources, from Resources.resx.
    ''' </summary>
    Friend Module Resources
        Private mManager As New Global.System.Resources.ResourceManager("Editor.Resources", GetType(Resources).Assembly)

        ''' <summary>
        ''' The catalog of standard tools (Add Tools tab) as XML.
        ''' </summary>
        Friend ReadOnly Property ToolsMetadata() As String
            Get
                Return mManager.GetString("ToolsMetadata")
            End Get
        End Property
    End Module

End Namespace
