Namespace Constants
    ''' <summary>
    '''   Workspace names shared by all modules. Each module's own WorkspaceNames class extends this one.
    ''' </summary>
    Public Class WorkspaceNames
    End Class
End Namespace
