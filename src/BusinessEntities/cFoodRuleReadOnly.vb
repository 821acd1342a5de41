Option Strict On
Option Explicit On

Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports System

Namespace BusinessEntities
''' <summary>
''' Read-only view of a food rule with its cFRPPReadOnly children. It carries the same change
''' tracking, pruning and copying as the profile rule, but has no Status.
''' </summary>
<Serializable(), HasSelfValidation()> _
Public Class cFoodRuleReadOnly
    Inherits TALMEBEX.Infrastructure.Interface.BusinessEntities.cWICBusinessObject

#Region "Public Property Declarations "

    Private _ID As Guid
    Public Overridable Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
        End Set
    End Property

    Private _Name As String
    Public Overridable Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _MaxConstraintNr As Decimal
    Public Overridable Property MaxConstraintNr() As Decimal
        Get
            Return _MaxConstraintNr
        End Get
        Set(ByVal value As Decimal)
            _MaxConstraintNr = value
        End Set
    End Property

    Private _Partial2ConstraintNr As Decimal
    Public Overridable Property Partial2ConstraintNr() As Decimal
        Get
            Return _Partial2ConstraintNr
        End Get
        Set(ByVal value As Decimal)
            _Partial2ConstraintNr = value
        End Set
    End Property

    Private _Partial1ConstraintNr As Decimal
    Public Overridable Property Partial1ConstraintNr() As Decimal
        Get
            Return _Partial1ConstraintNr
        End Get
        Set(ByVal value As Decimal)
            _Partial1ConstraintNr = value
        End Set
    End Property

    Private _EffectiveDt As DateTimeOffset
    Public Overridable Property EffectiveDt() As DateTimeOffset
        Get
            Return _EffectiveDt
        End Get
        Set(ByVal value As DateTimeOffset)
            _EffectiveDt = value
        End Set
    End Property

    Private _EffectiveDtAsSaved As DateTimeOffset
    Public Overridable Property EffectiveDtAsSaved() As DateTimeOffset
        Get
            Return _EffectiveDtAsSaved
        End Get
        Set(ByVal value As DateTimeOffset)
            _EffectiveDtAsSaved = value
        End Set
    End Property

    Private _EffectiveDtDate As DateTime
    Public Overridable Property EffectiveDtDate() As DateTime
        Get
            Return _EffectiveDtDate
        End Get
        Set(ByVal value As DateTime)
            _EffectiveDtDate = value
        End Set
    End Property

    Private _EndDt As DateTimeOffset
    Public Overridable Property EndDt() As DateTimeOffset
        Get
            Return _EndDt
        End Get
        Set(ByVal value As DateTimeOffset)
            _EndDt = value
        End Set
    End Property

    Private _EndDtAsSaved As DateTimeOffset
    Public Overridable Property EndDtAsSaved() As DateTimeOffset
        Get
            Return _EndDtAsSaved
        End Get
        Set(ByVal value As DateTimeOffset)
            _EndDtAsSaved = value
        End Set
    End Property

    Private _EndDtDate As DateTime
    Public Overridable Property EndDtDate() As DateTime
        Get
            Return _EndDtDate
        End Get
        Set(ByVal value As DateTime)
            _EndDtDate = value
        End Set
    End Property

#End Region

#Region "Enhanced property"

#Region "cFRPPReadOnly Collection"

    ''' <summary>
    ''' Both lists start empty rather than Nothing, so a new object can be checked, pruned and
    ''' cloned without setting them.
    ''' </summary>
    Private _cFRPPReadOnlyList As New ClientList(Of cFRPPReadOnly)
    Private _cFRPPReadOnlyDeletedList As New ClientList(Of cFRPPReadOnly)

#Region "Property declaration"

    Public Overridable Property cFRPPReadOnlyList() As ClientList(Of cFRPPReadOnly)
        Get
            Return _cFRPPReadOnlyList
        End Get
        Set(ByVal value As ClientList(Of cFRPPReadOnly))
            _cFRPPReadOnlyList = value
        End Set
    End Property

    Public Overridable Property cFRPPReadOnlyDeletedList() As ClientList(Of cFRPPReadOnly)
        Get
            Return _cFRPPReadOnlyDeletedList
        End Get
        Set(ByVal value As ClientList(Of cFRPPReadOnly))
            _cFRPPReadOnlyDeletedList = value
        End Set
    End Property

