' Holds one food rule as it applies to a profile: its constraint numbers, name, identifiers,
' effective and end dates in several forms, and an editable list of food-in-rule children with a
' separate list of removed ones. Status and GetStatusAsOfDate derive an active or inactive code
' from the saved effective and end dates. CheckIfSaveNeeded and RemoveUnchanged call each child's
' method of the same name, so the parent and its children are tested or pruned together as one
' tree. CloneMe builds an editable copy of the scalar values and of every current child.
Option Strict Off
Option Explicit On

Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports System

Namespace BusinessEntities
''' <summary>
''' Marked serializable with self-validation enabled; the new/changed tracking read through MyBase
''' comes from the inherited business object.
''' </summary>
<Serializable(), HasSelfValidation()> _
Public Class cFoodRuleForProfile
    Inherits TALMEBEX.Infrastructure.Interface.BusinessEntities.cWICBusinessObject

#Region "Public Property Declarations "

    ''' <summary>
    ''' Only a cache of the last computed code; both Status and GetStatusAsOfDate overwrite it on
    ''' each call.
    ''' </summary>
    Private _status As String = String.Empty
    Public Property Status() As String
        Get

            ' Compares calendar days only, with both bounds inclusive. If the saved effective date
            ' is yesterday and the end date is today, the result is "A"; if the end date is
            ' yesterday, it is "D". Because the getter always recomputes, a value assigned through
            ' the setter is never returned.
            If Date.Now.Date >= EffectiveDtAsSaved.Date Then
                If Date.Now.Date <= EndDtAsSaved.Date Then
                    _status = "A"
                    Return _status
                End If
            End If
            _status = "D"
            Return _status
        End Get
        Set(ByVal value As String)
            _status = value
        End Set
    End Property
    ''' <summary>
    ''' Same inclusive day-range test as Status, but against a day the caller supplies, so status
    ''' can be evaluated for past or future days; it also overwrites the cached field.
    ''' </summary>
    Public Function GetStatusAsOfDate(ByVal asOfDate As Date) As String

        If asOfDate.Date >= EffectiveDtAsSaved.Date Then
            If asOfDate.Date <= EndDtAsSaved.Date Then
                _status = "A"
                Return _status
            End If
        End If
        _status = "D"
        Return _status
    End Function

    Private _ProfileID As Guid
    Public Overridable Property ProfileID() As Guid
        Get
            Return _ProfileID
        End Get
        Set(ByVal value As Guid)
            _ProfileID = value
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

    Private _Name As String
    Public Overridable Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _FoodRuleID As Guid
    Public Overridable Property FoodRuleID() As Guid
        Get
            Return _FoodRuleID
        End Get
        Set(ByVal value As Guid)
            _FoodRuleID = value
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

    ''' <summary>
    ''' Both status checks read the AsSaved date pair, not EffectiveDt/EndDt or the DateTime copies,
    ''' so editing EffectiveDt alone does not change Status.
    ''' </summary>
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

    ''' <summary>
    ''' Upper inclusive bound for the status checks; its Date part is the clock date in its own
    ''' offset.
    ''' </summary>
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

#Region "cFoodInFoodRule Collection"

    ''' <summary>
    ''' Children currently attached to the rule; the deleted list beside it holds removed children
    ''' so their removal still counts as a pending save.
    ''' </summary>
    Private _cFoodInFoodRuleList As New ClientList(Of cFoodInFoodRule)
    Private _cFoodInFoodRuleDeletedList As New ClientList(Of cFoodInFoodRule)

#Region "Property declaration"

    Public Overridable Property cFoodInFoodRuleList() As ClientList(Of cFoodInFoodRule)
        Get
            Return _cFoodInFoodRuleList
        End Get
        Set(ByVal value As ClientList(Of cFoodInFoodRule))
            _cFoodInFoodRuleList = value
        End Set
    End Property

    Public Overridable Property cFoodInFoodRuleDeletedList() As ClientList(Of cFoodInFoodRule)
        Get
            Return _cFoodInFoodRuleDeletedList
        End Get
        Set(ByVal value As ClientList(Of cFoodInFoodRule))
            _cFoodInFoodRuleDeletedList = value
        End Set
    End Property

#End Region

#End Region

#End Region

