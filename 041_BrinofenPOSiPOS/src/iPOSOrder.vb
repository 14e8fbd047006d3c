' Reads one day's orders from the Orders table, works out which are new or changed, and writes
' each as a versioned transaction of header (H), flag (F) and timer (S) rows through the iPOS
' helper, with detail lines written by iPOSOrderDetail. GetOrders builds one iPOSOrder per row,
' drops timed orders not yet due and orders equal to their cached copy, flags changed ones as
' modified, and loads their detail and deletions. Add opens an SQL transaction and uses
' CheckUnique to find the stored version and either roll it back or skip the order. It then writes
' the rows. Equals(DataSet) is the read-back check that decides whether a stored transaction
' already matches this order.
Imports System.Data
Imports System.Text
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common

Public Class iPOSOrder
    Implements IEquatable(Of iPOSOrder)
    Implements IiPOSOrder

    ''' <summary>
    ''' Payment type text for the fallback Payment row that Add writes when no detail line is a
    ''' payment. It is also the text of the CompanyCar row.
    ''' </summary>
    Private Const _cashType As String = "CASH"
    ''' <summary>
    ''' MapRevenueCentre classes orders taken under staff key 2 or 500 as the Online revenue centre.
    ''' Every other staff key is InStore, including 0 from a null column.
    ''' </summary>
    Private Const _staffKeyInternetOrders As Integer = 2
    Private Const _staffKeyInternetOrdersUnpaid As Integer = 500

#Region "Enums..."

    ''' <summary>
    ''' MapServiceType picks one of these and Add writes it as an integer on each header row, so the
    ''' implicit values are what gets stored: TakeOut 0 through OnlineDelivery 7. Reordering the
    ''' members changes the stored numbers. MapServiceType never returns Catering.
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

    ''' <summary>
    ''' The constructor casts the Status column to this enum. Add gives Aborted (200) its own header
    ''' path, while Equals(DataSet) tests the raw status against 200 directly, so the two must stay
    ''' in step.
    ''' </summary>
    Public Enum OrderStatus
        NotSet = 0
        Standard = 1
        ParkedViaMakeMonitor = 100
        Aborted = 200
    End Enum

    ''' <summary>
    ''' Only DineIn is numbered explicitly; the rest follow as Delivery 2, Pickup 3, Counter 4,
    ''' ReadyToGo 5 and DriveThru 6. MapServiceType compares these values against the OrderTypeKey
    ''' column.
    ''' </summary>
    Private Enum OrderTypeKeys
        DineIn = 1
        Delivery
        Pickup
        Counter
        ReadyToGo
        DriveThru
    End Enum

    ''' <summary>
    ''' Add writes this as an integer on header rows: InStore 0, Online 1, CallCentre 2.
    ''' MapRevenueCentre assigns only InStore or Online.
    ''' </summary>
    Private Enum RevenueCentre
        InStore
        Online
        CallCentre
    End Enum

