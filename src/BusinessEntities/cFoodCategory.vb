' Holds one editable food category row as auto-properties on cWICBusinessObject, and
' CheckIfSaveNeeded is true when the base flags mark it new or changed. Status here is a stored
' string, unlike the computed Status of cFoodCategoryReadOnly.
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
    Public Class cFoodCategory
        Inherits cWICBusinessObject

#Region " DB Properties "

        Public Overridable Property ID As Guid

        Public Overridable Property Name As String

        Public Overridable Property CategoryNr As Byte

        Public Overridable Property FormulaIn As Boolean

        ''' <summary>
        ''' The nullable flags keep an unset value apart from False.
        ''' </summary>
        Public Overridable Property ExemptInfantFormulaIn As Boolean?

        Public Overridable Property MedicalFoodIn As Boolean?
        Public Overridable Property Status As String
#End Region

#Region " Public Methods "

        Public Overridable Function CheckIfSaveNeeded() As Boolean

            Return Me.isNew OrElse Me.isChanged

        End Function

#End Region

    End Class
End Namespace
