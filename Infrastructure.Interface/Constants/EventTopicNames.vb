Namespace Constants
    ''' <summary>
    '''   Topic names shared by all modules. Each module's own EventTopicNames class extends this one.
    ''' </summary>
    Public Class EventTopicNames
    End Class
End Namespace
