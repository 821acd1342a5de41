Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators

Namespace BusinessEntities
''' ----------------------------------------------------------------------------
''' Project	 : FoodRuleController
''' Class	 : BusinessEntities.cProductReadOnly
''' ----------------------------------------------------------------------------
''' <summary>
''' 	A read only detail product with tracking of modifications and collections of
''' 	linked entities.
''' </summary>
''' <history>
''' Changes to ProductReadOnly should be mirrored by ProductPurchasingReadOnly
''' </history>
''' ----------------------------------------------------------------------------
<HasSelfValidation()> _
<Serializable()> _
Public Class cProductReadOnly
   Inherits cWICBusinessObject
   ' local variable(s) to hold property value(s)
   Private _ID As Guid
   Private _FC_ID As Guid
   Private _Name As String
   Private _SubCategoryNr As Short
   Private _UOMCd As String
   Private _FormulaTypeCd As String
   Private _InfantFoodIn As Boolean
   Private _AutoSplitAcrossFIIn As Boolean
   ''' <summary>
   ''' Man_ID and MultiplierIssuanceNr are Nullable, so "not set" stays apart from any real value.
   ''' MinimumIssuanceNr is not nullable and reads 0 when never set.
   ''' </summary>
   Private _Man_ID As Nullable(Of Guid)
   Private _MinimumIssuanceNr As Decimal
   Private _MultiplierIssuanceNr As Nullable(Of Decimal)
   Private _DecimalBasedIssuanceCd As String
   Private _ShortName As String
   ''' <summary>
   ''' Each date is held three ways: the DateTimeOffset value, the value as last saved, and a plain
   ''' Date. No setter updates the others, so whoever loads or edits a date must set every copy that
   ''' applies.
   ''' </summary>
   Private _EffectiveDt As DateTimeOffset
   Private _EffectiveDtAsSaved As DateTimeOffset
   Private _EffectiveDtDate As Date
   Private _EndDt As DateTimeOffset
   Private _EndDtAsSaved As DateTimeOffset
   Private _EndDtDate As Date
    ''' <summary>
    ''' Each child type has a live list and a deleted list. CheckIfSaveNeeded treats any entry in a
    ''' deleted list as a pending change, and CloneMe copies only the live lists.
    ''' </summary>
    Private _cProdContainerReadOnlyList As New ClientList(Of cProdContainerReadOnly)
    Private _cProdContainerReadOnlyDeletedList As New ClientList(Of cProdContainerReadOnly)
    Private _cFRProdReadOnlyList As New ClientList(Of cFRProdReadOnly)
    Private _cFRProdReadOnlyDeletedList As New ClientList(Of cFRProdReadOnly)
    Private _BundlePreferenceNr As Nullable(Of Integer)
    Public Overridable ReadOnly Property SubCategoryDisplayNumberAndName() As String
        Get
            ' Returns empty when the name is missing. Otherwise the sub category is zero-padded to
            ' three digits and the trimmed name is appended, so 7 and " Milk " give "007 Milk".
            If String.IsNullOrEmpty(Me._Name) Or String.IsNullOrEmpty(Me._SubCategoryNr) Then
                Return String.Empty
            Else
                Return Me._SubCategoryNr.ToString("000") + " " + Me._Name.Trim
            End If
        End Get
    End Property
    ''' <summary>
    ''' Reads the plain Date fields, not EffectiveDt or EndDt. Both bounds are inclusive, so a
    ''' product that starts today or ends today is "A". An EndDtDate that was never set stays at
    ''' Date.MinValue, which makes the product "D".
    ''' </summary>
    Public Overridable ReadOnly Property [Status]() As String
        Get
            Dim sResult As String = "A"

            If Me._EndDtDate < Today.Date OrElse _
                Me._EffectiveDtDate > Today.Date Then
                sResult = "D"
            End If
            Return sResult
        End Get
    End Property
    ''' <summary>
    ''' Compares only the end date, taken from EndDt's own date part rather than from EndDtDate. A
    ''' start date after effectiveDate does not turn the result into "D". An end falling on
    ''' effectiveDate's day still gives "A", whatever its time of day.
    ''' </summary>
    Public Function StatusUponEffectiveDate(ByVal effectiveDate As Date) As String
        Dim sResult As String = "A"

        If Me._EndDt.Date < effectiveDate.Date Then
            sResult = "D"
        End If
        Return sResult
    End Function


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

   '''<Summary> Reference to the product FC_ID record ID </Summary>
   Public Overridable Property FC_ID() As Guid
      Get
         Return Me._FC_ID
      End Get
      Set(ByVal Value As Guid)
         Me._FC_ID = Value
      End Set
   End Property

   '''<Summary> The Product name </Summary>
   Public Overridable Property Name() As String
      Get
         Return Me._Name
      End Get
      Set(ByVal Value As String)
         Me._Name = Value
      End Set
   End Property

   '''<Summary> The product's sub category </Summary>
   Public Overridable Property SubCategoryNr() As Short
      Get
         Return Me._SubCategoryNr
      End Get
      Set(ByVal Value As Short)
         Me._SubCategoryNr = Value
      End Set
   End Property

   '''<Summary> The Unit of Measure Code </Summary>
   Public Overridable Property UOMCd() As String
      Get
         Return Me._UOMCd
      End Get
      Set(ByVal Value As String)
         Me._UOMCd = Value
      End Set
   End Property

   '''<Summary> The type of formula </Summary>
   Public Overridable Property FormulaTypeCd() As String
      Get
         Return Me._FormulaTypeCd
      End Get
      Set(ByVal Value As String)
         Me._FormulaTypeCd = Value
      End Set
   End Property

   '''<Summary> Whether the DP is for an infant food </Summary>
   Public Overridable Property InfantFoodIn() As Boolean
      Get
         Return Me._InfantFoodIn
      End Get
      Set(ByVal Value As Boolean)
         Me._InfantFoodIn = Value
      End Set
   End Property

   '''<Summary> Whether the DP can/should be split across other 'parent'
   '''          DPs of the same FT.
   '''          So which DTLPRD ID should be selected based on the CAC ? </Summary>
   Public Overridable Property AutoSplitAcrossFIIn() As Boolean
      Get
         Return Me._AutoSplitAcrossFIIn
      End Get
      Set(ByVal Value As Boolean)
         Me._AutoSplitAcrossFIIn = Value
      End Set
   End Property

   '''<Summary> Reference to MAN ID which the DP was being purchased from 
   '''          and to which it was returned </Summary>
   Public Overridable Property Man_ID() As Nullable(Of Guid)
      Get
         Return Me._Man_ID
      End Get
      Set(ByVal Value As Nullable(Of Guid))
         Me._Man_ID = Value
      End Set
   End Property

   '''<Summary> Minimum issuance unit </Summary>
   Public Overridable Property MinimumIssuanceNr() As Decimal
      Get
         Return Me._MinimumIssuanceNr
      End Get
      Set(ByVal Value As Decimal)
         Me._MinimumIssuanceNr = Value
      End Set
   End Property

   '''<Summary> Multiplier for issuance </Summary>
   Public Overridable Property MultiplierIssuanceNr() As Nullable(Of Decimal)
      Get
         Return Me._MultiplierIssuanceNr
      End Get
      Set(ByVal Value As Nullable(Of Decimal))
         Me._MultiplierIssuanceNr = Value
      End Set
   End Property

   '''<Summary> Whether quantity issued is based on decimals (for validation purposes
   '''          in entry interface) </Summary>
   Public Overridable Property DecimalBasedIssuanceCd() As String
      Get
         Return Me._DecimalBasedIssuanceCd
      End Get
      Set(ByVal Value As String)
         Me._DecimalBasedIssuanceCd = Value
      End Set
   End Property

    '''<Summary> Short name </Summary>
    Public Overridable Property ShortName() As String
        Get
            Return Me._ShortName
        End Get
        Set(ByVal Value As String)
            Me._ShortName = Value
        End Set
    End Property

    '''<Summary> The effective begin date of this row </Summary>
    Public Overridable Property EffectiveDt() As DateTimeOffset
        Get
            Return Me._EffectiveDt
        End Get
        Set(Value As DateTimeOffset)
            Me._EffectiveDt = Value
        End Set
    End Property

    '''<Summary>The effective begin date of this row as saved on database </Summary>
    Public Overridable Property EffectiveDtAsSaved() As DateTimeOffset
        Get
            Return Me._EffectiveDtAsSaved
        End Get
        Set(Value As DateTimeOffset)
            Me._EffectiveDtAsSaved = Value
        End Set
    End Property


    ''' <summary>
    ''' Plain Date copy read by Status. Setting EffectiveDt does not change it.
    ''' </summary>
    Public Overridable Property EffectiveDtDate() As Date
        Get
            Return Me._EffectiveDtDate
        End Get
        Set(Value As Date)
            Me._EffectiveDtDate = Value
        End Set
    End Property
    '''<Summary> The effective end date </Summary>
    Public Overridable Property EndDt() As DateTimeOffset
        Get
            Return Me._EndDt
        End Get
        Set(Value As DateTimeOffset)
            Me._EndDt = Value
        End Set
    End Property

    '''<Summary>The effective End date of this row as saved on database </Summary>
    Public Overridable Property EndDtAsSaved() As DateTimeOffset
        Get
            Return Me._EndDtAsSaved
        End Get
        Set(Value As DateTimeOffset)
            Me._EndDtAsSaved = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain Date copy read by Status and kept separate from EndDt. StatusUponEffectiveDate reads
    ''' EndDt instead.
    ''' </summary>
    Public Overridable Property EndDtDate() As Date
        Get
            Return Me._EndDtDate
        End Get
        Set(Value As Date)
            Me._EndDtDate = Value
        End Set
    End Property

    '''<Summary> List of all product containers related to this product </Summary>
    Public Overridable Property cProdContainerReadOnlyList() As ClientList(Of cProdContainerReadOnly)
        Get
            Return Me._cProdContainerReadOnlyList
        End Get
        Set(ByVal Value As ClientList(Of cProdContainerReadOnly))
            Me._cProdContainerReadOnlyList = Value
        End Set
    End Property

    '''<Summary> List of all product containers deleted by from list </Summary>
    Public Overridable Property cProdContainerReadOnlyDeletedList() As ClientList(Of cProdContainerReadOnly)
        Get
            Return Me._cProdContainerReadOnlyDeletedList
        End Get
        Set(ByVal Value As ClientList(Of cProdContainerReadOnly))
            Me._cProdContainerReadOnlyDeletedList = Value
        End Set
    End Property

    '''<Summary> List of all formula rule products (each containing a single food item for a FR) </Summary>
    Public Overridable Property cFRProdReadOnlyList() As ClientList(Of cFRProdReadOnly)
        Get
            Return Me._cFRProdReadOnlyList
        End Get
        Set(ByVal Value As ClientList(Of cFRProdReadOnly))
            Me._cFRProdReadOnlyList = Value
        End Set
    End Property

    '''<Summary> List of all formula rule products removed from the list</Summary>
    Public Overridable Property cFRProdReadOnlyDeletedList() As ClientList(Of cFRProdReadOnly)
        Get
            Return Me._cFRProdReadOnlyDeletedList
        End Get
        Set(ByVal Value As ClientList(Of cFRProdReadOnly))
            Me._cFRProdReadOnlyDeletedList = Value
        End Set
    End Property
    Public Overridable Property BundlePreferenceNr() As Nullable(Of Integer)
        Get
            Return Me._BundlePreferenceNr
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            Me._BundlePreferenceNr = Value
        End Set
    End Property


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Evaluates if this object or any contained list is changed/new and needs saving.
    ''' </summary>
    ''' <returns> True - if this is changed and/or has changed/deleted list items</returns>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function CheckIfSaveNeeded() As Boolean
        ' Checks this object, then live containers, deleted containers, live formula rule products
        ' and deleted ones, in that order. Each step runs only while nothing has been found, so
        ' the first hit ends the search.
        Dim lResult As Boolean = Me.isNew OrElse Me.isChanged
        If Not lResult Then
            For Each pc As cProdContainerReadOnly In Me._cProdContainerReadOnlyList
                lResult = pc.CheckIfSaveNeeded
                If lResult Then
                    Exit For
                End If
            Next
        End If
        ' A non-empty deleted list needs a save even when every live item is unchanged.
        lResult = lResult OrElse Me._cProdContainerReadOnlyDeletedList.Count > 0
        If Not lResult Then
            For Each pc As cFRProdReadOnly In Me._cFRProdReadOnlyList
                lResult = pc.CheckIfSaveNeeded
                If lResult Then
                    Exit For
                End If
            Next
        End If
        lResult = lResult OrElse Me._cFRProdReadOnlyDeletedList.Count > 0

        Return lResult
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
        ' True only when this object is neither new nor changed and every child list ends up
        ' empty. Unchanged children are removed and disposed along the way, so callers must not
        ' keep references to them.
        Dim lResult As Boolean = Not (Me.isNew OrElse Me.isChanged)
        Dim iObj As Integer = 0

        ' The index moves on only when an item is kept, because RemoveAt shifts the next item into
        ' the current slot.
        While iObj <= (Me._cProdContainerReadOnlyList.Count - 1)
            If Me._cProdContainerReadOnlyList(iObj).RemoveUnchanged Then
                ' The reference is taken before RemoveAt so the item can still be disposed once it
                ' has left the list.
                Dim p As cProdContainerReadOnly = Me._cProdContainerReadOnlyList(iObj)
                Me._cProdContainerReadOnlyList.RemoveAt(iObj)
                p.Dispose()
            Else
                iObj += 1
                lResult = False
            End If
        End While
        iObj = 0

        While iObj <= (Me._cProdContainerReadOnlyDeletedList.Count - 1)
            ' A deleted item that is still new was never saved, so there is nothing to delete and
            ' it is dropped. Any other deleted item stays and blocks a True result.
            If Me._cProdContainerReadOnlyDeletedList(iObj).isNew Then
                Dim p As cProdContainerReadOnly = Me._cProdContainerReadOnlyDeletedList(iObj)
                Me._cProdContainerReadOnlyDeletedList.RemoveAt(iObj)
                p.Dispose()
            Else
                iObj += 1
                lResult = False
            End If
        End While
        Dim iList As Integer = 0

        While iList <= (Me._cFRProdReadOnlyList.Count - 1)
            If Me._cFRProdReadOnlyList(iList).RemoveUnchanged Then
                Dim p As cFRProdReadOnly = Me._cFRProdReadOnlyList(iList)
                Me._cFRProdReadOnlyList.RemoveAt(iList)
                p.Dispose()
            Else
                iList += 1
                lResult = False
            End If
        End While

        iList = 0

        While iList <= (Me._cFRProdReadOnlyDeletedList.Count - 1)
            If Me._cFRProdReadOnlyDeletedList(iList).isNew Then
                Dim p As cFRProdReadOnly = Me._cFRProdReadOnlyDeletedList(iList)
                Me._cFRProdReadOnlyDeletedList.RemoveAt(iList)
                p.Dispose()
            Else
                iList += 1
                lResult = False
            End If
        End While

        Return lResult
    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Clones this object and if contained lists too.
    ''' </summary>
    ''' <returns>Cloned instance</returns>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function CloneMe() As cProductReadOnly
        ' Always builds a plain cProductReadOnly through the property setters. Deleted lists are
        ' not copied, so the clone reports no pending deletes. Live child items are cloned through
        ' their own CloneMe rather than shared.
        Dim oClone As cProductReadOnly
        oClone = New cProductReadOnly

        oClone.ID = Me._ID
        oClone.FC_ID = Me._FC_ID
        oClone.Name = Me._Name
        oClone.SubCategoryNr = Me._SubCategoryNr
        oClone.UOMCd = Me._UOMCd
        oClone.FormulaTypeCd = Me._FormulaTypeCd
        oClone.InfantFoodIn = Me._InfantFoodIn
        oClone.AutoSplitAcrossFIIn = Me._AutoSplitAcrossFIIn
        oClone.Man_ID = Me._Man_ID
        oClone.MinimumIssuanceNr = Me._MinimumIssuanceNr
        oClone.MultiplierIssuanceNr = Me._MultiplierIssuanceNr
        oClone.DecimalBasedIssuanceCd = Me._DecimalBasedIssuanceCd
        oClone.ShortName = Me._ShortName
        oClone.EffectiveDt = Me._EffectiveDt
        oClone.EffectiveDtAsSaved = Me._EffectiveDtAsSaved
        oClone.EffectiveDtDate = Me._EffectiveDtDate
        oClone.EndDt = Me._EndDt
        oClone.EndDtAsSaved = Me._EndDtAsSaved
        oClone.EndDtDate = Me._EndDtDate
        oClone.BundlePreferenceNr = Me._BundlePreferenceNr

        For Each oOrig As cProdContainerReadOnly In Me._cProdContainerReadOnlyList
            oClone.cProdContainerReadOnlyList.Add(oOrig.CloneMe)
        Next
        For Each oOrig As cFRProdReadOnly In Me._cFRProdReadOnlyList
            oClone.cFRProdReadOnlyList.Add(oOrig.CloneMe)
        Next

        Return oClone
    End Function

End Class

End Namespace
