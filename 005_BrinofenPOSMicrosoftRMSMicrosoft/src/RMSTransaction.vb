Imports System.Text
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common

''' <summary>
''' One sale from the RMS [Transaction] table. Insert sends it as a header, an item row for each
''' transaction entry (with a discount row where it sold below its full price), a tax row, a
''' payment row for each tender, a rounding row and, for a recalled order, a link to that order.
''' </summary>
Public Class RMSTransaction
    Implements IRMSData

#Region "Member Variables"
    ''' <summary>
    ''' The RMS key of the sale. It serves as ID, as the duplicate key, as the transaction ID of
    ''' every row written, and as the filter of both queries.
    ''' </summary>
    Private _transactionNumber As Long
    Private _storeId As Integer
    Private _time As DateTime
    Private _total As Decimal
    Private _salesTax As Decimal
    Private _cashierId As Integer
    Private _cashierName As String
    Private _registerId As Integer
    Private _customerId As Integer
    Private _accountNumber As String
    ''' <summary>
    ''' This is 0 when the RecallID column is null. Only a value above 0 adds the order-link row.
    ''' </summary>
    Private _recallId As Long
    ''' <summary>
    ''' Entry rows ordered by entry ID. Their order sets the sequence numbers written in Insert.
    ''' </summary>
    Private _entries As DataTable
    ''' <summary>
    ''' One object per tender row. The list is empty when the sale has no tenders.
    ''' </summary>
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
            Return _transactionNumber
        End Get
    End Property

    Public ReadOnly Property Time() As DateTime Implements IRMSData.Time
        Get
            Return _time
        End Get
    End Property

    Public ReadOnly Property Type() As RMS.RMSType Implements IRMSData.Type
        Get
            Return RMS.RMSType.Transaction
        End Get
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Reads the columns selected in RMS.GetTransactions, then the entries and tenders of the sale
    ''' on the connection GetTransactions holds open. A failed query throws.
    ''' </summary>
    Public Sub New(data As DataRow)
        ' This is read before GetEntries and GetTenders run, because both queries filter on it.
        _transactionNumber = MxDataUtility.LongValue(data("TransactionNumber"))
        _storeId = MxDataUtility.IntegerValue(data("StoreID"), 0)
        _time = MxDataUtility.DateTimeValue(data("Time"))
        _total = MxDataUtility.DecimalValue(data("Total"), 0)
        _salesTax = MxDataUtility.DecimalValue(data("SalesTax"), 0)
        _cashierId = MxDataUtility.IntegerValue(data("CashierID"), 0)
        _cashierName = MxDataUtility.StringValue(data("Name"), String.Empty)
        _registerId = MxDataUtility.IntegerValue(data("RegisterID"), 0)
        _customerId = MxDataUtility.IntegerValue(data("CustomerID"), 0)
        _accountNumber = MxDataUtility.StringValue(data("AccountNumber"), String.Empty)
        _recallId = MxDataUtility.LongValue(data("RecallID"), 0)

        ' Both queries run here, so the object holds the whole sale before Insert is called. If
        ' either query fails, the constructor throws and no object is made.
        GetEntries()
        GetTenders()
    End Sub
#End Region

