Namespace Constants
''' -----------------------------------------------------------------------------
''' <summary>
'''   Constants for the Workspace name references, typically strings 
''' </summary>
''' -----------------------------------------------------------------------------
Public Class WorkspaceNames
   Inherits Infrastructure.Interface.Constants.WorkspaceNames
End Class
End Namespace
