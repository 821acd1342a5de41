' Holds one container link for a food rule, with its units-per-container figure, on top of
' cWICBusinessObject. CheckIfSaveNeeded and RemoveUnchanged both read the base isNew and isChanged
' flags and always return opposite values.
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
    Public Class cFoodInFoodRule
        Inherits cWICBusinessObject

#Region " Public Properties "

#Region " DB Properties "

        Public Overridable Property FoodRuleID As Guid

        Public Overridable Property ContainerID As Guid

        ''' <summary>
        ''' Nullable, so Nothing marks an unset count as distinct from 0.
        ''' </summary>
        Public Overridable Property UnitsPerContainer As Nullable(Of Decimal)

#End Region

#End Region

#Region "Public Methods"

        Public Overridable Function CheckIfSaveNeeded() As Boolean

            Return Me.isNew OrElse Me.isChanged
        End Function

        Public Overridable Function RemoveUnchanged() As Boolean
            Return Not (Me.isNew OrElse Me.isChanged)
        End Function

        Public Overridable Function CloneMe() As cFoodInFoodRule

            ' Copies the three backing fields; the clone's base flags come from its own
            ' construction.
            Return New cFoodInFoodRule() With {
                 .FoodRuleID = Me._FoodRuleID,
                .ContainerID = Me._ContainerID,
                .UnitsPerContainer = Me._UnitsPerContainer
           }

        End Function

#End Region

    End Class
End Namespace
