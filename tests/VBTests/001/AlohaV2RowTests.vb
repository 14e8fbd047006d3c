Imports System.Globalization
Imports System.Reflection
Imports Brinofen.POS.Aloha
Imports Xunit

''' <summary>
''' AlohaV2's row building for closed checks behind the grind read. The DBF read goes through OLE DB,
''' which Mono cannot open (see README), so the grind tables it would fill are built here and set on
''' the import; the check's rows are then written as Process writes them, into tbSalesMain on the SQL
''' Server stand-in.
''' </summary>
Public Class AlohaV2RowTests
    Implements IDisposable

    ' 056 LiveLinkCore.GettbSalesMainFieldsForInsert("ALOHA") with AlohaVersion VER2.
    Private Const FieldList As String = "RecordType, TransactionID, RecordSubType, SubTypeDescription, EntityID, RegisterID, PollDate, PollCount, PollAmount, " &
        "ClerkID, ClerkName, CustomerID, Synced, PLUCodeID, PLUCode, SequenceNo, Flag, ApplyTax, PriceLevel, POSTransactionID, DateAdded, ParentID, " &
        "BusinessDay, ItemTax, ItemDiscount, TransactionVersion, AdditionalInfo"

    Private ReadOnly _db As New SqlStandIn()
    ''' <summary>
    ''' FieldList is the column list built from the constant above. The date argument 20240304 is
    ''' the same day as the DOB values and CurrentDOB that the constructor sets.
    ''' </summary>
    Private ReadOnly _import As New AlohaV2("Provider=VFPOLEDB.1;Data Source=unused", 12, FieldList, "TABLESERVICE", False, False,
                                           "EatIn=1;CarryOut=2", IO.Path.GetTempPath(), "20240304", False)

    ''' <summary>
    ''' Sets the baseline grind tables the first test uses. Checks 101 and 102 have net sales of
    ''' 12.50 and 8.00, one tender each and one item each, and check 101 has a revenue row. Later
    ''' tests replace single tables with SetField before calling the step they test.
    ''' </summary>
    Public Sub New()
        ' The TYPEID column holds 2 for check 101 and 1 for check 102. It shows up as the
        ' PLUCodeID and Flag of 101's OrdreMode row (2/2), next to ODR's name for id 2.
        SetField("GNDSALE", Table("GNDSALE", "CHECK:Int32,TYPE:Int32,TYPEID:Int32,AMOUNT:Double,DOB:DateTime",
                                  {101, 31, 2, 12.5, #3/4/2024#}, {102, 31, 1, 8.0, #3/4/2024#}))
        ' Check 101 pays 13.75 with CASH "Y", and its tender row's PLUCode comes out as "Cash".
        ' Check 102 pays 8.80 with CASH "N", and its row keeps the NAME1 text "VISA".
        SetField("GNDTNDR", Table("GNDTNDR", "DATE:DateTime,CHECK:Int32,TYPE:Int32,TYPEID:Int32,ID:Int32,AMOUNT:Double,TIP:Double,NR:Double,CASH:String,NAME1:String",
                                  {#3/4/2024#, 101, 1, 1, 1, 13.75, 0.0, 0.0, "Y", "CASH"}, {#3/4/2024#, 102, 1, 3, 1, 8.8, 0.0, 0.0, "N", "VISA"}))
        ' Only checks 101 and 102 have items, so the Select for check 103 at the end of the first
        ' test finds no rows.
        SetField("GNDITEM", Table("GNDITEM", "CHECK:Int32,ITEM:Int32", {101, 5001}, {102, 5002}))
        SetField("GNDREVN", Table("GNDREVN", "CHECK:Int32,TYPE:Int32,DOB:DateTime,REVID:String", {101, 1, #3/4/2024#, "7"}))
        SetField("ODR", Table("ODR", "ID:Int32,NAME:String", {1, "DINE IN"}, {2, "TAKE OUT"}))
        SetField("CurrentDOB", "04-Mar-2024")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _db.Dispose()
    End Sub

    ''' <summary>
    ''' Columns are given as "Name:Type" pairs split on commas with no trimming, so the string must
    ''' have no spaces after the commas. For example, "AMOUNT:Double" makes a column of
    ''' System.Double. A call with no rows still gives an empty table with its columns, as GNDVOID
    ''' gets in the last test.
    ''' </summary>
    Private Shared Function Table(name As String, columns As String, ParamArray rows As Object()()) As DataSet
        Dim data As New DataSet()
        Dim t As DataTable = data.Tables.Add(name)
        For Each column As String In columns.Split(","c)
            ' "System." is put in front of the short type name, and Type.GetType with a name that
            ' has no assembly resolves only core types such as Int32, Double, String and DateTime.
            t.Columns.Add(column.Split(":"c)(0), Type.GetType("System." & column.Split(":"c)(1)))
        Next
        For Each row As Object() In rows
            ' DataRowCollection.Add(Object()) takes the values in column order and throws if it is
            ' given more values than there are columns.
            t.Rows.Add(row)
        Next
        Return data
    End Function

    ''' <summary>
    ''' Writes a private instance field of AlohaV2 by its exact name. If the name is misspelled,
    ''' GetField returns Nothing and SetValue fails with a NullReferenceException. If the value's
    ''' type does not fit the field, SetValue throws; for example, CurrentCheck takes text while
    ''' CurrentEmployee takes an Integer.
    ''' </summary>
    Private Sub SetField(name As String, value As Object)
        GetType(AlohaV2).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(_import, value)
    End Sub

    ''' <summary>
    ''' Calls a private instance method by name. Reflection writes ByRef results back into args, and
    ''' the last test relies on that. GetMethod throws if the name has overloads, and exceptions
    ''' thrown by the method arrive wrapped in a TargetInvocationException.
    ''' </summary>
    Private Function Run(name As String, ParamArray args As Object()) As Object
        Return GetType(AlohaV2).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(_import, args)
    End Function

    ''' <summary>The per-check steps of Process that build the header, service type and tender rows.</summary>
    Private Sub WriteCheck(check As Integer, time As String, employee As Integer)
        ' The check number is stored as text.
        SetField("CurrentCheck", check.ToString())
        SetField("CurrentTransactionTime", time)
        SetField("CurrentEmployee", employee)
        SetField("CurrentEmployeeName", "EMP " & employee)
        ' The register id is fixed at 3 for every check.
        SetField("CurrentRegisterID", 3)
        ' The three inserts run in this order, so their rows get rising SalesMainIDs. Rows then
        ' lists the header first and the tender last, which is how the assertions index them.
        Run("InsertSaleHeader")
        Run("InsertServiceType")
        Run("InsertTender")
    End Sub

    Private Function Rows(check As Integer) As String()
        ' The seven selected columns are joined by "/", with the amount shown to two decimals in
        ' the invariant culture. A DBNull value formats as empty text, which is why the header
        ' ends "/12.50//0/0/EMP 7", with an empty PLUCode.
        Return _db.Query("SELECT RecordType, RecordSubType, PollAmount, PLUCode, PLUCodeID, Flag, ClerkName FROM tbSalesMain WHERE TransactionID = " & check & " ORDER BY SalesMainID").
            Rows.Cast(Of DataRow)().Select(Function(r) String.Format(CultureInfo.InvariantCulture, "{0}/{1}/{2:0.00}/{3}/{4}/{5}/{6}", r.ItemArray)).ToArray()
    End Function

    ''' <summary>The stored rows the query selects, each as its values joined by "/".</summary>
    Private Function Stored(sql As String) As String()
        ' Convert.ToString turns DBNull into empty text, so a null ParentID shows as a trailing
        ' "/".
        Return _db.Query(sql).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("/", r.ItemArray.Select(Function(v) Convert.ToString(v, CultureInfo.InvariantCulture)))).ToArray()
    End Function

    <Fact>
    Public Sub ClosedChecks_GetHeaderServiceTypeAndTenderRows_AndACheckWithoutItemsIsNotASale()
        ' The names "EMP 7" and "EMP 8" given here are the ClerkName at the end of each row.
        WriteCheck(101, "04-Mar-2024 12:30", 7)
        WriteCheck(102, "04-Mar-2024 13:10", 8)

        ' Net sales (GNDSALE type 31) head the check; order mode 2 maps to CarryOut, 1 to EatIn.
        Dim check101 As String() = Rows(101)
        ' The four rows are the header, two service-type rows and the tender.
        Assert.Equal(4, check101.Length)
        Assert.StartsWith("H/", check101(0))
        Assert.EndsWith("/12.50//0/0/EMP 7", check101(0))
        Assert.EndsWith("/12.50/Carry Out/0/0/EMP 7", check101(1))
        Assert.EndsWith("/OrdreMode/12.50/TAKE OUT/2/2/EMP 7", check101(2))
        Assert.Equal("F/P/13.75/Cash/0/0/EMP 7", check101(3))
        Assert.EndsWith("/8.00/Eat In/3/3/EMP 8", Rows(102)(1))
        Assert.Equal("F/P/8.80/VISA/0/0/EMP 8", Rows(102)(3))
        ' Assert.Equal compares objects here, so the stored PriceLevel must be the string "7", not
        ' the number 7.
        Assert.Equal("7", _db.Query("SELECT PriceLevel FROM tbSalesMain WHERE TransactionID = 101 AND RecordType = 'H'").Rows(0)(0))
        ' Rows without extra info store a database null, not the text NULL.
        Assert.Equal(0, _db.Query("SELECT SalesMainID FROM tbSalesMain WHERE AdditionalInfo IS NOT NULL").Rows.Count)

        ' A closed check with no GNDITEM rows takes the void path, not the sale rows.
        Dim noItems As DataRow() = CType(GetType(AlohaV2).GetField("GNDITEM", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(_import), DataSet).Tables(0).Select("CHECK = 103")
        ' The DataRow() is wrapped in an Object array so that it goes to the method as one
        ' argument. Passed bare, array covariance would make it the ParamArray itself, and its
        ' zero rows would become zero arguments.
        Assert.False(CBool(Run("ShouldProcessTransaction", New Object() {noItems})))
    End Sub

    <Fact>
    Public Sub TheRecordReadyTimeIsStoredAsTheAssemblyBump()
        ' Check 104 is ready at 12:41:05. The asserted PLUCode joins the transaction's date,
        ' 04-Mar-2024, with READYHOUR, READYMIN and READYSEC.
        SetField("GNDTURN", Table("GNDTURN", "CHECK:Int32,DOB:DateTime,READYHOUR:Int32,READYMIN:Int32,READYSEC:Int32,DrvOutHour:Int32,DrvOutMin:Int32,DrvOutSec:Int32",
                                  {104, #3/4/2024#, 12, 41, 5, 0, 0, 0}))
        SetField("CurrentCheck", "104")
        SetField("CurrentTransactionTime", "04-Mar-2024 12:30")
        ' The expected array has exactly one element, so with these inputs the call writes no
        ' other row for check 104.
        Run("InsertSOS", 0, 0, 0, 0)

        Assert.Equal({"S/B/AssemblyBump/04-Mar-2024 12:41:05"}, Stored("SELECT RecordType, RecordSubType, SubTypeDescription, PLUCode FROM tbSalesMain WHERE TransactionID = 104"))
    End Sub

    <Fact>
    Public Sub ACashierOpenOfAnEmployeeMissingFromEMPSkipsOnlyThatOpen()
        ' Employee 99's opening, the first, is missing from EMP.DBF; employee 7 opens at 09:05:10 in
        ' shift 1 (09:00-17:00), whose checkout 1 closes at 17:00.
        SetField("EMP", Table("EMP", "ID:Int32,FIRSTNAME:String,LASTNAME:String", {7, "ANN", "LEE"}))
        SetField("TIME", Table("TIME", "DATE:DateTime,EMPLOYEE:Int32,SYSDATEIN:DateTime,INHOUR:Int32,INMINUTE:Int32,SYSDATEOUT:DateTime,OUTHOUR:Int32,OUTMINUTE:Int32,SHIFT_ID:Int32",
                               {#3/4/2024#, 7, #3/4/2024#, 9, 0, #3/4/2024#, 17, 0, 1}))
        ' Both drawer rows have STATE 3. Employee 99 opens at 08:01:00 and employee 7 at 09:05:10,
        ' and the stored PollDate is the drawer time, not the 09:00 clock-in.
        SetField("GNDDRWR", Table("GNDDRWR", "DOB:DateTime,STATE:Int32,ACCTIME:Int32,EMPLOYEE:Int32,SYSDATE:DateTime,HOUR:Int32,MINUTE:Int32,SECOND:Int32",
                                  {#3/4/2024#, 3, 1, 99, #3/4/2024#, 8, 1, 0}, {#3/4/2024#, 3, 2, 7, #3/4/2024#, 9, 5, 10}))
        SetField("GNDSALE", Table("GNDSALE", "EMPLOYEE:Int32,TYPE:Int32,DOB:DateTime,SHIFT:Int32,TYPEID2:Int32,ORDERHOUR:Int32,ORDERMIN:Int32",
                                  {7, 22, #3/4/2024#, 2, 1, 17, 0}))
        Run("ProcessCashierOpen")

        ' Employee 7, shift 1 (stored as 2), checkout 1: transaction 3 00007 02 01.
        Assert.Equal({"OperatorEvents/OperatorEvent/7/ANN LEE/04-Mar-2024 09:05:10", "OperatorShift/OperatorShift/7/ANN LEE/04-Mar-2024 09:05:10", "OperatorShift/CashierOpen/7/ANN LEE/04-Mar-2024 09:05:10"},
                     Stored("SELECT RecordType, RecordSubType, ClerkID, ClerkName, PollDate FROM tbSalesMain WHERE TransactionID = 3000070201 ORDER BY SalesMainID"))
    End Sub

    <Fact>
    Public Sub EachItemVoidCountsOneAndNamesItsEmployeeAndManager()
        SetField("GNDVOID", Table("GNDVOID", "DATE:DateTime,CHECK:Int32,EMPLOYEE:Int32,MANAGER:String,ITEM:Int32,REASON:String,PRICE:Double,ENTRYID:Int32",
                                  {#3/4/2024#, 105, 21, "31", 5001, "WRONG", 4.5, 1}, {#3/4/2024#, 105, 22, "32", 5002, "SPILT", 2.0, 2}))
        ' Item 5001 has QUANTITY 3, yet its void is asserted with PollCount 1.
        SetField("GNDITEM", Table("GNDITEM", "DOB:DateTime,CHECK:Int32,ENTRYID:Int32,ITEM:Int32,QUANTITY:Double,MODCODE:Int32,DISCPRIC:Double",
                                  {#3/4/2024#, 105, 1, 5001, 3.0, 0, 4.5}, {#3/4/2024#, 105, 2, 5002, 1.0, 0, 2.0}))
        SetField("CurrentCheck", "105")
        SetField("CurrentTransactionTime", "04-Mar-2024 14:00")
        SetField("CurrentEmployee", 7)
        SetField("CurrentEmployeeName", "EMP 7")
        ' The asserted ClerkID is each void's EMPLOYEE (21, 22) and ClerkName its MANAGER text,
        ' not the current employee 7 and "EMP 7".
        Run("InsertVoids", True)

        Assert.Equal({"1/21/31/WRONG", "1/22/32/SPILT"},
                     Stored("SELECT PollCount, ClerkID, ClerkName, PLUCode FROM tbSalesMain WHERE TransactionID = 105 AND SubTypeDescription = 'ItemVoid' ORDER BY SalesMainID"))
    End Sub

    <Fact>
    Public Sub ARevenueItemsPromoAndModifiersHangOffTheItemRowNotItsNonSalesRow()
        SetField("GNDITEM", Table("GNDITEM", "DOB:DateTime,CHECK:Int32,ENTRYID:Int32,ITEM:Int32,LONGNAME:String,QUANTITY:Double,MODCODE:Int32,PRICE:Double,DISCPRIC:Double,TAXID:Int32,TYPE:Int32,INCLTAX:Double,PARENTMOD:Int32,REVITEM:String",
                                  {#3/4/2024#, 106, 1, 5003, "GIFT CARD", 1.0, 0, 6.0, 6.0, 0, 0, 0.0, 0, "Y"}))
        ' A void table with columns but no rows, so check 106 has no voids.
        SetField("GNDVOID", Table("GNDVOID", "DATE:DateTime,CHECK:Int32,ENTRYID:Int32"))
        ' One promo of 1.50 on ENTRYID 1 of check 106, which is the gift card item above.
        SetField("GNDLINEPRO", Table("GNDLINEPRO", "ENTRYID:Int32,TYPE:Int32,NAME:String,TYPEID:Int32,AMT:Double,ID:Int32,CHECKID:Int32", {1, 2, "HAPPY HOUR", 9, 1.5, 1, 106}))
        SetField("GNDLINECMP", Table("GNDLINECMP", "ENTRYID:Int32,NAME:String,TYPEID:Int32,AMT:Double,ID:Int32"))
        SetField("TAX", Table("TAX", "ID:Int32,NAME:String"))
        SetField("CurrentCheck", "106")
        SetField("CurrentTransactionTime", "04-Mar-2024 15:00")
        Dim item As DataRow = CType(GetType(AlohaV2).GetField("GNDITEM", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(_import), DataSet).Tables(0).Rows(0)
        ' args(4) starts at 0 and holds the item row's SalesMainID after Run returns.
        Dim args As Object() = {item, 0, 0, 0L, 0}
        ' The setting is shared, so it is reset in Finally; a failing InsertItem then cannot leave
        ' it on for later tests.
        Brinofen.POS.Common.LiveLinkConfiguration.AlohaItemLevelPromoComp = True
        Try
            Run("InsertItem", args)
        Finally
            Brinofen.POS.Common.LiveLinkConfiguration.AlohaItemLevelPromoComp = False
        End Try

        ' The item row's id goes back to Process as the parent of the modifiers that follow.
        Dim itemId As String = _db.Query("SELECT SalesMainID FROM tbSalesMain WHERE TransactionID = 106 AND RecordType = 'I'").Rows(0)(0).ToString()
        ' Both sides are compared as strings because the queried id and the ByRef value need not
        ' share a numeric type.
        Assert.Equal(itemId, args(4).ToString())
        ' The NonSales row has no ParentID, while the Free row for the promo takes the item row's
        ' id.
        Assert.Equal({"F/NonSales/", "F/Free/" & itemId}, Stored("SELECT RecordType, RecordSubType, ParentID FROM tbSalesMain WHERE TransactionID = 106 AND RecordType = 'F' ORDER BY SalesMainID"))
    End Sub

End Class
