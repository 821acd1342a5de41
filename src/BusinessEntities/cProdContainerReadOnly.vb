' Models a serializable, self-validating read-only view of a product container: the container's
' own values, a category ID and subcategory text taken from its product, and three child
' collections, each paired with a list of deleted items. Status turns the effective and end dates
' into an active or inactive code for today. CheckIfSaveNeeded, RemoveUnchanged and CloneMe walk
' the three child lists in the same order and call the same-named method on each child, so a whole
' object tree is handled recursively. The deleted lists only take part in the save check and the
' pruning; neither constructor nor CloneMe fills them.
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators
Imports TALMEBEX.Infrastructure.[Interface].BusinessEntities
Imports TALMEBEX.Infrastructure.[Interface].BusinessEntities.BusinessRules
Namespace BusinessEntities
''' <summary>
''' Serializable lets an instance be serialized together with its child lists; HasSelfValidation
''' tells the Enterprise Library Validation block to run any self-validation methods the type
''' declares.
''' </summary>
<Serializable()> _
<HasSelfValidation()> _
Public Class cProdContainerReadOnly
    Inherits TALMEBEX.Infrastructure.[Interface].BusinessEntities.cWICBusinessObject

    ''' <summary>
    ''' Filled only by the two-argument constructor from the product, or through the property
    ''' setter; CloneMe does not copy these four fields.
    ''' </summary>
    Private _foodCategoryId As Guid
    Private _subcategoryNumberAndName As String
    ''' <summary>
    ''' No code in this class computes the two Contains flags; they hold whatever a caller last set,
    ''' and False otherwise.
    ''' </summary>
    Private _containsDetailProducts As Boolean
    Private _containsActiveDetailProducts As Boolean

    ''' <summary>
    ''' Copies every container value and the three active child lists, then takes the category ID
    ''' and subcategory text from product. Deleted lists stay empty, and the two Contains flags keep
    ''' their defaults.
    ''' </summary>
    Sub New(ByVal container As cProdContainerReadOnly, ByVal product As cProductReadOnly)
        MyBase.New()
        ' container and product must not be Nothing, or the member reads inside the With blocks
        ' throw. Backing fields are written directly, so an overriding setter in a subclass is not
        ' run here.
        With container
            _ID = .ID
            _Prod_ID = .Prod_ID
            _UnitsPerContainerNr = .UnitsPerContainerNr
            _ContainerSizeCd = .ContainerSizeCd
            _FIDc = .FIDc
            _PreparedSizeNr = .PreparedSizeNr
            _OPCon_ID = .OPCon_ID
            _OPCon_OptEquivalentRt = .OPCon_OptEquivalentRt
            _MaxOverridePriceAmt = .MaxOverridePriceAmt
            _MinOverridePriceAmt = .MinOverridePriceAmt
            _DirectShipCandidateIn = .DirectShipCandidateIn
            _PriceResendIn = .PriceResendIn
            _CombineAverageIn = .CombineAverageIn
            _ProrateToZeroIn = .ProrateToZeroIn
            _Prorate2Pct = .Prorate2Pct
            _Prorate1Pct = .Prorate1Pct
            _EffectiveDt = .EffectiveDt
            _EffectiveDtAsSaved = .EffectiveDtAsSaved
            _EffectiveDtDate = .EffectiveDtDate
            _EndDt = .EndDt
            _EndDtAsSaved = .EndDtAsSaved
            _EndDtDate = .EndDtDate
            _AllowWithInfantIn = .AllowWithInfantIn
            ' The child lists are assigned as they stand, unlike CloneMe, which builds new lists
            ' from cloned items.
            _cDetailProductReadOnlyList = .cDetailProductReadOnlyList
            _cFIRebateRateROList = .cFIRebateRateROList
            _cMPContainerReadOnlyList = .cMPContainerReadOnlyList
        End With
        With product
            _foodCategoryId = .FC_ID
            _subcategoryNumberAndName = .SubCategoryDisplayNumberAndName
        End With
    End Sub

    Public Overridable Property FoodCategoryID() As Guid
        Get
            Return _foodCategoryId
        End Get
        Set(ByVal value As Guid)
            _foodCategoryId = value
        End Set
    End Property

    Public Overridable Property SubcategoryNumberAndName() As String
        Get
            Return _subcategoryNumberAndName
        End Get
        Set(ByVal value As String)
            _subcategoryNumberAndName = value
        End Set
    End Property

    Public Overridable Property ContainsDetailProducts() As Boolean
        Get
            Return _containsDetailProducts
        End Get
        Set(ByVal value As Boolean)
            _containsDetailProducts = value
        End Set
    End Property

    Public Overridable Property ContainsActiveDetailProducts() As Boolean
        Get
            Return _containsActiveDetailProducts
        End Get
        Set(ByVal value As Boolean)
            _containsActiveDetailProducts = value
        End Set
    End Property

    Public Overridable ReadOnly Property Status() As String
        Get
            ' Starts as active and turns inactive only when today falls outside the date range.
            ' Example: effective yesterday and ending today gives "A", because both comparisons
            ' are strict; ending yesterday gives "D". On a new object EndDtDate is
            ' DateTime.MinValue, which is before today, so the result is "D".
            Dim retVal As String = "A"

            ' if end date < today or effective date > today, date is inactive
            If (_EndDtDate < Today.Date _
                OrElse _EffectiveDtDate > Today.Date) Then
                retVal = "D"
            End If

            Return retVal
        End Get
    End Property

  ''' <summary>
  ''' Leaves every value at its default and the six lists empty from their field initializers;
  ''' CloneMe uses this constructor and then sets the copied values.
  ''' </summary>
  Public Sub New()

  End Sub