#End Region

#End Region

#End Region

#Region "Self check routine"

    ''' <summary>
    ''' Stops at the first reason to save: the rule itself, then any current child, then any pending
    ''' deletion. Falling off the end returns False, the default for a Boolean function.
    ''' </summary>
    Public Overridable Function CheckIfSaveNeeded() As Boolean

        'Probably checking to see if ISNEW OR ISDIRTY is a good start  
        If MyBase.isNew OrElse MyBase.isChanged Then Return True

        'if we make it this far, let's look at the 
        'cFRPPReadOnlyList collection
        For Each item As cFRPPReadOnly In _cFRPPReadOnlyList
            If item.CheckIfSaveNeeded Then Return True
        Next

        'If there were no current children we need to save, let's check to see if we have anything
        'in the deletedList
        If _cFRPPReadOnlyDeletedList.Count > 0 Then Return True

    End Function

    Public Overridable Function RemoveUnchanged() As Boolean

        'Check to see if the whole object is unchanged
        Dim unchangedFlag As Boolean = Not (MyBase.isNew OrElse MyBase.isChanged)

        ' The index moves on only when an item is kept, because RemoveAt shifts later items down.
        ' With [a, b] and a removed, b sits at index 0 and is checked next.
        Dim index As Integer = 0

        'we need to walk through the collection and remove ones that are unchanged.
        While index <= _cFRPPReadOnlyList.Count - 1
            ' True from the child means it had nothing to save. It is then removed and disposed,
            ' so other references to it should not be used.
            If _cFRPPReadOnlyList(index).RemoveUnchanged Then
                Dim tempItem As cFRPPReadOnly = _cFRPPReadOnlyList(index)
                _cFRPPReadOnlyList.RemoveAt(index)
                tempItem.Dispose()
            Else
                index += 1
                unchangedFlag = False
            End If
        End While

        'We also need to look at the Deleted List. Only ones we have just created and then deleted
        'should be removed.  Those that were in the database can be left alone
        index = 0
        While index <= _cFRPPReadOnlyDeletedList.Count - 1
            ' Items created and then deleted never reached the database and are dropped. Loaded
            ' items stay so their deletion is saved, which marks the rule as changed.
            If _cFRPPReadOnlyDeletedList(index).isNew Then
                Dim tempItem As cFRPPReadOnly = _cFRPPReadOnlyDeletedList(index)
                _cFRPPReadOnlyDeletedList.RemoveAt(index)
                tempItem.Dispose()
            Else
                index += 1
                unchangedFlag = False
            End If
        End While

        ' True only when the rule is unchanged, every current child was dropped and the deleted
        ' list ended empty.
        Return unchangedFlag

    End Function


#End Region

#Region "Make a copy of the object"

    'This is used on the client side to create a copy of the 
    'object for use in editing.  The return results should be 
    'a deep copy (i.e. cloned copies of all child objects as well)
    Public Overridable Function CloneMe() As cFoodRuleReadOnly

        ' Only current children are copied. The copy's deleted list starts empty, so pending
        ' deletions are not carried over.
        Dim newObj As New cFoodRuleReadOnly
        newObj.ID = _ID
        newObj.Name = _Name
        newObj.MaxConstraintNr = _MaxConstraintNr
        newObj.Partial2ConstraintNr = _Partial2ConstraintNr
        newObj.Partial1ConstraintNr = _Partial1ConstraintNr
        newObj.EffectiveDt = _EffectiveDt
        newObj.EffectiveDtAsSaved = _EffectiveDtAsSaved
        newObj.EffectiveDtDate = _EffectiveDtDate
        newObj.EndDt = _EndDt
        newObj.EndDtAsSaved = _EndDtAsSaved
        newObj.EndDtDate = _EndDtDate

        'Need to copy current children here
        For Each child As cFRPPReadOnly In _cFRPPReadOnlyList
            ' Each child goes through its own CloneMe into the copy's own list. Adding or removing
            ' children on the copy leaves this list alone.
            newObj.cFRPPReadOnlyList.Add(child.CloneMe)
        Next


        Return newObj

    End Function
#End Region

End Class
End Namespace
