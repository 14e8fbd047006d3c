Imports System.Globalization
Imports Brinofen.POS.Micros
Imports Xunit

''' <summary>
''' The MICROS 9700 import as 056's ProcessMicros runs it for POSType MICROS9700: the procedures of
''' Micros9700_CreateStoredProcedures, then the latest closed check and Micros9700_ImportData for
''' the day, on the SQL Server stand-in holding the MCRSPOS tables the procedures read.
''' </summary>
Public Class Micros9700Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own database
    ''' and sees no rows written by another test.
    ''' </summary>
    Private ReadOnly _db As New SqlStandIn()

    Public Sub New()
        ' The two status strings are each 20 characters long and differ only in the 18th
        ' character: `training` is 17 zeros, then "1", then two zeros. Checks 1001 and 1002 get
        ' `status` and check 1003 gets `training`, so that character alone decides whether 1003 is
        ' imported.
        Dim status As String = New String("0"c, 20)
        Dim training As String = New String("0"c, 17) & "1" & "00"
        ' Detail IDs tie lines to checks: 11–13 belong to check 1, 21–22 to check 2 and 31 to
        ' check 3. Check 1001 has a burger line, a discount line and a cash tender line, and
        ' detail 11 carries a tax row. Check 1002 has fries and cash, and check 1003 has only a
        ' burger. The service charge tables are created but stay empty.
        _db.Execute(
            "CREATE TABLE STRING_TABLE (StringNumberID int, StringText nvarchar(30))",
            "INSERT INTO STRING_TABLE VALUES (1, 'Ann'), (2, 'Lee'), (3, 'Burger'), (4, 'Fries'), (5, 'Staff 10%'), (6, 'Cash')",
            "CREATE TABLE EMPLOYEE (EmployeeID int, ObjectNumber int, FirstNameID int, LastNameID int)",
            "INSERT INTO EMPLOYEE VALUES (1, 501, 1, 2)",
            "CREATE TABLE REVENUE_CENTER (RevCtrID int, ObjectNumber int)",
            "INSERT INTO REVENUE_CENTER VALUES (1, 2)",
            "CREATE TABLE Checks (CheckID int, CheckNumber int, CheckOpen datetime, CheckClose datetime, ReopenedToCheckNum int, AddedToCheckNum int, " &
            "SubTotal money, Tax money, Covers int, EmployeeID int, RevCtrID int, LastWorkstationID int, Status nvarchar(20))",
            $"INSERT INTO Checks VALUES (1, 1001, '2024-03-04 12:00:00', '2024-03-04 12:30:00', NULL, NULL, 9.0, 0.9, 2, 1, 1, 4, '{status}'), " &
            $"(2, 1002, '2024-03-04 13:00:00', '2024-03-04 13:10:00', NULL, NULL, 3.0, 0.3, 1, 1, 1, 4, '{status}'), " &
            $"(3, 1003, '2024-03-04 14:00:00', '2024-03-04 14:05:00', NULL, NULL, 5.0, 0.5, 1, 1, 1, 4, '{training}')",
            "CREATE TABLE check_detail (CheckDetailID int, CheckID int, RevCtrID int, DetailPostingTime datetime)",
            "INSERT INTO check_detail VALUES (11, 1, 1, '2024-03-04 12:05:00'), (12, 1, 1, '2024-03-04 12:06:00'), (13, 1, 1, '2024-03-04 12:29:00'), " &
            "(21, 2, 1, '2024-03-04 13:05:00'), (22, 2, 1, '2024-03-04 13:09:00'), (31, 3, 1, '2024-03-04 14:01:00')",
            "CREATE TABLE menu_item_master (MenuItemMasterID int, ObjectNumber int)",
            "INSERT INTO menu_item_master VALUES (1, 7001), (2, 7002)",
            "CREATE TABLE menu_item_definition (MenuItemDefID int, MenuItemMasterID int, Name1ID int)",
            "INSERT INTO menu_item_definition VALUES (1, 1, 3), (2, 2, 4)",
            "CREATE TABLE menu_Item_detail (CheckDetailID int, MenuItemDefID int, EmployeeID int, salesCount int, total money)",
            "INSERT INTO menu_Item_detail VALUES (11, 1, 1, 1, 10.0), (21, 2, 1, 1, 3.0), (31, 1, 1, 1, 5.0)",
            "CREATE TABLE discount (DscntID int, ObjectNumber int, NameID int)",
            "INSERT INTO discount VALUES (1, 50, 5)",
            "CREATE TABLE discount_detail (CheckDetailID int, DscntID int, EmployeeID int, salesCount int, total money)",
            "INSERT INTO discount_detail VALUES (12, 1, 1, 1, -1.0)",
            "CREATE TABLE service_charge (SvcChgID int, ObjectNumber int, NameID int)",
            "CREATE TABLE service_charge_detail (CheckDetailID int, SvcChgID int, EmployeeID int, salesCount int, total money)",
            "CREATE TABLE tender_media (TendMedID int, ObjectNumber int, NameID int)",
            "INSERT INTO tender_media VALUES (1, 1, 6)",
            "CREATE TABLE tender_media_detail (CheckDetailID int, TendMedID int, EmployeeID int, salesCount int, total money)",
            "INSERT INTO tender_media_detail VALUES (13, 1, 1, 1, 9.9), (22, 1, 1, 1, 3.3)",
            "CREATE TABLE tax (TaxID int, TaxType int)",
            "INSERT INTO tax VALUES (1, 1)",
            "CREATE TABLE check_detail_tax (CheckDetailID int, TaxID int)",
            "INSERT INTO check_detail_tax VALUES (11, 1)")
    End Sub

    ''' <summary>
    ''' Disposing the database object stops its server and deletes its temporary folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _db.Dispose()
    End Sub

    ''' <summary>
    ''' Each tbSalesMain row of one transaction becomes "type/subtype/amount/PLU id/PLU/clerk
    ''' id/clerk name/register". Amounts use two decimals under the invariant culture, so 9.9 reads
    ''' "9.90", and a null subtype or PLU prints as nothing, as in "H//9.00". Ordering by
    ''' SalesMainID keeps the write order, so each assert checks the order of the rows as well as
    ''' their content.
    ''' </summary>
    Private Function Rows(transactionId As Integer) As String()
        Return _db.Query("SELECT RecordType, RecordSubType, PollAmount, PLUCodeID, PLUCode, ClerkID, ClerkName, RegisterID FROM tbSalesMain WHERE TransactionID = " & transactionId & " ORDER BY SalesMainID").
            Rows.Cast(Of DataRow)().Select(Function(r) String.Format(CultureInfo.InvariantCulture, "{0}/{1}/{2:0.00}/{3}/{4}/{5}/{6}/{7}", r.ItemArray)).ToArray()
    End Function

    <Fact>
    Public Sub ImportData_WritesTheDaysClosedChecks_AndSkipsTrainingChecks()
        ' The import calls these procedures, so they have to exist in the new database before
        ' Micros9700_ImportData runs.
        Assert.True(Micros9700.Micros9700_CreateStoredProcedures())
        Dim checks As Integer = 0
        Dim timeRecords As Integer = 0

        ' The latest close time is 14:05, which comes from check 1003. So the marked check still
        ' counts here, even though the import leaves it out.
        Assert.Equal(#3/4/2024 2:05:00 PM#, Micros9700.Micros9700_GetLatestClosedCheck())
        Assert.True(Micros9700.Micros9700_ImportData(#3/4/2024#, 12, "VER2", checks, timeRecords, False))

        ' Tracing check 1001: the header shows SubTotal 9.00, the burger line shows 10.00 and the
        ' discount from detail 12 shows -1.00. The P row holds tender detail 13 at 9.90, the T row
        ' holds Checks.Tax at 0.90 and the C row holds Covers at 2. Clerk 501 is the employee's
        ' ObjectNumber, the name joins FirstNameID and LastNameID text from STRING_TABLE, and 4 is
        ' LastWorkstationID.
        Assert.Equal({"H//9.00/0//501/Ann Lee/4", "I//10.00/7001/Burger/501/Ann Lee/4", "F/D/-1.00/50/Staff 10%/501/Ann Lee/4",
                      "F/P/9.90/1/Cash/501/Ann Lee/4", "F/T/0.90/0//501/Ann Lee/4", "F/C/2.00/0//501/Ann Lee/4"}, Rows(1001))
        ' Check 1002 has no discount, so it gets five rows: header, fries, payment, tax and
        ' covers.
        Assert.Equal(5, Rows(1002).Length)
        Assert.Empty(Rows(1003)) ' the 18th status character marks a check that is not imported
        Assert.Empty(_db.Query("SELECT * FROM tbSalesMain WHERE Synced <> 0").Rows) ' released to the send path
        ' A check once written is not selected again.
        Assert.True(Micros9700.Micros9700_ImportData(#3/4/2024#, 12, "VER2", checks, timeRecords, False))
        ' The first run wrote 6 rows for 1001 and 5 for 1002. The total stays at 11 after the
        ' second run.
        Assert.Equal(11, _db.Query("SELECT * FROM tbSalesMain").Rows.Count)
    End Sub

    <Fact>
    Public Sub ImportData_ReadsALineOfNegativeTotalAndPositiveCountOnce_AsARefund()
        ' Detail 23 adds a fries line to check 2 with a count of 1 and a total of -3.00.
        _db.Execute("INSERT INTO check_detail VALUES (23, 2, 1, '2024-03-04 13:07:00')", "INSERT INTO menu_Item_detail VALUES (23, 2, 1, 1, -3.0)")
        Assert.True(Micros9700.Micros9700_CreateStoredProcedures())
        Dim checks, timeRecords As Integer

        Assert.True(Micros9700.Micros9700_ImportData(#3/4/2024#, 12, "VER2", checks, timeRecords, False))

        Assert.Equal({"F//-3.00/7002/Fries/501/Ann Lee/4"}, Rows(1002).Where(Function(r) r.Contains("/-3.00/")).ToArray())
    End Sub

    <Fact>
    Public Sub ImportData_ReadsACheckAgain_WhoseRowFailedToInsert()
        ' The database refuses check 1001's Cash row, after its earlier rows went in, until the trigger goes.
        _db.Execute("CREATE TABLE tbRefused (PLUCode nvarchar(30) NOT NULL)",
                    "CREATE TRIGGER RefuseCash ON tbSalesMain FOR INSERT AS INSERT INTO tbRefused SELECT NULL FROM inserted WHERE PLUCode = 'Cash' AND TransactionID = 1001")
        ' The trigger inserts NULL into a NOT NULL column, so the insert of 1001's Cash row fails.
        ' By then the header, item and discount rows of that check are already written.
        Assert.True(Micros9700.Micros9700_CreateStoredProcedures())
        Dim checks, timeRecords As Integer
        ' The import still reports success even though one row failed.
        Assert.True(Micros9700.Micros9700_ImportData(#3/4/2024#, 12, "VER2", checks, timeRecords, False))
        ' Once the trigger is dropped, the Cash row can be inserted on the next run.
        _db.Execute("DROP TRIGGER RefuseCash")

        Assert.True(Micros9700.Micros9700_ImportData(#3/4/2024#, 12, "VER2", checks, timeRecords, False))

        ' Check 1001 is read again and ends with exactly six rows, so the rows written before the
        ' failure are not duplicated.
        Assert.Equal(6, Rows(1001).Length)
        ' The total matches the 11 rows of a run with no failure.
        Assert.Equal(11, _db.Query("SELECT * FROM tbSalesMain").Rows.Count)
    End Sub

    <Fact>
    Public Sub ImportData_WritesAmountsWithAPoint_UnderACultureOfDecimalCommas()
        Assert.True(Micros9700.Micros9700_CreateStoredProcedures())
        Dim checks, timeRecords As Integer
        ' In a clone of the invariant culture with a comma decimal separator, 9.9 formats as "9,9"
        ' under the current culture.
        Dim culture = CType(CultureInfo.InvariantCulture.Clone(), CultureInfo)
        culture.NumberFormat.NumberDecimalSeparator = ","
        ' The culture is saved and restored in Finally, so later code on this thread does not keep
        ' the comma culture.
        Dim original = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = culture
        Try
            Assert.True(Micros9700.Micros9700_ImportData(#3/4/2024#, 12, "VER2", checks, timeRecords, False))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = original
        End Try

        ' The stored payment still reads 9.90, so the amount written under the comma culture keeps
        ' its value of 9.9.
        Assert.Contains("F/P/9.90/1/Cash/501/Ann Lee/4", Rows(1001))
        ' 0.30 is check 1002's Checks.Tax, written under the same culture.
        Assert.Contains("F/T/0.30/0//501/Ann Lee/4", Rows(1002))
    End Sub

End Class
