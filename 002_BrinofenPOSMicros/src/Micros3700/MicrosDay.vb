' Turns each row of the daily system totals table for one business date into an object that is
' later written out as a block of day-close records. GetDays builds and runs the query, constructs
' one MicrosDay per returned row and appends it to the caller's list. The constructor copies the
' totals and derives a negative unique ID from the day sequence. Add first calls
' Micros.MarkAsError for that ID and version and continues only if Micros.CheckMicrosUnique
' returns True. It then writes a header row, thirteen report-data rows, thirteen validation rows
' and a closing DayClose row, all sharing the unique ID, entity ID, close time, business date and
' close version. The outcome is recorded by marking that ID and version either as an error or as
' ready to send.
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common

Namespace Micros3700
''' <summary>
''' One instance holds the totals of a single business day; implementing IMicros3700 lets GetDays
''' append it to a list typed by that interface, and Add is then called on it with an entity ID.
''' </summary>
Friend Class MicrosDay
    Implements IMicros3700

    ''' <summary>
    ''' The member names, not their numeric values, reach the stored rows: Add passes ReportData,
    ''' DayValidate and DayClose through ToString as the record subtype, so renaming a member
    ''' changes the stored text.
    ''' </summary>
    Private Enum RecordSubType
        DayOpen
        DayClose
        ReportData
        DayValidate
    End Enum

    ''' <summary>
    ''' Each name labels one total in both the report-data and the validation blocks of Add via
    ''' ToString; the thirteen members match the thirteen totals written in each block, and renaming
    ''' one changes the stored label.
    ''' </summary>
    Private Enum ValidationDataType
        NetSalesTotal
        TaxTotal
        DiscountTotal
        RoundingTotal
        CreditTotal
        ServiceTotal
        VoidTotal
        ReturnTotal
        ManagerVoidTotal
        ErrorCorrectTotal
        CheckBeginTotal
        CheckPaidTotal
        GrandTotal
    End Enum

    ''' <summary>
    ''' Offset for the day's transaction ID: CreateTransactionID adds the day sequence and negates
    ''' the sum, so sequence 42 gives (1000000 + 42) * -1 = -1000042.
    ''' </summary>
    Private Const _dayTransactionIDStart As Integer = 1000000
    Private Const _dayOpenTransactionVersion As Integer = 0
    ''' <summary>
    ''' Version passed to every ImportMicrosRow call in Add and to MarkAsError, CheckMicrosUnique
    ''' and MarkReadytoSend, so all rows of one day close are tracked under version 1 together with
    ''' the unique ID.
    ''' </summary>
    Private _dayCloseTransactionVersion As Integer = 1

    ''' <summary>
    ''' Set once in the constructor from _daySequence, so it must be computed after that field is
    ''' read; every row written by Add carries it.
    ''' </summary>
    Private _uniqueID As Integer
    Private _daySequence As Integer
    Private _netSalesTotal As Decimal
    Private _itemDiscountTotal As Decimal
    Private _roundingTotal As Decimal
    Private _creditTotal As Decimal
    Private _serviceTotal As Decimal
    ''' <summary>
    ''' Counts are Double while amounts are Decimal; Add passes these counts straight through as the
    ''' count argument of the void, return, manager void, error correct, check begun and check paid
    ''' rows.
    ''' </summary>
    Private _voidCount As Double
    Private _voidTotal As Decimal
    Private _taxTotal As Decimal
    Private _returnCount As Double
    Private _returnTotal As Decimal
    Private _managerVoidCount As Double
    Private _managerVoidTotal As Decimal
    Private _errorCorrectCount As Double
    Private _errorCorrectTotal As Decimal
    Private _checkBeginCount As Double
    Private _checkBeginTotal As Decimal
    Private _checkPaidCount As Double
    Private _checkPaidTotal As Decimal
    Private _grandTotal As Decimal
    Private _dayOpen As Date
    Private _dayClose As Date
    Private _businessDate As Date
    ''' <summary>
    ''' Read from the column whose name comes from LiveLinkConfiguration; Add uses it both in the
    ''' CheckMicrosUnique call and as the amount on the header row.
    ''' </summary>
    Private _pollAmount As Decimal ' Day total comparison field

    ''' <summary>
    ''' The sequence number of this shift, assigned to db_shift_close
    ''' </summary>
    Public ReadOnly Property DaySequence As Integer
        Get
            Return _daySequence
        End Get
    End Property

    Public ReadOnly Property NetSalesTotal As Decimal
        Get
            Return _netSalesTotal
        End Get
    End Property

    Public ReadOnly Property DayOpen As Date
        Get
            Return _dayOpen
        End Get
    End Property

    Public ReadOnly Property DayClose As Date
        Get
            Return _dayClose
        End Get
    End Property

    Public ReadOnly Property BusinessDate As Date
        Get
            Return _businessDate
        End Get
    End Property

    ''' <summary>
    ''' Copies one dly_sys_ttl row into fields; indexing a column the row does not contain throws,
    ''' and GetDays catches that per row, logs it and skips the day.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        'These are the same for both sales and payroll systems.
        _daySequence = MxDataUtility.IntegerValue(row("em_ttl_repl_seq"), 0)
        _netSalesTotal = MxDataUtility.DecimalValue(row("net_sls_ttl"), 0)
        _itemDiscountTotal = MxDataUtility.DecimalValue(row("item_dsc_ttl"), 0)
        _roundingTotal = MxDataUtility.DecimalValue(row("rounding_ttl"), 0)
        _creditTotal = MxDataUtility.DecimalValue(row("credit_ttl"), 0)
        _serviceTotal = MxDataUtility.DecimalValue(row("svc_ttl"), 0)
        _voidCount = MxDataUtility.DoubleValue(row("void_cnt"), 0)
        _voidTotal = MxDataUtility.DecimalValue(row("void_ttl"), 0)
        _taxTotal = MxDataUtility.DecimalValue(row("tax_coll_ttl"), 0)
        _returnCount = MxDataUtility.DoubleValue(row("rtn_cnt"), 0)
        _returnTotal = MxDataUtility.DecimalValue(row("rtn_ttl"), 0)
        _managerVoidCount = MxDataUtility.DoubleValue(row("mgr_void_cnt"), 0)
        _managerVoidTotal = MxDataUtility.DecimalValue(row("mgr_void_ttl"), 0)
        _errorCorrectCount = MxDataUtility.DoubleValue(row("error_correct_cnt"), 0)
        _errorCorrectTotal = MxDataUtility.DecimalValue(row("error_correct_ttl"), 0)
        _checkBeginCount = MxDataUtility.DoubleValue(row("chk_begun_cnt"), 0)
        _checkBeginTotal = MxDataUtility.DecimalValue(row("chk_begun_ttl"), 0)
        _checkPaidCount = MxDataUtility.DoubleValue(row("chk_paid_cnt"), 0)
        _checkPaidTotal = MxDataUtility.DecimalValue(row("chk_paid_ttl"), 0)
        _grandTotal = MxDataUtility.DecimalValue(row("grand_ttl"), 0)
        ' Start and end times are taken as UTC and shifted to the machine's local zone, so each is
        ' reported as the local clock time of that UTC instant; _dayClose is then the timestamp on
        ' every row Add writes.
        _dayOpen = DateTime.SpecifyKind(MxDataUtility.DateTimeValue(row("business_date_start_time")), DateTimeKind.Utc).ToLocalTime()
        _dayClose = DateTime.SpecifyKind(MxDataUtility.DateTimeValue(row("business_date_end_time")), DateTimeKind.Utc).ToLocalTime()
        ' Business date is kept as stored, without the UTC conversion applied to the start and end
        ' times, and is passed unchanged to every row.
        _businessDate = MxDataUtility.DateTimeValue(row("business_date"))

        'Generate a unique id for this shift
        _uniqueID = CreateTransactionID()

        ' LiveLink comparison field
        _pollAmount = MxDataUtility.DecimalValue(row(LiveLinkConfiguration.MicrosDayTotalComparisionField), 0)
    End Sub

    ''' <summary>
    ''' Writes this day to the sales tables for the given entity; call after construction. When
    ''' CheckMicrosUnique returns False nothing is imported, and only the initial MarkAsError call
    ''' has taken effect.
    ''' </summary>
    Public Sub Add(ByVal entityId As Integer) Implements IMicros3700.Add
        ' Reset to True again inside Try; it ends up recording whether every import in the block
        ' succeeded.
        Dim success As Boolean = True

        ' clear any previous attempt to retrieve this unique ID
        Micros.MarkAsError(_uniqueID, _dayCloseTransactionVersion)

        ' Check if the record has already been sent
        If (Micros.CheckMicrosUnique("H", "VER2", _uniqueID, entityId, 0, _dayCloseTransactionVersion, _pollAmount, _dayClose)) Then

            ' An exception from any import skips the remaining imports, and the Finally block then
            ' marks the ID and version as an error.
            Try
                success = True
                success = success And Micros.ImportMicrosRow("H", "VER2", _uniqueID, entityId, 0, _dayClose, 0, Convert.ToDouble(_pollAmount), 0, String.Empty, String.Empty, 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                '' All the header data goes into a Container Record
                ' Net Sales Total
                success = success And Micros.ImportMicrosRow("C", RecordSubType.ReportData.ToString(), _uniqueID, entityId, 0, _dayClose, 1, Convert.ToDouble(_netSalesTotal), 0, String.Empty, ValidationDataType.NetSalesTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Tax Total
                success = success And Micros.ImportMicrosRow("C", RecordSubType.ReportData.ToString(), _uniqueID, entityId, 0, _dayClose, 1, Convert.ToDouble(_taxTotal), 0, String.Empty, ValidationDataType.TaxTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Discount Total
                success = success And Micros.ImportMicrosRow("C", RecordSubType.ReportData.ToString(), _uniqueID, entityId, 0, _dayClose, 1, Convert.ToDouble(_itemDiscountTotal), 0, String.Empty, ValidationDataType.DiscountTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Rounding Total
                success = success And Micros.ImportMicrosRow("C", RecordSubType.ReportData.ToString(), _uniqueID, entityId, 0, _dayClose, 1, Convert.ToDouble(_roundingTotal), 0, String.Empty, ValidationDataType.RoundingTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Credit Total
                success = success And Micros.ImportMicrosRow("C", RecordSubType.ReportData.ToString(), _uniqueID, entityId, 0, _dayClose, 1, Convert.ToDouble(_creditTotal), 0, String.Empty, ValidationDataType.CreditTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Service Total
                success = success And Micros.ImportMicrosRow("C", RecordSubType.ReportData.ToString(), _uniqueID, entityId, 0, _dayClose, 1, Convert.ToDouble(_serviceTotal), 0, String.Empty, ValidationDataType.ServiceTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Void Total
                success = success And Micros.ImportMicrosRow("C", RecordSubType.ReportData.ToString(), _uniqueID, entityId, 0, _dayClose, _voidCount, Convert.ToDouble(_voidTotal), 0, String.Empty, ValidationDataType.VoidTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Return Total
                success = success And Micros.ImportMicrosRow("C", RecordSubType.ReportData.ToString(), _uniqueID, entityId, 0, _dayClose, _returnCount, Convert.ToDouble(_returnTotal), 0, String.Empty, ValidationDataType.ReturnTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Manager Void Total
                success = success And Micros.ImportMicrosRow("C", RecordSubType.ReportData.ToString(), _uniqueID, entityId, 0, _dayClose, _managerVoidCount, Convert.ToDouble(_managerVoidTotal), 0, String.Empty, ValidationDataType.ManagerVoidTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Error Correct Total
                success = success And Micros.ImportMicrosRow("C", RecordSubType.ReportData.ToString(), _uniqueID, entityId, 0, _dayClose, _errorCorrectCount, Convert.ToDouble(_errorCorrectTotal), 0, String.Empty, ValidationDataType.ErrorCorrectTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Check Begin Total
                success = success And Micros.ImportMicrosRow("C", RecordSubType.ReportData.ToString(), _uniqueID, entityId, 0, _dayClose, _checkBeginCount, Convert.ToDouble(_checkBeginTotal), 0, String.Empty, ValidationDataType.CheckBeginTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Check Paid Total
                success = success And Micros.ImportMicrosRow("C", RecordSubType.ReportData.ToString(), _uniqueID, entityId, 0, _dayClose, _checkPaidCount, Convert.ToDouble(_checkPaidTotal), 0, String.Empty, ValidationDataType.CheckPaidTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Grand Total
                success = success And Micros.ImportMicrosRow("C", RecordSubType.ReportData.ToString(), _uniqueID, entityId, 0, _dayClose, 1, Convert.ToDouble(_grandTotal), 0, String.Empty, ValidationDataType.GrandTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)

                '' Validation Data
                ' Net Sales Total
                success = success And Micros.ImportMicrosRow("VALIDATION", RecordSubType.DayValidate.ToString(), _uniqueID, entityId, 0, _dayClose, 0, Convert.ToDouble(_netSalesTotal), 0, String.Empty, ValidationDataType.NetSalesTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Tax Total
                success = success And Micros.ImportMicrosRow("VALIDATION", RecordSubType.DayValidate.ToString(), _uniqueID, entityId, 0, _dayClose, 0, Convert.ToDouble(_taxTotal), 0, String.Empty, ValidationDataType.TaxTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Discount Total
                success = success And Micros.ImportMicrosRow("VALIDATION", RecordSubType.DayValidate.ToString(), _uniqueID, entityId, 0, _dayClose, 0, Convert.ToDouble(_itemDiscountTotal), 0, String.Empty, ValidationDataType.DiscountTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Rounding Total
                success = success And Micros.ImportMicrosRow("VALIDATION", RecordSubType.DayValidate.ToString(), _uniqueID, entityId, 0, _dayClose, 0, Convert.ToDouble(_roundingTotal), 0, String.Empty, ValidationDataType.RoundingTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Credit Total
                success = success And Micros.ImportMicrosRow("VALIDATION", RecordSubType.DayValidate.ToString(), _uniqueID, entityId, 0, _dayClose, 0, Convert.ToDouble(_creditTotal), 0, String.Empty, ValidationDataType.CreditTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Service Total
                success = success And Micros.ImportMicrosRow("VALIDATION", RecordSubType.DayValidate.ToString(), _uniqueID, entityId, 0, _dayClose, 0, Convert.ToDouble(_serviceTotal), 0, String.Empty, ValidationDataType.ServiceTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Void Total
                success = success And Micros.ImportMicrosRow("VALIDATION", RecordSubType.DayValidate.ToString(), _uniqueID, entityId, 0, _dayClose, _voidCount, Convert.ToDouble(_voidTotal), 0, String.Empty, ValidationDataType.VoidTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Return Total
                success = success And Micros.ImportMicrosRow("VALIDATION", RecordSubType.DayValidate.ToString(), _uniqueID, entityId, 0, _dayClose, _returnCount, Convert.ToDouble(_returnTotal), 0, String.Empty, ValidationDataType.ReturnTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Manager Void Total
                success = success And Micros.ImportMicrosRow("VALIDATION", RecordSubType.DayValidate.ToString(), _uniqueID, entityId, 0, _dayClose, _managerVoidCount, Convert.ToDouble(_managerVoidTotal), 0, String.Empty, ValidationDataType.ManagerVoidTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Error Correct Total
                success = success And Micros.ImportMicrosRow("VALIDATION", RecordSubType.DayValidate.ToString(), _uniqueID, entityId, 0, _dayClose, _errorCorrectCount, Convert.ToDouble(_errorCorrectTotal), 0, String.Empty, ValidationDataType.ErrorCorrectTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Check Begin Total
                success = success And Micros.ImportMicrosRow("VALIDATION", RecordSubType.DayValidate.ToString(), _uniqueID, entityId, 0, _dayClose, _checkBeginCount, Convert.ToDouble(_checkBeginTotal), 0, String.Empty, ValidationDataType.CheckBeginTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Check Paid Total
                success = success And Micros.ImportMicrosRow("VALIDATION", RecordSubType.DayValidate.ToString(), _uniqueID, entityId, 0, _dayClose, _checkPaidCount, Convert.ToDouble(_checkPaidTotal), 0, String.Empty, ValidationDataType.CheckPaidTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Grand Total
                success = success And Micros.ImportMicrosRow("VALIDATION", RecordSubType.DayValidate.ToString(), _uniqueID, entityId, 0, _dayClose, 0, Convert.ToDouble(_grandTotal), 0, String.Empty, ValidationDataType.GrandTotal.ToString(), 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)

                ' day Close transaction to signify close of day transactions
                success = success And Micros.ImportMicrosRow("C", RecordSubType.DayClose.ToString(), _uniqueID, entityId, 0, _dayClose, 1, 0, 0, String.Empty, String.Empty, 0, 0, String.Empty, 0, 0, _dayCloseTransactionVersion, _businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
            Catch ex As Exception
                ' RecordSubType.DayClose fills {0} with its name, so the log reads DayClose
                ' whichever import actually threw; ex.ToString() keeps the type, message and stack
                ' trace.
                LogEvent(EventLogEntryType.Error, "Micros 3700: Exception occurred adding '{0}' transaction to tbSalesMain. Exception: {1}", RecordSubType.DayClose, ex.ToString())
                ' Forces the Finally block onto the error path even if earlier imports had
                ' succeeded.
                success = False
            Finally
                ' Finally runs after both normal completion and the Catch, so once the uniqueness
                ' check has passed exactly one of MarkAsError or MarkReadytoSend is called.
                If (Not success) Then
                    ' Logged also when an import returned False without throwing, in which case no
                    ' exception message precedes it.
                    LogEvent(EventLogEntryType.Error, "Micros 3700: Failed to add '{0}' transaction to tbSalesMain", RecordSubType.DayClose)
                    ' Same call Add makes before the uniqueness check, on the same ID and version,
                    ' so a partly written day is flagged as an error.
                    Micros.MarkAsError(_uniqueID, _dayCloseTransactionVersion)
                Else
                    ' mark transaction ready to send to LiveLink
                    Micros.MarkReadytoSend(_uniqueID, _dayCloseTransactionVersion)
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Creates a unique ID to identify this transaction
    ''' </summary>
    Private Function CreateTransactionID() As Integer

        ' need to send as a negative number for create guest check price record, day open/close records
        Return (_dayTransactionIDStart + _daySequence) * -1
    End Function


    ''' <summary>
    ''' Queries dly_sys_ttl for one business date and appends a MicrosDay per returned row to
    ''' dataList, which is not cleared first, so calling twice for the same date adds the days
    ''' twice. A failed query throws MxException; an empty result adds nothing.
    ''' </summary>
    Public Shared Sub GetDays(ByVal dataList As List(Of IMicros3700), ByVal queryDate As DateTime, ByVal tablePrefix As String)

        Dim tempList As New List(Of MicrosEmpShift)

        ' 1024 is only the initial capacity; the builder grows as lines are appended.
        Dim queryMiscSQL As New Text.StringBuilder(1024)
        Dim error_msg As String = String.Empty
        Dim dsMiscResults As DataSet = Nothing

        ' Get Day Totals
        queryMiscSQL.AppendLine("select ")
        queryMiscSQL.AppendLine("	business_date ")
        queryMiscSQL.AppendLine(",	business_date_start_time ")
        queryMiscSQL.AppendLine(",	business_date_end_time ")
        queryMiscSQL.AppendLine(",	em_ttl_repl_seq ")
        queryMiscSQL.AppendLine(",	net_sls_ttl ")
        queryMiscSQL.AppendLine(",	item_dsc_ttl ")
        queryMiscSQL.AppendLine(",	rounding_ttl ")
        queryMiscSQL.AppendLine(",	credit_ttl ")
        queryMiscSQL.AppendLine(",	svc_ttl ")
        queryMiscSQL.AppendLine(",	void_cnt ")
        queryMiscSQL.AppendLine(",	void_ttl ")
        queryMiscSQL.AppendLine(",	tax_coll_ttl ")
        queryMiscSQL.AppendLine(",	rtn_cnt ")
        queryMiscSQL.AppendLine(",	rtn_ttl ")
        queryMiscSQL.AppendLine(",	mgr_void_cnt ")
        queryMiscSQL.AppendLine(",	mgr_void_ttl ")
        queryMiscSQL.AppendLine(",	error_correct_cnt ")
        queryMiscSQL.AppendLine(",	error_correct_ttl ")
        queryMiscSQL.AppendLine(",	chk_begun_cnt ")
        queryMiscSQL.AppendLine(",	chk_begun_ttl ")
        queryMiscSQL.AppendLine(",	chk_paid_cnt ")
        queryMiscSQL.AppendLine(",	chk_paid_ttl ")
        queryMiscSQL.AppendLine(",	grand_ttl ")
        ' The prefix is concatenated with no separator, so prefix p_ reads from p_dly_sys_ttl;
        ' vbCrLf ends the line as AppendLine does for the others.
        queryMiscSQL.AppendFormat("from {0}dly_sys_ttl {1}", tablePrefix, vbCrLf)
        queryMiscSQL.AppendLine("where ")
        ' The date goes into the SQL text as a quoted literal formatted yyyyMMdd HH:mm:ss with a
        ' 24-hour clock, including the time part of queryDate.
        queryMiscSQL.AppendFormat("	business_date='{0}' {1}", queryDate.ToString("yyyyMMdd HH:mm:ss"), vbCrLf)
        ' Only days with both a start and an end time are returned, so the constructor's UTC
        ' conversions always receive values from both columns.
        queryMiscSQL.AppendLine("and	business_date_start_time is not null ")
        queryMiscSQL.AppendLine("and	business_date_end_time is not null ")

        ' On failure the helper leaves its reason in error_msg, which goes into the exception
        ' together with the queried date; no days are added in that case.
        If (Not RENVATECGeneric_ListAll(True, queryMiscSQL.ToString(), "dly_sys_ttl", dsMiscResults, error_msg, True)) Then
            Throw New MxException(String.Format("Failed to get day totals from table: dly_sys_ttl (Date: {0}). Sybase error: {1}", queryDate.ToString("yyyyMMdd HH:mm:ss"), error_msg))
        End If

        ' A Nothing data set, no tables or no rows all fall through with dataList unchanged.
        If (Not dsMiscResults Is Nothing AndAlso dsMiscResults.Tables.Count > 0 AndAlso dsMiscResults.Tables(0).Rows.Count > 0) Then

            For Each dr As DataRow In dsMiscResults.Tables(0).Rows
                ' Per-row Try: a row whose constructor throws is logged and skipped, and the
                ' remaining rows are still added.
                Try
                    Dim newDay As IMicros3700 = New MicrosDay(dr)
                    ' Added only after construction succeeds, so a failed row leaves no partial
                    ' entry.
                    dataList.Add(newDay)
                Catch ex As Exception
                    LogEvent(EventLogEntryType.Error, "Micros3700: Exception occurred creating new Day Shift object. Exception: {0}", ex.ToString())
                End Try
            Next
        End If
    End Sub

End Class

End Namespace
