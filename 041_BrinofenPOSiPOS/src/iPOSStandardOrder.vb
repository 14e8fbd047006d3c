' Loads one day's point-of-sale orders from the Orders table and writes each changed order into a
' transactional store as rows (header, detail, time, tax and payment). GetOrders builds an
' instance from each row with the constructor, fills its lines with GetDetail, and skips any order
' that equals its cached copy. Add writes the order inside one SQL transaction. CheckUnique first
' compares the stored copy through the DataSet overload of Equals. After the lines are written,
' child promo lines are linked to their parent lines. GetDetail must run before Equals or Add,
' because both read _detail.
Imports System.Text
Imports RENVATEC.Utilities
Imports MxClient.BusinessObjects
Imports Brinofen.POS.Common

Public Class iPOSStandardOrder
    Implements IEquatable(Of iPOSStandardOrder), IiPOSOrder

#Region "Enums"
    Public Enum OrderStatus
        NotSet
        Standard
        '---Other statues....
    End Enum

    ''' <summary>
    ''' The values match the keys that MapServiceType switches on: 1 maps to EatIn, 2 to PickUp, 3
    ''' to Delivery, 4 to DriveThru and 5 to Catering.
    ''' </summary>
    Private Enum OrderTypeKeys
        Retail = 1
        Wholesale = 2
        Transfer = 3
        DriveThru = 4
        BulkAndCater = 5
    End Enum

    ''' <summary>
    ''' MapServiceType picks one of these for the last argument of the header row written by Add.
    ''' </summary>
    Public Enum ServiceType
        TakeOut
        PickUp
        Delivery
        EatIn
        DriveThru
        Catering
        OnlinePickup
        OnlineDelivery
    End Enum

#End Region

    ''' <summary>
    ''' Add writes every payment row with this tender type and TotalSales as the amount.
    ''' </summary>
    Private Const _cashType As String = "CASH"

    Private _orderKey As Long
    Private _workStation As Integer
    ''' <summary>
    ''' Holds the raw Status column, and Equals compares it; _orderStatus is only its enum view.
    ''' </summary>
    Private _status As Integer
    Private _orderStatus As OrderStatus
    Private _totalSales As Decimal
    Private _totalTax As Decimal
    Private _totalTend As Decimal
    Private _totalCash As Decimal
    Private _cancelKey As Integer
    Private _customerKey As Integer
    Private _staffKey As Integer
    Private _staffName As String
    ''' <summary>
    ''' Set equal to _orderDteTme in the constructor, and used as the date on every row Add writes.
    ''' </summary>
    Private _transactionDate As DateTime
    Private _orderDteTme As DateTime
    Private _bumpDteTme As DateTime
    Private _orderTypeKey As Integer
    Private _orderTypeName As String
    ''' <summary>
    ''' A nonzero value turns on the bump-time comparison in Equals(DataSet) and the BumpTime row in
    ''' AddTimes; AddTimes also writes it as the amount of the MakeMonitor row.
    ''' </summary>
    Private _monitor As Integer
    ''' <summary>
    ''' Stays Nothing until GetDetail runs; Add treats Nothing or an empty list as "nothing to
    ''' write".
    ''' </summary>
    Private _detail As List(Of iPOSStandardOrderDetail)
    ''' <summary>
    ''' Both promo lists are filled only inside the detail loop of Add and read by ApplyPromoGroups.
    ''' </summary>
    Private _promoParentItemList As List(Of ParentPromoItem)
    Private _promoChildItemList As List(Of ChildPromoItem)

    Public ReadOnly Property OrderKey() As Long _
    Implements IiPOSOrder.OrderKey
        Get
            Return _orderKey
        End Get
    End Property

    Public ReadOnly Property WorkStation() As Integer
        Get
            Return _workStation
        End Get
    End Property

    Public ReadOnly Property Status() As Integer
        Get
            Return _status
        End Get
    End Property

    Public ReadOnly Property TotalSales() As Decimal _
    Implements IiPOSOrder.TotalSales
        Get
            Return _totalSales
        End Get
    End Property

    Public ReadOnly Property TotalTax() As Decimal
        Get
            Return _totalTax
        End Get
    End Property

    Public ReadOnly Property TotalTend() As Decimal
        Get
            Return _totalTend
        End Get
    End Property

    Public ReadOnly Property TotalCash() As Decimal
        Get
            Return _totalCash
        End Get
    End Property

    Public ReadOnly Property CancelKey() As Integer
        Get
            Return _cancelKey
        End Get
    End Property

    Public ReadOnly Property CustomerKey() As Integer
        Get
            Return _customerKey
        End Get
    End Property

    Public ReadOnly Property StaffKey() As Integer
        Get
            Return _staffKey
        End Get
    End Property

    Public ReadOnly Property StaffName() As String
        Get
            Return _staffName
        End Get
    End Property

    Public ReadOnly Property TransactionDate() As DateTime
        Get
            Return _transactionDate
        End Get
    End Property

    Public ReadOnly Property OrderDteTme() As DateTime
        Get
            Return _orderDteTme
        End Get
    End Property

    Public ReadOnly Property BumpDteTme() As DateTime
        Get
            Return _bumpDteTme
        End Get
    End Property

    Public ReadOnly Property OrderTypeKey() As Integer
        Get
            Return _orderTypeKey
        End Get
    End Property

    Public ReadOnly Property OrderTypeName() As String
        Get
            Return _orderTypeName
        End Get
    End Property

    Public ReadOnly Property Detail() As List(Of iPOSStandardOrderDetail)
        Get
            Return _detail
        End Get
    End Property

#Region "Private classes"

    ''' <summary>
    ''' Records a written detail line that can act as a promo parent: its stored id and its product
    ''' key.
    ''' </summary>
    Private Class ParentPromoItem
        Public SalesMainId As Long
        Public ProductKey As Integer
    End Class

    ''' <summary>
    ''' Records a written promo child line: its stored id and the product key of the parent it names
    ''' through PromoKey.
    ''' </summary>
    Private Class ChildPromoItem
        Public SalesMainId As Long
        Public ParentProductKey As Integer
    End Class

#End Region

    ''' <summary>
    ''' Required columns are converted directly and throw if they hold DBNull; the rest go through
    ''' MxDataUtility with the default shown (0, empty string or Date.MinValue).
    ''' </summary>
    Public Sub New(row As DataRow)
        _orderKey = CLng(row("OrderKey"))
        _workStation = CInt(row("WorkStation"))
        _status = CInt(row("Status"))
        _totalSales = CDec(row("TotalSales"))
        _totalTax = CDec(row("TotalTax"))
        _totalTend = CDec(row("TotalTend"))
        _totalCash = CDec(row("TotalCash"))
        _customerKey = MxDataUtility.IntegerValue(row("CustomerKey"), 0)
        _cancelKey = MxDataUtility.IntegerValue(row("CancelKey"), 0)
        _staffKey = MxDataUtility.IntegerValue(row("StaffKey"), 0)
        _staffName = MxDataUtility.StringValue(row("StaffName"), String.Empty)
        _orderDteTme = MxDataUtility.DateTimeValue(row("OrderDteTme"), Date.MinValue)
        _bumpDteTme = MxDataUtility.DateTimeValue(row("BumpDteTme"), Date.MinValue)
        _orderTypeKey = MxDataUtility.IntegerValue(row("OrderTypeKey"), 0)
        _orderTypeName = MxDataUtility.StringValue(row("OrderTypeName"), String.Empty)
        _monitor = MxDataUtility.IntegerValue(row("Monitor"), 0)

        Try
            _orderStatus = CType(_status, OrderStatus)
        Catch ex As Exception
            _orderStatus = iPOSStandardOrder.OrderStatus.Standard
        End Try

        ' Because the transaction date copies the order time, it is Date.MinValue whenever
        ' OrderDteTme gave no value.
        _transactionDate = _orderDteTme

        ' The promo lists start empty here, so Add can append to them without a null check.
        _promoParentItemList = New List(Of ParentPromoItem)()
        _promoChildItemList = New List(Of ChildPromoItem)()
    End Sub

    ''' <summary>
    ''' Orders by order time alone, for example an order at 10:00 compared with 10:05 gives -1, and
    ''' equal times give 0.
    ''' </summary>
    Public Function CompareTo(orderTime As DateTime) As Integer Implements IComparable(Of DateTime).CompareTo
        If _orderDteTme < orderTime Then
            Return -1
        ElseIf _orderDteTme > orderTime Then
            Return 1
        End If
        Return 0
    End Function


    ''' <summary>
    ''' Compares key, sales, tax, tender, every detail line by index (so line order matters), bump
    ''' time and raw status. Other fields such as TotalCash and staff are not compared. other must
    ''' not be Nothing, and both orders need their detail loaded.
    ''' </summary>
    Public Overloads Function Equals(other As iPOSStandardOrder) As Boolean Implements IEquatable(Of iPOSStandardOrder).Equals
        If _orderKey <> other.OrderKey Then
            Return False
        End If

        If _totalSales <> other.TotalSales Then
            Return False
        End If

        If _totalTax <> other.TotalTax Then
            Return False
        End If

        If _totalTend <> other.TotalTend Then
            Return False
        End If

        ' A count mismatch is checked first so the indexed loop below never reads past the end of
        ' other.Detail.
        If _detail.Count <> other.Detail.Count Then
            Return False
        End If

        For i As Integer = 0 To _detail.Count - 1
            If Not _detail(i).Equals(other.Detail(i)) Then
                Return False
            End If
        Next

        If _bumpDteTme <> other.BumpDteTme Then
            Return False
        End If

        If _status <> other.Status Then
            Return False
        End If

        Return True
    End Function

    '---- Check if the order passed is the same as the current order.
    Public Overloads Function Equals(data As DataSet) As Boolean
        ' An empty or missing result counts as "different", which makes CheckUnique roll the
        ' stored copy back.
        If data Is Nothing OrElse data.Tables(0).Rows.Count <= 0 Then
            Return False
        End If

        ' If no BumpTime row is found, this stays Date.MinValue, so an order with a monitor and a
        ' real bump time will not match.
        Dim bumpTime As DateTime = DateTime.MinValue

        For Each row As DataRow In data.Tables(0).Rows
            Dim recordType = MxDataUtility.StringValue(row("RecordType"), String.Empty)
            Select Case recordType
                ' The header row carries the order key and totals, and only these three values are
                ' checked against memory.
                Case "H"
                    If _orderKey <> MxDataUtility.LongValue(row("TransactionID"), 0) Then
                        Return False
                    End If

                    If _totalSales <> MxDataUtility.DecimalValue(row("PollAmount"), 0) Then
                        Return False
                    End If

                    If _totalTax <> MxDataUtility.DecimalValue(row("ItemTax"), 0) Then
                        Return False
                    End If

                    Continue For
                ' Item rows are not compared here; only header totals and the bump time decide
                ' equality.
                Case "I"
                    '---- Just ignore the item
                    Continue For
                Case Else

            End Select

            ' Rows that are neither header nor item fall through to here, and only the BumpTime
            ' subtype is read. If several such rows exist, the last one wins.
            Dim recordSubType = MxDataUtility.StringValue(row("RecordSubType"), String.Empty)
            Select Case recordSubType
                Case "BumpTime"
                    bumpTime = MxDataUtility.DateTimeValue(row("PLUCode"), Date.MinValue)
                Case ""
                Case Else

            End Select
        Next

        ' The bump time matters only when _monitor is nonzero, the same condition under which
        ' AddTimes writes a BumpTime row.
        If _monitor <> 0 AndAlso _bumpDteTme <> bumpTime Then
            Return False
        End If

        '---- All condtions matched. So there is no need to update the existing record.
        Return True
    End Function

    ''' <summary>
    ''' Delegates to the typed overload, and throws instead of returning False when obj is another
    ''' type or Nothing.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If Not TypeOf obj Is iPOSStandardOrder Then
            Throw New InvalidCastException("The 'obj' argument is not a iPOSStandardOrder object.")
        End If

        Return Equals(DirectCast(obj, iPOSStandardOrder))
    End Function

    ''' <summary>
    ''' Must run before Equals or Add, since both read _detail.
    ''' </summary>
    Public Sub GetDetail()
        _detail = iPOSStandardOrderDetail.GetDetail(Me, _orderKey)
    End Sub

    ''' <summary>
    ''' Returns True both when there is nothing to write and when CheckUnique skips the order. False
    ''' means the write failed and was logged.
    ''' </summary>
    Public Function Add() As Boolean Implements IiPOSOrder.Add
        '---- Return value; indicate whether the function has been success or not.
        Dim returnValue As Boolean = True

        Dim transactionVersion As Integer = 0

        '---- Check if there is any item(s) in the detail. If not,skip it.
        If _detail Is Nothing OrElse _detail.Count <= 0 Then
            Return True
        End If

        ' Every row written below shares the transaction opened here, and the Finally block closes
        ' it with returnValue as the outcome.
        Try
            '---- Start db transaction.
            OpenSqlTransaction()

            '---- If the same transaction exists in the data base and is 
            '---- different from what we have in memory, then rollback
            '---- the record from the db.
            If CheckUnique(transactionVersion) = False Then
                ' Setting returnValue to False makes the Finally block pass False to
                ' CloseSqlTransaction, while the caller still receives True.
                returnValue = False
                Return True
            End If

            '---- Insert header record.
            AddRowDB("H", String.Empty, _orderKey, _workStation, _transactionDate,
                     _staffKey, _staffName, 0, _totalSales, 1, String.Empty, 0, _customerKey,
                     0, 0, _totalTax, transactionVersion, String.Empty, 0, MapServiceType())

            '---- Insert detail record.
            Dim hasDiscount As Boolean = False
            ' hasDiscount and hasItems together decide whether the payment row is written.
            Dim hasItems As Boolean = False

            ' Each line is written first, so its SalesMainIdOfPromoSalesItem can be read right
            ' after. A line with a positive id and PromoKey 0 becomes a parent candidate; a
            ' nonzero PromoKey makes it a child that names its parent's ProductKey.
            For Each d As iPOSStandardOrderDetail In _detail
                d.Add(Me, transactionVersion)

                If d.SalesMainIdOfPromoSalesItem > 0 Then
                    If d.PromoKey = 0 Then
                        _promoParentItemList.Add(New ParentPromoItem() With {
                                                 .SalesMainId = d.SalesMainIdOfPromoSalesItem,
                                                 .ProductKey = d.ProductKey})
                    Else
                        _promoChildItemList.Add(New ChildPromoItem() With {
                                                .SalesMainId = d.SalesMainIdOfPromoSalesItem,
                                                .ParentProductKey = d.PromoKey})
                    End If
                End If

                ' The payment row is skipped only when the order has a discount and no item line.
                ' For example, discount lines only give no payment row, while discount plus items,
                ' or items alone, write it.
                If d.Type = iPOSStandardOrderDetail.DetailType.Discount Then
                    hasDiscount = True
                End If

                If d.Type = iPOSStandardOrderDetail.DetailType.Item Then
                    hasItems = True
                End If
            Next

            ' Runs after the loop so that every parent and child is already collected; a child
            ' listed before its parent can still be linked. The time rows and the tax row follow,
            ' then the payment row.
            ApplyPromoGroups()

            '---- Add order times for bump, monitor, etc
            AddTimes(transactionVersion)

            '---- Insert tax record.
            AddRowDB("F", "Tax", _orderKey, _workStation, _transactionDate,
                     _staffKey, _staffName, 0, _totalTax, 1, String.Empty, 0, _customerKey,
                     0, 0, 0, transactionVersion, String.Empty, Nothing, Nothing)

            '---- Handle a transaction with only discount, no line item. 
            '---- Created because a lot of items were added to the cart to satisfy the 
            '---- threshold but then all we were left with was the discount.
            If (Not hasDiscount Or hasItems) Then
                '---- Insert tender record.
                AddRowDB("F", "Payment", _orderKey, _workStation, _transactionDate,
                         _staffKey, _staffName, 0, _totalSales, 1, _cashType, 0, _customerKey,
                         0, 0, 0, transactionVersion, String.Empty, Nothing, Nothing)
            End If

        Catch ex As Exception
            ' Any failure, including one inside a detail Add or a promo update, ends up here, and
            ' the transaction is closed with False.
            LogEvent(EventLogEntryType.Error, "iPOSStandardOrder exception occurred adding order (OrderKey={0}). {1}", _orderKey, ex.ToString())
            returnValue = False
        Finally
            '---- Rollback transaction if it fails. Otherwise commit it.
            CloseSqlTransaction(returnValue)
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Links each child line to one parent line. A child whose parent product key matches no
    ''' collected parent is logged and left unlinked.
    ''' </summary>
    Private Sub ApplyPromoGroups()
        For Each child In _promoChildItemList
            Dim childItem = child

            If _promoParentItemList.Any(Function(x) x.ProductKey = childItem.ParentProductKey) = False Then
                MxLogger.LogWarning(MxLogger.LogCategory.Export, MxLogger.EventId.Unexpected, 0, "iPOS",
                                    Nothing, "Missing matching Item referenced by PromoKey ({0}) for OrderKey ({1})", childItem.ParentProductKey, _orderKey)
                Continue For
            End If

            ' A result of 0 means no suitable parent was found, and no update is made.
            Dim parentSalesMainId = GetPromoParentSalesMainId(childItem)

            If parentSalesMainId > 0 Then
                UpdateParentIdDB(childItem.SalesMainId, parentSalesMainId)
            End If
        Next
    End Sub

    ''' <summary>
    ''' With exactly one parent candidate, it is used whatever its id. With several, the nearest one
    ''' written before the child wins. For example, parents 10 and 20 with child 25 give 20, child
    ''' 15 gives 10, and child 5 gives 0. An empty candidate list also gives 0.
    ''' </summary>
    Private Function GetPromoParentSalesMainId(childItem As ChildPromoItem) As Long
        Dim parentSalesMainId As Long = 0
        Dim candidates = _promoParentItemList.Where(Function(x) x.ProductKey = childItem.ParentProductKey).ToList

        If candidates.Count = 1 Then
            parentSalesMainId = candidates(0).SalesMainId
        Else
            Dim parent As ParentPromoItem = candidates.Where(Function(x) x.SalesMainId < childItem.SalesMainId).OrderByDescending(Function(x) x.SalesMainId).FirstOrDefault()

            If parent IsNot Nothing Then
                parentSalesMainId = parent.SalesMainId
            End If
        End If

        Return parentSalesMainId
    End Function

    ''' <summary>
    ''' Decides whether Add should write the order, and returns the version through
    ''' transactionVersion; Add stamps that version on every row it writes.
    ''' </summary>
    Private Function CheckUnique(ByRef transactionVersion As Integer) As Boolean
        ' No stored header means a new order, so version 0 is used and the write goes ahead.
        If GetTransactionVersion("H", _orderKey, transactionVersion) = False Then
            transactionVersion = 0
        Else
            Dim existingOrder As DataSet = Nothing

            '---- Check if the record exist in the db and  
            '---- if it does check if it's the same data as
            '---- in memory. If it's same, then just skip it. 
            '---- If not then rollback.
            If GetTransaction(_orderKey, existingOrder, transactionVersion) Then
                ' A stored copy that differs is rolled back so the new data can replace it. If the
                ' rollback fails, the write is cancelled.
                If Not Equals(existingOrder) Then
                    If Not RollbackTransaction(_orderKey, transactionVersion) Then
                        Return False
                    End If
                Else
                    ' The stored copy matches memory, so the order is skipped.
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Whole seconds from start to event, for example 12:00:00 to 12:03:30 gives 210.
    ''' </summary>
    Private Function CalculateTimeOffset(startTime As DateTime, eventTime As DateTime) As Decimal
        Return DateAndTime.DateDiff(DateInterval.Second, startTime, eventTime)
    End Function

    ''' <summary>
    ''' The OrderTime row needs an order time. The BumpTime row needs both a bump time and a nonzero
    ''' monitor, and its amount is the seconds elapsed since the order time. The MakeMonitor row is
    ''' always written.
    ''' </summary>
    Private Sub AddTimes(transactionVersion As Integer)
        Dim startTime As DateTime = _orderDteTme

        If _orderDteTme <> Date.MinValue Then
            AddRowDB("S", "OrderTime", _orderKey, _workStation, _transactionDate,
                      _staffKey, _staffName, 0, 0, 1, _orderDteTme.ToString("dd-MMM-yyyy HH:mm:ss"), 0, _customerKey,
                      0, 0, 0, transactionVersion, String.Empty, Nothing, Nothing)
        End If

        If _bumpDteTme <> Date.MinValue AndAlso _monitor <> 0 Then
            AddRowDB("S", "BumpTime", _orderKey, _workStation, _transactionDate,
                      _staffKey, _staffName, 0, CalculateTimeOffset(startTime, _bumpDteTme), 1, _bumpDteTme.ToString("dd-MMM-yyyy HH:mm:ss"), 0, _customerKey,
                      0, 0, 0, transactionVersion, String.Empty, Nothing, Nothing)
        End If

        AddRowDB("S", "MakeMonitor", _orderKey, _workStation, _transactionDate,
                     _staffKey, _staffName, 0, _monitor, 1, _transactionDate.ToString("dd-MMM-yyyy HH:mm:ss"), 0, _customerKey,
                     0, 0, 0, transactionVersion, String.Empty, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Returns Nothing when the query finds no orders, but returns an empty list when every order
    ''' found matches its cached copy. An order that fails to load is logged and left out, and the
    ''' rest are still returned.
    ''' </summary>
    Public Shared Function GetOrders(orderDate As DateTime, cachedOrders As Dictionary(Of Long, IiPOSOrder)) As List(Of IiPOSOrder)
        Dim sql As New StringBuilder(1024)
        Dim data As DataSet = Nothing
        Dim sqlError As String = String.Empty

        sql.AppendLine("SELECT ")
        sql.AppendLine("orders.OrderKey")

        ' Both branches put the till value in a column named WorkStation, which is the name the
        ' constructor reads.
        If LiveLinkConfiguration.iPOSSQLDataAccessEnabled Then
            sql.AppendLine(",	orders.WorkStation ")
        Else
            sql.AppendLine(",	orders.TillKey as WorkStation ")
        End If

        sql.AppendLine(",	Orders.Status ")
        sql.AppendLine(",	Orders.TotalSales ")
        sql.AppendLine(",	Orders.TotalTax ")
        sql.AppendLine(",	Orders.TotalTend ")
        sql.AppendLine(",	Orders.TotalCash ")
        sql.AppendLine(",	Orders.CancelKey ")
        sql.AppendLine(",	Orders.CustomerKey ")
        sql.AppendLine(",	Orders.StaffKey ")
        sql.AppendLine(",	Staff.StaffName ")
        sql.AppendLine(",	Orders.OrderDteTme ")
        sql.AppendLine(",	Orders.BumpDteTme ")
        sql.AppendLine(",	OrderTypes.OrderTypeKey ")
        sql.AppendLine(",	OrderTypes.OrderTypeName ")
        sql.AppendLine(",   Orders.Monitor ")
        sql.AppendLine("FROM ")
        ' The inner join drops orders whose type has no OrderTypes row. The left join keeps orders
        ' with no staff, and their StaffName reaches the constructor as DBNull.
        sql.AppendLine("(((Orders INNER JOIN OrderTypes ON Orders.OrderTypeKey = OrderTypes.OrderTypeKey) ")
        sql.AppendLine(" LEFT JOIN Staff ON Orders.StaffKey = Staff.StaffKey) ")
        sql.AppendLine(" LEFT JOIN Staff AS CancelStaff ON Orders.CancelKey = CancelStaff.StaffKey) ")
        sql.AppendLine("WHERE")
        ' The window runs from orderDate to 24 hours later. A midnight orderDate covers that
        ' calendar day, while 08:00 covers 08:00 to 08:00 the next day. SQL mode quotes the dates,
        ' and the other mode uses # delimiters.
        If LiveLinkConfiguration.iPOSSQLDataAccessEnabled Then
            sql.AppendFormat("  ((Orders.OrderDteTme >= '{0}' {1}", orderDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
            sql.AppendFormat("AND   Orders.OrderDteTme < '{0}')) {1}", orderDate.AddDays(1).ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
        Else
            sql.AppendFormat("  ((Orders.OrderDteTme >= #{0}# {1}", orderDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
            sql.AppendFormat("AND   Orders.OrderDteTme < #{0}#)) {1}", orderDate.AddDays(1).ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
        End If

        ' A query failure is thrown rather than returned, carrying the SQL error text.
        If ListAll(sql.ToString(), "Orders", data, sqlError) = False Then
            Throw New MxException([String].Format("Error getting orders (Date={0}). SQL error: {1}", orderDate.ToString("yyyyMMdd HH:mm:ss"), sqlError))
        End If

        If data Is Nothing OrElse data.Tables(0).Rows.Count <= 0 Then
            Return Nothing
        End If

        Dim returnList As New List(Of IiPOSOrder)()

        For Each row As DataRow In data.Tables(0).Rows
            Try
                ' Detail is loaded before the cache check because Equals compares the lines.
                Dim order As New iPOSStandardOrder(row)
                order.GetDetail()

                If cachedOrders.ContainsKey(order.OrderKey) Then
                    ' Casting to Object routes the call through the virtual Equals(Object), so the
                    ' cached order's own override decides equality.
                    If cachedOrders(order.OrderKey).Equals(DirectCast(order, Object)) Then
                        Continue For
                    End If
                End If

                returnList.Add(DirectCast(order, IiPOSOrder))

            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "iPOS: Exception occurred processing a order.{0}{0}Exception: {1}", vbCrLf, ex.ToString())
            End Try
        Next

        Return returnList
    End Function

    ''' <summary>
    ''' Unknown or zero order type keys fall back to EatIn, the same value used for key 1.
    ''' </summary>
    Private Function MapServiceType() As ServiceType
        Select Case _orderTypeKey
            Case 5
                Return ServiceType.Catering
            Case 4
                Return ServiceType.DriveThru
            Case 1
                '---- The out of box setup defined retail as an order type, map Retail to EatIn?
                Return ServiceType.EatIn
            Case 3
                Return ServiceType.Delivery
            Case 2
                Return ServiceType.PickUp
            Case Else
                Return ServiceType.EatIn
        End Select
    End Function
End Class
