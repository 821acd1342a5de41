' Holds one rebate rate row as auto-properties on top of cWICBusinessObject, whose isNew and
' isChanged flags drive both save checks. CheckIfSaveNeeded and RemoveUnchanged always return
' opposite values, so a row is either kept for saving or trimmed, never both. CloneMe builds a
' separate instance carrying the same values.
Option Explicit On
Option Infer Off
Option Strict On


Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Constants
Imports TALMEBEX.Infrastructure.Interface.cWicException
Imports TALMEBEX.Infrastructure.Interface.Utility

Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators
Namespace BusinessEntities
    <Serializable()> _
    <HasSelfValidation()> _
    Public Class cFIRebateRateRO
        Inherits cWICBusinessObject

#Region " Public Properties "

#Region " DB Properties "

        Public Overridable Property ID As Guid

        Public Overridable Property PCon_ID As Guid

        ''' <summary>
        ''' RebateRt and the date properties are nullable, so Nothing means not set and must be
        ''' handled before any arithmetic or comparison.
        ''' </summary>
        Public Overridable Property RebateRt As Nullable(Of Decimal)

        Public Overridable Property RebateInvoiceDc As String

        Public Overridable Property EffectiveDt As Nullable(Of DateTimeOffset)

        ''' <summary>
        ''' Each date is held three ways: an offset value, an AsSaved offset value and a plain
        ''' DateTime. Nothing in this class keeps them in step.
        ''' </summary>
        Public Overridable Property EffectiveDtAsSaved As Nullable(Of DateTimeOffset)

        Public Overridable Property EffectiveDtDate As Nullable(Of DateTime)

        Public Overridable Property EndDt As Nullable(Of DateTimeOffset)

        Public Overridable Property EndDtAsSaved As Nullable(Of DateTimeOffset)

        Public Overridable Property EndDtDate As Nullable(Of DateTime)

#End Region


#End Region

#Region "Public Methods"

        Public Overridable Function CheckIfSaveNeeded() As Boolean

            Return Me.isNew OrElse Me.isChanged
        End Function

        Public Overridable Function RemoveUnchanged() As Boolean
            Return Not (Me.isNew OrElse Me.isChanged)
        End Function

        Public Overridable Function CloneMe() As cFIRebateRateRO

            ' Reads the backing fields directly, so any overridden getter is bypassed. The copy's
            ' isNew and isChanged are not taken from this instance; they are whatever a fresh
            ' construction gives.
            Return New cFIRebateRateRO() With {
                 .ID = Me._ID,
                 .PCon_ID = Me._PCon_ID,
                 .RebateRt = Me._RebateRt,
                 .RebateInvoiceDc = Me._RebateInvoiceDc,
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
