Imports System.Data.Odbc
Imports System.Globalization
Imports System.IO
Imports Brinofen.LiveLink.Core
Imports Brinofen.POS.Common
Imports Brinofen.POS.Micros.Micros3700
Imports Xunit

''' <summary>
''' The MICROS 3700 import as 056 runs it for POSType MICROS: the program's setup makes its tables and
''' spObleTia_GetCheck in the Sybase database (here the SQL Server stand-in, reached over FreeTDS's
''' ODBC driver), which holds the micros tables of a closed check and an open one; then the latest
''' closed check and Micros3700_ImportData for its day.
''' </summary>
Public Class Micros3700Tests
    Implements IDisposable

    ''' <summary>
    ''' Check chk_seq 1 is closed at 12:30 with Burger 11.00 (inclusive tax 1.00), Fries 5.50
    ''' (0.50), a discount of -1.10 (-0.10) whose dsvc_dtl points at the Burger's dtl_seq 1, and a
    ''' cash tender of 15.40. Check chk_seq 2 is still open, with Fries only. Several tables are
    ''' created empty so that the import's queries find them.
    ''' </summary>
    Private Const MicrosTables As String =
        "CREATE TABLE micros.rest_def (location_name_2 varchar(40)); INSERT INTO micros.rest_def VALUES ('1001');" &
        "CREATE TABLE micros.emp_def (emp_seq int, obj_num int, first_name varchar(20), last_name varchar(20)); INSERT INTO micros.emp_def VALUES (1, 501, 'Ann', 'Lee');" &
        "CREATE TABLE micros.chk_dtl (chk_seq int, chk_num int, rvc_seq int, last_uws_seq int, uws_seq int, emp_seq int, chk_open char(1), chk_clsd_date_time datetime, " &
        "sub_ttl decimal(12,2), amt_due_ttl decimal(12,2), tax_ttl decimal(12,2), cov_cnt int, ob_ccs04_chk_added char(1), ob_ccs05_chk_cancelled char(1), ob_chk_reopened char(1), " &
        "ob_ccs11_chk_edited char(1), training_status int, num_dtl int, num_chk_info_lines int, num_mi_dtl int, order_type_seq int);" &
        "INSERT INTO micros.chk_dtl VALUES (1, 1001, 1, 4, NULL, 1, 'F', '2026-12-14 12:30:00', 15.40, 0, 1.40, 2, 'F', 'F', 'F', 'F', 0, 4, 0, 2, 1), " &
        "(2, 1002, 1, 4, NULL, 1, 'T', NULL, 5.50, 5.50, 0.50, 1, 'F', 'F', 'F', 'F', 0, 2, 0, 1, 1);" &
        "CREATE TABLE micros.trans_dtl (trans_seq int, chk_seq int, business_date datetime, end_date_tm datetime, training_status int);" &
        "INSERT INTO micros.trans_dtl VALUES (1, 1, '2026-12-14', '2026-12-14 12:30:00', 0), (2, 2, '2026-12-14', NULL, 0);" &
        "CREATE TABLE micros.dtl (trans_seq int, dtl_seq int, dtl_id int, dtl_index int, record_type char(1), dtl_type char(1), chk_cnt int, chk_ttl decimal(12,2), " &
        "inclusive_tax_ttl decimal(12,2), ob_item_shared char(1), shared_numerator int, shared_denominator int, ob_dtl05_void_flag char(1), ob_error_correct char(1));" &
        "INSERT INTO micros.dtl VALUES (1, 1, 1, 0, 'A', 'M', 1, 11.00, 1.00, 'F', 0, 0, 'F', 'F'), (1, 2, 2, 0, 'A', 'M', 1, 5.50, 0.50, 'F', 0, 0, 'F', 'F'), " &
        "(1, 3, 3, 0, 'A', 'D', 1, -1.10, -0.10, 'F', 0, 0, 'F', 'F'), (1, 4, 4, 0, 'A', 'T', 1, 15.40, 0, 'F', 0, 0, 'F', 'F'), " &
        "(2, 1, 1, 0, 'A', 'M', 1, 5.50, 0.50, 'F', 0, 0, 'F', 'F'), (2, 2, 2, 0, 'A', 'T', 1, 5.50, 0, 'F', 0, 0, 'F', 'F');" &
        "CREATE TABLE micros.mi_def (mi_seq int, obj_num int, name_1 varchar(20), mi_type_seq int); INSERT INTO micros.mi_def VALUES (1, 7001, 'Burger', 1), (2, 7002, 'Fries', 1);" &
        "CREATE TABLE micros.mi_type_class_def (mi_type_seq int, tax_class_seq int);" &
        "CREATE TABLE micros.mi_dtl (trans_seq int, dtl_seq int, mi_seq int, price_lvl int, combo_meal_num int, combo_grp_seq int);" &
        "INSERT INTO micros.mi_dtl VALUES (1, 1, 1, 1, 0, 0), (1, 2, 2, 1, 0, 0), (2, 1, 2, 1, 0, 0);" &
        "CREATE TABLE micros.dsvc_def (dsvc_seq int, name varchar(20), type char(1)); INSERT INTO micros.dsvc_def VALUES (1, 'Staff 10%', 'D');" &
        "CREATE TABLE micros.dsvc_dtl (trans_seq int, dtl_seq int, dsvc_seq int, parent_trans_seq int, parent_dtl_seq int, parent_dtl_id int);" &
        "INSERT INTO micros.dsvc_dtl VALUES (1, 3, 1, 1, 1, 1);" &
        "CREATE TABLE micros.tmed_def (tmed_seq int, name varchar(20)); INSERT INTO micros.tmed_def VALUES (1, 'Cash');" &
        "CREATE TABLE micros.tmed_dtl (trans_seq int, dtl_seq int, tmed_seq int); INSERT INTO micros.tmed_dtl VALUES (1, 4, 1), (2, 2, 1);" &
        "CREATE TABLE micros.ref_dtl (trans_seq int, parent_trans_seq int, parent_dtl_seq int, ref_type int, ref varchar(40));" &
        "CREATE TABLE micros.chk_info_dtl (chk_seq int, line_01 varchar(40), line_02 varchar(40), line_03 varchar(40), line_04 varchar(40), line_05 varchar(40), " &
        "line_06 varchar(40), line_07 varchar(40), line_08 varchar(40), line_09 varchar(40), line_10 varchar(40), line_11 varchar(40), line_12 varchar(40), " &
        "line_13 varchar(40), line_14 varchar(40), line_15 varchar(40), line_16 varchar(40));" &
        "CREATE TABLE micros.time_card_dtl (tm_card_seq int, emp_seq int, job_seq int, clk_in_date_tm datetime, clk_in_status int, clk_out_date_tm datetime, clk_out_status int);" &
        "CREATE TABLE micros.job_def (job_seq int, name varchar(20), deflt_reg_pay_rate decimal(12,2), lab_cat int, job_type int);" &
        "CREATE TABLE micros.no_sale_dtl (trans_seq int, drwr_num int)"

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "micros3700_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _server As StandIn
    Private ReadOnly _config As RunningConfig

    Public Sub New()
        Directory.CreateDirectory(_folder)
        _server = New StandIn("SqlServer", String.Format("""{0}"" ""{1}""", Path.Combine(_folder, "micros.db"), Path.Combine(_folder, "sql.log")))
        _config = New RunningConfig("POSType", "MICROS", "Use_ODBC_DB_Connect", "true", "MicrosGatewayVersion", "VER2",
            "ODBC_DB_Connect", String.Format("Driver=FreeTDS;Server=127.0.0.1;Port={0};Database=micros;UID=custom;PWD=x;TDS_Version=7.4", _server.Port))
        ' The micros tables are created before SetupDatabase runs.
        Execute(MicrosTables)
        ' Visual Basic needs Call to begin a statement with New. The two callbacks do nothing.
        Call New LiveLinkCore({"LiveLink.exe"}, "LiveLink.exe", "LiveLink.exe.config", Sub(status) Return, Sub(type, detail) Return).SetupDatabase()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _config.Dispose()
        _server.Dispose()
        Directory.Delete(_folder, True)
    End Sub

    Private Function Execute(sql As String) As DataTable
        Dim table As New DataTable()
        ' Reads the connection string from LiveLinkConfiguration.ODBC_DB_Connect, the key _config
        ' is built with, so Execute is only used after _config is set. Fill returns an empty table
        ' for batches that return no rows, so the same helper runs statements and queries.
        Using adapter As New OdbcDataAdapter(sql, Brinofen.POS.Common.LiveLinkConfiguration.ODBC_DB_Connect)
            adapter.Fill(table)
        End Using
        Return table
    End Function

    Private Function Rows(transactionId As Integer) As String()
        ' Eight columns are joined by "/" with the amount to two decimals. For example,
        ' "I//1/10.00/1/Burger//0" is an item with no subtype, count 1, amount 10.00, PLUCodeID 1,
        ' PLUCode Burger, no ParentID and Synced 0.
        Return Execute("SELECT RecordType, RecordSubType, PollCount, PollAmount, PLUCodeID, PLUCode, ParentID, Synced FROM custom.tbSalesMain WHERE TransactionID = " & transactionId & " ORDER BY SalesMainID").
            Rows.Cast(Of DataRow)().Select(Function(r) String.Format(CultureInfo.InvariantCulture, "{0}/{1}/{2}/{3:0.00}/{4}/{5}/{6}/{7}", r.ItemArray)).ToArray()
    End Function

    ''' <summary>
    ''' Imports the day given by the date part of Micros3700_GetLatestClosedCheck. The open check
    ''' has no close time. checks receives the number of checks imported in this pass, and the other
    ''' counts are thrown away.
    ''' </summary>
    Private Shared Function ImportDay(ByRef checks As Integer, Optional revenueCentreFilter As String = "") As Boolean
        Dim timeRecords, noSales, controlInfos As Integer
        Return Micros.Micros3700_ImportData(Micros.Micros3700_GetLatestClosedCheck("").Date, 1001, "VER2", checks, timeRecords, noSales, False, revenueCentreFilter, controlInfos)
    End Function

    <Fact>
    Public Sub ImportData_WritesTheClosedCheck_ItsItemsDiscountTenderAndTax_ReadyToSend()
        Dim checks As Integer

        Assert.True(ImportDay(checks))

        ' Only chk_seq 1 is closed. Its rows net out to Burger 11.00-1.00=10.00, Fries
        ' 5.50-0.50=5.00, discount -1.10+0.10=-1.00, and tax 1.00+0.50-0.10=1.40.
        Assert.Equal(1, checks)
        ' Items are net of their inclusive tax; the discount hangs on its item (SalesMainID 4); the tax is the items' and discount's sum.
        Assert.Equal({"H/VER2/1/15.40/0/0.00//0", "C/DetailCount/4/4.00/4/0.00//0", "F/C/2/15.40/0///0", "I//1/10.00/1/Burger//0", "I//1/5.00/2/Fries//0",
                      "F/Discount/1/-1.00/1/Staff 10%/4/0", "F/Payment/1/15.40/1/Cash//0", "F/T/0/1.40/0/Item sum//0"}, Rows(1))
    End Sub

    <Fact>
    Public Sub ImportData_LeavesAnOpenCheckOut_UntilItIsClosed()
        Dim checks As Integer

        Assert.True(ImportDay(checks))
        Assert.Empty(Rows(2))

        ' Closes check 2 at 13:10 on the same business day, so the next pass reads the same day
        ' again.
        Execute("UPDATE micros.chk_dtl SET chk_open = 'F', chk_clsd_date_time = '2026-12-14 13:10:00' WHERE chk_seq = 2")
        Assert.True(ImportDay(checks))

        Assert.Equal(1, checks) ' the first check is not imported again
        ' The header's PLUCode, 5.50, matches check 2's amt_due_ttl, just as check 1's 0.00
        ' matches its own.
        Assert.Equal("H/VER2/1/5.50/0/5.50//0", Rows(2)(0))
    End Sub

    <Fact>
    Public Sub ImportData_WithARevenueCentreFilter_ImportsTheCentresChecks()
        ' Both checks are in rvc_seq 1, which this table maps to obj_num 10, the filter value
        ' passed below.
        Execute("CREATE TABLE micros.rvc_def (rvc_seq int, obj_num int); INSERT INTO micros.rvc_def VALUES (1, 10)")
        Dim checks As Integer

        Assert.True(ImportDay(checks, "10"))

        Assert.Equal(1, checks)
        Assert.Equal("H/VER2/1/15.40/0/0.00//0", Rows(1)(0))
    End Sub

    <Fact>
    Public Sub ImportData_ReversesACheckEditedAfterItWasImported_WithItsLinksOnTheReversalsRows()
        ' The Fries line is voided (its void line shares dtl_id 2), so the check also has an IV row flagged to the Fries.
        LiveLinkConfiguration.MicrosItemVoidEnabled = True
        ' The new dtl_seq 5 shares dtl_id 2 with the Fries and has count -1, -5.50 and the void
        ' flag 'T'. num_dtl is raised to 5 to count it.
        Execute("INSERT INTO micros.dtl VALUES (1, 5, 2, 0, 'A', 'M', -1, -5.50, -0.50, 'F', 0, 0, 'T', 'F'); INSERT INTO micros.mi_dtl VALUES (1, 5, 2, 1, 0, 0);" &
                "UPDATE micros.chk_dtl SET num_dtl = 5 WHERE chk_seq = 1")
        Dim checks As Integer
        Assert.True(ImportDay(checks))

        ' Marking the check edited, with one more detail line counted, makes the next pass write
        ' version 1.
        Execute("UPDATE micros.chk_dtl SET ob_ccs11_chk_edited = 'T', num_dtl = 6 WHERE chk_seq = 1")
        Assert.True(ImportDay(checks))

        ' Version 1 reverses version 0: its discount hangs on its own Burger, its IV row on its own void line and is flagged to its own Fries.
        Dim reversal = Execute("SELECT SalesMainID, RecordType, PLUCode, ParentID, Flag, Synced FROM custom.tbSalesMain WHERE TransactionID = 1 AND TransactionVersion = 1 ORDER BY SalesMainID").Rows.Cast(Of DataRow)().ToArray()
        ' Finds the SalesMainID of the first version-1 row with the given RecordType and PLUCode.
        Dim id = Function(type As String, code As String) reversal.First(Function(r) r("RecordType").ToString() = type AndAlso r("PLUCode").ToString() = code)("SalesMainID")
        Assert.Equal(id("I", "Burger"), reversal.Single(Function(r) r("PLUCode").ToString() = "Staff 10%")("ParentID"))
        Dim voidRow = reversal.Single(Function(r) r("RecordType").ToString() = "IV")
        Assert.Equal(id("I", "Fries"), voidRow("Flag"))
        ' The IV row's parent is the last version-1 item row, which is the void line's own item.
        Assert.Equal(reversal.Last(Function(r) r("RecordType").ToString() = "I")("SalesMainID"), voidRow("ParentID"))
        Assert.All(reversal, Sub(r) Assert.Equal(0, CInt(r("Synced"))))
    End Sub

    <Fact>
    Public Sub ShiftsWrittenOnce_AreNotWrittenAgainOnTheNextPass()
        ' One shift for emp_seq 1 runs from 09:00 to 17:00 with 25.00 net sales; the last field of
        ' the CashierClose row reads 25.00.
        Execute("CREATE TABLE micros.shift_rvc_emp_ttl (em_ttl_repl_seq int, emp_seq int, shift_seq int, shift_start_time datetime, shift_end_time datetime, net_sls_ttl decimal(12,2));" &
                "INSERT INTO micros.shift_rvc_emp_ttl VALUES (15, 1, 1, '2026-12-14 09:00:00', '2026-12-14 17:00:00', 25.00)")

        ' As Micros3700_ImportData adds each record it has collected.
        For pass As Integer = 1 To 2
            ' Two passes collect and add the same shift. The expected four rows are a single open
            ' and a single close, so the second pass adds nothing.
            Dim shifts As New List(Of IMicros3700)
            MicrosEmpShift.GetShifts(shifts, #12/14/2026#, "micros.")
            shifts.ForEach(Sub(shift) shift.Add(1001))
        Next

        Assert.Equal({"H/VER2/0/0.00/0///0", "C/CashierOpen/1/0.00/0///0", "H/VER2/0/0.00/0///0", "C/CashierClose/1/25.00/0///0"}, Rows(-1999985))
    End Sub

End Class
