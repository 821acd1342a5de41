Namespace BusinessEntities
    ''' <summary>
    ''' Base of every business entity. It holds the state flags that CheckIfSaveNeeded and
    ''' RemoveUnchanged read; whoever loads or edits an entity sets them. Both start False.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class cWICBusinessObject
        Implements IDisposable

        ''' <summary>
        ''' True for an entity that has not been saved yet.
        ''' </summary>
        Public Overridable Property isNew As Boolean

        ''' <summary>
        ''' True for a saved entity that was edited since it was loaded.
        ''' </summary>
        Public Overridable Property isChanged As Boolean

        ''' <summary>
        ''' Called on each child that RemoveUnchanged drops. The base holds nothing to release.
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class
End Namespace
