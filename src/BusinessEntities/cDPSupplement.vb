' Holds one supplement record as a plain mutable object in which every property reads and writes
' its private field directly, with no validation, conversion or change tracking. It has no base
' class, so unlike the cWICBusinessObject entities beside it, it carries no isNew or isChanged
' state and has no CheckIfSaveNeeded, RemoveUnchanged or CloneMe. A caller that needs to know
' whether an instance was edited must track that itself.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.ComponentModel

Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Constants
Imports TALMEBEX.Infrastructure.Interface.Utility

Namespace BusinessEntities
    
    ''' <summary>
    ''' No constructor is declared, so a new instance starts with Guid.Empty identifiers, CategoryNr
    ''' 0, Nothing strings, CVV False, no quantity or price limits, EffectiveDt at
    ''' DateTimeOffset.MinValue and EndDt Nothing.
    ''' </summary>
    Public Class cDPSupplement

    ''' <summary>
    ''' The Guid setters accept Guid.Empty like any other value, so an unset identifier cannot be
    ''' told apart from one explicitly set to Empty.
    ''' </summary>
    Private _dpId As Guid
    Private _pconId As Guid
    Private _prodId As Guid
    Private _fcId As Guid
    Private _categoryNr As Short
    Private _categoryName As String

    Private _containerSizeCd As String

    Private _description As String

    Private _upc As String

    ''' <summary>
    ''' Nullable so that no quantity is kept apart from a quantity of 0; check HasValue before
    ''' reading Value, which throws when empty.
    ''' </summary>
    Private _quantity As Nullable(Of Decimal)
    Private _cvv As Boolean


    ''' <summary>
    ''' The two limits are set independently and never compared here, so any rule that the minimum
    ''' stays at or below the maximum is up to the caller.
    ''' </summary>
    Private _maxOverridePriceAmt As Nullable(Of Decimal)
    Private _minOverridePriceAmt As Nullable(Of Decimal)
    Private _effectiveDt As DateTimeOffset
    ''' <summary>
    ''' Unlike EffectiveDt, the end may be Nothing, and any comparison with it must handle that
    ''' case.
    ''' </summary>
    Private _endDt As Nullable(Of DateTimeOffset)
       
#Region "Properties"

    Public Property ProdId As Guid
        Get
            Return Me._prodId
        End Get
        Set(value As Guid)
            Me._prodId = value
        End Set
    End Property

    Public Property FCId As Guid
        Get
            Return Me._fcId
        End Get
        Set(value As Guid)
            Me._fcId = value
        End Set
    End Property

    Public Property DPId As Guid
        Get
            Return Me._dpId
        End Get
        Set(value As Guid)
            Me._dpId = value
        End Set
    End Property
    Public Property PConID As Guid
        Get
            Return Me._pconId
        End Get
        Set(value As Guid)
            Me._pconId = value
        End Set
    End Property
    Public Property CVV() As Boolean
        Get
            Return Me._cvv
        End Get
        Set(ByVal Value As Boolean)
            Me._cvv = Value

        End Set
    End Property
    Public Property CategoryNr() As Short
        Get
            Return Me._categoryNr
        End Get
        Set(ByVal Value As Short)
            Me._categoryNr = Value

        End Set
    End Property
    Public Property CategoryName() As String
        Get
            Return Me._categoryName
        End Get
        Set(ByVal Value As String)
            Me._categoryName = Value

        End Set
    End Property
    Public Property ContainerSizeCd() As String
        Get
            Return Me._containerSizeCd
        End Get
        Set(ByVal Value As String)
            Me._containerSizeCd = Value

        End Set
    End Property
    Public Property Description() As String
        Get
            Return Me._description
        End Get
        Set(ByVal Value As String)
            Me._description = Value

        End Set
    End Property
    Public Property UPC() As String
        Get
            Return Me._upc
        End Get
        Set(ByVal Value As String)
            Me._upc = Value

        End Set
    End Property
    Public Property Quantity() As Nullable(Of Decimal)
        Get
            Return Me._quantity
        End Get
        Set(ByVal Value As Nullable(Of Decimal))
            Me._quantity = Value

        End Set
    End Property
    Public Property MaxOverridePriceAmt() As Nullable(Of Decimal)
        Get
            Return Me._maxOverridePriceAmt
        End Get
        Set(ByVal Value As Nullable(Of Decimal))
            Me._maxOverridePriceAmt = Value

        End Set
    End Property
    Public Property MinOverridePriceAmt() As Nullable(Of Decimal)
        Get
            Return Me._minOverridePriceAmt
        End Get
        Set(ByVal Value As Nullable(Of Decimal))
            Me._minOverridePriceAmt = Value

        End Set
    End Property
    Public Property EffectiveDt() As DateTimeOffset
        Get
            Return Me._effectiveDt
        End Get
        Set(ByVal Value As DateTimeOffset)
            Me._effectiveDt = Value

        End Set
    End Property
    Public Property EndDt() As Nullable(Of DateTimeOffset)
        Get
            Return Me._endDt
        End Get
        Set(ByVal Value As Nullable(Of DateTimeOffset))
            Me._endDt = Value

        End Set
    End Property
 
#End Region

    End Class
End Namespace