#Region "Interface Implementation"
    Public Function Insert() As Boolean Implements IRMSData.Insert

        ' Only the header is checked. When it exists, none of the sale's rows are written again,
        ' and the method still returns True.
        If RMS.CheckExists(RMS.RecordType.Header, _transactionNumber, _time) Then Return True

        ' Without the account-number setting, the customer ID is sent as text, so a sale with no
        ' customer sends "0".
        Dim account As String = If(LiveLinkConfiguration.RMSCustomerAccountNumberEnabled, _accountNumber, _customerId.ToString)
        ' The comma list is trimmed and empty parts are dropped, so " Fees, ,Gifts" gives
        ' {"Fees","Gifts"}. An entry with no department is therefore never a non-sales item.
        Dim nonSalesDepartments As String() = LiveLinkConfiguration.RMSNonSalesDepartment.Split(","c).Select(Function(d) d.Trim()).Where(Function(d) d.Length > 0).ToArray()

        ' The store ID goes in the slot that item rows use for the lookup code.
        RMS.AddRowDB(RMS.RecordType.Header, String.Empty, _transactionNumber, _registerId, _time, _cashierId, _cashierName,
                     _total, 1, _storeId.ToString, 0, 0, Nothing, 0, account, Nothing)

        ' Entries in a department named in RMSNonSalesDepartment are non-sales items; a negative
        ' quantity is a return.
        Dim sequenceNo As Integer = 0
        For Each entry As DataRow In _entries.Rows
            ' The sequence number counts from 1 and is shared by an item row and its discount row.
            sequenceNo += 1
            Dim price As Decimal = MxDataUtility.DecimalValue(entry("Price"), 0)
            ' A null FullPrice falls back to Price, so it adds no discount row.
            Dim fullPrice As Decimal = MxDataUtility.DecimalValue(entry("FullPrice"), price)
            Dim quantity As Decimal = MxDataUtility.DecimalValue(entry("Quantity"), 0)
            Dim itemTax As Decimal = MxDataUtility.DecimalValue(entry("SalesTax"), 0)
            Dim department As String = MxDataUtility.StringValue(entry("DepartmentName"), String.Empty)
            Dim subType As String = String.Empty
            ' The department test comes first, so a negative quantity in a non-sales department
            ' stays a NonSalesItem, not a Return.
            If nonSalesDepartments.Contains(department, StringComparer.OrdinalIgnoreCase) Then
                subType = RMS.RecordSubType.NonSalesItem
            ElseIf quantity < 0 Then
                subType = RMS.RecordSubType.Return
            End If

            ' The amount is price times quantity, so a return is negative: 2.50 × -2 = -5.00. The
            ' tax flag is 1 only when the entry has non-zero tax.
            RMS.AddRowDB(RMS.RecordType.Item, subType, _transactionNumber, _registerId, _time, _cashierId, _cashierName,
                         price * quantity, quantity, MxDataUtility.StringValue(entry("ItemLookupCode"), String.Empty),
                         MxDataUtility.LongValue(entry("ItemID"), 0), sequenceNo, itemTax, CByte(If(itemTax <> 0, 1, 0)), account,
                         MxDataUtility.StringValue(entry("Description"), String.Empty))

            ' The discount is (fullPrice - price) × quantity: full price 10, price 8, quantity 3
            ' gives 6. A price above the full price gives a negative amount.
            If fullPrice <> price Then
                RMS.AddRowDB(RMS.RecordType.Financial, RMS.RecordSubType.Discount, _transactionNumber, _registerId, _time, _cashierId, _cashierName,
                             (fullPrice - price) * quantity, quantity, MxDataUtility.StringValue(entry("ItemLookupCode"), String.Empty),
                             MxDataUtility.LongValue(entry("ItemID"), 0), sequenceNo, Nothing, 0, account, Nothing)
            End If
        Next

        ' The tax row is written even when the sales tax is 0.
        RMS.AddRowDB(RMS.RecordType.Financial, RMS.RecordSubType.Tax, _transactionNumber, _registerId, _time, _cashierId, _cashierName,
                     _salesTax, 1, String.Empty, 0, 0, Nothing, 0, account, Nothing)

        Dim rounding As Decimal = 0
        ' Each tender adds a payment row carrying its description and TenderID. The RoundingError
        ' values of all tenders are summed.
        For Each tender As RMSTenderEntry In _tenders
            RMS.AddRowDB(RMS.RecordType.Financial, RMS.RecordSubType.Payment, _transactionNumber, _registerId, _time, _cashierId, _cashierName,
                         tender.Amount, 1, tender.Description, tender.TenderID, 0, Nothing, 0, account, Nothing)
            rounding += tender.RoundingError
        Next
        ' Errors that cancel out, such as +0.02 and -0.02, write no rounding row.
        If rounding <> 0 Then
            RMS.AddRowDB(RMS.RecordType.Financial, RMS.RecordSubType.Rounding, _transactionNumber, _registerId, _time, _cashierId, _cashierName,
                         rounding, 1, String.Empty, 0, 0, Nothing, 0, account, Nothing)
        End If

        ' A sale that recalls an order (a lay-by or work order) is linked to that order's ID.
        If _recallId > 0 Then
            ' The order ID goes in the slot that item rows use for the item ID, with amount 0.
            RMS.AddRowDB(RMS.RecordType.Financial, RMS.RecordSubType.LayByOrderLink, _transactionNumber, _registerId, _time, _cashierId, _cashierName,
                         0, 1, String.Empty, _recallId, 0, Nothing, 0, account, Nothing)
        End If

        ' Every path returns True; errors surface only as exceptions.
        Return True

    End Function
