Namespace Constants
''' -----------------------------------------------------------------------------
''' <summary>
'''   Constants for the Command name references, typically strings 
''' </summary>
''' -----------------------------------------------------------------------------
Public Class CommandNames
   Inherits Infrastructure.Interface.Constants.CommandNames

End Class
End Namespace
