Imports System.Text
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common

''' <summary>
''' One order history entry from the store database. Insert sends it as a header row followed by
''' financial rows for either a lay-by deposit or tender payments.
''' </summary>
Public Class RMSOrder
    Implements IRMSData

    'Within function SqlCommand_List, the first table added to the DataSet is given this name.
    Private Const TENDER_ENTRY_FIRST_TABLE As String = "tenderEntry"
    ''' <summary>
    ''' This name must match the table read back from the DataSet after SqlCommand_List in
    ''' GetHistoryTenders.
    ''' </summary>
    Private Const HISTORY_TENDER_FIRST_TABLE As String = "orderHistoryTenders"

#Region "Member Variables"
    Private _orderHistoryId As Long
    Private _transactionNumber As Long
    Private _orderId As Long
    Private _registerId As Integer
    Private _cashierId As Integer
    Private _cashierName As String
    Private _customerId As Integer
    Private _accountNumber As String
    Private _time As DateTime
    Private _deltaDeposit As Decimal
    Private _orderClosed As Boolean
    Private _tenders As List(Of RMSTenderEntry)
    Private _added As Boolean = False
#End Region

#Region "Public Properties"
    Public Property Added() As Boolean Implements IRMSData.Added
        Get
            Return _added
        End Get
        Set(value As Boolean)
            _added = value
        End Set
    End Property

    Public ReadOnly Property ID() As Long Implements IRMSData.ID
        Get
            Return _orderHistoryId
        End Get
    End Property

    Public ReadOnly Property Time() As DateTime Implements IRMSData.Time
        Get
            Return _time
        End Get
    End Property

    Public ReadOnly Property Type() As RMS.RMSType Implements IRMSData.Type
        Get
            Return RMS.RMSType.Order
        End Get
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Reads the columns selected in GetOrders by name, so a renamed or dropped SELECT column
    ''' breaks construction. GetOrders builds these while its connection is open, because
    ''' GetTenderEntries runs a query here.
    ''' </summary>
    Public Sub New(data As DataRow)

        _orderHistoryId = MxDataUtility.LongValue(data("ID"))
        ' A missing TransactionNumber reads as 0, which sends the entry down the tender path.
        _transactionNumber = MxDataUtility.LongValue(data("TransactionNumber"), 0)
        _orderId = MxDataUtility.LongValue(data("OrderID"))
        _registerId = MxDataUtility.IntegerValue(data("RegisterID"), 0)
        _cashierId = MxDataUtility.IntegerValue(data("CashierID"), 0)
        _cashierName = MxDataUtility.StringValue(data("Name"))
        _time = MxDataUtility.DateTimeValue(data("Date"))
        _deltaDeposit = MxDataUtility.DecimalValue(data("DeltaDeposit"), 0)
        _customerId = MxDataUtility.IntegerValue(data("CustomerID"))
        ' AccountNumber comes through a LEFT JOIN, so an order with no matching customer row
        ' gets an empty string.
        _accountNumber = MxDataUtility.StringValue(data("AccountNumber"), System.String.Empty)
        _orderClosed = MxDataUtility.BooleanValue(data("Closed"))

        ' Tenders are loaded only for the tender path. When TransactionNumber is positive,
        ' _tenders stays Nothing and Insert never reads it.
        If _transactionNumber <= 0 Then
            GetTenderEntries()
        End If
    End Sub
#End Region

#Region "Interface Implementation"
    Public Function Insert() As Boolean Implements IRMSData.Insert

        Dim account As String

        ' Lookup is by OrderID and time, not by history ID. A header already there counts as
        ' sent, and returning True stops a rerun from adding the rows twice.
        If RMS.CheckExists(RMS.RecordType.Header, _orderId, _time) Then Return True

        ' The setting decides whether the feed identifies the customer by account number or by
        ' customer ID as text. A customer with no account gives an empty string here.
        If LiveLinkConfiguration.RMSCustomerAccountNumberEnabled Then
            account = _accountNumber
        Else
            account = _customerId.ToString
        End If

        'Add header
        RMS.AddRowDB(RMS.RecordType.Header,
                     System.String.Empty,
                     _orderId,
                     _registerId,
                     _time,
                     _cashierId,
                     _cashierName,
                     0,
                     0,
                     System.String.Empty,
                     _orderId,
                     0,
                     Nothing,
                     0,
                     account,
                     Nothing)

        'Add financials
        If _transactionNumber > 0 Then
            'If TransactionNumber is set then there should be no tenders to add. 
            'A payment was made on a lay-by for an order that has been completed this is a lay-by deposit.
            'The delta deposit is a negative amount.
            RMS.AddRowDB(RMS.RecordType.Financial,
                         RMS.RecordSubType.LayByDeposit,
                         _orderId,
                         _registerId,
                         _time,
                         _cashierId,
                         _cashierName,
                         _deltaDeposit * -1,
                         1,
                         System.String.Empty,
                         0,
                         0,
                         Nothing,
                         0,
                         account,
                         Nothing)
        Else
            'Add a row for each tender used to pay for the order.
            Dim totalAmount As Decimal = 0
            ' An order paid in full by a zero-value coupon has no tender rows, so this loop
            ' adds nothing. The repayment row is still written with a total of 0, so the order
            ' still appears.
            For Each tender As RMSTenderEntry In _tenders
                'The amount of order history is a positive deposit payment.
                RMS.AddRowDB(RMS.RecordType.Financial,
                             RMS.RecordSubType.Payment,
                             _orderId,
                             _registerId,
                             _time,
                             _cashierId,
                             _cashierName,
                             tender.Amount,
                             1,
                             tender.Description,
                             tender.TenderID,
                             0,
                             Nothing,
                             0,
                             account,
                             Nothing)
                ' Worked example: tenders of 20.00 and 30.00 give two Payment rows and one
                ' LayByRepayment row of 50.00.
                totalAmount += tender.Amount
            Next
            'The total tender payment represents a partial deposit, this is added as an additional row.
            RMS.AddRowDB(RMS.RecordType.Financial,
                         RMS.RecordSubType.LayByRepayment,
                         _orderId,
                         _registerId,
                         _time,
                         _cashierId,
                         _cashierName,
                         totalAmount,
                         1,
                         System.String.Empty,
                         0,
                         0,
                         Nothing,
                         0,
                         account,
                         Nothing)
        End If

        ' Every path returns True, so callers learn of a failure only from an exception thrown
        ' by the calls above.
        Return True

    End Function
#End Region

#Region "Object Creation"
    ''' <summary>
    ''' Gets the order history entries from RENVATEC, to be inserted as RMS records. 
    ''' When orders are created or amended the RENVATEC historical tables are used to generate a parallel set of transactions in Microsoft's RMS. 
    ''' The cashier who made changes, the register the changes were made on, the tender used to make payments and the financial adjustments 
    ''' are recorded to mimic behaviour of the finance built into Microsoft's RMS. 
    ''' However, since RENVATEC does not record tenders for zero value amounts, thus if a coupon in completely covers the value of an order 
    ''' without a remainder surcharge value, there would be no record of the order status in RMS. That is why the tenderEntry table is joined
    ''' to the orderHistory directly. This will ensure no orders are missed in the sync.
    ''' 
    ''' Lay-Bys can present a unique problem for the miss-match of records. 
    ''' In the event a full tendering of a completed order is made on a lay-by order, the tender entries will be empty. 
    ''' This is because the transactionNumber field of the orderHistory record is null, while tender amounts are recorded 
    ''' the database, these amounts have already previously been added to the detail records by previous order history entries.
    ''' </summary>
    ''' <remarks>CheckForNew removed from function, since we are inserting into RMS DB, we need to make sure we get all records.
    ''' 19/05/2011 - Added check for orders going back to the last date.</remarks>
    Public Shared Sub GetOrders(dataList As List(Of IRMSData))

        Try
            ' The Finally closes the connection even when the query fails or throws.
            RMS.OpenRmsSqlConnection()

            Dim error_string As String = System.String.Empty
            Dim dataSet As DataSet = Nothing
            Dim sqlCmd As New StringBuilder(1024)
            sqlCmd.AppendLine("SELECT [orderHistory].ID ")
            sqlCmd.AppendLine(", [orderHistory].TransactionNumber ")
            sqlCmd.AppendLine(", [orderHistory].OrderID ")
            sqlCmd.AppendLine(", [orderHistory].CashierID ")
            sqlCmd.AppendLine(", [cashier].Name ")
            ' A history entry whose batch row is missing gets register 0 instead of being
            ' dropped.
            sqlCmd.AppendLine(", ISNULL([batch].RegisterID,0) [RegisterID] ")
            sqlCmd.AppendLine(", [orderHistory].Date ")
            sqlCmd.AppendLine(", [orderHistory].DeltaDeposit ")
            sqlCmd.AppendLine(", [order].CustomerID ")
            sqlCmd.AppendLine(", [customer].AccountNumber ")
            sqlCmd.AppendLine(", [order].Closed ")
            sqlCmd.AppendLine("FROM [orderHistory] ")
            sqlCmd.AppendLine("JOIN [order] ")
            sqlCmd.AppendLine("ON [order].ID=[orderHistory].OrderID ")
            sqlCmd.AppendLine("LEFT JOIN [cashier] ")
            sqlCmd.AppendLine("ON [cashier].ID=[orderHistory].CashierID ")
            sqlCmd.AppendLine("LEFT JOIN [batch] ")
            sqlCmd.AppendLine("ON [batch].BatchNumber=[orderHistory].BatchNumber ")
            sqlCmd.AppendLine("LEFT JOIN [customer] ")
            sqlCmd.AppendLine("ON [customer].ID=[order].CustomerID ")
            ' LEFT JOIN combined with "ID IS NULL" keeps only the entries not yet logged as
            ' Order type. The enum is formatted by name, so the stored Type text must match
            ' that name.
            sqlCmd.AppendLine("LEFT JOIN [tbMxRMSTransaction] ")
            sqlCmd.AppendLine("ON [tbMxRMSTransaction].ID=[orderHistory].ID ")
            sqlCmd.AppendFormat("AND [tbMxRMSTransaction].Type='{0}' {1}", RMS.RMSType.Order, vbNewLine)
            sqlCmd.AppendLine("WHERE [tbMxRMSTransaction].ID IS NULL ")
            ' With a value of 30, only entries dated on or after the date 30 days before today
            ' are read. The time of day is dropped, so the cutoff starts at midnight. A value
            ' of zero or less reads all history.
            If LiveLinkConfiguration.DaysBeforeObsolete > 0 Then
                sqlCmd.AppendFormat("AND [orderHistory].Date>='{0}' {1}", DateTime.Now.AddDays(LiveLinkConfiguration.DaysBeforeObsolete * -1).ToString("yyyyMMdd"), vbNewLine)
            End If
            ' dataList receives entries oldest first.
            sqlCmd.AppendFormat("ORDER BY [orderHistory].Date {0}", vbNewLine)

            If Not RMS.SqlCommand_List(sqlCmd.ToString, "orderHistory", error_string, dataSet) Then
                Throw New MxException(System.String.Format("Microsoft RMS: Error occurred getting order history. SQL Error: {0}", error_string))
            End If

            For Each dr As DataRow In dataSet.Tables("orderHistory").Rows
                ' A row that fails to build, including a failure in its tender query, is
                ' logged and skipped, so the remaining rows still load.
                Try
                    dataList.Add(New RMSOrder(dr))
                Catch ex As Exception
                    LogEvent(EventLogEntryType.Error, "Microsoft RMS: Exception occurred processing a OrderHistory from RMS.{0}{0}Exception: {1}", vbNewLine, ex.ToString)
                End Try
            Next

        Finally
            RMS.CloseSqlConnection()
        End Try

    End Sub

    ''' <summary>
    ''' Gets the tender entries recorded in RENVATEC. The data is populated in the member _tenders
    ''' </summary>
    Private Sub GetTenderEntries()

        ' A new list on each call, so a second call replaces the tenders instead of appending
        ' to them.
        _tenders = New List(Of RMSTenderEntry)

        Dim error_string As String = System.String.Empty
        Dim dataSet As DataSet = Nothing
        Dim sqlCmd As New StringBuilder(1024)
        sqlCmd.AppendLine("SELECT [tenderEntry].TenderID ")
        sqlCmd.AppendLine(", [tenderEntry].Description ")
        sqlCmd.AppendLine(", [tenderEntry].Amount ")
        sqlCmd.AppendLine(", [tenderEntry].CashBackSurcharge ")
        sqlCmd.AppendLine(", [tenderEntry].DebitSurcharge ")
        sqlCmd.AppendLine(", [orderHistory].OrderID")
        sqlCmd.AppendLine(", [tenderEntry].RoundingError ")
        sqlCmd.AppendLine("FROM [tenderEntry]")
        ' This join only supplies OrderID; the WHERE limits rows to this entry. With no ORDER
        ' BY, the order of the tenders is not fixed.
        sqlCmd.AppendLine("LEFT JOIN [orderHistory]")
        sqlCmd.AppendLine("ON [orderHistory].ID=[tenderEntry].OrderHistoryID")
        sqlCmd.AppendFormat("WHERE [tenderEntry].OrderHistoryID={0} {1}", _orderHistoryId, vbNewLine)

        If Not RMS.SqlCommand_List(sqlCmd.ToString, TENDER_ENTRY_FIRST_TABLE, error_string, dataSet) Then
            Throw New MxException(System.String.Format("Microsoft RMS: Error occurred getting detail from TenderEntry for order history (OrderHistoryID: {0}). SQL Error: {1}", _orderHistoryId, error_string))
        End If

        For Each dr As DataRow In dataSet.Tables(TENDER_ENTRY_FIRST_TABLE).Rows
            _tenders.Add(New RMSTenderEntry(dr))
        Next

    End Sub

    ''' <summary>
    ''' Gets the tender entries recorded in RENVATEC for this order that match the Order ID of a previous record. 
    ''' The data is populated in the member _tenders
    ''' </summary>
    Private Sub GetHistoryTenders()

        ' This appends to _tenders, so the list must already exist when this runs. The current
        ' entry is excluded by ID so its own tenders are not added a second time. Rows come
        ' back oldest first.
        Dim error_string As String = System.String.Empty
        Dim dataSet As DataSet = Nothing
        Dim sqlCmd As New StringBuilder(1024)
        sqlCmd.AppendLine("SELECT [orderHistory].ID ")
        sqlCmd.AppendLine(", [orderHistory].TransactionNumber ")
        sqlCmd.AppendLine(", [orderHistory].OrderID ")
        sqlCmd.AppendLine(", [orderHistory].CashierID ")
        sqlCmd.AppendLine(", [cashier].Name ")
        sqlCmd.AppendLine(", ISNULL([batch].RegisterID,0) [RegisterID] ")
        sqlCmd.AppendLine(", [orderHistory].Date ")
        sqlCmd.AppendLine(", [orderHistory].DeltaDeposit ")
        sqlCmd.AppendLine(", [tenderEntry].TenderID ")
        sqlCmd.AppendLine(", [tenderEntry].Description ")
        sqlCmd.AppendLine(", [tenderEntry].Amount ")
        sqlCmd.AppendLine(", [tenderEntry].CashBackSurcharge ")
        sqlCmd.AppendLine(", [tenderEntry].DebitSurcharge ")
        sqlCmd.AppendLine(", [tenderEntry].RoundingError ")
        sqlCmd.AppendLine("FROM [orderHistory] ")
        sqlCmd.AppendLine("JOIN [tenderEntry] ")
        sqlCmd.AppendLine("ON  [tenderEntry].OrderHistoryID=[orderHistory].ID ")
        sqlCmd.AppendLine("LEFT JOIN [cashier] ")
        sqlCmd.AppendLine("ON [cashier].ID=[orderHistory].CashierID ")
        sqlCmd.AppendLine("LEFT JOIN [batch] ")
        sqlCmd.AppendLine("ON [batch].BatchNumber=[orderHistory].BatchNumber ")
        sqlCmd.AppendFormat("WHERE [orderHistory].OrderID={0} {1}", _orderId, vbNewLine)
        sqlCmd.AppendFormat("AND   [orderHistory].ID<>{0} {1}", _orderHistoryId, vbNewLine)
        sqlCmd.AppendFormat("ORDER BY [orderHistory].Date {0}", vbNewLine)


        If Not RMS.SqlCommand_List(sqlCmd.ToString, HISTORY_TENDER_FIRST_TABLE, error_string, dataSet) Then
            Throw New MxException(System.String.Format("Microsoft RMS: Error occurred getting tenders for order history (OrderID: {0}). SQL Error: {1}", _orderId, error_string))
        End If

        For Each dr As DataRow In dataSet.Tables(HISTORY_TENDER_FIRST_TABLE).Rows
            _tenders.Add(New RMSTenderEntry(dr))
        Next


    End Sub
#End Region

End Class
