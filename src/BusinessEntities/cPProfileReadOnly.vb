' Holds a read-only client copy of a participant profile: a type code, diet and package flags, an
' optional age range in months, status and level codes, and three child collections. The
' collections hold food rules, models and food changes, and each has a deleted companion list.
' CheckIfSaveNeeded and RemoveUnchanged visit the three collections in that fixed order, each live
' list before its deleted list. Both combine the children's answers with the isNew and isChanged
' flags read from the base type. CloneMe copies the scalars and clones live children only.
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators

Namespace BusinessEntities

    <Serializable(),
            HasSelfValidation()>
    Public Class cPProfileReadOnly   'cPProfile readonly for client!
        Inherits cWICBusinessObject

#Region " Declarations "
        Private _ID As System.Guid
        Private _ParticipantTypeCd As String
        Private _SpecialDietIn As Boolean
        Private _MultiplesIn As Boolean
        ''' <summary>
        ''' The age bounds may each be Nothing or 0 to 255, and CloneMe copies them as they stand.
        ''' </summary>
        Private _MinAgeMoNr As System.Nullable(Of System.Byte)
        Private _MaxAgeMoNr As System.Nullable(Of System.Byte)
        Private _FoodPackageSwitchIn As Boolean
        ''' <summary>
        ''' Here Status is a plain stored value that CloneMe copies as it stands, unlike the
        ''' date-derived Status of cMRxReadOnly.
        ''' </summary>
        Private _Status As String
        Private _BFLevelCd As String
        Private _CombineAverageIn As Boolean
        ''' <summary>
        ''' Any entry in a deleted list makes CheckIfSaveNeeded return True. RemoveUnchanged drops
        ''' only the deleted entries flagged isNew.
        ''' </summary>
        Private _cFoodRuleForProfileList As New ClientList(Of cFoodRuleForProfile)
        Private _cFoodRuleForProfileDeletedList As New ClientList(Of cFoodRuleForProfile)
        Private _cModelForProfileList As New ClientList(Of cModelForProfile)
        Private _cModelForProfileDeletedList As New ClientList(Of cModelForProfile)
        Private _cFoodChangeList As New ClientList(Of cFoodChange)
        Private _cFoodChangeDeletedList As New ClientList(Of cFoodChange)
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

        Public Overridable Property ParticipantTypeCd() As String
            Get
                Return _ParticipantTypeCd
            End Get
            Set(ByVal value As String)
                _ParticipantTypeCd = value
            End Set
        End Property

        Public Overridable Property SpecialDietIn() As Boolean
            Get
                Return _SpecialDietIn
            End Get
            Set(ByVal value As Boolean)
                _SpecialDietIn = value
            End Set
        End Property

        ''' <summary>Can this participant type, when on a special diet, have more than one 
        ''' special  food package active at the same time?</summary>
        Public Overridable Property MultiplesIn() As Boolean
            Get
                Return _MultiplesIn
            End Get
            Set(ByVal value As Boolean)
                _MultiplesIn = value
            End Set
        End Property

        Public Overridable Property MinAgeMoNr() As System.Nullable(Of System.Byte)
            Get
                Return _MinAgeMoNr
            End Get
            Set(ByVal value As System.Nullable(Of System.Byte))
                _MinAgeMoNr = value
            End Set
        End Property

        Public Overridable Property MaxAgeMoNr() As System.Nullable(Of System.Byte)
            Get
                Return _MaxAgeMoNr
            End Get
            Set(ByVal value As System.Nullable(Of System.Byte))
                _MaxAgeMoNr = value
            End Set
        End Property

        Public Overridable Property FoodPackageSwitchIn() As Boolean
            Get
                Return _FoodPackageSwitchIn
            End Get
            Set(ByVal value As Boolean)
                _FoodPackageSwitchIn = value
            End Set
        End Property

        Public Overridable Property Status() As String
            Get
                Return _Status
            End Get
            Set(ByVal value As String)
                _Status = value
            End Set
        End Property

        Public Overridable Property BFLevelCd() As String
            Get
                Return _BFLevelCd
            End Get
            Set(ByVal value As String)
                _BFLevelCd = value
            End Set
        End Property

        Public Overridable Property CombineAverageIn() As Boolean
            Get
                Return _CombineAverageIn
            End Get
            Set(ByVal value As Boolean)
                _CombineAverageIn = value
            End Set
        End Property

        ''' <summary>
        ''' Setting any of these collection properties swaps the instance that the maintenance
        ''' methods and CloneMe traverse, and the old list's items are not disposed here.
        ''' </summary>
        Public Overridable Property cFoodRuleForProfileList() As ClientList(Of cFoodRuleForProfile)
            Get
                Return _cFoodRuleForProfileList
            End Get
            Set(ByVal value As ClientList(Of cFoodRuleForProfile))
                _cFoodRuleForProfileList = value
            End Set
        End Property

        Public Overridable Property cFoodRuleForProfileDeletedList() As ClientList(Of cFoodRuleForProfile)
            Get
                Return _cFoodRuleForProfileDeletedList
            End Get
            Set(ByVal value As ClientList(Of cFoodRuleForProfile))
                _cFoodRuleForProfileDeletedList = value
            End Set
        End Property

        Public Overridable Property cModelForProfileList() As ClientList(Of cModelForProfile)
            Get
                Return _cModelForProfileList
            End Get
            Set(ByVal value As ClientList(Of cModelForProfile))
                _cModelForProfileList = value
            End Set
        End Property

        Public Overridable Property cModelForProfileDeletedList() As ClientList(Of cModelForProfile)
            Get
                Return _cModelForProfileDeletedList
            End Get
            Set(ByVal value As ClientList(Of cModelForProfile))
                _cModelForProfileDeletedList = value
            End Set
        End Property

        Public Overridable Property cFoodChangeList() As ClientList(Of cFoodChange)
            Get
                Return _cFoodChangeList
            End Get
            Set(ByVal value As ClientList(Of cFoodChange))
                _cFoodChangeList = value
            End Set
        End Property

        Public Overridable Property cFoodChangeDeletedList() As ClientList(Of cFoodChange)
            Get
                Return _cFoodChangeDeletedList
            End Get
            Set(ByVal value As ClientList(Of cFoodChange))
                _cFoodChangeDeletedList = value
            End Set
        End Property

#End Region

#Region " Child Maintenance Methods "

        ''' <summary>
        ''' Stops at the first sign of pending work, checked in this order: this object, food rules,
        ''' models, food changes, with each live list followed by its deleted count. For example,
        ''' take this object unchanged, clean food rules, an empty deleted food-rule list and one
        ''' changed model. The model loop sets True, the food-change loop is skipped by its If
        ''' guard, and OrElse skips both remaining counts.
        ''' </summary>
        Public Overridable Function CheckIfSaveNeeded() As Boolean
            CheckIfSaveNeeded = isNew OrElse isChanged
            If Not CheckIfSaveNeeded Then
                For Each Child As cFoodRuleForProfile In _cFoodRuleForProfileList
                    ' Each pass overwrites the result, so the Exit For keeps a child's True from
                    ' being replaced by a later clean child's False.
                    CheckIfSaveNeeded = Child.CheckIfSaveNeeded
                    If CheckIfSaveNeeded Then Exit For
                Next
            End If
            CheckIfSaveNeeded = CheckIfSaveNeeded OrElse _cFoodRuleForProfileDeletedList.Count > 0
            ' This guard and the one at the food-change loop keep a True from an earlier stage.
            ' Without them, the loop would overwrite that True with the first child's answer.
            If Not CheckIfSaveNeeded Then
                For Each Child As cModelForProfile In _cModelForProfileList
                    CheckIfSaveNeeded = Child.CheckIfSaveNeeded
                    If CheckIfSaveNeeded Then Exit For
                Next
            End If
            CheckIfSaveNeeded = CheckIfSaveNeeded OrElse _cModelForProfileDeletedList.Count > 0
            If Not CheckIfSaveNeeded Then
                For Each child As cFoodChange In _cFoodChangeList
                    CheckIfSaveNeeded = child.CheckIfSaveNeeded
                    If CheckIfSaveNeeded Then Exit For
                Next
            End If
            CheckIfSaveNeeded = CheckIfSaveNeeded OrElse _cFoodChangeDeletedList.Count > 0
        End Function

        ''' <summary>
        ''' Runs through all six lists even after the result turns False, so every collection is
        ''' pruned in one call. Returns True only when this object is unchanged and nothing survives
        ''' in any list. For example, take this object unchanged, two clean food rules, one changed
        ''' model, and a deleted food change not flagged isNew. Both rules are removed and disposed,
        ''' the model and the deleted food change stay, and False is returned.
        ''' </summary>
        Public Overridable Function RemoveUnchanged() As Boolean
            RemoveUnchanged = Not (isNew OrElse isChanged)
            Dim i As Integer = 0
            ' The bound is re-read on each pass because RemoveAt shortens the list. After a
            ' removal i does not advance, because the next item has shifted into slot i. The same
            ' pattern repeats in each loop below.
            While i <= _cFoodRuleForProfileList.Count - 1
                If _cFoodRuleForProfileList(i).RemoveUnchanged Then
                    ' The With block holds the reference taken before RemoveAt, so Dispose runs on
                    ' the removed child rather than on the one that moved into its slot.
                    With _cFoodRuleForProfileList(i)
                        _cFoodRuleForProfileList.RemoveAt(i)
                        .Dispose()
                    End With
                Else
                    i += 1
                    RemoveUnchanged = False
                End If
            End While
            i = 0
            While i <= _cFoodRuleForProfileDeletedList.Count - 1
                ' Deleted entries flagged isNew are removed and disposed. Any other entry stays
                ' and forces the result to False.
                If _cFoodRuleForProfileDeletedList(i).isNew Then
                    With _cFoodRuleForProfileDeletedList(i)
                        _cFoodRuleForProfileDeletedList.RemoveAt(i)
                        .Dispose()
                    End With
                Else
                    i += 1
                    RemoveUnchanged = False
                End If
            End While
            i = 0
            While i <= _cModelForProfileList.Count - 1
                If _cModelForProfileList(i).RemoveUnchanged Then
                    With _cModelForProfileList(i)
                        _cModelForProfileList.RemoveAt(i)
                        .Dispose()
                    End With
                Else
                    i += 1
                    RemoveUnchanged = False
                End If
            End While
            i = 0
            While i <= _cModelForProfileDeletedList.Count - 1
                If _cModelForProfileDeletedList(i).isNew Then
                    With _cModelForProfileDeletedList(i)
                        _cModelForProfileDeletedList.RemoveAt(i)
                        .Dispose()
                    End With
                Else
                    i += 1
                    RemoveUnchanged = False
                End If
            End While
            i = 0
            While i <= _cFoodChangeList.Count - 1
                If _cFoodChangeList(i).RemoveUnchanged Then
                    With _cFoodChangeList(i)
                        _cFoodChangeList.RemoveAt(i)
                        .Dispose()
                    End With
                Else
                    i += 1
                    RemoveUnchanged = False
                End If
            End While
            i = 0
            While i <= _cFoodChangeDeletedList.Count - 1
                If _cFoodChangeDeletedList(i).isNew Then
                    With _cFoodChangeDeletedList(i)
                        _cFoodChangeDeletedList.RemoveAt(i)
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
        ''' Copies each scalar field, including the stored Status, and clones the children of the
        ''' three live lists in order through their own CloneMe. None of the deleted lists is
        ''' carried over, so the copy starts with the empty lists from its field initializers.
        ''' </summary>
        Public Overridable Function CloneMe() As cPProfileReadOnly
            CloneMe = New cPProfileReadOnly
            With CloneMe
                .ID = _ID
                .ParticipantTypeCd = _ParticipantTypeCd
                .SpecialDietIn = _SpecialDietIn
                .MultiplesIn = _MultiplesIn
                .MinAgeMoNr = _MinAgeMoNr
                .MaxAgeMoNr = _MaxAgeMoNr
                .FoodPackageSwitchIn = _FoodPackageSwitchIn
                .Status = _Status
                .BFLevelCd = _BFLevelCd
                .CombineAverageIn = _CombineAverageIn
                For Each child As cFoodRuleForProfile In _cFoodRuleForProfileList
                    .cFoodRuleForProfileList.Add(child.CloneMe)
                Next
                For Each child As cModelForProfile In _cModelForProfileList
                    .cModelForProfileList.Add(child.CloneMe)
                Next
                For Each child As cFoodChange In _cFoodChangeList
                    .cFoodChangeList.Add(child.CloneMe)
                Next
            End With
        End Function
    End Class
End Namespace
