Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators

Namespace BusinessEntities
''' <summary>
''' A child of cFoodRuleReadOnly, held in its live and deleted lists.
''' </summary>
<HasSelfValidation()> _
<Serializable()> _
Public Class cFRPPReadOnly
    Inherits cWICBusinessObject

    ''' <summary>
    ''' No child lists, so this object's own new and changed flags decide.
    ''' </summary>
    Public Overridable Function CheckIfSaveNeeded() As Boolean
        Return Me.isNew OrElse Me.isChanged
    End Function

    ''' <summary>
    ''' The inverse of CheckIfSaveNeeded: True tells the owning list it may drop this entry.
    ''' </summary>
    Public Overridable Function RemoveUnchanged() As Boolean
        Return Not (Me.isNew OrElse Me.isChanged)
    End Function

    ''' <summary>
    ''' Returns a copy. Base class state flags are not copied.
    ''' </summary>
    Public Overridable Function CloneMe() As cFRPPReadOnly
        Return New cFRPPReadOnly
    End Function

End Class
End Namespace
