' Holds a read-only client copy of an MRx record: its identity, name, optional check counts,
' display sequence, effective and end dates in three forms each, and a cMRxPPReadOnly child list
' with a companion deleted list. Status is worked out on each read by comparing today's date with
' the saved effective and end dates. CheckIfSaveNeeded and RemoveUnchanged both walk the live
' child list first and the deleted list second. Each combines the children's answers with the
' isNew and isChanged flags, which are read unqualified from the base type. CloneMe builds a copy
' and clones each live child.
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators

Namespace BusinessEntities

    <Serializable(),
            HasSelfValidation()>
    Public Class cMRxReadOnly
        Inherits cWICBusinessObject

#Region " Declarations "
        Private _cFoodInModelList As New ClientList(Of cFoodInModel)
        Private _status As String = String.Empty
        Private _ID As System.Guid
        Private _Name As String
        ''' <summary>
        ''' The nullable Byte counts hold Nothing or 0 to 255, and CloneMe copies Nothing as
        ''' Nothing.
        ''' </summary>
        Private _FullChecksNr As System.Nullable(Of System.Byte)
        Private _Partial2ChecksNr As System.Nullable(Of System.Byte)
        Private _Partial1ChecksNr As System.Nullable(Of System.Byte)
        Private _DisplaySeqNr As System.Byte
        Private _FullFormulaChecksNr As System.Nullable(Of System.Byte)
        Private _Partial2FormulaChecksNr As System.Nullable(Of System.Byte)
        Private _Partial1FormulaChecksNr As System.Nullable(Of System.Byte)
        Private _EffectiveDt As System.DateTimeOffset
        ''' <summary>
        ''' Status compares against the AsSaved dates, not the editable EffectiveDt and EndDt.
        ''' Changing the editable dates therefore leaves Status unchanged until the AsSaved values
        ''' are set.
        ''' </summary>
        Private _EffectiveDtAsSaved As System.DateTimeOffset
        Private _EffectiveDtDate As System.DateTime
        Private _EndDt As System.DateTimeOffset
        Private _EndDtAsSaved As System.DateTimeOffset
        Private _EndDtDate As System.DateTime
        ''' <summary>
        ''' Any entry in the deleted list makes CheckIfSaveNeeded return True. RemoveUnchanged drops
        ''' only the deleted entries flagged isNew.
        ''' </summary>
        Private _cMRxPPReadOnlyList As New ClientList(Of cMRxPPReadOnly)
        Private _cMRxPPReadOnlyDeletedList As New ClientList(Of cMRxPPReadOnly)
#End Region

#Region " Generated Properties "

        Public Overridable Property ID() As System.Guid
            Get
                Return _ID
            End Get
            Set(ByVal value As System.Guid)
                _ID = value
            End Set
        End Property

        Public Overridable Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Public Overridable Property FullChecksNr() As System.Nullable(Of System.Byte)
            Get
                Return _FullChecksNr
            End Get
            Set(ByVal value As System.Nullable(Of System.Byte))
                _FullChecksNr = value
            End Set
        End Property

        Public Overridable Property Partial2ChecksNr() As System.Nullable(Of System.Byte)
            Get
                Return _Partial2ChecksNr
            End Get
            Set(ByVal value As System.Nullable(Of System.Byte))
                _Partial2ChecksNr = value
            End Set
        End Property

        Public Overridable Property Partial1ChecksNr() As System.Nullable(Of System.Byte)
            Get
                Return _Partial1ChecksNr
            End Get
            Set(ByVal value As System.Nullable(Of System.Byte))
                _Partial1ChecksNr = value
            End Set
        End Property

        Public Overridable Property DisplaySeqNr() As System.Byte
            Get
                Return _DisplaySeqNr
            End Get
            Set(ByVal value As System.Byte)
                _DisplaySeqNr = value
            End Set
        End Property

        Public Overridable Property FullFormulaChecksNr() As System.Nullable(Of System.Byte)
            Get
                Return _FullFormulaChecksNr
            End Get
            Set(ByVal value As System.Nullable(Of System.Byte))
                _FullFormulaChecksNr = value
            End Set
        End Property

        Public Overridable Property Partial2FormulaChecksNr() As System.Nullable(Of System.Byte)
            Get
                Return _Partial2FormulaChecksNr
            End Get
            Set(ByVal value As System.Nullable(Of System.Byte))
                _Partial2FormulaChecksNr = value
            End Set
        End Property

        Public Overridable Property Partial1FormulaChecksNr() As System.Nullable(Of System.Byte)
            Get
                Return _Partial1FormulaChecksNr
            End Get
            Set(ByVal value As System.Nullable(Of System.Byte))
                _Partial1FormulaChecksNr = value
            End Set
        End Property

        ''' <summary>Used to filter display, and is used for grouping MRxes with same name.</summary>
        Public Overridable Property EffectiveDt() As System.DateTimeOffset
            Get
                Return _EffectiveDt
            End Get
            Set(ByVal value As System.DateTimeOffset)
                _EffectiveDt = value
            End Set
        End Property

        ''' <summary>Effective date as saved in the database</summary>
        Public Overridable Property EffectiveDtAsSaved() As System.DateTimeOffset
            Get
                Return _EffectiveDtAsSaved
            End Get
            Set(ByVal value As System.DateTimeOffset)
                _EffectiveDtAsSaved = value
            End Set
        End Property

        ''' <summary>Just the date part of the Effective Date, For Display/to SQL purposes.</summary>
        Public Overridable Property EffectiveDtDate() As Date
            Get
                Return _EffectiveDtDate
            End Get
            Set(ByVal value As Date)
                _EffectiveDtDate = value
            End Set
        End Property

        ''' <summary>Used to filter display, and is used for grouping MRxes with same name.</summary>
        Public Overridable Property EndDt() As System.DateTimeOffset
            Get
                Return _EndDt
            End Get
            Set(ByVal value As System.DateTimeOffset)
                _EndDt = value
            End Set
        End Property

        ''' <summary>End date as saved in the database</summary>
        Public Overridable Property EndDtAsSaved() As System.DateTimeOffset
            Get
                Return _EndDtAsSaved
            End Get
            Set(ByVal value As System.DateTimeOffset)
                _EndDtAsSaved = value
            End Set
        End Property

        ''' <summary>Just the date part of the End Date, Primarily for Display.</summary>
        Public Overridable Property EndDtDate() As Date
            Get
                Return _EndDtDate
            End Get
            Set(ByVal value As Date)
                _EndDtDate = value
            End Set
        End Property

        ''' <summary>
        ''' Setting this swaps the list instance that CheckIfSaveNeeded, RemoveUnchanged and CloneMe
        ''' traverse, and the items of the old list are not disposed here.
        ''' </summary>
        Public Overridable Property cMRxPPReadOnlyList() As ClientList(Of cMRxPPReadOnly)
            Get
                Return _cMRxPPReadOnlyList
            End Get
            Set(ByVal value As ClientList(Of cMRxPPReadOnly))
                _cMRxPPReadOnlyList = value
            End Set
        End Property

        Public Overridable Property cMRxPPReadOnlyDeletedList() As ClientList(Of cMRxPPReadOnly)
            Get
                Return _cMRxPPReadOnlyDeletedList
            End Get
            Set(ByVal value As ClientList(Of cMRxPPReadOnly))
                _cMRxPPReadOnlyDeletedList = value
            End Set
        End Property

#End Region

#Region " Specified Properties "
        ''' <summary>
        ''' Status is recomputed and written back to _status on every read, so a value given to the
        ''' setter lasts only until the next read. Both bounds are inclusive and only date parts are
        ''' compared. With an effective date of yesterday and an end date of today, the result is
        ''' "A". Tomorrow the same record gives "D", and a record whose effective date is still
        ''' ahead also gives "D".
        ''' </summary>
        Public Property Status() As String
            Get
                ' Date.Now is local time, while .Date on a DateTimeOffset takes the date in that
                ' value's own offset. Near midnight the two dates can therefore differ by a day.
                If Date.Now.Date >= EffectiveDtAsSaved.Date Then
                    If Date.Now.Date <= EndDtAsSaved.Date Then
                        _status = "A"
                    Else
                        _status = "D"
                    End If
                Else
                    _status = "D"
                End If
                Return _status
            End Get
            Set(ByVal Value As String)
                _status = Value
            End Set
        End Property

