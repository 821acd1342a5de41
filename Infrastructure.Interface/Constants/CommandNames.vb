Namespace Constants
    ''' <summary>
    '''   Command names shared by all modules. Each module's own CommandNames class extends this one.
    ''' </summary>
    Public Class CommandNames
    End Class
End Namespace
