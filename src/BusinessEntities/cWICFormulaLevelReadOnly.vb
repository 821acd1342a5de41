Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators

Namespace BusinessEntities
''' ----------------------------------------------------------------------------
''' Project	 : FoodRuleController
''' Class	 : BusinessEntities.cWICFormulaLevelReadOnly
''' ----------------------------------------------------------------------------
''' <summary>
''' 	A WIC Formula Level Read Only business entity
''' </summary>
''' ----------------------------------------------------------------------------
<HasSelfValidation()> _
<Serializable()> _
Public Class cWICFormulaLevelReadOnly
    Inherits cWICBusinessObject


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Standard constructor
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub New()
        MyBase.new()
    End Sub

   ''' <summary>
   ''' The fields are declared after the constructor. Member order has no effect on how they are
   ''' initialised.
   ''' </summary>
   Private _ID As Guid
   ''' <summary>
   ''' Ages are Byte, so months range from 0 to 255 and a negative age cannot be stored.
   ''' </summary>
   Private _MinAgeMoNr As Byte
   Private _MaxAgeMoNr As Byte
   Private _WICFormulaFormsCd As String
   ''' <summary>
   ''' Ounce bounds are Short, so they hold values from -32768 to 32767.
   ''' </summary>
   Private _MinOunceNr As Short
   Private _MaxOunceNr As Short
   Private _WICFormulaLevelCd As String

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


    '''<Summary> minimum age month </Summary>
    Public Overridable Property MinAgeMoNr() As Byte
        Get
            Return Me._MinAgeMoNr
        End Get
        Set(ByVal Value As Byte)
            Me._MinAgeMoNr = Value
        End Set
    End Property

    '''<Summary> the maximum age month </Summary>
    Public Overridable Property MaxAgeMoNr() As Byte
        Get
            Return Me._MaxAgeMoNr
        End Get
        Set(ByVal Value As Byte)
            Me._MaxAgeMoNr = Value
        End Set
    End Property
    '''<Summary> reference to the WIC formula forms </Summary>
    Public Overridable Property WICFormulaFormsCd() As String
        Get
            Return Me._WICFormulaFormsCd
        End Get
        Set(ByVal Value As String)
            Me._WICFormulaFormsCd = Value
        End Set
    End Property
    '''<Summary> minimum ounce number </Summary>
    Public Overridable Property MinOunceNr() As Short
        Get
            Return Me._MinOunceNr
        End Get
        Set(ByVal Value As Short)
            Me._MinOunceNr = Value
        End Set
    End Property
    '''<Summary> maximum ounce number </Summary>
    Public Overridable Property MaxOunceNr() As Short
        Get
            Return Me._MaxOunceNr
        End Get
        Set(ByVal Value As Short)
            Me._MaxOunceNr = Value
        End Set
    End Property
   '''<Summary> Reference to the WICFormulaLevelCode </Summary>
   Public Overridable Property WICFormulaLevelCd() As String
      Get
         Return Me._WICFormulaLevelCd
      End Get
      Set(ByVal Value As String)
         Me._WICFormulaLevelCd = Value
      End Set
   End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Evaluates if this object or any contained list is changed/new and needs saving.
    ''' </summary>
    ''' <returns> True - if this is changed and/or has changed/deleted list items</returns>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function CheckIfSaveNeeded() As Boolean
        ' No child lists, so this object's own new and changed flags decide.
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
        ' True tells the owning list it may drop this entry.
        Return Not (Me.isNew OrElse Me.isChanged)
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Clones this object and if contained lists too.
    ''' </summary>
    ''' <returns>Cloned instance</returns>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function CloneMe() As cWICFormulaLevelReadOnly
        ' Every field is a value type or a String, so field-by-field assignment leaves nothing
        ' shared that could change under the clone.
        Dim oClone As New cWICFormulaLevelReadOnly

        oClone.ID = Me._ID
        oClone.MinAgeMoNr = Me._MinAgeMoNr
        oClone.MaxAgeMoNr = Me._MaxAgeMoNr
        oClone.WICFormulaFormsCd = Me._WICFormulaFormsCd
        oClone.MinOunceNr = Me._MinOunceNr
        oClone.MaxOunceNr = Me._MaxOunceNr
        oClone.WICFormulaLevelCd = Me._WICFormulaLevelCd

        Return oClone
    End Function

End Class

End Namespace
