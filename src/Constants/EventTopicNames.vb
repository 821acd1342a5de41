Namespace Constants
''' -----------------------------------------------------------------------------
''' <summary>
'''   Constants for the Topic name references, typically strings 
''' </summary>
''' -----------------------------------------------------------------------------
Public Class EventTopicNames
   Inherits Infrastructure.Interface.Constants.EventTopicNames

   ''' <summary>
   ''' The value matches the constant's name, so publishers and subscribers using this constant
   ''' always agree on the topic.
   ''' </summary>
   Public Const DetailProductRequested As String = "DetailProductRequested"
End Class
End Namespace