#Region "Self check routine"

    ''' <summary>
    ''' Returns on the first reason found: this object is new or changed, any child needs a save, or
    ''' a deletion is pending. If none applies, the function ends without a Return and so yields
    ''' False, the Boolean default.
    ''' </summary>
    Public Overridable Function CheckIfSaveNeeded() As Boolean

        'Probably checking to see if ISNEW OR ISDIRTY is a good start  
        If MyBase.isNew OrElse MyBase.isChanged Then Return True

        'if we make it this far, let's look at the 
        'cFoodInFoodRuleList collection
        For Each item As cFoodInFoodRule In _cFoodInFoodRuleList
            If item.CheckIfSaveNeeded Then Return True
        Next

        'If there were no current children we need to save, let's check to see if we have anything
        'in the deletedList
        If _cFoodInFoodRuleDeletedList.Count > 0 Then Return True

    End Function

    Public Overridable Function RemoveUnchanged() As Boolean

        'Check to see if the whole object is unchanged
        Dim unchangedFlag As Boolean = Not (MyBase.isNew OrElse MyBase.isChanged)

        Dim index As Integer = 0

        'we need to walk through the collection and remove ones that are unchanged.
        While index <= _cFoodInFoodRuleList.Count - 1
            ' The index advances only when the child is kept, because RemoveAt shifts later items
            ' down one place. Take three children where only the middle one changed: index 0 is
            ' removed, the changed child moves to index 0 and is kept, and index becomes 1. The
            ' last child is then removed and the loop ends with one child.
            If _cFoodInFoodRuleList(index).RemoveUnchanged Then
                Dim tempItem As cFoodInFoodRule = _cFoodInFoodRuleList(index)
                _cFoodInFoodRuleList.RemoveAt(index)
                tempItem.Dispose()
            Else
                index += 1
                ' Any surviving child means the parent still carries work, so the parent cannot
                ' report itself unchanged.
                unchangedFlag = False
            End If
        End While

        'We also need to look at the Deleted List. Only ones we have just created and then deleted
        'should be removed.  Those that were in the database can be left alone
        index = 0
        While index <= _cFoodInFoodRuleDeletedList.Count - 1
            ' Deleted items that are new are dropped and disposed. Any other deleted item stays
            ' and keeps the parent flagged as changed.
            If _cFoodInFoodRuleDeletedList(index).isNew Then
                Dim tempItem As cFoodInFoodRule = _cFoodInFoodRuleDeletedList(index)
                _cFoodInFoodRuleDeletedList.RemoveAt(index)
                tempItem.Dispose()
            Else
                index += 1
                unchangedFlag = False
            End If
        End While

        ' True only when this object is neither new nor changed and both lists ended empty.
        ' Pruning happens even when False is returned.
        Return unchangedFlag

    End Function


#End Region

#Region "Make a copy of the object"

    'This is used on the client side to create a copy of the 
    'object for use in editing.  The return results should be 
    'a deep copy (i.e. cloned copies of all child objects as well)
    Public Overridable Function CloneMe() As cFoodRuleForProfile

        ' Neither the cached status nor the deleted list is copied. The copy starts with an empty
        ' deleted list and recomputes Status from the copied AsSaved dates.
        Dim newObj As New cFoodRuleForProfile
        newObj.ProfileID = _ProfileID
        newObj.MaxConstraintNr = _MaxConstraintNr
        newObj.Partial2ConstraintNr = _Partial2ConstraintNr
        newObj.Partial1ConstraintNr = _Partial1ConstraintNr
        newObj.Name = _Name
        newObj.FoodRuleID = _FoodRuleID
        newObj.EffectiveDt = _EffectiveDt
        newObj.EffectiveDtAsSaved = _EffectiveDtAsSaved
        newObj.EffectiveDtDate = _EffectiveDtDate
        newObj.EndDt = _EndDt
        newObj.EndDtAsSaved = _EndDtAsSaved
        newObj.EndDtDate = _EndDtDate

        'Need to copy current children here
        For Each child As cFoodInFoodRule In _cFoodInFoodRuleList
            ' Each child is added as the result of its own CloneMe, into the copy's own list
            ' rather than this object's list.
            newObj.cFoodInFoodRuleList.Add(child.CloneMe)
        Next


        Return newObj

    End Function
#End Region

End Class
End Namespace