#End Region

#Region " Child Maintenance Methods "

        ''' <summary>
        ''' Returns True at the first sign of pending work: this object new or changed, a child
        ''' reporting its own save need, or any deleted entry. For example, with this object
        ''' unchanged, two clean children and one deleted child, the loop leaves False and the
        ''' deleted count turns the result True.
        ''' </summary>
        Public Overridable Function CheckIfSaveNeeded() As Boolean
            CheckIfSaveNeeded = isNew OrElse isChanged
            If Not CheckIfSaveNeeded Then
                ' The loop is skipped when this object already needs saving. An empty list leaves
                ' the value False from the line above.
                For Each Child As cMRxPPReadOnly In _cMRxPPReadOnlyList
                    ' Each pass overwrites the result, so the Exit For is what keeps a True from
                    ' being replaced by a later clean child's False.
                    CheckIfSaveNeeded = Child.CheckIfSaveNeeded
                    If CheckIfSaveNeeded Then Exit For
                Next
            End If
            CheckIfSaveNeeded = CheckIfSaveNeeded OrElse _cMRxPPReadOnlyDeletedList.Count > 0
        End Function

        ''' <summary>
        ''' Removes and disposes each child whose own RemoveUnchanged returns True. Returns True
        ''' only when this object is unchanged and no child survives in either list. For example,
        ''' live children [A clean, B changed, C clean] run as follows: A is removed and i stays 0,
        ''' B is kept and i moves to 1 with the result set False, then C is removed. The list ends
        ''' as [B] and False is returned.
        ''' </summary>
        Public Overridable Function RemoveUnchanged() As Boolean
            RemoveUnchanged = Not (isNew OrElse isChanged)
            Dim i As Integer = 0
            ' The bound is re-read on each pass because RemoveAt shortens the list. After a
            ' removal i does not advance, because the next item has shifted into position i.
            While i <= _cMRxPPReadOnlyList.Count - 1
                If _cMRxPPReadOnlyList(i).RemoveUnchanged Then
                    ' The With block holds the reference taken before RemoveAt, so Dispose runs on
                    ' the removed child rather than on the one that moved into its slot.
                    With _cMRxPPReadOnlyList(i)
                        _cMRxPPReadOnlyList.RemoveAt(i)
                        .Dispose()
                    End With
                Else
                    i += 1
                    RemoveUnchanged = False
                End If
            End While
            i = 0
            ' Deleted entries flagged isNew are removed and disposed. Any other deleted entry
            ' stays, which keeps CheckIfSaveNeeded True for this object and forces this result to
            ' False.
            While i <= _cMRxPPReadOnlyDeletedList.Count - 1
                If _cMRxPPReadOnlyDeletedList(i).isNew Then
                    With _cMRxPPReadOnlyDeletedList(i)
                        _cMRxPPReadOnlyDeletedList.RemoveAt(i)
                        .Dispose()
                    End With
                Else
                    i += 1
                    RemoveUnchanged = False
                End If
            End While
        End Function

#End Region

        ''' <summary>
        ''' Copies every scalar field and clones each live child through its own CloneMe. The
        ''' deleted list is not carried over, so the copy starts with the empty list from its field
        ''' initializer. Status is not copied because it is recomputed from the copied saved dates.
        ''' </summary>
        Public Overridable Function CloneMe() As cMRxReadOnly
            CloneMe = New cMRxReadOnly
            With CloneMe
                .ID = _ID
                .Name = _Name
                .FullChecksNr = _FullChecksNr
                .Partial2ChecksNr = _Partial2ChecksNr
                .Partial1ChecksNr = _Partial1ChecksNr
                .DisplaySeqNr = _DisplaySeqNr
                .FullFormulaChecksNr = _FullFormulaChecksNr
                .Partial2FormulaChecksNr = _Partial2FormulaChecksNr
                .Partial1FormulaChecksNr = _Partial1FormulaChecksNr
                .EffectiveDt = _EffectiveDt
                .EffectiveDtAsSaved = _EffectiveDtAsSaved
                .EffectiveDtDate = _EffectiveDtDate
                .EndDt = _EndDt
                .EndDtAsSaved = _EndDtAsSaved
                .EndDtDate = _EndDtDate
                For Each child As cMRxPPReadOnly In _cMRxPPReadOnlyList
                    .cMRxPPReadOnlyList.Add(child.CloneMe)
                Next
            End With
        End Function
    End Class
End Namespace