#End Region

#Region "Object Creation"
    ''' <summary>
    ''' The LEFT JOINs keep entries whose item or department row is missing. Their lookup code,
    ''' description and department then read as empty in Insert.
    ''' </summary>
    Private Sub GetEntries()
        Dim errorString As String = String.Empty
        Dim dataSet As DataSet = Nothing
        Dim sqlCmd As New StringBuilder(1024)
        sqlCmd.AppendLine("SELECT [transactionEntry].ItemID ")
        sqlCmd.AppendLine(", [transactionEntry].Price ")
        sqlCmd.AppendLine(", [transactionEntry].FullPrice ")
        sqlCmd.AppendLine(", [transactionEntry].Quantity ")
        sqlCmd.AppendLine(", [transactionEntry].SalesTax ")
        sqlCmd.AppendLine(", [item].ItemLookupCode ")
        sqlCmd.AppendLine(", [item].Description ")
        sqlCmd.AppendLine(", [department].Name [DepartmentName] ")
        sqlCmd.AppendLine("FROM [transactionEntry] ")
        sqlCmd.AppendLine("LEFT JOIN [item] ")
        sqlCmd.AppendLine("ON [item].ID=[transactionEntry].ItemID ")
        sqlCmd.AppendLine("LEFT JOIN [department] ")
        sqlCmd.AppendLine("ON [department].ID=[item].DepartmentID ")
        ' The transaction number is a Long, so it is written into the query text as digits.
        sqlCmd.AppendFormat("WHERE [transactionEntry].TransactionNumber={0} {1}", _transactionNumber, vbNewLine)
        ' Ordering by entry ID keeps the sequence numbers the same on every run.
        sqlCmd.AppendLine("ORDER BY [transactionEntry].ID ")

        ' On failure, the SQL error text goes into the exception, which ends the constructor.
        If Not RMS.SqlCommand_List(sqlCmd.ToString, "transactionEntry", errorString, dataSet) Then
            Throw New MxException(String.Format("Microsoft RMS: Error occurred getting entries for transaction (TransactionNumber: {0}). SQL Error: {1}", _transactionNumber, errorString))
        End If
        ' This is the table name passed to SqlCommand_List.
        _entries = dataSet.Tables("transactionEntry")
    End Sub

    Private Sub GetTenders()
        _tenders = New List(Of RMSTenderEntry)

        Dim errorString As String = String.Empty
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
        sqlCmd.AppendLine("LEFT JOIN [orderHistory]")
        sqlCmd.AppendLine("ON [orderHistory].ID=[tenderEntry].OrderHistoryID")
        ' The query has no ORDER BY, so payment rows follow the order the server returns.
        sqlCmd.AppendFormat("WHERE [tenderEntry].TransactionNumber={0} {1}", _transactionNumber, vbNewLine)

        If Not RMS.SqlCommand_List(sqlCmd.ToString, "tenderEntry", errorString, dataSet) Then
            Throw New MxException(String.Format("Microsoft RMS: Error occurred getting tenders for transaction (TransactionNumber: {0}). SQL Error: {1}", _transactionNumber, errorString))
        End If

        ' RMSTenderEntry reads each row, including its Amount, Description, TenderID and
        ' RoundingError.
        For Each dr As DataRow In dataSet.Tables("tenderEntry").Rows
            _tenders.Add(New RMSTenderEntry(dr))
        Next
    End Sub
#End Region

End Class
