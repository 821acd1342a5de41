' Holds one row of many independent values as auto-properties on cWICBusinessObject, covering
' container, category, product, formula and issuance fields. No property is derived from another
' and no value is checked, so ranges and consistency rest with whoever fills the row. The save
' checks read the base isNew and isChanged flags, and CloneMe copies each property declared here
' into a new instance.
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
    Public Class cFoodInModel
        Inherits cWICBusinessObject

#Region " DB Properties "

        ''' <summary>
        ''' The String codes default to Nothing, not an empty string, until they are set, so code
        ''' comparisons must allow for that.
        ''' </summary>
        Public Overridable Property OddEvenCd As String

        Public Overridable Property FIDc As String

        Public Overridable Property ContainerID As Guid

        Public Overridable Property FormulaTypeCd As String

        Public Overridable Property InfantFoodIn As Boolean

        Public Overridable Property AutoSplitAcrossFIIn As Boolean


        Public Overridable Property FC_ID As Guid

        Public Overridable Property SubCategoryNr As Short

        Public Overridable Property ModelRxID As Guid

        Public Overridable Property ProductName As String

        Public Overridable Property CategoryName As String

        Public Overridable Property CategoryNr As Byte

        Public Overridable Property FormulaIn As Boolean


        ''' <summary>
        ''' The nullable Boolean? flags keep an unset value apart from False, while FormulaIn and
        ''' the other plain Booleans default to False.
        ''' </summary>
        Public Overridable Property ExemptInfantFormulaIn As Boolean?

        Public Overridable Property MedicalFoodIn As Boolean?


        Public Overridable Property UOMCd As String

        Public Overridable Property CategoryID As Guid

        Public Overridable Property DirectShipCandidateIn As Boolean

        Public Overridable Property ContainerSizeCd As String


        Public Overridable Property CashValueVoucherIn As Boolean?


        ''' <summary>
        ''' Byte? holds 0 to 255, and Nothing stays distinct from 0.
        ''' </summary>
        Public Overridable Property StartFINr As Byte?

        ''' <summary>
        ''' MinimumIssuanceNr defaults to 0 when never set, whereas the nullable
        ''' MultiplierIssuanceNr can stay Nothing; check HasValue before using the multiplier.
        ''' </summary>
        Public Overridable Property MinimumIssuanceNr As Decimal

        Public Overridable Property MultiplierIssuanceNr As Decimal?

        Public Overridable Property CombineAverageIn As Boolean

        Public Overridable Property ProrateToZeroIn As Boolean

        ''' <summary>
        ''' The Prorate percentages and the item quantities are not range-checked and default to 0
        ''' when never set.
        ''' </summary>
        Public Overridable Property Prorate2Pct As Decimal

        Public Overridable Property Prorate1Pct As Decimal

        Public Overridable Property FullItemQt As Decimal


        Public Overridable Property Partial2ItemQt As Decimal

        Public Overridable Property Partial1ItemQt As Decimal

        Public Overridable Property DecimalBasedIssuanceCd As String

#End Region

#Region " Public Methods "

        Public Overridable Function CheckIfSaveNeeded() As Boolean

            Return Me.isNew OrElse Me.isChanged
        End Function

        Public Overridable Function RemoveUnchanged() As Boolean
            Return Not (Me.isNew OrElse Me.isChanged)
        End Function

        Public Overridable Function CloneMe() As cFoodInModel

            ' Every copied value is a value type or an immutable String, so the clone shares no
            ' mutable state with the original. Its isNew and isChanged come from its own
            ' construction, not from this instance.
            Return New cFoodInModel() With {
                .OddEvenCd = Me._OddEvenCd,
                .FIDc = Me._FIDc,
                .ContainerID = Me._ContainerID,
                .FormulaTypeCd = Me._FormulaTypeCd,
                .InfantFoodIn = Me._InfantFoodIn,
                .AutoSplitAcrossFIIn = Me._AutoSplitAcrossFIIn,
                .FC_ID = Me._FC_ID,
                .SubCategoryNr = Me._SubCategoryNr,
                .ModelRxID = Me._ModelRxID,
                .ProductName = Me._ProductName,
                .CategoryName = Me._CategoryName,
                .CategoryNr = Me._CategoryNr,
                .FormulaIn = Me._FormulaIn,
                .ExemptInfantFormulaIn = Me._ExemptInfantFormulaIn,
                .MedicalFoodIn = Me._MedicalFoodIn,
                .UOMCd = Me._UOMCd,
                .CategoryID = Me._CategoryID,
                .DirectShipCandidateIn = Me._DirectShipCandidateIn,
                .ContainerSizeCd = Me._ContainerSizeCd,
                .CashValueVoucherIn = Me._CashValueVoucherIn,
                .StartFINr = Me._StartFINr,
                .MinimumIssuanceNr = Me._MinimumIssuanceNr,
                .MultiplierIssuanceNr = Me._MultiplierIssuanceNr,
                .CombineAverageIn = Me._CombineAverageIn,
                .ProrateToZeroIn = Me._ProrateToZeroIn,
                .Prorate2Pct = Me._Prorate2Pct,
                .Prorate1Pct = Me._Prorate1Pct,
                .FullItemQt = Me._FullItemQt,
                .Partial2ItemQt = Me._Partial2ItemQt,
                .Partial1ItemQt = Me._Partial1ItemQt,
                .DecimalBasedIssuanceCd = Me._DecimalBasedIssuanceCd
               }

        End Function

#End Region

    End Class
End Namespace
