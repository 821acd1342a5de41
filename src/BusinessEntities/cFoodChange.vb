Option Explicit On
Option Infer Off
Option Strict On


Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Constants
Imports TALMEBEX.Infrastructure.Interface.Utility

Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators

Namespace BusinessEntities

   <Serializable()> _
   <HasSelfValidation()> _
   Public Class cFoodChange
      Inherits cWICBusinessObject

      ''' <summary>
      ''' PPro_ID and PCon_ID are value-type Guids, so an unset ID reads as Guid.Empty rather than
      ''' Nothing.
      ''' </summary>
      Public Overridable Property PPro_ID As Guid

      Public Overridable Property PCon_ID As Guid

      Public Overridable Property ChangeTypeCd As String

      ''' <summary>
      ''' Not nullable, so an unset quantity reads as 0.
      ''' </summary>
      Public Overridable Property ChangeQt As Decimal

      ''' <summary>
      ''' Answers true when either base-class flag is set, so a freshly created record or a loaded
      ''' record that was edited both count as needing a save.
      ''' </summary>
      Public Overridable Function CheckIfSaveNeeded() As Boolean

         Return Me.isNew OrElse Me.isChanged

      End Function

      ''' <summary>
      ''' Restates the inverse of CheckIfSaveNeeded's test instead of calling it, so overriding one
      ''' method does not change the other.
      ''' </summary>
      Public Overridable Function RemoveUnchanged() As Boolean
         Return Not (Me.isNew OrElse Me.isChanged)
      End Function

      ''' <summary>
      ''' Copies all four properties. Base class state flags are not copied here.
      ''' </summary>
      Public Overridable Function CloneMe() As cFoodChange

         ' Reads the auto-property backing fields directly, so any overridden getters in a derived
         ' class are bypassed, while the new object's values are assigned through its setters.
         Return New cFoodChange() With {.PPro_ID = Me._PPro_ID, .PCon_ID = Me._PCon_ID, .ChangeTypeCd = Me._ChangeTypeCd, .ChangeQt = Me._ChangeQt}

      End Function

   End Class

End Namespace
