Namespace Constants
''' -----------------------------------------------------------------------------
''' <summary>
'''   Constants for the UIExtensionSites expected in a Shell in a xaml File , 
'''   typically strings 
''' </summary>
''' -----------------------------------------------------------------------------

Public Class UIExtensionSiteNames
   Inherits Infrastructure.Interface.Constants.UIExtensionSiteNames

End Class
End Namespace