#End Region

    Private _orderKey As Long
    Private _workStation As Integer
    Private _status As Integer
    ''' <summary>
    ''' Status as the OrderStatus enum, which Add checks for Aborted. The raw integer in _status is
    ''' what Equals(iPOSOrder) and Equals(DataSet) use.
    ''' </summary>
    Private _orderStatus As OrderStatus
    Private _totalSales As Decimal
    Private _totalTax As Decimal
    Private _totalTend As Decimal
    Private _totalCash As Decimal
    Private _driverKey As Integer
    Private _driverStaffName As String
    Private _paidKey As Integer
    Private _unpayKey As Integer
    Private _updateKey As Integer
    Private _updateStaffName As String
    Private _cancelKey As Integer
    Private _cancelStaffName As String
    Private _customerKey As Integer
    Private _staffKey As Integer
    Private _staffName As String
    Private _ecommerceOrderNo As Long
    Private _ecommercePaymentID As String
    Private _ecommerceBankAuthID As String
    ''' <summary>
    ''' Chosen by SetTransactionDate and passed as the date of each header, flag and timer row
    ''' written in this class. It is also the text of the StartTimer, MakeTimer and MakeMonitor
    ''' rows.
    ''' </summary>
    Private _transactionDate As Date
    Private _orderDteTme As Date
    Private _bumpDteTme As Date
    Private _driverDteTme As Date
    Private _paidDteTme As Date
    Private _unpayDteTme As Date
    Private _cancelDteTme As Date
    Private _createDteTme As Date
    Private _updateDteTme As Date
    Private _timedDteTme As Date
    Private _orderTypeKey As Integer
    Private _orderTypeName As String
    Private _companyCar As Boolean
    ''' <summary>
    ''' Written as the amounts of the StartTimer and MakeTimer rows, and only when nonzero.
    ''' </summary>
    Private _startTme As Integer
    Private _makeTme As Integer
    ''' <summary>
    ''' A nonzero value turns on the BumpTime row in AddTimes and the bump-time check in
    ''' Equals(DataSet). The value itself is written as the MakeMonitor row's amount whether or not
    ''' it is zero.
    ''' </summary>
    Private _monitor As Integer
    Private _revenueCentreID As RevenueCentre
    ''' <summary>
    ''' Reset to False by the constructor and set from outside through PrepaidDelivery. When True,
    ''' Add moves the driver off the header, flag and timer rows and records the original driver on
    ''' a PrepaidDelivery flag row.
    ''' </summary>
    Private _prepaidDelivery As Boolean

    ''' <summary>
    ''' How far the order's total fell against an earlier copy. GetOrders sets it from the cached
    ''' order, and CheckUnique from the stored header's PollAmount. Add writes a Reduction row
    ''' whenever it is nonzero; for example, 30.00 before and 24.50 now gives 5.50.
    ''' </summary>
    Private _orderReduction As Decimal

    ''' <summary>
    ''' Set by GetOrders when the order differs from its cached copy. CheckUnique then rolls back
    ''' the stored version without reading it, and Add writes the new one.
    ''' </summary>
    Private _orderModified As Boolean = False

    ''' <summary>
    ''' Nothing until GetDetail runs; Add writes nothing for an order whose detail is Nothing or
    ''' empty.
    ''' </summary>
    Private _detail As List(Of iPOSOrderDetail)

    ' Details removed from the previous order version, stored with a negative order key.
    ' They are added as deletions so that the returned detail includes the removed items.
    Private _deletions As List(Of iPOSOrderDetail)

    Private _parentKeyMappings As Dictionary(Of Long, Long)
    ''' <summary>
    ''' Created empty in the constructor and read by ApplyPromoGroups. It maps a promo group key to
    ''' the replacement key that becomes the new parent id.
    ''' </summary>
    Private _promoGroupKeyMappings As Dictionary(Of Long, Long)

    ''' <summary>
    ''' Maps a key, which ApplyPromoGroups passes to UpdateParentIdDB as the item to change, to the
    ''' promo group key that the item references.
    ''' </summary>
    Private _promoGroupKeyItems As Dictionary(Of Long, Long)

    Public ReadOnly Property OrderKey() As Long Implements IiPOSOrder.OrderKey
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

    Public ReadOnly Property TotalSales() As Decimal Implements IiPOSOrder.TotalSales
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

    Public ReadOnly Property DriverKey() As Integer
        Get
            Return _driverKey
        End Get
    End Property

    Public ReadOnly Property PaidKey() As Integer
        Get
            Return _paidKey
        End Get
    End Property

    Public ReadOnly Property UnpadKey() As Integer
        Get
            Return _unpayKey
        End Get
    End Property

    Public ReadOnly Property UpdateKey() As Integer
        Get
            Return _updateKey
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

    Public ReadOnly Property EcommerceOrderNo() As Long
        Get
            Return _ecommerceOrderNo
        End Get
    End Property

    Public ReadOnly Property EcommercePaymentID() As String
        Get
            Return _ecommercePaymentID
        End Get
    End Property

    Public ReadOnly Property EcommerceBankAuthID() As String
        Get
            Return _ecommerceBankAuthID
        End Get
    End Property

    Public ReadOnly Property TransactionDate() As Date
        Get
            Return _transactionDate
        End Get
    End Property

    Public ReadOnly Property OrderDteTme() As Date
        Get
            Return _orderDteTme
        End Get
    End Property

    Public ReadOnly Property BumpDteTme() As Date
        Get
            Return _bumpDteTme
        End Get
    End Property

    Public ReadOnly Property DriverDteTme() As Date
        Get
            Return _driverDteTme
        End Get
    End Property

    Public ReadOnly Property PaidDteTme() As Date
        Get
            Return _paidDteTme
        End Get
    End Property

    Public ReadOnly Property UnpayDteTme() As Date
        Get
            Return _unpayDteTme
        End Get
    End Property

    Public ReadOnly Property CancelDteTme() As Date
        Get
            Return _cancelDteTme
        End Get
    End Property

    Public ReadOnly Property CreateDteTme() As Date
        Get
            Return _createDteTme
        End Get
    End Property

    Public ReadOnly Property UpdateDteTme() As Date
        Get
            Return _updateDteTme
        End Get
    End Property

    Public ReadOnly Property TimedDteTme() As Date
        Get
            Return _timedDteTme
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

    Public ReadOnly Property Detail() As List(Of iPOSOrderDetail)
        Get
            Return _detail
        End Get
    End Property

    Public Property OrderModified() As Boolean
        Get
            Return _orderModified
        End Get
        Set(value As Boolean)
            _orderModified = value
        End Set
    End Property

    Public Property OrderReduction() As Decimal
        Get
            Return _orderReduction
        End Get
        Set(value As Decimal)
            _orderReduction = value
        End Set
    End Property

    Public ReadOnly Property ParentKeyMappings() As Dictionary(Of Long, Long)
        Get
            Return _parentKeyMappings
        End Get
    End Property

    Public ReadOnly Property PromoGroupKeyMappings() As Dictionary(Of Long, Long)
        Get
            Return _promoGroupKeyMappings
        End Get
    End Property

    Public ReadOnly Property PromoGroupKeyItems() As Dictionary(Of Long, Long)
        Get
            Return _promoGroupKeyItems
        End Get
    End Property

    Public Property PrepaidDelivery() As Boolean
        Get
            Return _prepaidDelivery
        End Get
        Set(value As Boolean)
            _prepaidDelivery = value
        End Set
    End Property

    ''' <summary>
    ''' Expects a row shaped like the GetOrders query. OrderKey, WorkStation, Status and the four
    ''' totals are converted directly, so a DBNull in any of them throws InvalidCastException. Every
    ''' other column goes through MxDataUtility with a default of 0, empty string, False or Nothing.
    ''' For a Date, Nothing is Date.MinValue, which is what each "&lt;&gt; Nothing" date test in the
    ''' class checks for. MapRevenueCentre and SetTransactionDate run after all columns are read
    ''' because they depend on the staff key and the dates.
    ''' </summary>
    Public Sub New(row As DataRow)

        _orderKey = row("OrderKey")
        _workStation = row("WorkStation")
        _status = row("Status")
        _totalSales = row("TotalSales")
        _totalTax = row("TotalTax")
        _totalTend = row("TotalTend")
        _totalCash = row("TotalCash")
        _driverKey = MxDataUtility.IntegerValue(row("DriverKey"), 0)
        _driverStaffName = MxDataUtility.StringValue(row("DriverStaffName"), String.Empty)
        _paidKey = MxDataUtility.IntegerValue(row("PaidKey"), 0)
        _unpayKey = MxDataUtility.IntegerValue(row("UnpayKey"), 0)
        _updateKey = MxDataUtility.IntegerValue(row("UpdateKey"), 0)
        _updateStaffName = MxDataUtility.StringValue(row("UpdateStaffName"), String.Empty)
        _cancelKey = MxDataUtility.IntegerValue(row("CancelKey"), 0)
        _cancelStaffName = MxDataUtility.StringValue(row("CancelStaffName"), String.Empty)
        _customerKey = MxDataUtility.IntegerValue(row("CustomerKey"), 0)
        _staffKey = MxDataUtility.IntegerValue(row("StaffKey"), 0)
        _staffName = MxDataUtility.StringValue(row("StaffName"), String.Empty)
        _ecommerceOrderNo = MxDataUtility.LongValue(row("EcommerceOrderNo"), 0)
        _ecommercePaymentID = MxDataUtility.StringValue(row("EcommercePaymentID"), String.Empty)
        _ecommerceBankAuthID = MxDataUtility.StringValue(row("EcommerceBankAuthID"), String.Empty)
        _orderDteTme = MxDataUtility.DateTimeValue(row("OrderDteTme"), Nothing)
        _bumpDteTme = MxDataUtility.DateTimeValue(row("BumpDteTme"), Nothing)
        _driverDteTme = MxDataUtility.DateTimeValue(row("DriverDteTme"), Nothing)
        _paidDteTme = MxDataUtility.DateTimeValue(row("PaidDteTme"), Nothing)
        _unpayDteTme = MxDataUtility.DateTimeValue(row("UnpayDteTme"), Nothing)
        _cancelDteTme = MxDataUtility.DateTimeValue(row("CancelDteTme"), Nothing)
        _createDteTme = MxDataUtility.DateTimeValue(row("CreateDteTme"), Nothing)
        _updateDteTme = MxDataUtility.DateTimeValue(row("UpdateDteTme"), Nothing)
        _timedDteTme = MxDataUtility.DateTimeValue(row("TimedDteTme"), Nothing)
        _orderTypeKey = MxDataUtility.IntegerValue(row("OrderTypeKey"), 0)
        _orderTypeName = MxDataUtility.StringValue(row("OrderTypeName"), String.Empty)
        _companyCar = MxDataUtility.BooleanValue(row("CompanyCar"), False)
        _startTme = MxDataUtility.IntegerValue(row("StartTme"), 0)
        _makeTme = MxDataUtility.IntegerValue(row("MakeTme"), 0)
        _monitor = MxDataUtility.IntegerValue(row("Monitor"), 0)

        ' Converting an Integer to an enum keeps the value even when no member has that number, so
        ' only Aborted (200) gets special handling in Add.
        Try
            _orderStatus = CType(_status, OrderStatus)
        Catch ex As Exception
            _orderStatus = OrderStatus.Standard
        End Try

        ' Map Revenue centre
        MapRevenueCentre()

        ' Set transaction date
        SetTransactionDate()

        ' Defaults
        _prepaidDelivery = False

        ' Create mapping dictionaries
        _parentKeyMappings = New Dictionary(Of Long, Long)
        _promoGroupKeyMappings = New Dictionary(Of Long, Long)
        _promoGroupKeyItems = New Dictionary(Of Long, Long)

    End Sub

    ''' <summary>
    ''' For a timed order the transaction date is the paid time once it is paid, otherwise the timed
    ''' time; any other order uses its order time. Example: an order placed at 14:00 for 18:30 and
    ''' paid at 18:40 gives 18:40, and the same order still unpaid gives 18:30. An order with
    ''' neither a timed time nor an order time gets Date.MinValue.
    ''' </summary>
    Private Sub SetTransactionDate()

        If _timedDteTme <> Nothing Then
            If _paidDteTme <> Nothing Then
                _transactionDate = _paidDteTme
            Else
                _transactionDate = _timedDteTme
            End If
        Else
            _transactionDate = _orderDteTme
        End If

    End Sub

    ''' <summary>
    ''' Runs in the constructor after _staffKey is read. It classes the order by the staff key that
    ''' entered it, not by order type, and the result drives both MapServiceType and the aborted
    ''' flag's subtype in Add.
    ''' </summary>
    Private Sub MapRevenueCentre()

        Select Case _staffKey

            Case _staffKeyInternetOrders, _staffKeyInternetOrdersUnpaid
                _revenueCentreID = RevenueCentre.Online

            Case Else
                _revenueCentreID = RevenueCentre.InStore

        End Select

    End Sub

    ''' <summary>
    ''' Compares only the order time with the given date. Example: an order at 12:00 gives -1
    ''' against 12:05, 1 against 11:55 and 0 against 12:00. An unset order time is Date.MinValue and
    ''' so sorts before any set date.
    ''' </summary>
    Public Function CompareTo(ByVal orderTime As Date) As Integer Implements IComparable(Of Date).CompareTo

        If _orderDteTme < orderTime Then
            Return -1
        ElseIf _orderDteTme > orderTime Then
            Return 1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' GetOrders uses this to decide whether an order changed since it was cached. It compares key,
    ''' sales, tax, tender, status and eight event times (create, update, paid, unpay, driver, bump,
    ''' cancel, timed), and nothing else. A change only to order time, cash total, staff, customer,
    ''' order type, company car, timers, monitor or detail lines leaves two orders equal. other must
    ''' not be Nothing, because its properties are read straight away.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As iPOSOrder) As Boolean Implements IEquatable(Of iPOSOrder).Equals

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

        If _createDteTme <> other.CreateDteTme Then
            Return False
        End If

        If _updateDteTme <> other.UpdateDteTme Then
            Return False
        End If

        If _paidDteTme <> other.PaidDteTme Then
            Return False
        End If

        If _unpayDteTme <> other.UnpayDteTme Then
            Return False
        End If

        If _driverDteTme <> other.DriverDteTme Then
            Return False
        End If

        If _bumpDteTme <> other.BumpDteTme Then
            Return False
        End If

        If _cancelDteTme <> other.CancelDteTme Then
            Return False
        End If

        If _timedDteTme <> other.TimedDteTme Then
            Return False
        End If

        If _status <> other.Status Then
            Return False
        End If

        Return True

    End Function

    Public Overloads Function Equals(ByVal data As DataSet) As Boolean

        Dim cancelled As Boolean
        Dim aborted As Boolean
        Dim driverTime As Date
        Dim bumpTime As Date
        Dim paidTime As Date
        Dim unpayTime As Date
        Dim updateTime As Date
        Dim timedTime As Date

        If (data IsNot Nothing AndAlso data.Tables(0).Rows.Count > 0) Then

            cancelled = False
            aborted = False
            ' Each collected time stays Date.MinValue unless a matching row is found. A time
            ' absent from both the stored rows and this order therefore compares equal below.
            driverTime = Nothing
            bumpTime = Nothing
            paidTime = Nothing
            unpayTime = Nothing
            updateTime = Nothing
            timedTime = Nothing

            For Each order As DataRow In data.Tables(0).Rows

                Select Case MxDataUtility.StringValue(order("RecordType"), String.Empty)

                    Case "H"
                        ' ########################################################################################
                        ' Transaction Header...
                        ' ########################################################################################

                        If _orderKey <> MxDataUtility.LongValue(order("TransactionID"), 0) Then
                            Return False
                        ElseIf _totalSales <> MxDataUtility.DecimalValue(order("PollAmount"), 0) Then
                            Return False
                        ElseIf _totalTax <> MxDataUtility.DecimalValue(order("ItemTax"), 0) Then
                            Return False
                        End If

                        Continue For

                    Case "I"
                        ' ########################################################################################
                        ' Transaction Item...
                        ' ########################################################################################

                        Continue For

                End Select

                Select Case MxDataUtility.StringValue(order("RecordSubType"), String.Empty)

                    Case "OrderCancelled"
                        cancelled = True
                    Case "OrderAborted"
                        aborted = True
                    Case "OrderUnconfirmed"
                        aborted = True
                    Case "DriverTime"
                        driverTime = MxDataUtility.DateTimeValue(order("PLUCode"), Nothing)
                    Case "BumpTime"
                        bumpTime = MxDataUtility.DateTimeValue(order("PLUCode"), Nothing)
                    Case "PaidTime"
                        paidTime = MxDataUtility.DateTimeValue(order("PLUCode"), Nothing)
                    Case "UnpayTime"
                        unpayTime = MxDataUtility.DateTimeValue(order("PLUCode"), Nothing)
                    Case "UpdateTime"
                        updateTime = MxDataUtility.DateTimeValue(order("PLUCode"), Nothing)
                    Case "TimedOrderTime"
                        timedTime = MxDataUtility.DateTimeValue(order("PLUCode"), Nothing)

                End Select

            Next ' For Each order As DataRow In data.Tables(0).Rows

            '#############################################
            ' Header checks...
            '#############################################

            If _cancelDteTme <> Nothing Then
                ' A cancelled order is judged only by whether the stored transaction also has an
                ' OrderCancelled row, and none of its times are compared. In the same way, an
                ' order with raw status 200 is judged only by an OrderAborted or OrderUnconfirmed
                ' row.
                If cancelled = True Then
                    Return True
                Else
                    Return False
                End If
            Else

                If _status = 200 Then
                    If aborted = True Then
                        Return True
                    Else
                        Return False
                    End If
                End If

            End If

            '#############################################
            ' Find a specific timer item to compare...
            '#############################################

            If _driverDteTme <> driverTime Then
                Return False
            End If

            ' The remaining checks each compare a time that AddTimes writes as an S row. A time
            ' set on only one side, or differing at all, fails the match. Order, create and cancel
            ' times and the tender amount are not compared here.
            If _paidDteTme <> paidTime Then
                Return False
            End If

            If _unpayDteTme <> unpayTime Then
                Return False
            End If

            ' The bump time is compared only when the order has a make monitor, matching AddTimes,
            ' which writes a BumpTime row only in that case. Without a monitor, a changed bump
            ' time alone does not make the stored transaction differ.
            If _monitor <> 0 AndAlso _bumpDteTme <> bumpTime Then
                Return False
            End If

            If _updateDteTme <> updateTime Then
                Return False
            End If

            If _timedDteTme <> timedTime Then
                Return False
            End If

            Return True

        End If

        Return False

    End Function

    ''' <summary>
    ''' Forwards to Equals(iPOSOrder). Any other argument, Nothing included, throws
    ''' InvalidCastException instead of returning False.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        If Not (TypeOf obj Is iPOSOrder) Then
            Throw New InvalidCastException("The 'obj' argument is not a iPOSOrder object.")
        End If

        Return Equals(DirectCast(obj, iPOSOrder))

    End Function

    ''' <summary>
    ''' Loads the order's detail lines, and under the negated key the lines removed from an earlier
    ''' version; for example, order 1234 reads deletions stored as -1234. This must run before Add,
    ''' which writes nothing while the detail is Nothing. GetOrders calls it for each order it
    ''' returns.
    ''' </summary>
    Public Sub GetDetail()

        _detail = iPOSOrderDetail.GetDetail(Me, _orderKey)
        _deletions = iPOSOrderDetail.GetDetail(Me, _orderKey * -1)

    End Sub

    ''' <summary>
    ''' Writes the whole order inside one SQL transaction and returns False only when an exception
    ''' was caught. An order with no detail lines returns True without opening a transaction.
    ''' CheckUnique can return False because the stored version matches or because its rollback
    ''' failed. In that case Add returns True, but the Finally block still passes False to
    ''' CloseSqlTransaction, as it does after an exception.
    ''' </summary>
    Public Function Add() As Boolean Implements IiPOSOrder.Add

        Dim success As Boolean = True
        ' CheckUnique fills this with the stored version number, or 0 when none exists. It is
        ' passed to each AddRowDB call and to each detail and deletion line.
        Dim transactionVersion As Integer = 0

        If _detail Is Nothing OrElse _detail.Count <= 0 Then
            Return True
        End If

        Try
            ' Start SQL Transaction...
            iPOS.OpenSqlTransaction()

            ' Check to see if the transaction is unique otherwise do nothing...
            If Not CheckUnique(transactionVersion) Then
                success = False
                Return True
            End If

            Dim oldDriverKey As Integer = 0

            ' For a prepaid delivery the driver key is zeroed before any row is written, so the
            ' header, flag and timer rows carry 0. Only the normal path writes the PrepaidDelivery
            ' row that keeps the original key; for example, driver 17 gives 0 on the header and 17
            ' on that flag row. The field keeps the zero after Add returns.
            If _prepaidDelivery Then
                oldDriverKey = _driverKey
                _driverKey = 0
            End If

            '#############################################################################
            ' Transaction header...
            '#############################################################################

            '
            ' Cancelled orders...
            '
            If _cancelDteTme <> Nothing Then

                ' A cancelled order gets a header, an OrderCancelled flag naming who cancelled it,
                ' and its timer rows. It gets no detail, deletion, payment, tax or order type
                ' rows. The header's tenth argument is 0 here and in the aborted path, and 1 for a
                ' normal order. When the order has an update time, the header's text argument
                ' carries the original order time.
                iPOS.AddRowDB("H",
                              String.Empty,
                              _orderKey,
                              _workStation,
                              _transactionDate,
                              _staffKey,
                              _staffName,
                              _driverKey,
                              _totalSales,
                              0,
                              If(_updateDteTme <> Nothing, _orderDteTme.ToString("dd-MMM-yyyy HH:mm:ss"), String.Empty),
                              0,
                              _customerKey,
                              0,
                              0,
                              _totalTax,
                              transactionVersion,
                              String.Empty,
                              CInt(_revenueCentreID),
                              CInt(MapServiceType()))

                iPOS.AddRowDB("F",
                              "OrderCancelled",
                              _orderKey,
                              _workStation,
                              _transactionDate,
                              _staffKey,
                              _staffName,
                              _driverKey,
                              _totalSales,
                              1,
                              _cancelStaffName,
                              _cancelKey,
                              _customerKey,
                              0,
                              0,
                              _totalTax,
                              transactionVersion,
                              String.Empty,
                              Nothing,
                              Nothing)

                AddTimes(transactionVersion)
            ElseIf _orderStatus = OrderStatus.Aborted Then

                ' An aborted order is written as a header and one flag row only, with no timer
                ' rows. The flag names the order's own staff member, because no separate abort key
                ' is held.
                iPOS.AddRowDB("H",
                              String.Empty,
                              _orderKey,
                              _workStation,
                              _transactionDate,
                              _staffKey,
                              _staffName,
                              _driverKey,
                              _totalSales,
                              0,
                              If(_updateDteTme <> Nothing, _orderDteTme.ToString("dd-MMM-yyyy HH:mm:ss"), String.Empty),
                              0,
                              _customerKey,
                              0,
                              0,
                              _totalTax,
                              transactionVersion,
                              String.Empty,
                              CInt(_revenueCentreID),
                              CInt(MapServiceType()))

                ' Online orders get the subtype OrderUnconfirmed and all others OrderAborted;
                ' Equals(DataSet) accepts either as aborted.
                iPOS.AddRowDB("F",
                              If(_revenueCentreID <> RevenueCentre.Online, "OrderAborted", "OrderUnconfirmed"),
                              _orderKey,
                              _workStation,
                              _transactionDate,
                              _staffKey,
                              _staffName,
                              _driverKey,
                              _totalSales,
                              1,
                              _staffName,
                              _staffKey,
                              _customerKey,
                              0,
                              0,
                              _totalTax,
                              transactionVersion,
                              String.Empty,
                              Nothing,
                              Nothing)

            Else
                ' Normal orders write the header first, then the optional PrepaidDelivery flag,
                ' detail lines, deletions, the update flag, timers, and the OrderType, Tax,
                ' Payment, eCommerce, CompanyCar and Reduction rows.
                iPOS.AddRowDB("H",
                              String.Empty,
                              _orderKey,
                              _workStation,
                              _transactionDate,
                              _staffKey,
                              _staffName,
                              _driverKey,
                              _totalSales,
                              1,
                              If(_updateDteTme <> Nothing, _orderDteTme.ToString("dd-MMM-yyyy HH:mm:ss"), String.Empty),
                              0,
                              _customerKey,
                              0,
                              0,
                              _totalTax,
                              transactionVersion,
                              String.Empty,
                              CInt(_revenueCentreID),
                              CInt(MapServiceType()))

                If _prepaidDelivery Then
                    ' The key argument is the driver saved above, while the driver key argument is
                    ' already 0.
                    iPOS.AddRowDB("F",
                              "PrepaidDelivery",
                              _orderKey,
                              _workStation,
                              _transactionDate,
                              _staffKey,
                              _staffName,
                              _driverKey,
                              _totalSales,
                              1,
                              _driverStaffName,
                              oldDriverKey,
                              _customerKey,
                              0,
                              0,
                              _totalTax,
                              transactionVersion,
                              String.Empty,
                              Nothing,
                              Nothing)
                End If

                ' Header items required...
                ' Order Type

                ' Tender
                ' Tax

                Dim paymentEntered As Boolean = False

                '
                ' Detail...
                '
                For Each d As iPOSOrderDetail In _detail

                    ' Each detail line's Add receives this order and the shared version. The loop
                    ' also notes whether any line is a payment, which decides below whether a cash
                    ' payment for the full total is added. ApplyPromoGroups runs only after every
                    ' line has been handled.
                    d.Add(Me, transactionVersion)

                    If d.Type = iPOSOrderDetail.DetailType.Payment Then
                        paymentEntered = True
                    End If

                Next

                '
                ' Adjust promo groupings via key pairs...
                '

                ApplyPromoGroups()

                '
                ' Ensure any deletions are taken into account...
                '
                For Each d As iPOSOrderDetail In _deletions

                    ' Lines removed from an earlier version are handled after the current lines
                    ' and the promo regrouping, using the same version number.
                    d.AddDeletion(Me, transactionVersion)

                Next

                If _updateDteTme <> Nothing Then

                    ' Only orders with an update time get this flag, which names the staff member
                    ' and key that made the update.
                    iPOS.AddRowDB("F",
                                  "OrderUpdated",
                                  _orderKey,
                                  _workStation,
                                  _transactionDate,
                                  _staffKey,
                                  _staffName,
                                  _driverKey,
                                  _totalSales,
                                  1,
                                  _updateStaffName,
                                  _updateKey,
                                  _customerKey,
                                  0,
                                  0,
                                  _totalTax,
                                  transactionVersion,
                                  String.Empty,
                                  Nothing,
                                  Nothing)

                End If

                ' This is the same AddTimes call as in the cancelled path, so both paths write
                ' identical timer rows for the same order.
                AddTimes(transactionVersion)

                iPOS.AddRowDB("F",
                              "OrderType",
                              _orderKey,
                              _workStation,
                              _transactionDate,
                              _staffKey,
                              _staffName,
                              _driverKey,
                              _totalSales,
                              1,
                              _orderTypeName,
                              _orderTypeKey,
                              _customerKey,
                              0,
                              0,
                              0,
                              transactionVersion,
                              String.Empty,
                              Nothing,
                              Nothing)

                ' Tax goes in as the amount of its own row with the tax argument 0, whereas the
                ' header carries it in the tax argument.
                iPOS.AddRowDB("F",
                              "Tax",
                              _orderKey,
                              _workStation,
                              _transactionDate,
                              _staffKey,
                              _staffName,
                              _driverKey,
                              _totalTax,
                              1,
                              String.Empty,
                              0,
                              _customerKey,
                              0,
                              0,
                              0,
                              transactionVersion,
                              String.Empty,
                              Nothing,
                              Nothing)

                If Not paymentEntered Then

                    ' With no payment line, the whole TotalSales is recorded as a CASH payment.
                    ' Example: an 18.90 order with no payment detail gets one Payment row of 18.90
                    ' with the text CASH.
                    iPOS.AddRowDB("F",
                                  "Payment",
                                  _orderKey,
                                  _workStation,
                                  _transactionDate,
                                  _staffKey,
                                  _staffName,
                                  _driverKey,
                                  _totalSales,
                                  1,
                                  _cashType,
                                  0,
                                  _customerKey,
                                  0,
                                  0,
                                  0,
                                  transactionVersion,
                                  String.Empty,
                                  Nothing,
                                  Nothing)

                End If

                '
                ' Add eCommerce order number...
                '

                If _ecommerceOrderNo > 0 Then

                    ' Written only for a positive order number, which is passed both as text and
                    ' as the key value.
                    iPOS.AddRowDB("F",
                                  "eCommerceOrderNo",
                                  _orderKey,
                                  _workStation,
                                  _transactionDate,
                                  _staffKey,
                                  _staffName,
                                  _driverKey,
                                  0,
                                  0,
                                  _ecommerceOrderNo.ToString(),
                                  EcommerceOrderNo,
                                  _customerKey,
                                  0,
                                  0,
                                  0,
                                  transactionVersion,
                                  String.Empty,
                                  Nothing,
                                  Nothing)

                End If

                '
                ' Company car details...
                '
                If _companyCar Then

                    ' The row carries amount 0 and the CASH text; its presence alone marks a
                    ' company car order.
                    iPOS.AddRowDB("F",
                                  "CompanyCar",
                                  _orderKey,
                                  _workStation,
                                  _transactionDate,
                                  _staffKey,
                                  _staffName,
                                  _driverKey,
                                  0,
                                  1,
                                  _cashType,
                                  0,
                                  _customerKey,
                                  0,
                                  0,
                                  0,
                                  transactionVersion,
                                  String.Empty,
                                  Nothing,
                                  Nothing)

                End If

                '
                ' Reduction?
                '
                If _orderReduction <> 0 Then

                    ' The amount comes from GetOrders or CheckUnique and is positive when the
                    ' total fell. The row is attributed to the update staff member and key.
                    iPOS.AddRowDB("F",
                                  "Reduction",
                                  _orderKey,
                                  _workStation,
                                  _transactionDate,
                                  _staffKey,
                                  _staffName,
                                  _driverKey,
                                  _orderReduction,
                                  1,
                                  _updateStaffName,
                                  _updateKey,
                                  _customerKey,
                                  0,
                                  0,
                                  0,
                                  transactionVersion,
                                  String.Empty,
                                  Nothing,
                                  Nothing)
                End If

            End If

        Catch ex As Exception
            ' Any failure, including one raised while writing a detail or deletion line, is logged
            ' with the order key. The Finally block then closes the transaction with False, and
            ' Add returns False.
            LogEvent(EventLogEntryType.Error, "iPOSOrder exception occurred adding order (OrderKey={0}). {1}", _orderKey, ex.ToString())
            success = False
        Finally
            iPOS.CloseSqlTransaction(success)
        End Try

        Return success

    End Function

    ''' <summary>
    ''' For each entry of _promoGroupKeyItems, this looks up the promo group key in
    ''' _promoGroupKeyMappings and calls UpdateParentIdDB with the entry's key and the mapped value.
    ''' Example: items {501: 7} and mappings {7: 498} call UpdateParentIdDB(501, 498). A promo group
    ''' key with no mapping, or a key or mapped value that is not above zero, is logged as a warning
    ''' and skipped, and the remaining entries still run.
    ''' </summary>
    Private Sub ApplyPromoGroups()

        For Each key As Long In _promoGroupKeyItems.Keys

            Dim promoGroupkey As Long = _promoGroupKeyItems(key)

            If _promoGroupKeyMappings.ContainsKey(promoGroupkey) = False Then

                MxLogger.LogWarning(MxLogger.LogCategory.AppErrorOrWarning, MxLogger.EventId.GeneralDataWarning, 0, "iPOS", Nothing, "Missing matching Item referenced by PromoGroupKey ({0}) for OrderKey ({1})", promoGroupkey, _orderKey)

            Else

                Dim newPromoGroupKey As Long = _promoGroupKeyMappings(promoGroupkey)

                If key > 0 AndAlso newPromoGroupKey > 0 Then

                    iPOS.UpdateParentIdDB(key, newPromoGroupKey)

                Else

                    MxLogger.LogWarning(MxLogger.LogCategory.AppErrorOrWarning, MxLogger.EventId.GeneralDataWarning, 0, "iPOS", Nothing, "Invalid SalesMainID's for PromoGroupKey ({0}) for OrderKey ({1})", promoGroupkey, _orderKey)

                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Method ensure the order is unique or does not exist already.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckUnique(ByRef transactionVersion As Integer) As Boolean

        ' Returns True when Add should go on writing and False when it should skip the order.
        ' transactionVersion comes back as the stored version, or 0 when none exists.
        Dim success As Boolean = True
        Dim result As DataSet = Nothing

        ' No stored header for this order key means a new order: the version is 0 and the order is
        ' written.
        If iPOS.GetTransactionVersion("H", _orderKey, transactionVersion) = False Then

            transactionVersion = 0
            Return True

        Else

            ' A change already detected against the cache skips the comparison with the stored
            ' copy. The stored version is rolled back and True returned, or False if the rollback
            ' fails. Any reduction was already set by GetOrders.
            If _orderModified = True Then

                If iPOS.RollbackTransaction(_orderKey, transactionVersion) = False Then
                    success = False
                End If

                Return success

            End If

            ' If the stored transaction cannot be read, True lets Add go ahead without a rollback.
            If iPOS.GetTransaction(_orderKey, result, transactionVersion) = False Then
                Return True
            End If

            ' A stored transaction that Equals(DataSet) finds identical means there is nothing to
            ' write.
            If Equals(result) = True Then
                Return False
            End If

            '
            ' If order amount has changed, record this as a reduction
            '
            If _totalSales < MxDataUtility.DecimalValue(result.Tables(0).Rows(0).Item("PollAmount"), 0) Then
                ' Compares against PollAmount in the first row of the stored result. Example:
                ' stored 25.00 and now 20.00 gives a reduction of 5.00. A higher new total leaves
                ' any earlier reduction untouched.
                _orderReduction = MxDataUtility.DecimalValue(result.Tables(0).Rows(0).Item("PollAmount"), 0) - _totalSales
            End If

            ' The differing stored version is rolled back before Add writes the new rows under the
            ' same version number.
            If iPOS.RollbackTransaction(_orderKey, transactionVersion) = False Then
                success = False
            End If

        End If

        Return success

    End Function

    ''' <summary>
    ''' Whole seconds from start to event, negative when the event is earlier; the week arguments
    ''' have no effect on a seconds difference. Example: 12:00:00 to 12:03:30 gives 210.
    ''' </summary>
    Private Function CalculateTimeOffset(ByVal startTime As Date, ByVal eventTime As Date) As Decimal
        Return DateDiff(DateInterval.Second, startTime, eventTime, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
    End Function

    Private Sub AddTimes(ByVal transactionVersion As Integer)

        ' Offsets are measured from the order time. If that is unset they are measured from
        ' Date.MinValue, which gives very large offsets.
        Dim startTime As Date = _orderDteTme

        '
        ' Order Time..
        '
        If _orderDteTme <> Nothing Then

            ' The order and create times are written with amount 0. Each later time carries its
            ' offset from the order time as the amount and its own date and time as text.
            iPOS.AddRowDB("S",
                          "OrderTime",
                          _orderKey,
                          _workStation,
                          _transactionDate,
                          _staffKey,
                          _staffName,
                          _driverKey,
                          0,
                          1,
                          _orderDteTme.ToString("dd-MMM-yyyy HH:mm:ss"),
                          0,
                          _customerKey,
                          0,
                          0,
                          0,
                          transactionVersion,
                          String.Empty,
                          Nothing,
                          Nothing)

        End If

        '
        ' Create Time...
        '
        If _createDteTme <> Nothing Then

            iPOS.AddRowDB("S",
                          "CreateTime",
                          _orderKey,
                          _workStation,
                          _transactionDate,
                          _staffKey,
                          _staffName,
                          _driverKey,
                          0,
                          1,
                          _createDteTme.ToString("dd-MMM-yyyy HH:mm:ss"),
                          0,
                          _customerKey,
                          0,
                          0,
                          0,
                          transactionVersion,
                          String.Empty,
                          Nothing,
                          Nothing)

        End If


        '
        ' Update Time...
        '
        If _updateDteTme <> Nothing Then

            ' The update, unpay, driver and cancel rows also pass the key of the staff member
            ' involved in that event.
            iPOS.AddRowDB("S",
                          "UpdateTime",
                          _orderKey,
                          _workStation,
                          _transactionDate,
                          _staffKey,
                          _staffName,
                          _driverKey,
                          CalculateTimeOffset(startTime, _updateDteTme),
                          1,
                          _updateDteTme.ToString("dd-MMM-yyyy HH:mm:ss"),
                          _updateKey,
                          _customerKey,
                          0,
                          0,
                          0,
                          transactionVersion,
                          String.Empty,
                          Nothing,
                          Nothing)

        End If

        '
        ' Timed Time...
        '
        If _timedDteTme <> Nothing Then

            iPOS.AddRowDB("S",
                          "TimedOrderTime",
                          _orderKey,
                          _workStation,
                          _transactionDate,
                          _staffKey,
                          _staffName,
                          _driverKey,
                          CalculateTimeOffset(startTime, _timedDteTme),
                          1,
                          _timedDteTme.ToString("dd-MMM-yyyy HH:mm:ss"),
                          0,
                          _customerKey,
                          0,
                          0,
                          0,
                          transactionVersion,
                          String.Empty,
                          Nothing,
                          Nothing)

        End If

        '
        ' Bump Time...
        '
        If _bumpDteTme <> Nothing AndAlso _monitor <> 0 Then

            ' A bump time is written only when the order has a make monitor. Equals(DataSet)
            ' compares the bump time only in that case.
            iPOS.AddRowDB("S",
                          "BumpTime",
                          _orderKey,
                          _workStation,
                          _transactionDate,
                          _staffKey,
                          _staffName,
                          _driverKey,
                          CalculateTimeOffset(startTime, _bumpDteTme),
                          1,
                          _bumpDteTme.ToString("dd-MMM-yyyy HH:mm:ss"),
                          0,
                          _customerKey,
                          0,
                          0,
                          0,
                          transactionVersion,
                          String.Empty,
                          Nothing,
                          Nothing)

        End If

        '
        ' Paid Time...
        '
        If _paidDteTme <> Nothing Then

            iPOS.AddRowDB("S",
                          "PaidTime",
                          _orderKey,
                          _workStation,
                          _transactionDate,
                          _staffKey,
                          _staffName,
                          _driverKey,
                          CalculateTimeOffset(startTime, _paidDteTme),
                          1,
                          _paidDteTme.ToString("dd-MMM-yyyy HH:mm:ss"),
                          0,
                          _customerKey,
                          0,
                          0,
                          0,
                          transactionVersion,
                          String.Empty,
                          Nothing,
                          Nothing)

        End If

        '
        ' Unpay Time...
        '
        If _unpayDteTme <> Nothing Then

            iPOS.AddRowDB("S",
                          "UnpayTime",
                          _orderKey,
                          _workStation,
                          _transactionDate,
                          _staffKey,
                          _staffName,
                          _driverKey,
                          CalculateTimeOffset(startTime, _unpayDteTme),
                          1,
                          _unpayDteTme.ToString("dd-MMM-yyyy HH:mm:ss"),
                          _unpayKey,
                          _customerKey,
                          0,
                          0,
                          0,
                          transactionVersion,
                          String.Empty,
                          Nothing,
                          Nothing)

        End If

        '
        ' Driver time..
        '
        If _driverDteTme <> Nothing Then

            ' For a prepaid delivery _driverKey is already 0 here, so both driver key arguments of
            ' this row are 0.
            iPOS.AddRowDB("S",
                          "DriverTime",
                          _orderKey,
                          _workStation,
                          _transactionDate,
                          _staffKey,
                          _staffName,
                          _driverKey,
                          CalculateTimeOffset(startTime, _driverDteTme),
                          1,
                          _driverDteTme.ToString("dd-MMM-yyyy HH:mm:ss"),
                          _driverKey,
                          _customerKey,
                          0,
                          0,
                          0,
                          transactionVersion,
                          String.Empty,
                          Nothing,
                          Nothing)

        End If

        '
        ' Cancel Time...
        '
        If _cancelDteTme <> Nothing Then

            iPOS.AddRowDB("S",
                          "CancelTime",
                          _orderKey,
                          _workStation,
                          _transactionDate,
                          _staffKey,
                          _staffName,
                          _driverKey,
                          CalculateTimeOffset(startTime, _cancelDteTme),
                          1,
                          _cancelDteTme.ToString("dd-MMM-yyyy HH:mm:ss"),
                          _cancelKey,
                          _customerKey,
                          0,
                          0,
                          0,
                          transactionVersion,
                          String.Empty,
                          Nothing,
                          Nothing)

        End If

        '
        ' Start timer...
        '
        If _startTme <> 0 Then

            ' The start and make timers are stored numbers rather than times. They go in as
            ' amounts with the transaction date as text, and only when nonzero.
            iPOS.AddRowDB("S",
                          "StartTimer",
                          _orderKey,
                          _workStation,
                          _transactionDate,
                          _staffKey,
                          _staffName,
                          _driverKey,
                          _startTme,
                          1,
                          _transactionDate.ToString("dd-MMM-yyyy HH:mm:ss"),
                          0,
                          _customerKey,
                          0,
                          0,
                          0,
                          transactionVersion,
                          String.Empty,
                          Nothing,
                          Nothing)

        End If

        '
        ' Make timer...
        '
        If _makeTme <> 0 Then

            ' Unlike the rows above, the MakeMonitor row after this block has no condition and
            ' records the monitor number, including 0.
            iPOS.AddRowDB("S",
                          "MakeTimer",
                          _orderKey,
                          _workStation,
                          _transactionDate,
                          _staffKey,
                          _staffName,
                          _driverKey,
                          _makeTme,
                          1,
                          _transactionDate.ToString("dd-MMM-yyyy HH:mm:ss"),
                          0,
                          _customerKey,
                          0,
                          0,
                          0,
                          transactionVersion,
                          String.Empty,
                          Nothing,
                          Nothing)

        End If

        '
        ' Make monitor...
        '
        iPOS.AddRowDB("S",
                      "MakeMonitor",
                      _orderKey,
                      _workStation,
                      _transactionDate,
                      _staffKey,
                      _staffName,
                      _driverKey,
                      _monitor,
                      1,
                      _transactionDate.ToString("dd-MMM-yyyy HH:mm:ss"),
                      0,
                      _customerKey,
                      0,
                      0,
                      0,
                      transactionVersion,
                      String.Empty,
                      Nothing,
                      Nothing)

    End Sub

    ''' <summary>
    ''' Returns the orders in the 24 hours from orderDate that still need writing, or Nothing when
    ''' the query finds no rows; if every row is filtered out, the result is an empty list. A query
    ''' failure throws MxException, while a failure on one row is logged and only that row is
    ''' skipped. cachedOrders is read here, keyed by OrderKey, and never updated.
    ''' </summary>
    Public Shared Function GetOrders(orderDate As Date, cachedOrders As Dictionary(Of Long, IiPOSOrder)) As List(Of IiPOSOrder)

        Dim sql As New StringBuilder(1024)
        Dim result As DataSet = Nothing
        Dim errText As String = String.Empty

        sql.AppendLine("SELECT ")
        sql.AppendLine("	Orders.OrderKey ")
        sql.AppendLine(",	Orders.WorkStation ")
        sql.AppendLine(",	Orders.Status ")
        sql.AppendLine(",	Orders.TotalSales ")
        sql.AppendLine(",	Orders.TotalTax ")
        sql.AppendLine(",	Orders.TotalTend ")
        sql.AppendLine(",	Orders.TotalCash ")
        sql.AppendLine(",	Orders.DriverKey ")
        sql.AppendLine(",	DriverStaff.StaffName AS DriverStaffName ")
        sql.AppendLine(",	Orders.PaidKey ")
        sql.AppendLine(",	Orders.UnpayKey ")
        sql.AppendLine(",	Orders.UpdateKey ")
        sql.AppendLine(",	UpdateStaff.StaffName AS UpdateStaffName ")
        sql.AppendLine(",	Orders.CancelKey ")
        sql.AppendLine(",	CancelStaff.StaffName AS CancelStaffName ")
        sql.AppendLine(",	Orders.CustomerKey ")
        sql.AppendLine(",	Orders.StaffKey ")
        sql.AppendLine(",	Staff.StaffName ")

        sql.AppendLine(",	Orders.EcommerceOrderNo ")
        sql.AppendLine(",	Orders.EcommercePaymentID ")
        sql.AppendLine(",	Orders.EcommerceBankAuthID ")

        sql.AppendLine(",	Orders.OrderDteTme ")
        sql.AppendLine(",	Orders.BumpDteTme ")
        sql.AppendLine(",	Orders.DriverDteTme ")
        sql.AppendLine(",	Orders.PaidDteTme ")
        sql.AppendLine(",	Orders.UnpayDteTme ")
        sql.AppendLine(",	Orders.CancelDteTme ")
        sql.AppendLine(",	Orders.CreateDteTme ")
        sql.AppendLine(",	Orders.UpdateDteTme ")
        sql.AppendLine(",	Orders.TimedDteTme ")
        sql.AppendLine(",	OrderTypes.OrderTypeKey ")
        sql.AppendLine(",	OrderTypes.OrderTypeName ")
        sql.AppendLine(",   Orders.CompanyCar ")
        sql.AppendLine(",   Orders.StartTme ")
        sql.AppendLine(",   Orders.MakeTme ")
        sql.AppendLine(",   Orders.Monitor ")
        sql.AppendLine("FROM ")
        ' The inner join drops orders whose order type key has no OrderTypes row. The three staff
        ' aliases are left joins, so a missing staff member yields a null name, which the
        ' constructor turns into an empty string.
        sql.AppendLine(" ((((Orders INNER JOIN OrderTypes ON Orders.OrderTypeKey = OrderTypes.OrderTypeKey) ")
        sql.AppendLine(" LEFT JOIN Staff ON Orders.StaffKey = Staff.StaffKey) ")
        sql.AppendLine(" LEFT JOIN Staff AS UpdateStaff ON Orders.UpdateKey = UpdateStaff.StaffKey) ")
        sql.AppendLine(" LEFT JOIN Staff AS CancelStaff ON Orders.CancelKey = CancelStaff.StaffKey) ")
        sql.AppendLine(" LEFT JOIN Staff AS DriverStaff ON Orders.DriverKey = DriverStaff.StaffKey ")
        sql.AppendLine("WHERE ")
        ' Both branches select orders either placed or paid in [orderDate, orderDate + 1 day).
        ' Example: an orderDate at midnight picks up an order placed the evening before but paid
        ' today. Dates are formatted with the invariant culture, and only the literal delimiters
        ' differ between the branches: quotes for the SQL path and # for Access.
        If LiveLinkConfiguration.iPOSSQLDataAccessEnabled = True Then
            ' SQL only...
            sql.AppendFormat("  ((Orders.OrderDteTme >= '{0}' {1}", orderDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
            sql.AppendFormat("AND   Orders.OrderDteTme < '{0}') {1}", orderDate.AddDays(1).ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
            sql.AppendFormat("OR  (Orders.PaidDteTme >= '{0}' {1}", orderDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
            sql.AppendFormat("AND   Orders.PaidDteTme < '{0}')) {1}", orderDate.AddDays(1).ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
        Else
            ' Access compatible...
            sql.AppendFormat("  ((Orders.OrderDteTme >= #{0}# {1}", orderDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
            sql.AppendFormat("AND   Orders.OrderDteTme < #{0}#) {1}", orderDate.AddDays(1).ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
            sql.AppendFormat("OR  (Orders.PaidDteTme >= #{0}# {1}", orderDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
            sql.AppendFormat("AND   Orders.PaidDteTme < #{0}#)) {1}", orderDate.AddDays(1).ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), vbCrLf)
        End If

        If iPOS.ListAll(sql.ToString(), "Orders", result, errText) = False Then
            Throw New MxException(String.Format("Error getting orders (Date={0}). SQL error: {1}", orderDate.ToString("yyyyMMdd HH:mm:ss"), errText))
        End If

        If result IsNot Nothing AndAlso result.Tables(0).Rows.Count > 0 Then

            Dim orders As New List(Of IiPOSOrder)
            ' Unpaid timed orders due at or after now minus the configured delay in minutes are
            ' held back. Example: a 30-minute delay at 17:00 gives 16:30, so an unpaid order timed
            ' for 16:45 is skipped this run. One timed for 16:15, or any paid one, is processed.
            Dim timedOrderProcessingDelayTime As Date = Now.AddMinutes(0 - Brinofen.POS.Common.LiveLinkConfiguration.iPOSTimedOrderProcessDelay)

            For Each order As DataRow In result.Tables(0).Rows

                Try

                    Dim iPOSOrder As New iPOSOrder(order)

                    '
                    ' Do not include timed orders that are not yet to be processed...
                    '
                    If iPOSOrder.TimedDteTme <> Nothing AndAlso
                        iPOSOrder.TimedDteTme >= timedOrderProcessingDelayTime AndAlso
                        iPOSOrder.PaidDteTme = Nothing Then
                        Continue For
                    End If

                    ' Does the current order differ from what we have stored in the cache?
                    If cachedOrders.ContainsKey(iPOSOrder.OrderKey) Then
                        ' When the cached entry is an iPOSOrder, only the fields that
                        ' Equals(iPOSOrder) compares count. A change to detail lines alone
                        ' therefore leaves the order skipped.
                        If cachedOrders(iPOSOrder.OrderKey).Equals(iPOSOrder) Then
                            '
                            ' Not changed from what's in the cache, so skip it.
                            '
                            Continue For
                        Else
                            '
                            ' Order has changed from what's stored in the cache...
                            ' Set a flag that that tells Add() to do a rollback before adding
                            ' the new version. If detail has changed, the rollback will be initiated
                            ' by CheckUnique() function later during processing.
                            '
                            iPOSOrder.OrderModified = True

                            '
                            ' If amount of order has been reduced, set reduction value
                            '
                            If iPOSOrder.TotalSales < cachedOrders(iPOSOrder.OrderKey).TotalSales Then
                                ' Example: 40.00 cached and 35.00 now gives a reduction of 5.00. A
                                ' higher or equal total leaves the reduction at its default.
                                iPOSOrder.OrderReduction = cachedOrders(iPOSOrder.OrderKey).TotalSales - iPOSOrder.TotalSales
                            End If

                        End If
                    End If

                    ' Detail and deletions are loaded only for orders that pass the filters, just
                    ' before the order is added to the result.
                    iPOSOrder.GetDetail()
                    orders.Add(iPOSOrder)

                Catch ex As Exception
                    LogEvent(EventLogEntryType.Error, "iPOS: Exception occurred processing a order.{0}{0}Exception: {1}", vbCrLf, ex.ToString())
                End Try

            Next

            Return orders

        Else

            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Delivery and pickup types split on the revenue centre. For example, order type key 2 entered
    ''' under staff key 2 or 500 becomes OnlineDelivery (7), and otherwise Delivery (2). Dine-in and
    ''' any unknown order type key, including 0, fall back to PickUp. ReadyToGo maps to TakeOut and
    ''' Counter to EatIn.
    ''' </summary>
    Private Function MapServiceType() As ServiceType

        If _orderTypeKey = OrderTypeKeys.Delivery Then

            If _revenueCentreID = RevenueCentre.Online Then
                Return ServiceType.OnlineDelivery
            Else
                Return ServiceType.Delivery
            End If

        ElseIf _orderTypeKey = OrderTypeKeys.Pickup Then

            If _revenueCentreID = RevenueCentre.Online Then
                Return ServiceType.OnlinePickup
            Else
                Return ServiceType.PickUp
            End If

        ElseIf _orderTypeKey = OrderTypeKeys.DineIn Then
            ' Table orders are mapped to PickUp...
            Return ServiceType.PickUp
        ElseIf _orderTypeKey = OrderTypeKeys.ReadyToGo Then
            Return ServiceType.TakeOut
        ElseIf _orderTypeKey = OrderTypeKeys.DriveThru Then
            Return ServiceType.DriveThru
        ElseIf _orderTypeKey = OrderTypeKeys.Counter Then
            Return ServiceType.EatIn
        Else
            Return ServiceType.PickUp
        End If

    End Function

End Class
