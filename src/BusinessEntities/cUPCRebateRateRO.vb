Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators

Namespace BusinessEntities
''' ----------------------------------------------------------------------------
''' Project	 : FoodRuleController
''' Class	 : BusinessEntities.cUPCRebateRateRO
''' ----------------------------------------------------------------------------
''' <summary>
''' 	Pricing UPC Detail Product Rebate Rate type entity
''' </summary>
''' ----------------------------------------------------------------------------
<HasSelfValidation()> _
<Serializable()> _
Public Class cUPCRebateRateRO
   Inherits cWICBusinessObject
   ' local variable(s) to hold property value(s)
   Private _ID As Guid
   Private _DP_ID As Guid
   ''' <summary>
   ''' RebateRt is Nullable, so a missing rate stays Nothing and is kept apart from a rate of zero.
   ''' </summary>
   Private _RebateRt As Nullable(Of Decimal)
   ''' <summary>
   ''' Unlike cProductReadOnly, every date here is Nullable, so an unknown date is Nothing rather
   ''' than a default value. Code comparing these dates has to handle Nothing first.
   ''' </summary>
   Private _EffectiveDt As Nullable(Of DateTimeOffset)
   Private _EffectiveDtAsSaved As Nullable(Of DateTimeOffset)
   Private _EffectiveDtDate As Nullable(Of Date)
   Private _EndDt As Nullable(Of DateTimeOffset)
   Private _EndDtAsSaved As Nullable(Of DateTimeOffset)
   Private _EndDtDate As Nullable(Of Date)


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Standard constructor
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()
    End Sub
    ' Interface to this record type 

    '''<Summary> Reference to the record ID </Summary>
    Public Overridable Property ID() As Guid
        Get
            Return Me._ID
        End Get
        Set(ByVal Value As Guid)
            Me._ID = Value
        End Set
    End Property

    '''<Summary> Reference to detail product </Summary>
    Public Overridable Property DP_ID() As Guid
        Get
            Return Me._DP_ID
        End Get
        Set(ByVal Value As Guid)
            Me._DP_ID = Value
        End Set
    End Property

    '''<Summary> Level of rebate rate to drive money to the food vendors </Summary>
    Public Overridable Property RebateRt() As Nullable(Of Decimal)
        Get
            Return Me._RebateRt
        End Get
        Set(ByVal Value As Nullable(Of Decimal))
            Me._RebateRt = Value
        End Set
    End Property

    '''<Summary> The effective begin date of this row </Summary>
    Public Overridable Property EffectiveDt() As Nullable(Of DateTimeOffset)
        Get
            Return Me._EffectiveDt
        End Get
        Set(Value As Nullable(Of DateTimeOffset))
            Me._EffectiveDt = Value
        End Set
    End Property

    '''<Summary>The effective begin date of this row as saved on database </Summary>
    Public Overridable Property EffectiveDtAsSaved() As Nullable(Of DateTimeOffset)
        Get
            Return Me._EffectiveDtAsSaved
        End Get
        Set(Value As Nullable(Of DateTimeOffset))
            Me._EffectiveDtAsSaved = Value
        End Set
    End Property


    ''' <summary>
    ''' Separate plain Date copy. Setting EffectiveDt does not update it, so both must be set
    ''' together.
    ''' </summary>
    Public Overridable Property EffectiveDtDate() As Nullable(Of Date)
        Get
            Return Me._EffectiveDtDate
        End Get
        Set(Value As Nullable(Of Date))
            Me._EffectiveDtDate = Value
        End Set
    End Property
    ''' <summary>
    ''' End Date of this row
    ''' </summary>

    Public Overridable Property EndDt() As Nullable(Of DateTimeOffset)
        Get
            Return Me._EndDt
        End Get
        Set(Value As Nullable(Of DateTimeOffset))
            Me._EndDt = Value
        End Set
    End Property


    '''<Summary>The effective End date of this row as saved on database </Summary>
    Public Overridable Property EndDtAsSaved() As Nullable(Of DateTimeOffset)
        Get
            Return Me._EndDtAsSaved
        End Get
        Set(Value As Nullable(Of DateTimeOffset))
            Me._EndDtAsSaved = Value
        End Set
    End Property

    ''' <summary>
    ''' The same applies to the end date: EndDt and EndDtDate are set independently.
    ''' </summary>
    Public Overridable Property EndDtDate() As Nullable(Of Date)
        Get
            Return Me._EndDtDate
        End Get
        Set(Value As Nullable(Of Date))
            Me._EndDtDate = Value
        End Set
    End Property


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Evaluates if this object or any contained list is changed/new and needs saving.
    ''' </summary>
    ''' <returns> True - if this is changed and/or has changed/deleted list items</returns>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function CheckIfSaveNeeded() As Boolean
        ' There are no child lists, so only this object's own new and changed flags decide.
        Return Me.isNew OrElse Me.isChanged
    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Evaluates if this object or any contained list is changed/new and needs saving.
    ''' </summary>
    ''' <returns> True - if this is changed and/or has changed/deleted list items</returns>
    ''' <history>
    ''' Removal of this unchanged object from the list requires a check to be made with the
    ''' parent object if the list is empty after removal.
    ''' This check must be made by invoking the object type specific "CheckIfSaveNeeded" method.
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function RemoveUnchanged() As Boolean
        ' True means the owning list may drop this entry. The owner then has to recheck its own
        ' state through CheckIfSaveNeeded.
        Return Not (Me.isNew OrElse Me.isChanged)
    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Clones this object and if contained lists too.
    ''' </summary>
    ''' <returns>Cloned instance</returns>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function CloneMe() As cUPCRebateRateRO
        ' Nullable values are copied as they stand, so a Nothing date or rate stays Nothing in the
        ' clone. ID and DP_ID are copied too, so the clone refers to the same record.
        Dim oClone As cUPCRebateRateRO
        oClone = New cUPCRebateRateRO

        oClone.ID = Me._ID
        oClone.DP_ID = Me._DP_ID
        oClone.RebateRt = Me._RebateRt
        oClone.EffectiveDt = Me._EffectiveDt
        oClone.EffectiveDtAsSaved = Me._EffectiveDtAsSaved
        oClone.EffectiveDtDate = Me._EffectiveDtDate
        oClone.EndDt = Me._EndDt
        oClone.EndDtAsSaved = Me._EndDtAsSaved
        oClone.EndDtDate = Me._EndDtDate

        Return oClone
    End Function

End Class

End Namespace