#Region "GENERATED MEMBERS"

  
  ''' <summary>
  ''' Auto-implemented properties; the language gives each one a backing field named with a leading
  ''' underscore, such as _ID, which the constructor and CloneMe read and write.
  ''' </summary>
  Public Overridable Property ID() As Guid

  Public Overridable Property Prod_ID() As Guid

  Public Overridable Property UnitsPerContainerNr() As Decimal

  Public Overridable Property ContainerSizeCd() As String

  Public Overridable Property FIDc() As String

  Public Overridable Property PreparedSizeNr() As Nullable(Of Decimal)

  Public Overridable Property OPCon_ID() As Nullable(Of Guid)

  Public Overridable Property OPCon_OptEquivalentRt() As Nullable(Of Decimal)

  Public Overridable Property MaxOverridePriceAmt() As Nullable(Of Decimal)

  Public Overridable Property MinOverridePriceAmt() As Nullable(Of Decimal)

  Public Overridable Property DirectShipCandidateIn() As Boolean

  Public Overridable Property PriceResendIn() As Boolean

  Public Overridable Property CombineAverageIn() As Boolean

  Public Overridable Property ProrateToZeroIn() As Boolean

  Public Overridable Property Prorate2Pct() As Decimal

  Public Overridable Property Prorate1Pct() As Decimal

  Public Overridable Property EffectiveDt() As DateTimeOffset

  Public Overridable Property EffectiveDtAsSaved() As DateTimeOffset

  Public Overridable Property EffectiveDtDate() As DateTime

  Public Overridable Property EndDt() As DateTimeOffset

  Public Overridable Property EndDtAsSaved() As DateTimeOffset

  Public Overridable Property EndDtDate() As DateTime

  Public Overridable Property AllowWithInfantIn() As Boolean

  ''' <summary>
  ''' Each child type has an active list and a deleted list. The loops in CheckIfSaveNeeded,
  ''' RemoveUnchanged and CloneMe assume that no setter has stored Nothing in any of them.
  ''' </summary>
  Private _cMPContainerReadOnlyList As New ClientList(Of cMPContainerReadOnly)
  Public Overridable Property cMPContainerReadOnlyList() As ClientList(Of cMPContainerReadOnly)
    Get
      Return _cMPContainerReadOnlyList
    End Get
    Set(ByVal value As ClientList(Of cMPContainerReadOnly))
      _cMPContainerReadOnlyList = value
    End Set
  End Property

  Private _cMPContainerReadOnlyDeletedList As New ClientList(Of cMPContainerReadOnly)
  Public Overridable Property cMPContainerReadOnlyDeletedList() As ClientList(Of cMPContainerReadOnly)
    Get
      Return _cMPContainerReadOnlyDeletedList
    End Get
    Set(ByVal value As ClientList(Of cMPContainerReadOnly))
      _cMPContainerReadOnlyDeletedList = value
    End Set
  End Property

  Private _cDetailProductReadOnlyList As New ClientList(Of cDetailProductReadOnly)
  Public Overridable Property cDetailProductReadOnlyList() As ClientList(Of cDetailProductReadOnly)
    Get
      Return _cDetailProductReadOnlyList
    End Get
    Set(ByVal value As ClientList(Of cDetailProductReadOnly))
      _cDetailProductReadOnlyList = value
    End Set
  End Property

  Private _cDetailProductReadOnlyDeletedList As New ClientList(Of cDetailProductReadOnly)
  Public Overridable Property cDetailProductReadOnlyDeletedList() As ClientList(Of cDetailProductReadOnly)
    Get
      Return _cDetailProductReadOnlyDeletedList
    End Get
    Set(ByVal value As ClientList(Of cDetailProductReadOnly))
      _cDetailProductReadOnlyDeletedList = value
    End Set
  End Property

  Private _cFIRebateRateROList As New ClientList(Of cFIRebateRateRO)
  Public Overridable Property cFIRebateRateROList() As ClientList(Of cFIRebateRateRO)
    Get
      Return _cFIRebateRateROList
    End Get
    Set(ByVal value As ClientList(Of cFIRebateRateRO))
      _cFIRebateRateROList = value
    End Set
  End Property

  Private _cFIRebateRateRODeletedList As New ClientList(Of cFIRebateRateRO)
  Public Overridable Property cFIRebateRateRODeletedList() As ClientList(Of cFIRebateRateRO)
    Get
      Return _cFIRebateRateRODeletedList
    End Get
    Set(ByVal value As ClientList(Of cFIRebateRateRO))
      _cFIRebateRateRODeletedList = value
    End Set
  End Property


  '  Check recursively if child objects need saving
  Public Overridable Function CheckIfSaveNeeded() As Boolean
    ' isNew and isChanged come from the base class. Once retVal is True, every later loop is
    ' skipped and the OrElse tests short-circuit, so children are only asked while nothing has
    ' been found yet.
    Dim retVal As Boolean = isNew OrElse isChanged

    If Not retVal Then
      '  No need to check if already need a save.
      For Each listItem As cMPContainerReadOnly In _cMPContainerReadOnlyList
        ' The loop stops at the first child that reports a needed save, so children after it are
        ' never asked.
        retVal = listItem.CheckIfSaveNeeded()
        If retVal Then
          Exit For
        End If
      Next
    End If
    ' Any entry in a deleted list makes a save necessary, even when every active child is
    ' unchanged. Example: an unchanged object with no active children and one deleted rebate rate
    ' returns True at the last check.
    retVal = retVal OrElse _cMPContainerReadOnlyDeletedList.Count > 0
    If Not retVal Then
      '  No need to check if already need a save.
      For Each listItem As cDetailProductReadOnly In _cDetailProductReadOnlyList
        retVal = listItem.CheckIfSaveNeeded()
        If retVal Then
          Exit For
        End If
      Next
    End If
    retVal = retVal OrElse _cDetailProductReadOnlyDeletedList.Count > 0
    If Not retVal Then
      '  No need to check if already need a save.
      For Each listItem As cFIRebateRateRO In _cFIRebateRateROList
        retVal = listItem.CheckIfSaveNeeded()
        If retVal Then
          Exit For
        End If
      Next
    End If
    retVal = retVal OrElse _cFIRebateRateRODeletedList.Count > 0

    Return retVal
  End Function

  '  Remove unchanged child objects 
  Public Overridable Function RemoveUnchanged() As Boolean
    '  Return true if object itself is unchanged.
    Dim objIsUnchanged As Boolean = Not (isNew OrElse isChanged)
    ' One index is reused for all six lists. It advances only when an item stays, because RemoveAt
    ' shifts later items down into the current position.
    Dim idx As Integer

    idx = 0
    Do While idx <= _cMPContainerReadOnlyList.Count - 1
      ' Asks the child to prune its own subtree first; a True result means the child and all its
      ' descendants were unchanged, so it is removed and disposed.
      If _cMPContainerReadOnlyList.Item(idx).RemoveUnchanged Then
        Dim ChildToRemove As cMPContainerReadOnly = _cMPContainerReadOnlyList.Item(idx)
        _cMPContainerReadOnlyList.RemoveAt(idx)
        ChildToRemove.Dispose()
      Else
        idx = idx + 1
        ' A child that stays means this object still has something to save, so it can no longer
        ' report itself as unchanged.
        objIsUnchanged = False
      End If
    Loop
    idx = 0
    Do While idx <= _cMPContainerReadOnlyDeletedList.Count - 1
      ' In the deleted lists, items flagged isNew are removed and disposed. Any other deleted item
      ' stays and marks this object as changed.
      If _cMPContainerReadOnlyDeletedList.Item(idx).isNew Then
        Dim ChildToRemove As cMPContainerReadOnly = _cMPContainerReadOnlyDeletedList.Item(idx)
        _cMPContainerReadOnlyDeletedList.RemoveAt(idx)
        ChildToRemove.Dispose()
      Else
        idx = idx + 1
        objIsUnchanged = False
      End If
    Loop

    idx = 0
    Do While idx <= _cDetailProductReadOnlyList.Count - 1
      If _cDetailProductReadOnlyList.Item(idx).RemoveUnchanged Then
        Dim ChildToRemove As cDetailProductReadOnly = _cDetailProductReadOnlyList.Item(idx)
        _cDetailProductReadOnlyList.RemoveAt(idx)
        ChildToRemove.Dispose()
      Else
        idx = idx + 1
        objIsUnchanged = False
      End If
    Loop
    idx = 0
    Do While idx <= _cDetailProductReadOnlyDeletedList.Count - 1
      If _cDetailProductReadOnlyDeletedList.Item(idx).isNew Then
        Dim ChildToRemove As cDetailProductReadOnly = _cDetailProductReadOnlyDeletedList.Item(idx)
        _cDetailProductReadOnlyDeletedList.RemoveAt(idx)
        ChildToRemove.Dispose()
      Else
        idx = idx + 1
        objIsUnchanged = False
      End If
    Loop

    idx = 0
    Do While idx <= _cFIRebateRateROList.Count - 1
      If _cFIRebateRateROList.Item(idx).RemoveUnchanged Then
        Dim ChildToRemove As cFIRebateRateRO = _cFIRebateRateROList.Item(idx)
        _cFIRebateRateROList.RemoveAt(idx)
        ChildToRemove.Dispose()
      Else
        idx = idx + 1
        objIsUnchanged = False
      End If
    Loop
    idx = 0
    Do While idx <= _cFIRebateRateRODeletedList.Count - 1
      If _cFIRebateRateRODeletedList.Item(idx).isNew Then
        Dim ChildToRemove As cFIRebateRateRO = _cFIRebateRateRODeletedList.Item(idx)
        _cFIRebateRateRODeletedList.RemoveAt(idx)
        ChildToRemove.Dispose()
      Else
        idx = idx + 1
        objIsUnchanged = False
      End If
    Loop

    ' True only when this object is neither new nor changed and all six lists ended empty.
    ' Example: an unchanged object with a single unchanged detail product removes and disposes
    ' that child and returns True.
    Return objIsUnchanged
  End Function

  '  Create new object with same PropertyValues and cloned child objects
  Public Overridable Function CloneMe() As cProdContainerReadOnly
    ' Only the value properties and the three active lists are carried over. The deleted lists,
    ' FoodCategoryID, SubcategoryNumberAndName and both Contains flags keep the defaults of the
    ' new instance.
    Dim newObj As New cProdContainerReadOnly
    With newObj
      .ID = _ID
      .Prod_ID = _Prod_ID
      .UnitsPerContainerNr = _UnitsPerContainerNr
      .ContainerSizeCd = _ContainerSizeCd
      .FIDc = _FIDc
      .PreparedSizeNr = _PreparedSizeNr
      .OPCon_ID = _OPCon_ID
      .OPCon_OptEquivalentRt = _OPCon_OptEquivalentRt
      .MaxOverridePriceAmt = _MaxOverridePriceAmt
      .MinOverridePriceAmt = _MinOverridePriceAmt
      .DirectShipCandidateIn = _DirectShipCandidateIn
      .PriceResendIn = _PriceResendIn
      .CombineAverageIn = _CombineAverageIn
      .ProrateToZeroIn = _ProrateToZeroIn
      .Prorate2Pct = _Prorate2Pct
      .Prorate1Pct = _Prorate1Pct
      .EffectiveDt = _EffectiveDt
      .EffectiveDtAsSaved = _EffectiveDtAsSaved
      .EffectiveDtDate = _EffectiveDtDate
      .EndDt = _EndDt
      .EndDtAsSaved = _EndDtAsSaved
      .EndDtDate = _EndDtDate
      .AllowWithInfantIn = _AllowWithInfantIn

      ' Each child is cloned through its own CloneMe, so the copy gets new child objects in the
      ' same order rather than the original ones.
      For Each listItem As cMPContainerReadOnly In _cMPContainerReadOnlyList
        .cMPContainerReadOnlyList.Add(listItem.CloneMe)
      Next
      For Each listItem As cDetailProductReadOnly In _cDetailProductReadOnlyList
        .cDetailProductReadOnlyList.Add(listItem.CloneMe)
      Next
      For Each listItem As cFIRebateRateRO In _cFIRebateRateROList
        .cFIRebateRateROList.Add(listItem.CloneMe)
      Next
    End With
    Return newObj
  End Function

#End Region

End Class
End Namespace
