' Holds one read-only food category row with its product list, and derives display text, an active
' status and which date value to use. Status reads the plain Date copies, while the ToUse
' properties choose between the edited offset value and the value as saved. The save checks follow
' the base isNew and isChanged flags, and CloneMe copies each scalar value.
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
    Public Class cFoodCategoryReadOnly
        Inherits cWICBusinessObject


#Region " DB Properties "

        Public Overridable Property ID As Guid

        Public Overridable Property Name As String

        Public Overridable Property CategoryNr As Byte

        Public Overridable Property FormulaIn As Boolean

        Public Overridable Property ExemptInfantFormulaIn As Boolean?

        Public Overridable Property MedicalFoodIn As Boolean?

        Public Overridable Property CashValueVoucherIn As Boolean?

        Public Overridable Property ShortName As String

        Public Overridable ReadOnly Property CategoryDisplayNumberAndName As String
            Get
                Dim categoryDisplay As String

                ' Or evaluates both sides, but CStr of a Byte is never empty, so only a missing
                ' Name blanks the text; CategoryNr 5 with Name " Milk " gives "05 Milk".
                If String.IsNullOrEmpty(Me._Name) Or String.IsNullOrEmpty(CStr(Me._CategoryNr)) Then
                    categoryDisplay = String.Empty
                Else
                    categoryDisplay = Me._CategoryNr.ToString("00") + " " + Me._Name.Trim
                End If

                Return categoryDisplay
            End Get
        End Property

#End Region
        ''' <summary>
        ''' CloneMe does not copy this list, so a clone gets its own empty list from this
        ''' initializer.
        ''' </summary>
        Public Overridable Property ProductList As New ClientList(Of cProductReadOnly)

    Public Overridable ReadOnly Property Status() As String
        Get
            Dim sResult As String = "A"
            ' Returns "D" when the end date has passed or the effective date is still ahead, and
            ' "A" otherwise. An unset EndDtDate defaults to Date.MinValue and therefore yields
            ' "D".
            If (Me._EndDtDate < Today.Date OrElse Me._EffectiveDtDate > Today.Date) Then
                sResult = "D"
            End If
            Return sResult
        End Get
    End Property
#Region " DB Properties "

        Public Overridable Property EffectiveDt As DateTimeOffset

        Public Overridable Property EffectiveDtAsSaved As DateTimeOffset

        Public Overridable Property EffectiveDtDate As Date


    Public ReadOnly Property EffectiveDtToUse As DateTimeOffset
        Get
            ' Compares the edited clock time, ignoring its offset, with the saved value converted
            ' to this machine's local time. If they match, the saved value is returned so its
            ' original offset is kept. For example, a saved 10:00 +00:00 on a +02:00 machine is
            ' 12:00 locally, so an EffectiveDt showing 12:00 returns the saved value.
            If Me.EffectiveDt.DateTime = Me.EffectiveDtAsSaved.LocalDateTime Then
                Return Me.EffectiveDtAsSaved
            Else
                Return Me.EffectiveDt
            End If

        End Get
    End Property

        Public Overridable Property EndDt As DateTimeOffset

        Public Overridable Property EndDtAsSaved As DateTimeOffset

        Public Overridable Property EndDtDate As Date


    Public ReadOnly Property EndDtToUse As DateTimeOffset
        Get
            ' Applies the same rule as EffectiveDtToUse, this time to the end date.
            If Me.EndDt.DateTime = Me.EndDtAsSaved.LocalDateTime Then
                Return Me.EndDtAsSaved
            Else
                Return Me.EndDt
            End If

        End Get
    End Property

#End Region

#Region " Public Methods "

        Public Overridable Function CheckIfSaveNeeded() As Boolean

            Return Me.isNew OrElse Me.isChanged

        End Function

        Public Overridable Function RemoveUnchanged() As Boolean
            Return Not (Me.isNew OrElse Me.isChanged)
        End Function

        Public Overridable Function CloneMe() As cFoodCategoryReadOnly

            Return New cFoodCategoryReadOnly() With {
                 .ID = Me._ID,
                 .Name = Me._Name,
                 .CategoryNr = Me._CategoryNr,
                 .FormulaIn = Me._FormulaIn,
                 .ExemptInfantFormulaIn = Me._ExemptInfantFormulaIn,
                 .MedicalFoodIn = Me._MedicalFoodIn,
                 .CashValueVoucherIn = Me._CashValueVoucherIn,
                 .ShortName = Me._ShortName,
                 .EffectiveDt = Me._EffectiveDt,
                 .EffectiveDtAsSaved = Me._EffectiveDtAsSaved,
                 .EffectiveDtDate = Me._EffectiveDtDate,
                 .EndDt = Me._EndDt,
                 .EndDtAsSaved = Me._EndDtAsSaved,
                 .EndDtDate = Me._EndDtDate
           }

        End Function

#End Region

    End Class
End Namespace
