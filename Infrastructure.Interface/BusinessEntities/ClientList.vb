Namespace BusinessEntities
    ''' <summary>
    ''' The list type that entities hold their children in and that services return.
    ''' </summary>
    <Serializable()>
    Public Class ClientList(Of T)
        Inherits List(Of T)
    End Class
End Namespace
