''' <summary>
''' Extends DmpcItem with per-item counts of actual and projected sales, back orders, stock on hand
''' and waste, read from the same data row as the item's own columns; DmpcItemStatusCollection loads
''' one per row and keys them by ItemId, and DmpcItemTrackerType holds string names for four kinds
''' of count.
''' </summary>
Public Class DmpcItemStatus
    Inherits DmpcItem

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Passes False so the base constructor leaves the reader open for the five extra columns, each
    ''' read with 0 as its fallback.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        MyBase.New(reader, False)

        Me.ActualSales = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "ActualSales", 0)
        Me.ProjectedSales = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "ProjectedSales", 0)
        Me.BackOrder = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "BackOrder", 0)
        Me.OnHand = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "OnHand", 0)
        Me.Waste = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "Waste", 0)

    End Sub

    Private _waste As Integer
    Private _onHand As Integer
    Private _backOrder As Integer
    Private _projectedSales As Integer
    Private _actualSales As Integer

    Public Property ActualSales() As Integer
        Get
            Return _actualSales
        End Get
        Set(ByVal Value As Integer)
            _actualSales = Value
        End Set
    End Property

    Public Property ProjectedSales() As Integer
        Get
            Return _projectedSales
        End Get
        Set(ByVal Value As Integer)
            _projectedSales = Value
        End Set
    End Property

    Public Property BackOrder() As Integer
        Get
            Return _backOrder
        End Get
        Set(ByVal Value As Integer)
            _backOrder = Value
        End Set
    End Property

    Public Property OnHand() As Integer
        Get
            Return _onHand
        End Get
        Set(ByVal Value As Integer)
            _onHand = Value
        End Set
    End Property

    Public Property Waste() As Integer
        Get
            Return _waste
        End Get
        Set(ByVal Value As Integer)
            _waste = Value
        End Set
    End Property

End Class


''' <summary>
''' One status per item: adding a second status with the same ItemId throws.
''' </summary>
Public Class DmpcItemStatusCollection
    Inherits System.Collections.ObjectModel.KeyedCollection(Of Integer, DmpcItemStatus)

    Protected Overrides Function GetKeyForItem(ByVal item As DmpcItemStatus) As Integer
        Return item.ItemId
    End Function

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal reader As IDataReader)

        MyBase.New()

        ' Consumes every row and then closes the reader, so the caller cannot read further result
        ' sets from it.
        Do While reader.Read
            MyBase.Add(New DmpcItemStatus(reader))
        Loop

        If Not reader.IsClosed() Then reader.Close()

    End Sub

End Class

''' <summary>
''' Three of these names match DmpcItemStatus property names; Sold matches none of them.
''' </summary>
Public Class DmpcItemTrackerType
    Public Const Waste As String = "Waste"
    Public Const OnHand As String = "OnHand"
    Public Const BackOrder As String = "BackOrder"
    Public Const Sold As String = "Sold"
End Class
