Namespace Constants
    ''' <summary>
    '''   UIExtensionSite names shared by all modules. Each module's own UIExtensionSiteNames class extends this one.
    ''' </summary>
    Public Class UIExtensionSiteNames
    End Class
End Namespace
