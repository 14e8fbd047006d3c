Option Explicit On


Imports System.Data.SqlClient
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.modLiveLink

''' <summary>
''' Reads one trading day of sales, tender, void, petty cash, tax, speed-of-service and
''' time-and-attendance data from the POS DBF tables over OLE DB and writes it as rows of
''' tbSalesMain. Sales rows are staged with Synced=100 and moved to 0 by MarkReadytoSend once a
''' check is complete. The working day and the last finished check are kept in tbStoreInfo between
''' runs.
''' </summary>
Public Class AlohaV1

    ''' <summary>
    ''' TYPEID values of petty cash rows in GNDSALE.DBF. AlohaInsertPettyCash writes the member name
    ''' as the PLU code for a listed value and Unknown for any other value.
    ''' </summary>
    Public Enum PettyCashType
        CashDeposit = 1
        CashIn = 2
        Hardware = 10
        Stationary = 11
        Papers = 14
        FoodSupplies = 15
        Maintenaince = 16
        Other = 17
        OpsSupplies = 18
        StaffIncentive = 19
        EquipmentSupplies = 20
    End Enum

    ''' <summary>
    ''' Selects which source table AlohaImportTA reads: Shift reads GNDTIME.DBF or ADJTIME.DBF,
    ''' Break reads GNDBREAK.DBF. Shifts are processed before breaks because of the array order in
    ''' AlohaImportTA.
    ''' </summary>
    Public Enum TimeAttendSort
        Shift = 0
        Break = 1
    End Enum

    ''' <summary>
    ''' The four clock events written per source row. RecordSubTypeForTAType maps them to S, B, K
    ''' and E, and SubTypeDescriptionForTAType maps them to their names. Start events take the In
    ''' time of the row and end events take the Out time.
    ''' </summary>
    Public Enum TimeAttendType
        ShiftStart = 0
        BreakStart = 1
        BreakEnd = 2
        ShiftEnd = 3
    End Enum

    ''' <summary>
    ''' Values of the TYPE column in GNDSALE.DBF. PettyCash selects petty cash rows, and Tax equals
    ''' the 33 that AlohaImportItems passes to AlohaInsertGenericType.
    ''' </summary>
    Public Enum SalesType
        Compliments = 5
        Promo = 6
        PettyCash = 15
        Tax = 33
    End Enum

    Private Const MaxBatchSize As Integer = 100

    ''' <summary>
    ''' Entry point for one import pass. The item import and the time-and-attendance import each run
    ''' in their own Try, so an exception in one is logged and does not stop the other. Only the
    ''' item import decides the return value; the result of AlohaImportTA is discarded. If
    ''' AlohaImportItems throws, the function keeps its default of False.
    ''' </summary>
    Public Function AlohaImportFile(ByVal sConnectionString As String, _
                                    ByVal sEntityID As String, _
                                    ByVal sFieldListInsert As String, _
                                    ByVal sServiceType As String, _
                                    ByVal bQuickServiceSOS As Boolean) As Boolean

        Try
            AlohaImportFile = AlohaImportItems(sConnectionString, sEntityID, sFieldListInsert, sServiceType, bQuickServiceSOS)
        Catch ex As Exception
            LogEvent("AlohaImportFile Error: " & ex.Message, EventLogEntryType.Error)
        End Try

        Try
            ' Runs even when the item import failed or was cancelled, because the item result is
            ' not tested before this call.
            AlohaImportTA(sConnectionString, sEntityID, sFieldListInsert, sServiceType)
        Catch ex As Exception
            LogEvent("AlohaImportFile Error: " & ex.Message, EventLogEntryType.Error)
        End Try

        ' Close common shared connections
        CloseSharedConnection(ConnectionType.OleDBOnly)

        ' If user hit cancel, false is returned to allow the transaction to rollback
        If modLiveLink.CancelFlag Then
            ' A cancel overrides a successful item import, so the caller sees False even when
            ' every check was written.
            AlohaImportFile = False
        End If
    End Function

    ''' <summary>
    ''' Imports every unprocessed check of the oldest trading day. It reads the working day from
    ''' tbStoreInfo and moves it to the oldest DOB in GNDITEM.DBF when the two differ. It then lists
    ''' checks from GNDSALE.DBF, drops those already finished in tbSalesMain for that day, and
    ''' writes each remaining check in a fixed order: header, covers, tenders, voids, petty cash,
    ''' tax, speed of service, items. It returns False on any read failure or a cancel. Failures
    ''' inside the insert helpers are only logged and do not change the result.
    ''' </summary>
    Private Function AlohaImportItems(ByVal sConnectionString As String, _
                                     ByVal sEntityID As String, _
                                     ByVal sFieldListInsert As String, _
                                     ByVal sServiceType As String, _
                                     ByVal bQuickServiceSOS As Boolean) As Boolean

        Dim AlohaErrorMessage As String = String.Empty
        Dim dsAlohaData As DataSet, dsProcessed As DataSet
        Dim dsAlohaItems As DataSet, dsTurn As DataSet
        Dim AlohaRow As DataRow, SubRow As DataRow
        Dim sSQL As String
        Dim sCurrentDOB As String = ""
        Dim sCurrentCheck As String = ""
        Dim sCurrentTransactionTime As String = ""
        ' Starts True and is only ever cleared. A logged read failure sets it False while the loop
        ' goes on with later checks; a cancel sets it False and ends the loop.
        Dim bResult As Boolean = True

        ' read the GNDITEM.DBF file
        Dim SourceItemFile As String = "GNDITEM.DBF"

        Dim StrAlohaConnect As String
        Dim SQLString As String = "Select * from " & SourceItemFile

        StrAlohaConnect = sConnectionString

        ' HAVE TO PROCESS TRANSACTIONS FROM THE OLDEST DAY WITH RECORDS IN THE CHECKS TABLE
        ' SO FIRST LOOK FOR THE OLDEST DAY
        GetDoneFromtbStoreInfo(sCurrentDOB, sCurrentCheck)

        ' MIN(DOB) finds the oldest trading day still present in the item file. On an empty file
        ' the aggregate yields one NULL row, which the DBNull test below turns into doing nothing
        ' and returning True.
        SQLString = "SELECT MIN(DOB) As MinDate FROM " & SourceItemFile
        ' A failed read of the oldest day falls through to the final Else, which sets bResult to
        ' False without logging.
        If Brinofen.POS.Common.modLiveLink.RENVATECGeneric_OleDB_ListAll(StrAlohaConnect, SQLString, SourceItemFile, dsAlohaData, AlohaErrorMessage) Then
            If Not dsAlohaData.Tables(0).Rows(0).Item("MinDate") Is System.DBNull.Value Then
                ' sCurrentDOB holds dd-MMM-yyyy text, so CDate turns it back into a date before it
                ' is compared with the DOB value. If GetDoneFromtbStoreInfo left it empty, CDate
                ' raises here and the exception reaches AlohaImportFile.
                If CDate(sCurrentDOB).Date <> dsAlohaData.Tables(0).Rows(0).Item("MinDate") Then

                    ' FIRST CHANGE OF DAY, RESET CHECK ID, WILL ALSO SET LAST TRANSACTION TO ZERO
                    LogEvent("New trading day - " & Format(dsAlohaData.Tables(0).Rows(0).Item("MinDate"), "dd-MMM-yyyy"), EventLogEntryType.Information)
                    ' Stores the new day with LastTransaction 0. The read-back that follows makes
                    ' sCurrentDOB the oldest DOB, so the tbSalesMain window built below covers
                    ' that day.
                    ResetAlohaCheckCounter(Format(dsAlohaData.Tables(0).Rows(0).Item("MinDate"), "dd-MMM-yyyy"))
                    GetDoneFromtbStoreInfo(sCurrentDOB, sCurrentCheck)

                End If

                ' Read all processed records from cache that we aren't finished processing.
                sSQL = "SELECT DISTINCT CHECK "
                sSQL = sSQL & " FROM GNDSALE.DBF"
                ' Only sales rows with a non-zero OCCASION contribute check numbers. DISTINCT and
                ' ORDER BY give each check once, lowest number first, which is the order in which
                ' checks are written.
                sSQL = sSQL & " WHERE OCCASION <> 0"
                sSQL = sSQL & " ORDER BY CHECK"

                ' The result replaces dsAlohaData under the table name AlohaTransactions, and the
                ' loop below reads it by that name.
                If RENVATECGeneric_OleDB_ListAll(StrAlohaConnect, sSQL, "AlohaTransactions", dsAlohaData, AlohaErrorMessage) Then

                    ' Read all closed transactions.
                    sSQL = "SELECT DISTINCT TransactionId "
                    sSQL = sSQL & "FROM tbSalesMain "
                    ' The window is the whole working day: PollDate from sCurrentDOB up to, but
                    ' not including, the next day. For example, a check polled at 13:45 on that
                    ' day falls inside, while one polled at 00:10 on the next day does not.
                    sSQL = sSQL & "WHERE CONVERT(DATETIME, PollDate) >= '" & sCurrentDOB & "' "
                    sSQL = sSQL & "AND CONVERT(DATETIME, PollDate) < '" & Format(DateAdd(DateInterval.Day, 1, CDate(sCurrentDOB)), "dd-MMM-yyyy") & "' "
                    ' Only rows at Synced 0 or 1 count as done. A check whose rows are still at
                    ' 100, or were moved to 10, is not in this set. It is therefore imported
                    ' again, and AlohaInsertHeader first moves its earlier rows to 10.
                    sSQL = sSQL & "AND ((Synced = 0) Or (Synced = 1))"

                    ' dsProcessed is read once before the loop. Checks inserted during this run
                    ' are not added to it, and the same snapshot is reused later by
                    ' AlohaInsertQuickServiceSOS.
                    If RENVATECGeneric_ListAll(sSQL, "tbSalesMainTransactions", dsProcessed, AlohaErrorMessage) Then

                        For Each AlohaRow In dsAlohaData.Tables("AlohaTransactions").Rows

                            ' Check GP for transaction, if not found insert it.
                            If dsProcessed.Tables("tbSalesMainTransactions").Select("TransactionId = " & AlohaRow.Item("Check")).Length = 0 Then

                                sSQL = "SELECT G.*, I.LongName, I.REVITEM "
                                sSQL = sSQL & "FROM " & SourceItemFile & " G "
                                sSQL = sSQL & "LEFT OUTER JOIN ITM.DBF I "
                                sSQL = sSQL & "ON G.ITEM = I.ID "
                                ' All GNDITEM.DBF lines of the check are read together with the
                                ' item's long name and REVITEM flag from ITM.DBF. The LEFT join
                                ' keeps lines whose item has no ITM.DBF entry, with those two
                                ' columns empty.
                                sSQL = sSQL & "WHERE (check  = " & AlohaRow.Item("Check") & ") "

                                If Brinofen.POS.Common.modLiveLink.RENVATECGeneric_OleDB_ListAll(StrAlohaConnect, sSQL, SourceItemFile, dsAlohaItems, AlohaErrorMessage) Then
                                    If dsAlohaItems.Tables(SourceItemFile).Rows.Count > 0 Then

                                        ' From here on, AlohaRow is the first item line of the
                                        ' check, not the GNDSALE row. Its DOB, HOUR, MINUTE,
                                        ' CHECK, TYPE, TERMID, EMPLOYEE, ITEM and TAXID feed every
                                        ' per-check insert below.
                                        AlohaRow = dsAlohaItems.Tables(SourceItemFile).Rows(0)

                                        ' sCurrentDOB is overwritten with the check's own DOB.
                                        ' Later steps, and the value left after the loop,
                                        ' therefore follow the checks rather than tbStoreInfo.
                                        sCurrentDOB = Format(CDate(AlohaRow.Item("DOB")), "dd-MMM-yyyy")
                                        ' The transaction time is the day plus the first line's
                                        ' hour and minute, each padded to two digits: HOUR 9 and
                                        ' MINUTE 5 give the DOB text followed by 09:05. The header
                                        ' and all sub-rows use this same value as PollDate, and
                                        ' AlohaInsertHeader relies on that to find earlier rows of
                                        ' the check.
                                        sCurrentTransactionTime = sCurrentDOB & " " & Format(CInt(modLiveLink.EvalNull(AlohaRow.Item("HOUR"))), "00") & ":" & Format(CInt(modLiveLink.EvalNull(AlohaRow.Item("MINUTE"))), "00")
                                        ' The check number as text, used in every WHERE clause on
                                        ' the DBF files and as the transaction ID.
                                        sCurrentCheck = modLiveLink.EvalNull(AlohaRow.Item("CHECK")).ToString

                                        ' The header is written first so it exists before its
                                        ' sub-rows. AlohaInsertHeader also demotes rows left by an
                                        ' earlier import of the same check and poll time.
                                        AlohaInsertHeader(AlohaRow, sEntityID, sCurrentTransactionTime, sFieldListInsert)
                                        AlohaInsertCovers(StrAlohaConnect, sCurrentDOB, sCurrentCheck, sEntityID, AlohaRow, sCurrentTransactionTime, sFieldListInsert)

                                        ' TENDERS/Checks
                                        AlohaInsertTender(StrAlohaConnect, sCurrentDOB, sCurrentCheck, sEntityID, AlohaRow, sCurrentTransactionTime, sFieldListInsert)
                                        ' Voids write both an ItemVoid row and negated copies of
                                        ' the voided item lines.
                                        AlohaInsertVoids(StrAlohaConnect, sCurrentDOB, sCurrentCheck, sEntityID, AlohaRow, sCurrentTransactionTime, sFieldListInsert)
                                        ' True tells AlohaInsertPettyCash that a header already
                                        ' exists, so it only adds PC rows under the transaction
                                        ' time built above.
                                        AlohaInsertPettyCash(StrAlohaConnect, sCurrentDOB, sCurrentCheck, sEntityID, sCurrentTransactionTime, sFieldListInsert, True)
                                        ' Writes one F/T TaxAmount row for each GNDSALE row of
                                        ' TYPE 33 for this check; 33 is the value of
                                        ' SalesType.Tax.
                                        AlohaInsertGenericType(StrAlohaConnect, sCurrentDOB, sCurrentCheck, sEntityID, AlohaRow, sCurrentTransactionTime, sFieldListInsert, 33, "F", "T", "TaxAmount")

                                        ' Full-service speed of service is written per check here.
                                        ' The quick-service variant runs once after the loop, from
                                        ' GNDTURN.DBF, instead.
                                        If Not bQuickServiceSOS Then
                                            ' SPEED OF SERVICE
                                            sSQL = "select distinct sale.CloseHour, sale.CloseMin, "
                                            sSQL = sSQL & "      sale.OrderHour, sale.OrderMin "
                                            sSQL = sSQL & "from GNDSALE.DBF sale "
                                            ' GNDSALE can hold several rows for one check.
                                            ' DISTINCT on the order and close fields, together
                                            ' with taking only the first row, yields one set of
                                            ' times.
                                            sSQL = sSQL & "where sale.check = " & AlohaRow.Item("Check") & " "

                                            ' AndAlso prevents the Rows(0) access when the read
                                            ' failed or returned nothing. In that case no SOS rows
                                            ' are written for this check.
                                            If Brinofen.POS.Common.modLiveLink.RENVATECGeneric_OleDB_ListAll(StrAlohaConnect, sSQL, SourceItemFile, dsTurn, AlohaErrorMessage) AndAlso dsTurn.Tables(0).Rows.Count > 0 Then
                                                SubRow = dsTurn.Tables(0).Rows(0)
                                                ' The order and close hour and minute are passed as
                                                ' column values into String parameters of
                                                ' AlohaInsertSOS.
                                                AlohaInsertSOS(StrAlohaConnect, sCurrentDOB, sCurrentCheck, sEntityID, AlohaRow, SubRow.Item("OrderHour"), SubRow.Item("OrderMin"), SubRow.Item("CloseHour"), SubRow.Item("CloseMin"), sCurrentTransactionTime, sFieldListInsert)
                                            End If
                                        End If

                                        ' ITEMS/line items
                                        For Each ItemRow As DataRow In dsAlohaItems.Tables(SourceItemFile).Rows
                                            ' DoEvents lets the Windows Forms message queue run
                                            ' between item inserts, so the interface stays
                                            ' responsive during a long check. The cancel flag
                                            ' itself is tested only after the whole check.
                                            System.Windows.Forms.Application.DoEvents()
                                            AlohaInsertItem(ItemRow, sEntityID, sCurrentTransactionTime, sFieldListInsert)
                                            ' Pauses five milliseconds per line, so a check of 40
                                            ' lines spends at least 200 ms sleeping.
                                            Threading.Thread.Sleep(5)
                                        Next

                                        ' Moves Synced from 100 to 0 for every staged row in
                                        ' tbSalesMain, not only this check's rows. This happens
                                        ' before the day and check are recorded as done.
                                        MarkReadytoSend()
                                        ' Records the day and this check number as the last
                                        ' finished. It runs after all inserts for the check have
                                        ' been issued, whether or not each insert succeeded.
                                        SetDoneIntbStoreInfo(sCurrentDOB, sCurrentCheck)

                                    Else

                                        ' A check listed in GNDSALE with no item lines is handled
                                        ' as a petty cash only transaction. No transaction time is
                                        ' passed, so AlohaInsertPettyCash builds one from the open
                                        ' time and writes its own header. MarkReadytoSend is not
                                        ' called here, so these rows stay at 100 until a later
                                        ' completed check releases them.
                                        AlohaInsertPettyCash(StrAlohaConnect, sCurrentDOB, AlohaRow.Item("Check"), sEntityID, String.Empty, sFieldListInsert, False)

                                    End If

                                Else

                                    ' ERROR READING GNDITEM.DBF FILE
                                    LogEvent("AlohaImportFile (Get detail): " & AlohaErrorMessage & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                                    ' A failed item read marks the import as failed, but the loop
                                    ' still goes on to the next check.
                                    bResult = False

                                End If

                            End If

                            ' If user hit cancel, false is returned to allow the transaction to rollback
                            If modLiveLink.CancelFlag Then
                                bResult = False
                                ' Cancel is tested after each check, so the current check finishes
                                ' its inserts first. The quick-service step after the loop still
                                ' runs.
                                Exit For
                            End If
                        Next

                        'We need to reconcile the quick service times into the checks.
                        If bQuickServiceSOS Then
                            ' Uses the last sCurrentDOB set in the loop, or the working day when
                            ' no check was imported, together with the pre-loop dsProcessed
                            ' snapshot.
                            AlohaInsertQuickServiceSOS(StrAlohaConnect, dsProcessed, sCurrentDOB, sEntityID, sServiceType, sFieldListInsert)
                        End If

                    Else ' Failed to get processed transactions for comparison.

                        LogEvent("AlohaImportFile (Processed transactions): " & AlohaErrorMessage & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                        bResult = False

                    End If

                Else

                    ' The check list from GNDSALE.DBF could not be read, so nothing is imported
                    ' for the day.
                    LogEvent("AlohaImportFile (Batches 1): " & AlohaErrorMessage & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                    bResult = False

                End If

            End If

        Else

            ' Reached when the MIN(DOB) query fails. Unlike the other failures, nothing is logged
            ' here.
            bResult = False

        End If

        Return bResult

    End Function

    ''' <summary>
    ''' Imports clock events for shifts, then for breaks. For each kind it reads the DOB range of
    ''' the source file, loads all source rows joined to EMP.DBF, and loads the existing T rows of
    ''' tbSalesMain around that range. It then writes the start and end events that are not already
    ''' present. A failure for one kind is logged and the next kind still runs; Result is False if
    ''' any step failed.
    ''' </summary>
    Private Function AlohaImportTA(ByVal sConnectionString As String, _
                                   ByVal sEntityID As String, _
                                   ByVal sFieldListInsert As String, _
                                   ByVal sServiceType As String) As Boolean

        Dim iSourceTA As TimeAttendSort
        Dim iSourceTAType As TimeAttendType
        Dim iSourceTATypes() As TimeAttendType
        Dim sCurrentDOB As String
        Dim bInsertRecord As Boolean
        Dim dsAlohaDataTA As DataSet, dsAlohaData As DataSet, dsSalesMainTA As DataSet
        Dim sSQL As String
        Dim sSourceFile As String, sSpecialFields As String

        Dim AlohaErrorMesage As String
        Dim dtDateMin As DateTime, dtDateMax As DateTime
        Dim AlohaRow As DataRow

        ' Held as Object but only ever set to True or False; it is converted back to Boolean on
        ' return.
        Dim Result As Object = True
        Try

            ' Create an array to hold the TS types we care about.
            Dim arrTimeAttend() As TimeAttendSort = {TimeAttendSort.Shift, TimeAttendSort.Break}

            ' Iterate through list to import data for each type.
            For Each iSourceTA In arrTimeAttend

                ' Set source settings.
                Select Case iSourceTA

                    Case TimeAttendSort.Shift

                        ' READ THE GNDTIME.DBF FILE, SELECT RECORDS FOR THE TIMEFRAME AND ACCOMODATE SPECIAL QUICKSERVICE FIELDS.
                        Dim sQuickService As String = sServiceType.ToUpper
                        ' QUICKSERVICE, compared case-insensitively, switches shifts to
                        ' ADJTIME.DBF and adds the invalid and system in/out columns used later to
                        ' filter rows. Any other service type reads GNDTIME.DBF.
                        Select Case sQuickService
                            Case "QUICKSERVICE"
                                sSourceFile = "ADJTIME.DBF"
                                sSpecialFields = "g.invalid, g.sysdatein, g.sysdateout, "

                            Case Else
                                sSourceFile = "GNDTIME.DBF"
                                sSpecialFields = ""
                        End Select

                        ' Set query string.
                        sSQL = "select max(date) as MaxDate, min(date) as MinDate from " & sSourceFile

                    ' Breaks always come from GNDBREAK.DBF, whatever the service type.
                    Case TimeAttendSort.Break

                        ' READ THE GNDBREAK.DBF FILE, SELECT RECORDS FOR THE TIMEFRAME
                        sSourceFile = "GNDBREAK.DBF"

                        ' Set query string.
                        sSQL = "select max(date) as MaxDate, min(date) as MinDate from " & sSourceFile

                End Select

                ' The min/max query returns one row even on an empty file, with both values NULL.
                ' That case is caught by the empty-text test below and logged as a warning.
                If Brinofen.POS.Common.modLiveLink.RENVATECGeneric_OleDB_ListAll(sConnectionString, sSQL, sSourceFile, dsAlohaDataTA, AlohaErrorMesage) Then

                    ' PROCESS SALES RECORDS FOR THE TIME FRAME AS THE OUTER LOOP SINCE TIME AND ATTENDANCE IS UP TO DATE TO PREVIOUS DAY ONLY
                    If dsAlohaDataTA.Tables(0).Rows.Count > 0 Then
                        AlohaRow = dsAlohaDataTA.Tables(0).Rows(0)

                        ' Both bounds must be present. A table with no dated rows logs a warning
                        ' and leaves Result unchanged.
                        If CStr(modLiveLink.EvalNull(AlohaRow.Item("MinDate"))) <> String.Empty AndAlso CStr(modLiveLink.EvalNull(AlohaRow.Item("MaxDate"))) <> String.Empty Then
                            ' The bounds are used only for the tbSalesMain lookup window. The
                            ' source query below has no date filter, so every source row is
                            ' processed.
                            dtDateMin = CDate(AlohaRow.Item("MinDate"))
                            dtDateMax = CDate(AlohaRow.Item("MaxDate"))

                            ' LOOP THROUGH EACH Time is attendance DATA.
                            Select Case iSourceTA
                                Case TimeAttendSort.Shift
                                    ' sSpecialFields adds the quick-service columns only when
                                    ' ADJTIME.DBF is the source. Its trailing comma and space keep
                                    ' the select list valid when it is empty.
                                    sSQL = "select g.employee, g.date, g.inhour, g.inminute, g.outhour, g.outminute, g.pay, " & sSpecialFields
                                    sSQL = sSQL & "      e.firstname, e.lastname, e.nickname "
                                    sSQL = sSQL & "from " & sSourceFile & " g, EMP.DBF e "
                                    ' This is an implicit inner join, so source rows whose
                                    ' employee has no EMP.DBF record are left out.
                                    sSQL = sSQL & "where g.employee = e.id "

                                Case TimeAttendSort.Break
                                    ' Break rows always carry the invalid column, so AlohaInsertTA
                                    ' can drop breaks marked Y.
                                    sSQL = "select g.employee, g.date, g.inhour, g.inminute, g.outhour, g.outminute, g.invalid, "
                                    sSQL = sSQL & "      e.firstname, e.lastname, e.nickname "
                                    sSQL = sSQL & "from " & sSourceFile & " g, EMP.DBF e "
                                    sSQL = sSQL & "where g.employee = e.id "

                            End Select

                            If RENVATECGeneric_OleDB_ListAll(sConnectionString, sSQL, sSourceFile, dsAlohaData, AlohaErrorMesage) Then

                                'Get existing records from tbSalesMain.
                                sSQL = "select * from tbSalesMain "
                                sSQL = sSQL & "where "
                                sSQL = sSQL & "RecordType = 'T' and "
                                sSQL = sSQL & "PollDate >= '" + Format(dtDateMin.Date, "dd-MMM-yyyy") + "' and "
                                ' The upper bound is two days past the latest DOB and is
                                ' exclusive, so end events that cross midnight on the last day,
                                ' which are dated the day after, are included in the lookup. With
                                ' the latest DOB on day D, PollDate values up to the end of D+1
                                ' are loaded.
                                sSQL = sSQL & "PollDate < '" + Format(dtDateMax.AddDays(2).Date, "dd-MMM-yyyy") + "'"

                                ' Get existing TA records to lookup before importing.
                                If RENVATECGeneric_ListAll(sSQL, "tbSalesMain", dsSalesMainTA, AlohaErrorMesage) Then

                                    ' Iterate through each record in the source file.
                                    For Each AlohaRow In dsAlohaData.Tables(0).Rows
                                        ' Every event of the row is based on the row's own date,
                                        ' not on the range bounds.
                                        sCurrentDOB = Format(CDate(modLiveLink.EvalNull(AlohaRow.Item("Date"))), "dd-MMM-yyyy")

                                        ' Reset for each row; only the shift end event uses it.
                                        bInsertRecord = True

                                        ' Set TS types source settings.
                                        Select Case iSourceTA

                                            Case TimeAttendSort.Shift
                                                ' IDENTIFY WHAT TYPES OF RECORDS TO PROCESS
                                                iSourceTATypes = New TimeAttendType() {TimeAttendType.ShiftStart, TimeAttendType.ShiftEnd}

                                                ' SPECIAL CODE TO PROCESS LINES FROM GNDTIME THAT WERE MARKED AS INVALID TO CREATE THE ATTENDANCE RECORDS
                                                If sServiceType.ToUpper = "QUICKSERVICE" Then
                                                    ' A quick-service shift with a system clock-in but
                                                    ' no system clock-out is still open. Its start is
                                                    ' written but its end is held back; a later run in
                                                    ' which SYSDATEOUT is filled writes the end.
                                                    If CStr(modLiveLink.EvalNull(AlohaRow.Item("SYSDATEOUT"))) = String.Empty Then
                                                        If CStr(modLiveLink.EvalNull(AlohaRow.Item("SYSDATEIN"))) <> String.Empty Then
                                                            bInsertRecord = False
                                                        End If
                                                    End If
                                                End If

                                            Case TimeAttendSort.Break
                                                ' IDENTIFY WHAT TYPES OF RECORDS TO PROCESS
                                                iSourceTATypes = New TimeAttendType() {TimeAttendType.BreakStart, TimeAttendType.BreakEnd}

                                        End Select

                                        ' Loop through each TS type and insert records.
                                        For Each iSourceTAType In iSourceTATypes
                                            ' Only ShiftEnd receives bInsertRecord; starts and
                                            ' break events pass True. AlohaInsertTA still applies
                                            ' its own INVALID check to every event.
                                            If iSourceTAType = TimeAttendType.ShiftEnd Then             'Note: Earlier incase of QS SYSDATEIN, SYSDATEOUT with equal value to avoid duplicate data and duplicate records are set in TS table 
                                                AlohaInsertTA(AlohaRow, dsSalesMainTA.Tables(0) _
                                                , sEntityID, sCurrentDOB, sFieldListInsert, iSourceTA, iSourceTAType, bInsertRecord)
                                            Else

                                                AlohaInsertTA(AlohaRow, dsSalesMainTA.Tables(0) _
                                                , sEntityID, sCurrentDOB, sFieldListInsert, iSourceTA, iSourceTAType, True)
                                            End If
                                        Next

                                    Next

                                Else

                                    ' ERROR CHECKING IF RECORDS EXIST AT GP
                                    LogEvent("AlohaImportTA (Processed Time and Attendance): " & AlohaErrorMesage & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                                    Result = False

                                End If

                            Else

                                ' ERROR READING THE TIME AND ATTENDANCE FILE
                                LogEvent("AlohaImportTA (Time and Attendence): " & AlohaErrorMesage & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                                Result = False

                            End If

                        Else

                            ' Logged as a warning only. Result stays True, because an empty source
                            ' is not treated as a failure.
                            LogEvent("AlohaImportTA (Time and Attendence): Empty row returned, row elements contain DBNull." & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Warning)

                        End If

                    End If

                Else

                    ' ERROR GETTING THE DATE RANGE OF THE TIME AND ATTENDANCE FILE
                    LogEvent("AlohaImportTA (Max/Min dates): " & AlohaErrorMesage & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                    Result = False

                End If

            Next

        Catch ex As Exception

            ' Log error.
            LogEvent("AlohaImportTA (Error): Latest query string : " & sSQL & " - Exception: " & ex.Message, EventLogEntryType.Error)
            ' Any exception ends both kinds at once, since the Try encloses the whole loop. The
            ' sSQL in the message is the last query that was built.
            Result = False

        End Try

        Return Result

    End Function

    ''' <summary>
    ''' Moves every tbSalesMain row at Synced 100 to 0 in one table-wide statement. A failure is
    ''' only logged as a warning, and the rows stay staged for the next call.
    ''' </summary>
    Private Sub MarkReadytoSend()
        Dim RENVATECErrorMessage As String = String.Empty

        If Not RENVATECGeneric_Execute("Update tbSalesMain Set Synced=0 Where Synced=100", RENVATECErrorMessage) Then
            LogEvent("MarkReadyToSend error: " & RENVATECErrorMessage, EventLogEntryType.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Stores the working day, as dd-MMM-yyyy, and the last finished check in tbStoreInfo. The
    ''' update has no WHERE clause, so every row of the table gets the same values. sCurrentCheck is
    ''' written unquoted and must be numeric text.
    ''' </summary>
    Private Sub SetDoneIntbStoreInfo(ByVal sCurrentDOB As String, ByVal sCurrentCheck As String)
        Dim RENVATECErrorMessage As String = String.Empty

        If Not RENVATECGeneric_Execute("Update tbStoreInfo Set Lastdate='" & Format(CDate(sCurrentDOB).Date, "dd-MMM-yyyy") & "', LastTransaction=" & sCurrentCheck, RENVATECErrorMessage) Then
            LogEvent(RENVATECErrorMessage, EventLogEntryType.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Reads the working day and the last check back from the first row of tbStoreInfo. A NULL
    ''' LastDate is replaced in SQL by a fixed fallback date, so Format always receives a date. A
    ''' failed query, an empty table or a conversion error leaves both outputs empty, which makes
    ''' the next CDate on sCurrentDOB in AlohaImportItems raise.
    ''' </summary>
    Public Shared Sub GetDoneFromtbStoreInfo(ByRef sCurrentDOB As String, ByRef sCurrentCheck As String)

        Dim RENVATECErrorMessage As String = String.Empty
        Dim dstbStoreInfo As DataSet

        Try

            If RENVATECGeneric_ListAll("Select CONVERT(DATETIME, ISNULL(LastDate, '01-Jan-1900 00:00')) as LastDate, LastTransaction from tbStoreInfo ", "tbStoreInfo", dstbStoreInfo, RENVATECErrorMessage) Then
                sCurrentDOB = Format(dstbStoreInfo.Tables(0).Rows(0).Item("LastDate"), "dd-MMM-yyyy")
                sCurrentCheck = dstbStoreInfo.Tables(0).Rows(0).Item("LastTransaction")
            Else
                sCurrentDOB = String.Empty
                sCurrentCheck = String.Empty
            End If

        Catch ex As Exception

            sCurrentDOB = String.Empty
            sCurrentCheck = String.Empty

            LogEvent("GetDoneFromtbStoreInfo Error: " & ex.Message, EventLogEntryType.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Starts a new day by storing it with LastTransaction 0. The 0 is passed to a String parameter
    ''' and written as that digit.
    ''' </summary>
    Private Sub ResetAlohaCheckCounter(ByVal NewDate As String)

        SetDoneIntbStoreInfo(NewDate, 0)

    End Sub


    ''' <summary>
    ''' Writes the H record of a check from its first item line. It first moves any rows with the
    ''' same transaction ID and poll time that are at Synced 0 or 100 to 10, which sets aside the
    ''' rows of an earlier import of the check. It then inserts the new header at 100. The value
    ''' list must follow the column order of sFieldListInsert.
    ''' </summary>
    Private Sub AlohaInsertHeader(ByVal AlohaRow As DataRow, _
                                  ByVal sEntityID As String, _
                                  ByVal sCurrentTransactionTime As String, _
                                  ByVal sFieldListInsert As String)

        ' Insert Header Record

        Try

            Dim sSQL As String
            Dim sqlError As String = String.Empty

            ' Check for existing records to update.
            sSQL = "UPDATE tbSalesMain SET Synced=10 "
            sSQL = sSQL & "WHERE (TransactionId=" & modLiveLink.EvalNull(AlohaRow.Item("CHECK")).ToString & ") "
            ' Matching on both TransactionId and PollDate means only rows written with this exact
            ' transaction time are demoted. The header and all sub-rows of a check share that
            ' time, so they are demoted together.
            sSQL = sSQL & "AND (PollDate='" & sCurrentTransactionTime & "') "
            sSQL = sSQL & "AND ((Synced=0) OR (Synced=100))"

            If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                LogEvent("Insert Header (Existing transactions): " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
            End If

            ' Add record to the table
            sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
            sSQL = sSQL & "'H', " 'Record Type
            sSQL = sSQL & modLiveLink.EvalNull(AlohaRow.Item("CHECK")).ToString & ", " 'Transaction id
            sSQL = sSQL & "null, " 'Record Subtype
            sSQL = sSQL & "null, " 'Record SubType description
            sSQL = sSQL & sEntityID & ", " 'EntityID
            ' The line's TYPE column goes into the register ID slot unchanged.
            sSQL = sSQL & modLiveLink.EvalNull(AlohaRow.Item("TYPE")).ToString & ", " 'Register ID
            sSQL = sSQL & "'" & sCurrentTransactionTime & "', " 'Poll data
            sSQL = sSQL & "1, " 'poll count
            sSQL = sSQL & "null, " 'Poll amount
            sSQL = sSQL & modLiveLink.EvalNull(AlohaRow.Item("EMPLOYEE"), "0").ToString & ", " 'clerk id
            sSQL = sSQL & "null, " 'clerk name
            sSQL = sSQL & "null, " 'customer id
            ' 100 stages the row; MarkReadytoSend later changes it to 0.
            sSQL = sSQL & "100," 'Synced  value changed to 100 from Null.
            sSQL = sSQL & "null, " 'Item PLU ID
            sSQL = sSQL & "null, " 'Item PLU Codes
            sSQL = sSQL & "null, " 'sequence no
            sSQL = sSQL & "null, " 'flag
            sSQL = sSQL & "null, " 'apply tax
            sSQL = sSQL & "null, " 'suffix
            sSQL = sSQL & modLiveLink.EvalNull(AlohaRow.Item("CHECK")).ToString & ", " 'pos transaction id
            ' The datestamp is the import date, not the trading day.
            sSQL = sSQL & "'" & Format(Date.Now, "dd-MMM-yyyy") & "' " 'datestamp
            sSQL = sSQL & ") "

            If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                LogEvent("Insert Header: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
            End If

        Catch ex As Exception
            LogEvent("Insert Header Error: " & ex.Message, EventLogEntryType.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Variant for checks with no item lines, used by AlohaInsertPettyCash. The check number and
    ''' employee come from the petty cash row, and the register ID is fixed at 0. The
    ''' demote-then-insert sequence is the same as in the other overload.
    ''' </summary>
    Private Sub AlohaInsertHeader(ByVal sEntityID As String, _
                                  ByVal sCurrentCheck As String, _
                                  ByVal sEmployee As String, _
                                  ByVal sCurrentTransactionTime As String, _
                                  ByVal sFieldListInsert As String)

        ' Insert Header Record

        Try

            Dim sSQL As String
            Dim sqlError As String = String.Empty

            ' Check for existing records to update.
            sSQL = "UPDATE tbSalesMain SET Synced=10 "
            sSQL = sSQL & "WHERE (TransactionId=" & sCurrentCheck & ") "
            sSQL = sSQL & "AND (PollDate='" & sCurrentTransactionTime & "') "
            sSQL = sSQL & "AND ((Synced=0) OR (Synced=100))"

            If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                LogEvent("Insert Header (Existing transactions): " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
            End If

            ' Add record to the table
            sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
            sSQL = sSQL & "'H', " 'Record Type
            sSQL = sSQL & sCurrentCheck & ", " 'Transaction id
            sSQL = sSQL & "null, " 'Record Subtype
            sSQL = sSQL & "null, " 'Record SubType description
            sSQL = sSQL & sEntityID & ", " 'EntityID
            sSQL = sSQL & "0, " 'Register ID
            sSQL = sSQL & "'" & sCurrentTransactionTime & "', " 'Poll data
            sSQL = sSQL & "1, " 'poll count
            sSQL = sSQL & "null, " 'Poll amount
            sSQL = sSQL & sEmployee & ", " 'clerk id
            sSQL = sSQL & "null, " 'clerk name
            sSQL = sSQL & "null, " 'customer id
            sSQL = sSQL & "100," 'Synced  value changed to 100 from Null.
            sSQL = sSQL & "null, " 'Item PLU ID
            sSQL = sSQL & "null, " 'Item PLU Codes
            sSQL = sSQL & "null, " 'sequence no
            sSQL = sSQL & "null, " 'flag
            sSQL = sSQL & "null, " 'apply tax
            sSQL = sSQL & "null, " 'suffix
            sSQL = sSQL & sCurrentCheck & ", " 'pos transaction id
            sSQL = sSQL & "'" & Format(Date.Now, "dd-MMM-yyyy") & "' " 'datestamp
            sSQL = sSQL & ") "

            If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                LogEvent("Insert Header: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
            End If

        Catch ex As Exception
            LogEvent("Insert Header Error: " & ex.Message, EventLogEntryType.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the GNDSALE.DBF rows of one TYPE for a check and day into tbSalesMain, one row each,
    ''' using the caller's record type, subtype and description. Count and amount come from the
    ''' sales row; register, clerk and POS transaction ID come from the check's first item line. A
    ''' failed or empty read writes nothing and is not logged.
    ''' </summary>
    Private Sub AlohaInsertGenericType(ByVal sConnect As String, _
                                       ByVal sCurrentDOB As String, _
                                       ByVal sCurrentCheck As String, _
                                       ByVal sEntityID As String, _
                                       ByVal AlohaRow As DataRow, _
                                       ByVal sCurrentTransactionTime As String, _
                                       ByVal sFieldListInsert As String, _
                                       ByVal iType As Integer, _
                                       ByVal sRecordType As String, _
                                       ByVal sRecordSubType As String, _
                                       ByVal sSubTypeDescription As String)

        Dim sSQL As String
        Dim sqlError As String = String.Empty
        Dim GNDSALE As DataSet

        ' Build the SQL string
        sSQL = "SELECT * FROM GNDSALE.DBF "
        sSQL = sSQL & "WHERE "
        sSQL = sSQL & "CHECK = " & sCurrentCheck & " AND "
        sSQL = sSQL & "TYPE = " & iType & " AND "
        ' DOB is wrapped in # as a date literal; sCurrentDOB holds dd-MMM-yyyy text.
        sSQL = sSQL & "DOB = #" & sCurrentDOB & "# "

        If Brinofen.POS.Common.modLiveLink.RENVATECGeneric_OleDB_ListAll(sConnect, sSQL, "GNDSALE", GNDSALE, sqlError) Then
            If GNDSALE.Tables(0).Rows.Count > 0 Then
                For Each GNDTax As DataRow In GNDSALE.Tables(0).Rows

                    sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
                    sSQL = sSQL & "'" & sRecordType & "', " 'Record Type
                    sSQL = sSQL & sCurrentCheck.ToString & ", " 'Transaction id
                    sSQL = sSQL & "'" & sRecordSubType & "', " 'Record Subtype
                    sSQL = sSQL & "'" & sSubTypeDescription & "', " 'Record SubType description
                    sSQL = sSQL & sEntityID & ", " 'EntityID
                    sSQL = sSQL & modLiveLink.EvalNull(AlohaRow.Item("TYPE")).ToString & ", " 'Register ID
                    sSQL = sSQL & "'" & sCurrentTransactionTime & "', " 'Poll data
                    ' COUNT and AMOUNT of each sales row are written as they are, with 0 passed to
                    ' EvalNull as the fallback.
                    sSQL = sSQL & modLiveLink.EvalNull(GNDTax.Item("COUNT"), "0").ToString & ", " 'poll count
                    sSQL = sSQL & modLiveLink.EvalNull(GNDTax.Item("AMOUNT"), "0").ToString & ", " 'Poll amount
                    sSQL = sSQL & modLiveLink.EvalNull(AlohaRow.Item("EMPLOYEE"), "0").ToString & ", " 'clerk id
                    sSQL = sSQL & "null, " 'clerk name
                    sSQL = sSQL & "null, " 'customer id
                    sSQL = sSQL & "100," 'Synced  value changed to 100 from Null.
                    sSQL = sSQL & "null, " 'Item PLU ID
                    sSQL = sSQL & "null, " 'Item PLU Codes
                    sSQL = sSQL & "null, " 'sequence no
                    sSQL = sSQL & "null, " 'flag
                    sSQL = sSQL & "null, " 'apply tax
                    sSQL = sSQL & "null, " 'suffix
                    sSQL = sSQL & modLiveLink.EvalNull(AlohaRow.Item("CHECK")).ToString & ", " 'pos transaction id
                    sSQL = sSQL & "'" & Format(Date.Now, "dd-MMM-yyyy") & "' " 'datestamp
                    sSQL = sSQL & ") "

                    If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                        LogEvent("Insert Type: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                    End If

                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes one C/PC PettyCash row for each GNDSALE row of SalesType.PettyCash for the check and
    ''' day. When bExistingHeaderRecord is False it also writes the header, through the second
    ''' AlohaInsertHeader overload, using the first petty cash row's employee. An empty
    ''' sCurrentTransactionTime is replaced by the day plus the first row's open hour and minute.
    ''' That one time is used for the header and for every PC row.
    ''' </summary>
    Private Sub AlohaInsertPettyCash(ByVal sConnect As String, _
                                     ByVal sCurrentDOB As String, _
                                     ByVal sCurrentCheck As String, _
                                     ByVal sEntityID As String, _
                                     ByVal sCurrentTransactionTime As String, _
                                     ByVal sFieldListInsert As String, _
                                     ByVal bExistingHeaderRecord As Boolean)

        ' Insert Petty Cash  Records

        Dim sSQL As String
        Dim sqlError As String = String.Empty
        Dim sTypeDescription As String = String.Empty
        ' Holds TYPEID as text for the unquoted PLU ID slot.
        Dim iSubType As String = String.Empty
        Dim AlohaDataSet As DataSet = Nothing

        ' Build the SQL string
        sSQL = "SELECT * FROM GNDSALE.DBF "
        sSQL = sSQL & "WHERE "
        sSQL = sSQL & "CHECK = " & sCurrentCheck & " AND "
        sSQL = sSQL & "TYPE = " & AlohaV1.SalesType.PettyCash & " AND "
        sSQL = sSQL & "DOB = #" & sCurrentDOB & "# "

        If Brinofen.POS.Common.modLiveLink.RENVATECGeneric_OleDB_ListAll(sConnect, _
                                            sSQL, _
                                            "GNDSALE", _
                                            AlohaDataSet, _
                                            sqlError) = True Then

            With AlohaDataSet.Tables(0)

                ' Bail if no records were returned
                If .Rows.Count > 0 Then

                    ' Example: OPENHOUR 7 and OPENMIN 30 give the day followed by 07:30. Only the
                    ' no-items path in AlohaImportItems passes an empty time.
                    If sCurrentTransactionTime = String.Empty Then
                        sCurrentTransactionTime = sCurrentDOB & " " & Format(CInt(modLiveLink.EvalNull(.Rows(0).Item("OPENHOUR"))), "00") & ":" & Format(CInt(modLiveLink.EvalNull(.Rows(0).Item("OPENMIN"))), "00")
                    End If

                    If Not bExistingHeaderRecord Then
                        ' The header goes in before the sub-rows, with the employee of the first
                        ' petty cash row.
                        AlohaInsertHeader(sEntityID, sCurrentCheck, .Rows(0).Item("EMPLOYEE").ToString, sCurrentTransactionTime, sFieldListInsert)
                    End If

                    For Each AlohaRow As DataRow In .Rows

                        Dim iTypeID As Integer = CInt(AlohaRow.Item("TYPEID"))
                        iSubType = iTypeID.ToString

                        ' TYPEID is matched against the PettyCashType members. A match is written
                        ' under its member name and anything else as Unknown. For example, TYPEID
                        ' 16 gives Maintenaince, and TYPEID 12, which has no member, gives
                        ' Unknown.
                        Select Case iTypeID
                            Case AlohaV1.PettyCashType.CashDeposit, _
                                 AlohaV1.PettyCashType.CashIn, _
                                 AlohaV1.PettyCashType.Hardware, _
                                 AlohaV1.PettyCashType.Stationary, _
                                 AlohaV1.PettyCashType.Papers, _
                                 AlohaV1.PettyCashType.FoodSupplies, _
                                 AlohaV1.PettyCashType.FoodSupplies, _
                                 AlohaV1.PettyCashType.Maintenaince, _
                                 AlohaV1.PettyCashType.Other, _
                                 AlohaV1.PettyCashType.OpsSupplies, _
                                 AlohaV1.PettyCashType.StaffIncentive, _
                                 AlohaV1.PettyCashType.EquipmentSupplies

                                ' CType to the enum followed by ToString yields the member name,
                                ' so the written text follows the enum's spelling.
                                sTypeDescription = CType(iTypeID, AlohaV1.PettyCashType).ToString

                            Case Else
                                sTypeDescription = "Unknown"

                        End Select

                        'Add record to the table
                        sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
                        sSQL = sSQL & "'C', " 'Record Type
                        sSQL = sSQL & sCurrentCheck.ToString & ", " 'Transaction id
                        sSQL = sSQL & "'PC', " 'Record Subtype
                        sSQL = sSQL & "'PettyCash', " 'Record SubType description
                        sSQL = sSQL & sEntityID & ", " 'EntityID
                        sSQL = sSQL & "0, " 'Register ID
                        ' The nearest PO/PI station open date time if available.
                        sSQL = sSQL & "'" & sCurrentTransactionTime & "', " 'Poll data
                        ' COUNT, AMOUNT and EMPLOYEE come from each petty cash row rather than
                        ' from the check's header data.
                        sSQL = sSQL & modLiveLink.EvalNull(AlohaRow.Item("COUNT"), "0").ToString & ", " 'poll count
                        sSQL = sSQL & modLiveLink.EvalNull(AlohaRow.Item("AMOUNT"), "0").ToString & ", " 'Poll amount
                        sSQL = sSQL & modLiveLink.EvalNull(AlohaRow.Item("EMPLOYEE"), "0").ToString & ", " 'clerk id
                        sSQL = sSQL & "null, " 'clerk name
                        sSQL = sSQL & "null, " 'customer id
                        sSQL = sSQL & "100," 'Synced value changed to 100 from Null.
                        ' The numeric TYPEID goes in the PLU ID slot and its name in the PLU code
                        ' slot.
                        sSQL = sSQL & iSubType & ", " 'Item PLU ID
                        sSQL = sSQL & "'" & sTypeDescription & "', " 'Item PLU Codes
                        sSQL = sSQL & "null, " 'sequence no
                        sSQL = sSQL & "null, " 'flag
                        sSQL = sSQL & "null, " 'apply tax
                        sSQL = sSQL & "null, " 'suffix
                        sSQL = sSQL & sCurrentCheck.ToString & ", " 'pos transaction id
                        sSQL = sSQL & "'" & Format(Date.Now, "dd-MMM-yyyy") & "' " 'datestamp
                        sSQL = sSQL & ") "

                        If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                            LogEvent("Insert Type: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                        End If

                    Next

                End If

            End With

        End If

    End Sub

    ''' <summary>
    ''' Writes a single F/R Covers row per check. Its count is the largest COUNT among the check's
    ''' GNDSALE rows of [Type] 10 on the day. MAX over no rows yields one NULL row, so the count
    ''' falls back to 0 through EvalNull and the row is still written. A failed read is logged and
    ''' no row is written.
    ''' </summary>
    Private Sub AlohaInsertCovers(ByVal sConnect As String, _
                                  ByVal sCurrentDOB As String, _
                                  ByVal sCurrentCheck As String, _
                                  ByVal sEntityID As String, _
                                  ByVal AlohaRow As DataRow, _
                                  ByVal sCurrentTransactionTime As String, _
                                  ByVal sFieldListInsert As String)

        ' Insert Covers Record
        ' Aloha only allows for one covers number at poll time

        Dim sSQL As String
        Dim sqlError As String
        Dim AlohaDS As DataSet

        Try
            sqlError = String.Empty

            ' Build the SQL string
            sSQL = "SELECT MAX ([COUNT]) As Covers FROM GNDSALE.DBF "
            sSQL = sSQL & " Where (DOB = #" & sCurrentDOB & "#) and (Check = " & sCurrentCheck
            sSQL = sSQL & ") and ([Type] = " & (10).ToString & ")"

            If Brinofen.POS.Common.modLiveLink.RENVATECGeneric_OleDB_ListAll(sConnect, sSQL, "GNDSALE", AlohaDS, sqlError) Then

                'Add record to the table

                sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
                sSQL = sSQL & "'F', " 'Record Type
                sSQL = sSQL & sCurrentCheck.ToString & ", " 'Transaction id
                sSQL = sSQL & "'R', " 'Record Subtype
                sSQL = sSQL & "'Covers', " 'Record SubType description
                sSQL = sSQL & sEntityID & ", " 'EntityID
                sSQL = sSQL & modLiveLink.EvalNull(AlohaRow.Item("TYPE")).ToString & ", " 'Register ID
                sSQL = sSQL & "'" & sCurrentTransactionTime & "', " 'Poll data
                ' Rows(0) exists for the aggregate even when no sales rows match.
                sSQL = sSQL & modLiveLink.EvalNull(AlohaDS.Tables("GNDSALE").Rows(0).Item("Covers"), "0").ToString & ", " 'poll count
                sSQL = sSQL & "null, " 'Poll amount
                sSQL = sSQL & modLiveLink.EvalNull(AlohaRow.Item("EMPLOYEE"), "0").ToString & ", " 'clerk id
                sSQL = sSQL & "null, " 'clerk name
                sSQL = sSQL & "null, " 'customer id
                sSQL = sSQL & "100," 'Synced value changed to 100 from Null.
                sSQL = sSQL & "null, " 'Item PLU ID
                sSQL = sSQL & "null, " 'Item PLU Codes
                sSQL = sSQL & "null, " 'sequence no
                sSQL = sSQL & "null, " 'flag
                sSQL = sSQL & "null, " 'apply tax
                sSQL = sSQL & "null, " 'suffix
                sSQL = sSQL & modLiveLink.EvalNull(AlohaRow.Item("CHECK")).ToString & ", " 'pos transaction id
                sSQL = sSQL & "'" & Format(Date.Now, "dd-MMM-yyyy") & "' " 'datestamp
                sSQL = sSQL & ") "

                If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                    LogEvent("Insert Covers: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                End If

            Else

                LogEvent("Insert Covers (SQL Error): " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)

            End If

        Catch ex As Exception
            LogEvent("Insert Covers Error: " & ex.Message, EventLogEntryType.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Writes one item line from GNDITEM.DBF, plus an F/D Discount row when PRICE and DISCPRIC
    ''' differ on a TYPE 0 line. With VoidItem True, the count and amounts are negated and REVITEM
    ''' is never read, so void callers need not select it. A line whose REVITEM is Y is written
    ''' instead as a C record with subtype 1 and description GiftCertificateSold, with its amount
    ''' negated.
    ''' </summary>
    Private Sub AlohaInsertItem(ByVal Aloharow As DataRow, ByVal sEntityID As String, ByVal sCurrentTransactionTime As String, ByVal sFieldListInsert As String, Optional ByVal VoidItem As Boolean = False)

        ' Insert Item / Line item record

        Try
            Dim sSQL As String
            Dim sqlError As String = String.Empty

            'Header values can be updated with individual record item data
            Dim sRecordType As String = "I"
            Dim sTransactionID As String = modLiveLink.EvalNull(Aloharow.Item("CHECK")).ToString
            Dim sRecordSubType As String = "Null"
            Dim sSubTypeDescription As String = "Null"
            Dim sRegisterID As String = modLiveLink.EvalNull(Aloharow.Item("TERMID")).ToString
            Dim sPollDate As String = sCurrentTransactionTime
            Dim sPollCount As String
            Dim sPollAmount As String

            ' The two branches differ only in trimming: TYPE 0 lines keep QUANTITY untrimmed and
            ' without the 0 fallback.
            If modLiveLink.EvalNull(Aloharow.Item("TYPE"), "0").ToString = "0" Then
                sPollCount = modLiveLink.EvalNull(Aloharow.Item("QUANTITY")).ToString
                sPollAmount = modLiveLink.EvalNull(Aloharow.Item("DISCPRIC"), "0").ToString
            Else
                sPollCount = modLiveLink.EvalNull(Aloharow.Item("QUANTITY"), "0").ToString.Trim
                sPollAmount = modLiveLink.EvalNull(Aloharow.Item("DISCPRIC"), "0").ToString.Trim
            End If

            Dim sApplyTax As String
            If VoidItem Then
                ' Val parses the text, the unary minus negates it, and the result is turned back
                ' into text. For example, QUANTITY 2 and DISCPRIC 4.5 become -2 and -4.5.
                sPollCount = -(Val(sPollCount).ToString.Trim)
                sPollAmount = -(Val(sPollAmount).ToString.Trim)
                sApplyTax = "N"
            Else
                ' REVITEM comes from the ITM.DBF join; the value Y sends the line down the C
                ' record path below.
                sApplyTax = modLiveLink.EvalNull(Aloharow.Item("REVITEM")).ToString
            End If

            Dim sClerkID As String = modLiveLink.EvalNull(Aloharow.Item("EMPLOYEE"), "0").ToString
            Dim sClerkName As String = "Null"
            Dim sCustID As String = "Null"
            Dim sSynced As String = "100"
            Dim sPluCodeID As String = modLiveLink.EvalNull(Aloharow.Item("ITEM")).ToString
            Dim pluTypeDescription As String = modLiveLink.EvalNull(Aloharow.Item("LONGNAME"), "Null").ToString
            Dim sSequenceNo As String = "Null"
            Dim sFlag As String = "Null"
            ' TAXID is passed into the apply-tax slot of SetSQLFieldValues, which writes it
            ' unquoted.
            Dim sTaxID As String = modLiveLink.EvalNull(Aloharow.Item("TAXID"), "0").ToString
            Dim sPriceLevel As String = "Null"
            Dim sPosTransID As String = modLiveLink.EvalNull(Aloharow.Item("CHECK")).ToString

            ' Example: REVITEM Y with DISCPRIC 25 writes a C row with amount -25. The line's other
            ' fields are as for a normal item.
            If sApplyTax = "Y" Then
                sPollAmount = -(Val(sPollAmount).ToString.Trim)

                sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
                sSQL = sSQL & SetSQLFieldValues("C", _
                                                sTransactionID, _
                                                "1", _
                                                "GiftCertificateSold", _
                                                sEntityID, _
                                                sRegisterID, _
                                                sPollDate, _
                                                sPollCount, _
                                                sPollAmount, _
                                                sClerkID, _
                                                sClerkName, _
                                                sCustID, _
                                                sSynced, _
                                                sPluCodeID, _
                                                pluTypeDescription, _
                                                sSequenceNo, _
                                                sFlag, _
                                                sTaxID, _
                                                sPriceLevel, _
                                                sPosTransID)
                sSQL = sSQL & ") "

                If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                    LogEvent("Insert RevItem: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL & vbCrLf & vbCrLf & "TransactionId: " & sTransactionID, EventLogEntryType.Error)
                End If

            Else

                sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
                sSQL = sSQL & SetSQLFieldValues(sRecordType, _
                                                sTransactionID, _
                                                sRecordSubType, _
                                                sSubTypeDescription, _
                                                sEntityID, _
                                                sRegisterID, _
                                                sPollDate, _
                                                sPollCount, _
                                                sPollAmount, _
                                                sClerkID, _
                                                sClerkName, _
                                                sCustID, _
                                                sSynced, _
                                                sPluCodeID, _
                                                pluTypeDescription, _
                                                sSequenceNo, _
                                                sFlag, _
                                                sTaxID, _
                                                sPriceLevel, _
                                                sPosTransID)
                sSQL = sSQL & ") "

                If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                    LogEvent("Insert Item: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL & vbCrLf & vbCrLf & "TransactionId: " & sTransactionID, EventLogEntryType.Error)
                End If

            End If

            ' Make the discount entry if there is one
            ' Discount value in discpric
            If Not modLiveLink.EvalNull(Aloharow.Item("PRICE"), "0").ToString.Trim = modLiveLink.EvalNull(Aloharow.Item("DISCPRIC"), "0").ToString.Trim And _
               modLiveLink.EvalNull(Aloharow.Item("TYPE"), "0").ToString = "0" Then
                ' Reached when the trimmed PRICE and DISCPRIC texts differ on a TYPE 0 line,
                ' REVITEM Y lines included. The discount amount is PRICE minus DISCPRIC: PRICE 5
                ' and DISCPRIC 4 give 1, or -1 for a voided line, and the count follows the
                ' quantity.
                sRecordType = "F"
                sRecordSubType = "D"
                sSubTypeDescription = "Discount"
                sPollCount = modLiveLink.EvalNull(Aloharow.Item("QUANTITY"), "0").ToString
                sPollAmount = Val(modLiveLink.EvalNull(Aloharow.Item("PRICE"), "0")) - Val(modLiveLink.EvalNull(Aloharow.Item("DISCPRIC"), "0"))
                If VoidItem Then
                    sPollCount = -(Val(sPollCount).ToString.Trim)
                    sPollAmount = -(Val(sPollAmount).ToString.Trim)
                End If
                sSynced = "100"

                sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
                sSQL = sSQL & SetSQLFieldValues(sRecordType, _
                                                sTransactionID, _
                                                sRecordSubType, _
                                                sSubTypeDescription, _
                                                sEntityID, _
                                                sRegisterID, _
                                                sPollDate, _
                                                sPollCount, _
                                                sPollAmount, _
                                                sClerkID, _
                                                sClerkName, _
                                                sCustID, _
                                                sSynced, _
                                                sPluCodeID, _
                                                pluTypeDescription, _
                                                sSequenceNo, _
                                                sFlag, _
                                                sTaxID, _
                                                sPriceLevel, _
                                                sPosTransID)
                sSQL = sSQL & ") "

                If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                    LogEvent("Insert Item (discount): " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL & vbCrLf & vbCrLf & "TransactionId: " & sTransactionID, EventLogEntryType.Error)
                End If

            End If
        Catch ex As Exception
            LogEvent("Insert Item Error: " & ex.Message, EventLogEntryType.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Writes one F/P Payment row for each GNDTNDR.DBF tender of the check on the day, joined to
    ''' TDR.DBF for the tender name. The tender's TYPE chooses the subtype and PLU code: 1 uses Cash
    ''' or the tender name, 2 and 3 look up the promo or comp name and ID, and 10 becomes subtype G
    ''' with the tender name. Any other type keeps P, Payment and Cash. A failed tender read is
    ''' logged and ends the method.
    ''' </summary>
    Private Sub AlohaInsertTender(ByVal sConnect As String, _
                                  ByVal sCurrentDOB As String, _
                                  ByVal sCurrentCheck As String, _
                                  ByVal sEntityID As String, _
                                  ByVal AlohaRow As DataRow, _
                                  ByVal sCurrentTransactionTime As String, _
                                  ByVal sFieldListInsert As String)

        ' Insert Tenders

        Dim GNDTNDR As DataSet, ALOHAPROMOS As DataSet, ALOHACOMPS As DataSet

        Try

            Dim sSQL As String
            Dim sRecordType As String
            Dim sTransactionID As String
            Dim sRecordSubType As String
            Dim sSubTypeDescription As String
            Dim sRegisterID As String
            Dim sPollDate As String
            Dim sPollCount As String
            Dim sPollAmount As String
            Dim sClerkID As String
            Dim sClerkName As String
            Dim sCustomerID As String
            Dim sSynced As String
            Dim sPLUCodeID As String
            Dim sPLUCode As String
            Dim sSequenceNo As String
            Dim sFlag As String
            Dim sApplyTax As String
            Dim sPriceLevel As String
            Dim sPOSTransactionID As String
            Dim sqlError As String = String.Empty

            ' ADD TENDER RECORD GNDTNDR.DBF
            sSQL = "Select Amount, Type, TypeID, Cash, T.Name As Name1 from "
            sSQL = sSQL & "GNDTNDR.DBF GT Left Outer Join TDR.DBF T ON GT.TYPEID = T.ID "
            ' Date and check together pick only the tenders of this check on this day; rows with
            ' the same check number on other days are excluded.
            sSQL = sSQL & " Where (Date = #" & sCurrentDOB & "#) and (Check = " & sCurrentCheck & ") "

            If Not RENVATECGeneric_OleDB_ListAll(sConnect, _
                                            sSQL, _
                                            "GNDTNDR", _
                                            GNDTNDR, _
                                            sqlError) Then

                LogEvent("Insert Tender SQL Error: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                ' Exit Try leaves before the loop, so no tender rows are written for this check.
                Exit Try

            End If

            ' If records successfully retrieved, loop through record set
            For j As Integer = 0 To GNDTNDR.Tables(0).Rows.Count - 1

                sRecordType = "F"
                sTransactionID = sCurrentCheck
                sRecordSubType = "P"
                sSubTypeDescription = "Payment"
                sRegisterID = modLiveLink.EvalNull(AlohaRow.Item("TERMID")).ToString
                sPollDate = sCurrentTransactionTime

                ' In Aloha, sign of record determined by TYPE: 0 - charge, 3 - void.
                ' Outbound: Changes class of amount rather than sign, change TYPE to class value for processing here.
                If modLiveLink.EvalNull(AlohaRow.Item("TYPE"), "0").ToString = "0" Then
                    ' Applying original amount, poll count is a positive value.
                    sPollCount = "1"
                    ' The sign test reads TYPE from the check's first item line, not from the
                    ' tender row, so every tender of a check gets the same count sign. Both
                    ' branches copy AMOUNT without negating it; only the count, 1 or -1, carries
                    ' the sign.
                    sPollAmount = modLiveLink.EvalNull(GNDTNDR.Tables(0).Rows(j).Item("AMOUNT"), "0").ToString
                Else
                    ' Negative amount, review these results.
                    sPollCount = "-1"
                    sPollAmount = modLiveLink.EvalNull(GNDTNDR.Tables(0).Rows(j).Item("AMOUNT"), "0").ToString.Trim
                End If

                sClerkID = modLiveLink.EvalNull(AlohaRow.Item("EMPLOYEE"), "0").ToString
                sClerkName = "Null"
                sCustomerID = "Null"
                sSynced = "100"
                ' Starts as the first item line's ITEM; only the promo and comp lookups replace
                ' it.
                sPLUCodeID = modLiveLink.EvalNull(AlohaRow.Item("ITEM")).ToString
                sPLUCode = "Cash"

                ' If the type of record combined, need to store off TYPEID for processing
                Dim TempTID As String = modLiveLink.EvalNull(GNDTNDR.Tables(0).Rows(j).Item("TYPE")).ToString

                ' The defaults set above (P, Payment and Cash) stand for any TYPE that is not
                ' listed here.
                Select Case TempTID
                    ' Charge
                    Case "1"

                        If modLiveLink.EvalNull(GNDTNDR.Tables(0).Rows(j).Item("CASH")).ToString = "Y" Then
                            sPLUCode = "Cash"
                        Else
                            sPLUCode = modLiveLink.EvalNull(GNDTNDR.Tables(0).Rows(j).Item("NAME1")).ToString
                        End If

                        ' Promo
                    Case "2"
                        sRecordSubType = "F"
                        sSubTypeDescription = "Free"

                        Try
                            ' sSQL is reused for the lookup; the insert below rebuilds it from
                            ' scratch.
                            sSQL = "SELECT ID, NAME FROM PRO.DBF WHERE ID = " & modLiveLink.EvalNull(GNDTNDR.Tables(0).Rows(j).Item("TYPEID")).ToString

                            If RENVATECGeneric_OleDB_ListAll(sConnect, sSQL, "PRO", ALOHAPROMOS, sqlError) Then
                                ' Rows(0) assumes the promo exists. An empty result raises, is
                                ' caught by the inner Try and logged, and the tender is still
                                ' written with subtype F and the default PLU values.
                                sPLUCode = modLiveLink.EvalNull(ALOHAPROMOS.Tables(0).Rows(0).Item("NAME")).ToString
                                sPLUCodeID = modLiveLink.EvalNull(ALOHAPROMOS.Tables(0).Rows(0).Item("ID")).ToString
                            Else
                                LogEvent("Insert Tender (promo) SQL Error: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                            End If
                        Catch ex As Exception
                            LogEvent("Insert Tender (promo) Error: " & ex.Message, EventLogEntryType.Error)
                        End Try
                        ' Complimentary
                    Case "3"
                        sRecordSubType = "C"
                        sSubTypeDescription = "Compliments"

                        Try
                            sSQL = "SELECT ID, NAME FROM CMP.DBF WHERE ID = " & modLiveLink.EvalNull(GNDTNDR.Tables(0).Rows(j).Item("TYPEID")).ToString

                            If RENVATECGeneric_OleDB_ListAll(sConnect, sSQL, "COMP", ALOHACOMPS, sqlError) Then
                                ' Works as in the promo case: a missing CMP.DBF row is logged, and
                                ' the tender keeps subtype C with the default PLU values.
                                sPLUCode = modLiveLink.EvalNull(ALOHACOMPS.Tables(0).Rows(0).Item("NAME")).ToString
                                sPLUCodeID = modLiveLink.EvalNull(ALOHACOMPS.Tables(0).Rows(0).Item("ID")).ToString
                            Else
                                LogEvent("Insert Tender (compliments) SQL Error: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                            End If
                        Catch ex As Exception
                            LogEvent("Insert Tender (compliments) Error: " & ex.Message, EventLogEntryType.Error)
                        End Try
                        ' Gift Certificate
                    Case "10"
                        ' Gift certificate tenders keep the Payment description set above; only
                        ' the subtype and PLU code change.
                        sRecordSubType = "G"
                        sPLUCode = modLiveLink.EvalNull(GNDTNDR.Tables(0).Rows(j).Item("NAME1")).ToString

                End Select

                sSequenceNo = "Null"
                sFlag = "Null"
                ' The TAXID of the first item line goes into the apply-tax slot for every tender.
                sApplyTax = modLiveLink.EvalNull(AlohaRow.Item("TAXID"), "0").ToString
                sPriceLevel = "Null"
                sPOSTransactionID = modLiveLink.EvalNull(AlohaRow.Item("CHECK")).ToString

                'Add record to the table
                sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
                sSQL = sSQL & SetSQLFieldValues(sRecordType, _
                                                sTransactionID, _
                                                sRecordSubType, _
                                                sSubTypeDescription, _
                                                sEntityID, _
                                                sRegisterID, _
                                                sPollDate, _
                                                sPollCount, _
                                                sPollAmount, _
                                                sClerkID, _
                                                sClerkName, _
                                                sCustomerID, _
                                                sSynced, _
                                                sPLUCodeID, _
                                                sPLUCode, _
                                                sSequenceNo, _
                                                sFlag, _
                                                sApplyTax, _
                                                sPriceLevel, _
                                                sPOSTransactionID)

                sSQL = sSQL & ") "

                If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                    LogEvent("Insert Tender: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL & vbCrLf & vbCrLf & "TransactionId: " & sTransactionID, EventLogEntryType.Error)
                End If

            Next

            GNDTNDR = Nothing
        Catch ex As Exception
            LogEvent("Insert Tender Error: " & ex.Message, EventLogEntryType.Error)
        End Try

    End Sub

    ''' <summary>
    ''' For each GNDVOID.DBF row of the check and day, writes an F/V ItemVoid row with the void
    ''' price. It then finds the GNDITEM.DBF lines with the same ENTRYID and writes them again
    ''' through AlohaInsertItem with VoidItem True, so they appear with negated count and amount. A
    ''' failed void read is logged and nothing is written. A failed item lookup is logged and the
    ''' loop moves on to the next void.
    ''' </summary>
    Private Sub AlohaInsertVoids(ByVal sConnect As String, _
                                 ByVal sCurrentDOB As String, _
                                 ByVal sCurrentCheck As String, _
                                 ByVal sEntityID As String, _
                                 ByVal AlohaRow As DataRow, _
                                 ByVal sCurrentTransactionTime As String, _
                                 ByVal sFieldListInsert As String)

        ' Insert voids

        'THROUGH THE VOID FILE ON THE DATE OF THE TRANSACTION

        Dim sSQL As String
        Dim sqlError As String

        Dim GNDVOID As DataSet, GNDVOIDItem As DataSet

        Try
            sqlError = String.Empty

            ' Build the SQL string
            sSQL = "Select V.EMPLOYEE, V.MANAGER, V.ITEM, V.PRICE, V.ENTRYID, R.NAME AS REASON from GNDVOID.DBF V "
            sSQL = sSQL & "LEFT OUTER JOIN RSN.DBF R ON V.Reason = R.Id "
            ' RSN.DBF supplies the reason name, which is written into the PLU code slot.
            sSQL = sSQL & "Where Date = #" & sCurrentDOB & "# and Check = " & sCurrentCheck

            ' Get the records
            If Brinofen.POS.Common.modLiveLink.RENVATECGeneric_OleDB_ListAll(sConnect, sSQL, "GNDVOID", GNDVOID, sqlError) Then
                For j As Integer = 0 To GNDVOID.Tables(0).Rows.Count - 1

                    'All static field values are moved to variables passed below to method SetSQLFieldValues.
                    'This method returns formatted field value list according to schema.
                    Dim sRecordType As String = "F"
                    Dim sTransactionID As String = sCurrentCheck
                    Dim sRecordSubType As String = "V"
                    Dim sSubTypeDescription As String = "ItemVoid"
                    Dim sRegisterID As String = modLiveLink.EvalNull(AlohaRow.Item("TERMID")).ToString
                    Dim sPollDate As String = sCurrentTransactionTime
                    ' The count is always 1, one row per void entry, and PRICE is copied as it is.
                    Dim sPollCount As String = 1
                    Dim sPollAmount As String = modLiveLink.EvalNull(GNDVOID.Tables(0).Rows(j).Item("PRICE")).ToString
                    Dim sClerkID As String = modLiveLink.EvalNull(GNDVOID.Tables(0).Rows(j).Item("EMPLOYEE"), "0").ToString
                    ' The manager's ID is written into the clerk name slot, quoted as text.
                    Dim sClerkName As String = modLiveLink.EvalNull(GNDVOID.Tables(0).Rows(j).Item("MANAGER"), "0").ToString
                    Dim sCustomerID As String = "Null"
                    Dim sSynced As String = "100"
                    Dim sPLUCodeID As String = modLiveLink.EvalNull(GNDVOID.Tables(0).Rows(j).Item("ITEM")).ToString
                    Dim sPLUCode As String = modLiveLink.EvalNull(GNDVOID.Tables(0).Rows(j).Item("REASON")).ToString
                    Dim sSeqno As String = "Null"
                    Dim sFlag As String = "Null"
                    Dim sTaxId As String = modLiveLink.EvalNull(AlohaRow.Item("TAXID"), "0").ToString
                    Dim sPriceLevel As String = "Null"
                    Dim sPosTransId As String = modLiveLink.EvalNull(AlohaRow.Item("CHECK")).ToString

                    ' Insert the void record
                    sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
                    sSQL = sSQL & SetSQLFieldValues(sRecordType, _
                                                            sTransactionID, _
                                                            sRecordSubType, _
                                                            sSubTypeDescription, _
                                                            sEntityID, _
                                                            sRegisterID, _
                                                            sPollDate, _
                                                            sPollCount, _
                                                            sPollAmount, _
                                                            sClerkID, _
                                                            sClerkName, _
                                                            sCustomerID, _
                                                            sSynced, _
                                                            sPLUCodeID, _
                                                            sPLUCode, _
                                                            sSeqno, _
                                                            sFlag, _
                                                            sTaxId, _
                                                            sPriceLevel, _
                                                            sPosTransId)
                    sSQL = sSQL & ") "

                    If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                        LogEvent("Insert Voids: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL & vbCrLf & vbCrLf & "TransactionId: " & sTransactionID, EventLogEntryType.Error)
                    End If

                    ' GET VOIDED ITEM AND INSERT IT TO BE SUBTRACTED FROM TOTAL
                    sSQL = "SELECT G.*, I.LongName "
                    sSQL = sSQL & "FROM GNDITEM.DBF G "
                    sSQL = sSQL & "LEFT OUTER JOIN ITM.DBF I ON G.ITEM = I.ID "
                    sSQL = sSQL & "WHERE DOB = #" & sCurrentDOB & "# and Check = " & sCurrentCheck
                    ' ENTRYID ties the void to its item lines. A void with no ENTRYID falls back
                    ' to 0 and matches lines with ENTRYID 0.
                    sSQL = sSQL & " AND ENTRYID = " & modLiveLink.EvalNull(GNDVOID.Tables(0).Rows(j).Item("ENTRYID"), "0").ToString

                    ' Get the records
                    If Brinofen.POS.Common.modLiveLink.RENVATECGeneric_OleDB_ListAll(sConnect, sSQL, "GNDVOIDItem", GNDVOIDItem, sqlError) Then

                        ' Example: a voided line of quantity 1 at DISCPRIC 3.5 produces an item
                        ' row with count -1 and amount -3.5, offsetting the original line written
                        ' by the main item loop.
                        For Each VoidItemRow As DataRow In GNDVOIDItem.Tables(0).Rows

                            'Insert the items associated with the void.
                            AlohaInsertItem(VoidItemRow, sEntityID, sCurrentTransactionTime, sFieldListInsert, True)

                        Next

                    Else

                        LogEvent("Insert Void Item SQL Error: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)

                    End If

                Next

                GNDVOID = Nothing

            Else

                LogEvent("Insert Void SQL Error: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)

            End If

        Catch ex As Exception

            LogEvent("Insert Voids Error: " & ex.Message, EventLogEntryType.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Builds quick-service speed of service rows from GNDTURN.DBF for one day. Each turn row with
    ''' a non-zero open time whose TABLEID is not in dsProcessed gets a header, written the same way
    ''' as in AlohaInsertHeader. The header is followed by up to seven S rows (ticket, first item,
    ''' order total, tender, assembly bump, served and dispatch) and a call to MarkReadytoSend.
    ''' Exceptions are caught per turn row, so one bad row does not stop the rest.
    ''' </summary>
    Private Sub AlohaInsertQuickServiceSOS(ByVal sConnect As String, _
                                           ByVal dsProcessed As DataSet, _
                                           ByVal sCurrentDOB As String, _
                                           ByVal sEntityID As String, _
                                           ByVal sServiceType As String, _
                                           ByVal sFieldListInsert As String)

        ' Insert quick service Speed of Service times

        Dim sSQL As String
        Dim sqlError As String = String.Empty
        Dim GNDTURN As DataSet = Nothing

        Dim strCheck As String = String.Empty
        Dim sClerkId As String = String.Empty
        Dim sCurrentTransactionTime As String = String.Empty

        'Insert from from tib_turn data into tbSalesMainSOS.
        sSQL = "select turn.* "
        sSQL = sSQL & "from GNDTURN.DBF turn "

        sSQL = sSQL & "where "
        ' Only the day's turns are read; sCurrentDOB is the last day set in AlohaImportItems.
        sSQL = sSQL & "  turn.dob = #" & sCurrentDOB & "# "

        ' AndAlso guards the row loop when the read fails or the day has no turns.
        If RENVATECGeneric_OleDB_ListAll(sConnect, sSQL, "GNDTURN", GNDTURN, sqlError) AndAlso GNDTURN.Tables(0).Rows.Count > 0 Then

            For Each GNDTurnRow As DataRow In GNDTURN.Tables(0).Rows

                ' A turn with open time 0:00:00 is skipped entirely, header included. Otherwise
                ' the open time is padded per part: 9, 5 and 0 give the day followed by 09:05:00,
                ' which becomes the PollDate of the header and of every row of the turn.
                Try

                    ' Create a new transaction if time is not 0:00:00.
                    If Not (GNDTurnRow("OpenHour") = 0 And GNDTurnRow("OpenMin") = 0 And GNDTurnRow("OpenSec") = 0) Then

                        'Get the duration and build sub records.
                        sCurrentTransactionTime = sCurrentDOB & " " & _
                                                  GNDTurnRow.Item("OpenHour").ToString.PadLeft(2, "0") & ":" & _
                                                  GNDTurnRow.Item("OpenMin").ToString.PadLeft(2, "0") & ":" & _
                                                  GNDTurnRow.Item("OpenSec").ToString.PadLeft(2, "0")

                        ' TABLEID serves as the transaction ID of the header and every SOS row,
                        ' and it is the value checked against dsProcessed.
                        strCheck = modLiveLink.EvalNull(GNDTurnRow.Item("TABLEID")).ToString
                        ' The turn's EMPLOYEE is the clerk for the header and for every row except
                        ' dispatch.
                        sClerkId = modLiveLink.EvalNull(GNDTurnRow.Item("EMPLOYEE"), "0").ToString

                        ' Skips a turn whose TABLEID is among the transaction IDs found finished
                        ' before the item loop.
                        If dsProcessed.Tables("tbSalesMainTransactions").Select("TransactionId = " & strCheck).Length = 0 Then

                            ' Check for existing records to update.
                            sSQL = "UPDATE tbSalesMain SET Synced=10 "
                            sSQL = sSQL & "WHERE (TransactionId=" & strCheck & ") "
                            sSQL = sSQL & "AND (PollDate='" & sCurrentTransactionTime & "') "
                            sSQL = sSQL & "AND ((Synced=0) OR (Synced=100))"

                            If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                                LogEvent("Insert Header (Existing transactions): " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                                ' Continue For skips the header and the SOS rows when the demote
                                ' update fails.
                                Continue For
                            End If

                            ' Add record to the table.
                            sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
                            sSQL = sSQL & "'H', " 'Record Type
                            sSQL = sSQL & strCheck & ", " 'Transaction id
                            sSQL = sSQL & "null, " 'Record Subtype
                            sSQL = sSQL & "null, " 'Record SubType description
                            sSQL = sSQL & sEntityID & ", " 'EntityID
                            sSQL = sSQL & "0, " 'Register ID
                            sSQL = sSQL & "'" & sCurrentTransactionTime & "', " 'Poll date
                            sSQL = sSQL & "1, " 'poll count
                            sSQL = sSQL & "null, " 'Poll amount
                            sSQL = sSQL & sClerkId & ", " 'clerk id
                            sSQL = sSQL & "null, " 'clerk name
                            sSQL = sSQL & "null, " 'customer id
                            sSQL = sSQL & "100, " 'Synced value changed to 100 from Null.
                            sSQL = sSQL & "null, " 'Item PLU ID
                            sSQL = sSQL & "null, " 'Item PLU Codes
                            sSQL = sSQL & "null, " 'sequence no
                            sSQL = sSQL & "null, " 'flag
                            sSQL = sSQL & "null, " 'apply tax
                            sSQL = sSQL & "null, " 'suffix
                            sSQL = sSQL & strCheck & ", " 'pos transaction id
                            sSQL = sSQL & "'" & Format(Date.Now, "dd-MMM-yyyy") & "' " 'datestamp
                            sSQL = sSQL & ") "

                            If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                                LogEvent("Insert Header: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                                ' Without a header, no SOS rows are written for this turn.
                                Continue For
                            End If

                            ' Each call writes a row only when its hour, minute and second are not
                            ' all zero, so a step that did not happen leaves no row.
                            AlohaInsertRowQuickServiceSOS(sConnect _
                                                        , sCurrentDOB _
                                                        , sEntityID _
                                                        , sCurrentTransactionTime _
                                                        , sClerkId _
                                                        , strCheck _
                                                        , sFieldListInsert _
                                                        , "N" _
                                                        , "Ticket" _
                                                        , GNDTurnRow.Item("OpenHour") _
                                                        , GNDTurnRow.Item("OpenMin") _
                                                        , GNDTurnRow.Item("OpenSec"))

                            AlohaInsertRowQuickServiceSOS(sConnect _
                                                        , sCurrentDOB _
                                                        , sEntityID _
                                                        , sCurrentTransactionTime _
                                                        , sClerkId _
                                                        , strCheck _
                                                        , sFieldListInsert _
                                                        , "F" _
                                                        , "FirstItem" _
                                                        , GNDTurnRow.Item("FirstOrdHr") _
                                                        , GNDTurnRow.Item("FirstOrdMn") _
                                                        , GNDTurnRow.Item("FirstOrdSc"))

                            ' The order total step uses the last order time.
                            AlohaInsertRowQuickServiceSOS(sConnect _
                                                        , sCurrentDOB _
                                                        , sEntityID _
                                                        , sCurrentTransactionTime _
                                                        , sClerkId _
                                                        , strCheck _
                                                        , sFieldListInsert _
                                                        , "T" _
                                                        , "OrderTotal" _
                                                        , GNDTurnRow.Item("LastOrdHr") _
                                                        , GNDTurnRow.Item("LastOrdMn") _
                                                        , GNDTurnRow.Item("LastOrdSc"))

                            ' The tender step uses the first payment time.
                            AlohaInsertRowQuickServiceSOS(sConnect _
                                                        , sCurrentDOB _
                                                        , sEntityID _
                                                        , sCurrentTransactionTime _
                                                        , sClerkId _
                                                        , strCheck _
                                                        , sFieldListInsert _
                                                        , "A" _
                                                        , "AmountTender" _
                                                        , GNDTurnRow.Item("FirstPayHr") _
                                                        , GNDTurnRow.Item("FirstPayMn") _
                                                        , GNDTurnRow.Item("FirstPaySc"))

                            AlohaInsertRowQuickServiceSOS(sConnect _
                                                        , sCurrentDOB _
                                                        , sEntityID _
                                                        , sCurrentTransactionTime _
                                                        , sClerkId _
                                                        , strCheck _
                                                        , sFieldListInsert _
                                                        , "B" _
                                                        , "AssemblyBump" _
                                                        , GNDTurnRow.Item("ReadyHour") _
                                                        , GNDTurnRow.Item("ReadyMin") _
                                                        , GNDTurnRow.Item("ReadySec"))

                            AlohaInsertRowQuickServiceSOS(sConnect _
                                                        , sCurrentDOB _
                                                        , sEntityID _
                                                        , sCurrentTransactionTime _
                                                        , sClerkId _
                                                        , strCheck _
                                                        , sFieldListInsert _
                                                        , "C" _
                                                        , "ServedOrder" _
                                                        , GNDTurnRow.Item("CloseHour") _
                                                        , GNDTurnRow.Item("CloseMin") _
                                                        , GNDTurnRow.Item("CloseSec"))

                            'Send Dispatch data
                            sClerkId = modLiveLink.EvalNull(GNDTurnRow.Item("Driver"), "0").ToString
                            ' The dispatch row takes the Driver column as its clerk, replacing the
                            ' turn's employee for this last call only.
                            AlohaInsertRowQuickServiceSOS(sConnect _
                                                        , sCurrentDOB _
                                                        , sEntityID _
                                                        , sCurrentTransactionTime _
                                                        , sClerkId _
                                                        , strCheck _
                                                        , sFieldListInsert _
                                                        , "U" _
                                                        , "Dispatch" _
                                                        , GNDTurnRow.Item("DrvOutHour") _
                                                        , GNDTurnRow.Item("DrvOutMin") _
                                                        , GNDTurnRow.Item("DrvOutSec"))

                            'MarkReadytoSend
                            MarkReadytoSend()

                        End If

                    End If

                Catch ex As Exception

                    LogEvent("Insert QuickService SOS: " & ex.Message, EventLogEntryType.Error)

                End Try

            Next

        End If

    End Sub

    ''' <summary>
    ''' Writes one S row for a quick-service step. PollDate carries the turn's open time, which it
    ''' shares with the header, while the step's own time, formatted dd-MMM-yyyy HH:mm:ss, goes into
    ''' the PLU code slot. Count, amount and register are 0.
    ''' </summary>
    Private Sub AlohaInsertRowQuickServiceSOS(ByVal sConnect As String, _
                                              ByVal sCurrentDOB As String, _
                                              ByVal sEntityID As String, _
                                              ByVal sPollDate As String, _
                                              ByVal sClerkId As String, _
                                              ByVal sTransactionId As String, _
                                              ByVal sFieldListInsert As String, _
                                              ByVal sRecordSubType As String, _
                                              ByVal sSubTypeDescription As String, _
                                              ByVal sHour As String, _
                                              ByVal sMin As String, _
                                              ByVal sSec As String)

        ' The hour, minute and second arrive as column values bound to String parameters and are
        ' compared with 0 as numbers. When all three are zero the step did not happen and nothing
        ' is written.
        If sHour <> 0 Or sMin <> 0 Or sSec <> 0 Then

            Dim sRecordType As String = "S"
            Dim sPosTransactionId As String = sTransactionId
            Dim sRegisterId As String = 0
            Dim sPollCount As String = 0
            Dim sPollAmount As String = 0
            Dim sClerkName As String = "Null"
            Dim sCustomerId As String = "Null"
            Dim sSynced As String = "100"
            Dim sPluCodeId As String = "Null"
            Dim sSequenceNo As String = "Null"
            Dim sFlag As String = "Null"
            Dim sApplyTax As String = "Null"
            Dim sPriceLevel As String = "Null"
            Dim sPollDateTime As String
            Dim sSQL As String
            Dim sErr As String = String.Empty

            ' Each part is padded to two digits before parsing: 9, 5 and 7 give the day followed
            ' by 09:05:07, which Format writes back as dd-MMM-yyyy HH:mm:ss.
            sPollDateTime = Format(CDate(sCurrentDOB & " " & sHour.PadLeft(2, "0") & ":" & sMin.PadLeft(2, "0") & ":" & sSec.PadLeft(2, "0")), "dd-MMM-yyyy HH:mm:ss")

            sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values ("
            sSQL = sSQL & SetSQLFieldValues(sRecordType, _
                                            sTransactionId, _
                                            sRecordSubType, _
                                            sSubTypeDescription, _
                                            sEntityID, _
                                            sRegisterId, _
                                            sPollDate, _
                                            sPollCount, _
                                            sPollAmount, _
                                            sClerkId, _
                                            sClerkName, _
                                            sCustomerId, _
                                            sSynced, _
                                            sPluCodeId, _
                                            sPollDateTime, _
                                            sSequenceNo, _
                                            sFlag, _
                                            sApplyTax, _
                                            sPriceLevel, _
                                            sPosTransactionId)

            sSQL = sSQL & ") "

            If Not RENVATECGeneric_Execute(sSQL, sErr) Then
                LogEvent("Insert Speed of Service, Type=[" & sSubTypeDescription & "] :- " & sErr & vbCrLf & vbCrLf & "Query: " & sSQL & vbCrLf & vbCrLf & "TransactionId: " & sTransactionId, EventLogEntryType.Error)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes the full-service speed of service rows for one check. FirstItem comes from the order
    ''' time and OrderTotal from the close time, each only when it is not 0:00. Then one
    ''' AmountTender row is written for each TYPE 1 tender. Only when at least one such tender
    ''' exists does it also look up kitchen times in GNDTURN.DBF through GCHKINFO.DBF and write
    ''' AssemblyBump and Dispatch rows. All rows share PollDate with the check's header and carry
    ''' the event time in the PLU code slot.
    ''' </summary>
    Private Sub AlohaInsertSOS(ByVal sConnect As String, _
                               ByVal sCurrentDOB As String, _
                               ByVal sCurrentCheck As String, _
                               ByVal sEntityID As String, _
                               ByVal AlohaRow As DataRow, _
                               ByVal OrderHour As String, _
                               ByVal OrderMin As String, _
                               ByVal CloseHour As String, _
                               ByVal CloseMin As String, _
                               ByVal sPollDate As String, _
                               ByVal sFieldListInsert As String)

        ' Insert Speed of Service Data

        'sCurrentCheck is being used as the TransactionId

        Dim sSQL As String
        Dim sqlError As String = String.Empty
        Dim GNDTNDR As DataSet, dsTurn As DataSet

        ' Set header values that are static for all inserts.
        Dim strCheck As String = sCurrentCheck
        ' The TERMID of the first item line is the register for every SOS row of the check.
        Dim sRegisterId As String = modLiveLink.EvalNull(AlohaRow.Item("TERMID")).ToString

        ' The order hour and minute arrive as String, and comparing them with 0 converts them to
        ' numbers. Both being zero means no order time was recorded.
        If Not (OrderHour = 0 And OrderMin = 0) Then

            ' Set Order time record.
            Dim sRecordType As String = "S"
            Dim sTransactionId As String = strCheck
            Dim sRecordSubType As String = "F"
            Dim sSubTypeDescription As String = "FirstItem"
            Dim sPollCount As String = 0
            Dim sPollAmount As String = 0
            Dim sClerkId As String = modLiveLink.EvalNull(AlohaRow.Item("EMPLOYEE"), "0").ToString
            Dim sClerkName As String = "Null"
            Dim sCustomerId As String = "Null"
            Dim sSynced As String = "100"
            Dim sPluCodeId As String = "Null"
            ' The order time has no seconds: OrderHour 12 and OrderMin 7 parse as 12:07 and are
            ' written as 12:07:00.
            Dim sPollDateTime As String = Format(CDate(sCurrentDOB & " " & OrderHour & ":" & OrderMin), "dd-MMM-yyyy HH:mm:ss")
            Dim sSequenceNo As String = "Null"
            Dim sFlag As String = "Null"
            Dim sApplyTax As String = "Null"
            Dim sPriceLevel As String = "Null"
            Dim sPosTransactionId As String = modLiveLink.EvalNull(AlohaRow.Item("CHECK")).ToString

            sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
            sSQL = sSQL & SetSQLFieldValues(sRecordType, _
                                            sTransactionId, _
                                            sRecordSubType, _
                                            sSubTypeDescription, _
                                            sEntityID, _
                                            sRegisterId, _
                                            sPollDate, _
                                            sPollCount, _
                                            sPollAmount, _
                                            sClerkId, _
                                            sClerkName, _
                                            sCustomerId, _
                                            sSynced, _
                                            sPluCodeId, _
                                            sPollDateTime, _
                                            sSequenceNo, _
                                            sFlag, _
                                            sApplyTax, _
                                            sPriceLevel, _
                                            sPosTransactionId)
            sSQL = sSQL & ") "

            If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                LogEvent("Insert Speed of Service First Item Time: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL & vbCrLf & vbCrLf & "TransactionId: " & sTransactionId, EventLogEntryType.Error)
            End If

        End If

        If Not (CloseHour = 0 And CloseMin = 0) Then

            ' Set Closed transaction time record.
            Dim sRecordType As String = "S"
            Dim sTransactionId As String = strCheck
            Dim sRecordSubType As String = "T"
            Dim sSubTypeDescription As String = "OrderTotal"
            Dim sPollCount As String = 0
            Dim sPollAmount As String = 0
            Dim sClerkId As String = modLiveLink.EvalNull(AlohaRow.Item("EMPLOYEE"), "0").ToString
            Dim sClerkName As String = "Null"
            Dim sCustomerId As String = "Null"
            Dim sSynced As String = "100"
            Dim sPluCodeId As String = "Null"
            Dim sPollDateTime As String = Format(CDate(sCurrentDOB & " " & CloseHour & ":" & CloseMin), "dd-MMM-yyyy HH:mm:ss")
            Dim sSequenceNo As String = "Null"
            Dim sFlag As String = "Null"
            Dim sApplyTax As String = "Null"
            Dim sPriceLevel As String = "Null"
            Dim sPosTransactionId As String = modLiveLink.EvalNull(AlohaRow.Item("CHECK")).ToString

            sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
            sSQL = sSQL & SetSQLFieldValues(sRecordType, _
                                            sTransactionId, _
                                            sRecordSubType, _
                                            sSubTypeDescription, _
                                            sEntityID, _
                                            sRegisterId, _
                                            sPollDate, _
                                            sPollCount, _
                                            sPollAmount, _
                                            sClerkId, _
                                            sClerkName, _
                                            sCustomerId, _
                                            sSynced, _
                                            sPluCodeId, _
                                            sPollDateTime, _
                                            sSequenceNo, _
                                            sFlag, _
                                            sApplyTax, _
                                            sPriceLevel, _
                                            sPosTransactionId)
            sSQL = sSQL & ") "

            If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                LogEvent("Insert Speed of Service Close Item Time: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL & vbCrLf & vbCrLf & "TransactionId: " & sTransactionId, EventLogEntryType.Error)
            End If

        End If

        ' Set tenders
        sSQL = "select tndr.* from GNDTNDR.DBF tndr "
        sSQL = sSQL & "where "
        sSQL = sSQL & "  tndr.check = " & sCurrentCheck & " and "
        ' Only tender rows of TYPE 1 are read, so other tender types produce no AmountTender row.
        sSQL = sSQL & "  tndr.type = 1 and "
        sSQL = sSQL & "  tndr.date = #" & sCurrentDOB & "# "

        If RENVATECGeneric_OleDB_ListAll(sConnect, sSQL, "GNDTNDR", GNDTNDR, sqlError) AndAlso GNDTNDR.Tables(0).Rows.Count > 0 Then

            For Each GNDTNDRRow As DataRow In GNDTNDR.Tables(0).Rows

                ' Set first tender time record.
                Dim sRecordType As String = "S"
                Dim sTransactionId As String = strCheck
                Dim sRecordSubType As String = "A"
                Dim sSubTypeDescription As String = "AmountTender"
                Dim sPollCount As String = 0
                Dim sPollAmount As String = 0
                ' Each tender row supplies its own employee and manager, unlike the other SOS
                ' rows, which use the check's employee.
                Dim sClerkId As String = modLiveLink.EvalNull(GNDTNDRRow.Item("EMPLOYEE"), "0").ToString
                Dim sClerkName As String = modLiveLink.EvalNull(GNDTNDRRow.Item("MANAGER"), "0").ToString
                Dim sCustomerId As String = "Null"
                Dim sSynced As String = "100"
                Dim sPluCodeId As String = "Null"
                ' The HOUR and MINUTE of the tender row give the tender time, so several tenders
                ' give several AmountTender rows.
                Dim sPollDateTime As String = Format(CDate(sCurrentDOB & " " & GNDTNDRRow.Item("HOUR") & ":" & GNDTNDRRow.Item("MINUTE")), "dd-MMM-yyyy HH:mm:ss")
                Dim sSequenceNo As String = "Null"
                Dim sFlag As String = "Null"
                Dim sApplyTax As String = "Null"
                Dim sPriceLevel As String = "Null"
                Dim sPosTransactionId As String = modLiveLink.EvalNull(AlohaRow.Item("CHECK")).ToString

                sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
                sSQL = sSQL & SetSQLFieldValues(sRecordType, _
                                                sTransactionId, _
                                                sRecordSubType, _
                                                sSubTypeDescription, _
                                                sEntityID, _
                                                sRegisterId, _
                                                sPollDate, _
                                                sPollCount, _
                                                sPollAmount, _
                                                sClerkId, _
                                                sClerkName, _
                                                sCustomerId, _
                                                sSynced, _
                                                sPluCodeId, _
                                                sPollDateTime, _
                                                sSequenceNo, _
                                                sFlag, _
                                                sApplyTax, _
                                                sPriceLevel, _
                                                sPosTransactionId)
                sSQL = sSQL & ") "

                If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                    LogEvent("Insert Speed of Service Tender Time: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL & vbCrLf & vbCrLf & "TransactionId: " & sTransactionId, EventLogEntryType.Error)
                End If

            Next

            ' Set kitchen time information if available.
            sSQL = "select turn.* from GNDTURN.DBF turn, GCHKINFO.DBF chkinfo "
            sSQL = sSQL & "where "
            sSQL = sSQL & "  chkinfo.checkid = " & sCurrentCheck & " and "
            sSQL = sSQL & "  chkinfo.dob = #" & sCurrentDOB & "# and "
            sSQL = sSQL & "  turn.dob = #" & sCurrentDOB & "# and "
            ' GCHKINFO.DBF maps the check to its table for the day, and turns are joined on that
            ' table ID. A table served several times in a day returns several turns, and each one
            ' is written.
            sSQL = sSQL & "  turn.tableid = chkinfo.tableid "

            If RENVATECGeneric_OleDB_ListAll(sConnect, sSQL, "GNDTURN", dsTurn, sqlError) AndAlso dsTurn.Tables(0).Rows.Count > 0 Then

                For Each GNDTurnRow As DataRow In dsTurn.Tables(0).Rows

                    ' Insert the assembly bump time.
                    If Not (GNDTurnRow("ReadyHour") = 0 And GNDTurnRow("ReadyMin") = 0 And GNDTurnRow("ReadySec") = 0) Then

                        'Get the duration and build sub records.

                        ' Set Assembly bump time record.
                        Dim sRecordType As String = "S"
                        Dim sTransactionId As String = strCheck
                        Dim sRecordSubType As String = "B"
                        Dim sSubTypeDescription As String = "AssemblyBump"
                        Dim sPollCount As String = 0
                        Dim sPollAmount As String = 0
                        Dim sClerkId As String = modLiveLink.EvalNull(AlohaRow.Item("EMPLOYEE"), "0").ToString
                        Dim sClerkName As String = "Null"
                        Dim sCustomerId As String = "Null"
                        Dim sSynced As String = "100"
                        Dim sPluCodeId As String = "Null"
                        ' Unlike the order and close times, the ready time includes seconds.
                        Dim sPollDateTime As String = Format(CDate(sCurrentDOB & " " & GNDTurnRow.Item("ReadyHour") & ":" & GNDTurnRow.Item("ReadyMin") & ":" & GNDTurnRow.Item("ReadySec")), "dd-MMM-yyyy HH:mm:ss")
                        Dim sSequenceNo As String = "Null"
                        Dim sFlag As String = "Null"
                        Dim sApplyTax As String = "Null"
                        Dim sPriceLevel As String = "Null"
                        Dim sPosTransactionId As String = modLiveLink.EvalNull(AlohaRow.Item("CHECK")).ToString

                        sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
                        sSQL = sSQL & SetSQLFieldValues(sRecordType, _
                                                        sTransactionId, _
                                                        sRecordSubType, _
                                                        sSubTypeDescription, _
                                                        sEntityID, _
                                                        sRegisterId, _
                                                        sPollDate, _
                                                        sPollCount, _
                                                        sPollAmount, _
                                                        sClerkId, _
                                                        sClerkName, _
                                                        sCustomerId, _
                                                        sSynced, _
                                                        sPluCodeId, _
                                                        sPollDateTime, _
                                                        sSequenceNo, _
                                                        sFlag, _
                                                        sApplyTax, _
                                                        sPriceLevel, _
                                                        sPosTransactionId)
                        sSQL = sSQL & ") "

                        If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                            LogEvent("Insert Speed of Service Assembly Bump Time: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL & vbCrLf & vbCrLf & "TransactionId: " & sTransactionId, EventLogEntryType.Error)
                        End If

                    End If

                    ' Insert the dispatched time.
                    If Not (GNDTurnRow("DrvOutHour") = 0 And GNDTurnRow("DrvOutMin") = 0 And GNDTurnRow("DrvOutSec") = 0) Then

                        'Get the duration and build sub records.

                        ' Set Dispatch time record.
                        Dim sRecordType As String = "S"
                        Dim sTransactionId As String = strCheck
                        Dim sRecordSubType As String = "U"
                        Dim sSubTypeDescription As String = "Dispatch"
                        Dim sPollCount As String = 0
                        Dim sPollAmount As String = 0
                        ' The driver is recorded as the clerk of the dispatch row.
                        Dim sClerkId As String = modLiveLink.EvalNull(GNDTurnRow.Item("Driver"), "0").ToString
                        Dim sClerkName As String = "Null"
                        Dim sCustomerId As String = "Null"
                        Dim sSynced As String = "100"
                        Dim sPluCodeId As String = "Null"
                        Dim sPollDateTime As String = Format(CDate(sCurrentDOB & " " & GNDTurnRow.Item("DrvOutHour") & ":" & GNDTurnRow.Item("DrvOutMin") & ":" & GNDTurnRow.Item("DrvOutSec")), "dd-MMM-yyyy HH:mm:ss")
                        Dim sSequenceNo As String = "Null"
                        Dim sFlag As String = "Null"
                        Dim sApplyTax As String = "Null"
                        Dim sPriceLevel As String = "Null"
                        Dim sPosTransactionId As String = modLiveLink.EvalNull(AlohaRow.Item("CHECK")).ToString

                        sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
                        sSQL = sSQL & SetSQLFieldValues(sRecordType, _
                                                        sTransactionId, _
                                                        sRecordSubType, _
                                                        sSubTypeDescription, _
                                                        sEntityID, _
                                                        sRegisterId, _
                                                        sPollDate, _
                                                        sPollCount, _
                                                        sPollAmount, _
                                                        sClerkId, _
                                                        sClerkName, _
                                                        sCustomerId, _
                                                        sSynced, _
                                                        sPluCodeId, _
                                                        sPollDateTime, _
                                                        sSequenceNo, _
                                                        sFlag, _
                                                        sApplyTax, _
                                                        sPriceLevel, _
                                                        sPosTransactionId)
                        sSQL = sSQL & ") "

                        If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                            LogEvent("Insert Speed of Service Dispatch Time: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL & vbCrLf & vbCrLf & "TransactionId: " & sTransactionId, EventLogEntryType.Error)
                        End If

                    End If

                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes one time-and-attendance event for a source row unless the row is invalid or the event
    ''' is already present. The event time is the row's date with the In time for starts or the Out
    ''' time for ends, moved to the next day when the end is earlier than the start. An existing
    ''' record matches on subtype, clerk and poll time to the minute. TA rows are inserted at Synced
    ''' 0, so they need no MarkReadytoSend.
    ''' </summary>
    Private Sub AlohaInsertTA(ByVal alohaRow As DataRow, ByVal dtSalesMainTA As DataTable, ByVal sEntityID As String, ByVal sCurrentDOB As String, ByVal sFieldListInsert As String, ByVal TaSort As TimeAttendSort, ByVal taType As TimeAttendType, ByVal ValidEntry As Boolean)

        Try

            Dim sSQL As String
            Dim sqlError As String = String.Empty
            Dim sPollDateTime As String
            Dim drExistingTARecords() As DataRow
            Dim bSkipRow As Boolean

            Try
                ' ValidEntry False or INVALID Y ends the method here without writing anything.
                If Not ValidEntry OrElse CStr(modLiveLink.EvalNull(alohaRow.Item("INVALID"))) = "Y" Then Exit Sub
            Catch ex As Exception
                ' Not concered if the column doesn't exist or is null
            End Try

            ' DSI SQL SERER DATA RANGE IS 01-Jan-1753 - 31-Dec-9999
            sPollDateTime = sCurrentDOB

            ' sPollDateTime starts as the day text; the case below appends the time.
            Select Case taType

                ' Shift start or break start.
                Case TimeAttendType.ShiftStart, TimeAttendType.BreakStart
                    ' InHour 8 and InMinute 5 give the day followed by 08:05, written as
                    ' dd-MMM-yyyy HH:mm.
                    sPollDateTime = Format(CDate(sPollDateTime & " " & alohaRow.Item("InHour") & ":" & alohaRow.Item("InMinute")), "dd-MMM-yyyy HH:mm")

                ' Break end or shift end.
                Case TimeAttendType.BreakEnd, TimeAttendType.ShiftEnd

                    ' These strings are unpadded times such as 22:30 and 2:15. CDate reads them as
                    ' times on one base day, so they compare by time of day only.
                    Dim sStart As String = CStr(alohaRow.Item("InHour") & ":" & alohaRow.Item("InMinute"))
                    Dim sEnd As String = CStr(alohaRow.Item("OutHour") & ":" & alohaRow.Item("OutMinute"))

                    ' If start time is greater than end time we are going across days.
                    If CDate(sEnd) < CDate(sStart) Then
                        ' Example: in at 22:30 and out at 2:15. Because 2:15 is earlier, the end
                        ' is dated the day after the row's date, at 02:15. Equal times stay on the
                        ' same day.
                        Dim dtPollDate As DateTime = CDate(sCurrentDOB)
                        sPollDateTime = Format(dtPollDate.AddDays(1).Date, "dd-MMM-yyyy")
                    End If

                    sPollDateTime = Format(CDate(sPollDateTime & " " & sEnd), "dd-MMM-yyyy HH:mm")

            End Select

            ' Search for an exisiting record and insert if non-existant adding clockin/clockout differentiation to avoid errors in Portal due to use of duplicate clock in-out times


            drExistingTARecords = dtSalesMainTA.Select("RecordSubType = '" & RecordSubTypeForTAType(taType) & "' and ClerkID = " & alohaRow.Item("Employee"))



            ' bSkipRow ends True when no existing record of this subtype and clerk has the same
            ' poll time to the minute, and only then does the insert run. dtSalesMainTA is the
            ' snapshot loaded before the loop and gains no rows from these inserts, so two
            ' identical source rows in one run are both written.
            bSkipRow = False
            If drExistingTARecords.Length > 0 Then

                Dim bExistingMatch As Boolean = False
                For Each drExistingRecord As DataRow In drExistingTARecords
                    ' The stored PollDate is cut to minutes before the comparison, so a stored
                    ' 08:05:30 matches a new 08:05.
                    Dim dtExistingPollDate As DateTime = CDate(Format(CDate(drExistingRecord.Item("PollDate")), "dd-MMM-yyyy HH:mm"))
                    ' sPollDateTime is text and is converted to a date for the comparison.
                    bExistingMatch = bExistingMatch OrElse DateTime.Compare(dtExistingPollDate, sPollDateTime) = 0
                Next

                bSkipRow = Not bExistingMatch

            Else

                bSkipRow = True

            End If

            If bSkipRow Then

                sSQL = "Insert Into tbSalesMain (" & sFieldListInsert & ") Values("
                sSQL = sSQL & "'T', " 'Record Type
                ' TA rows use transaction ID 0 and carry the employee in the clerk columns
                ' instead.
                sSQL = sSQL & "0, " 'Transaction id
                sSQL = sSQL & "'" & RecordSubTypeForTAType(taType) & "', " 'Record Subtype
                sSQL = sSQL & "'" & SubTypeDescriptionForTAType(taType) & "', " 'Record SubType description
                sSQL = sSQL & sEntityID & ", " 'EntityID
                sSQL = sSQL & "0, " 'Register ID
                sSQL = sSQL & "'" & sPollDateTime & "', " 'Poll data
                sSQL = sSQL & "0, " 'poll count

                Select Case TaSort
                    Case TimeAttendSort.Shift
                        ' Pay is written only for shifts, placed unquoted; breaks write 0.
                        sSQL = sSQL & alohaRow.Item("pay") & ", " 'Poll amount
                    Case TimeAttendSort.Break
                        sSQL = sSQL & "0, " 'Poll amount
                End Select

                sSQL = sSQL & modLiveLink.EvalNull(alohaRow.Item("EMPLOYEE"), "0").ToString & ", " 'clerk id
                ' First and last name, with quotes doubled by SQLEncode, so a name containing an
                ' apostrophe stays one quoted value.
                sSQL = sSQL & "'" & SQLEncode(CStr(alohaRow.Item("firstname") & " " & alohaRow.Item("lastname"))) & "'," 'clerk name
                sSQL = sSQL & "null, " 'customer id
                ' TA rows are inserted at Synced 0 directly instead of being staged at 100.
                sSQL = sSQL & "0," 'Item Synced changed to 0 from Null as per business requirement/changed as need to mark it as Ready to send
                sSQL = sSQL & "null, " ' Item PLU ID
                sSQL = sSQL & "null, " ' Item PLU Code
                sSQL = sSQL & "null, " 'Item Sequence No
                sSQL = sSQL & "null, " 'Item Flag
                sSQL = sSQL & "null, " 'Apply Tax
                sSQL = sSQL & "null, " 'Price Level
                sSQL = sSQL & "null,  " 'pos transaction id
                sSQL = sSQL & "'" & Format(Date.Now, "dd-MMM-yyyy") & "' " 'datestamp
                sSQL = sSQL & ") "

                If Not RENVATECGeneric_Execute(sSQL, sqlError) Then
                    LogEvent("Insert TA Error: " & sqlError & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error)
                End If

            End If

        Catch ex As Exception
            LogEvent("Insert TA Error: " & ex.Message, EventLogEntryType.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Builds the value list for a tbSalesMain insert in column order: 21 values, with the import
    ''' date last. Record type, subtype, description, clerk name, PLU code and price level are
    ''' quoted after SQLEncode. The poll date is quoted as given. All other slots are written bare
    ''' and must already be numbers or Null. Callers pass the text Null for empty fields.
    ''' </summary>
    Private Function SetSQLFieldValues(ByVal sRecordType As String, _
                                       ByVal sTransactionID As String, _
                                       ByVal sRecordSubType As String, _
                                       ByVal sSubTypeDescription As String, _
                                       ByVal sEntityID As String, _
                                       ByVal sRegisterID As String, _
                                       ByVal sPollDate As String, _
                                       ByVal sPollCount As String, _
                                       ByVal sPollAmount As String, _
                                       ByVal sClerkID As String, _
                                       ByVal sClerkName As String, _
                                       ByVal sCustomerID As String, _
                                       ByVal sSynced As String, _
                                       ByVal sPLUCodeID As String, _
                                       ByVal sPLUCode As String, _
                                       ByVal sSequenceNo As String, _
                                       ByVal sFlag As String, _
                                       ByVal sApplyTax As String, _
                                       ByVal sPriceLevel As String, _
                                       ByVal sPOSTransactionID As String) As String

        Try

            SetSQLFieldValues = "'" & SQLEncode(sRecordType) & "', " & _
                                    sTransactionID & ", " & _
                                "'" & SQLEncode(sRecordSubType) & "', " & _
                                "'" & SQLEncode(sSubTypeDescription) & "', " & _
                                    sEntityID & ", " & _
                                    sRegisterID & ", " & _
                                "'" & sPollDate & "', " & _
                                    sPollCount & ", " & _
                                    sPollAmount & ", " & _
                                    sClerkID & ", " & _
                                "'" & SQLEncode(sClerkName) & "', " & _
                                    sCustomerID & ", " & _
                                    sSynced & ", " & _
                                    sPLUCodeID & ", " & _
                                "'" & SQLEncode(sPLUCode) & "', " & _
                                    sSequenceNo & ", " & _
                                    sFlag & ", " & _
                                    sApplyTax & ", " & _
                                "'" & SQLEncode(sPriceLevel) & "', " & _
                                    sPOSTransactionID & ", " & _
                                "'" & Format(Date.Now, "dd-MMM-yyyy") & "' " 'datestamp
            ' Turns a quoted Null back into SQL NULL. Example: a subtype of Null becomes 'Null'
            ' above and bare Null here, while Covers stays 'Covers'.
            SetSQLFieldValues = SetSQLFieldValues.Replace("'Null'", "Null")

        Catch ex As Exception

            ' On an exception the function returns Nothing, which the callers concatenate as empty
            ' text.
            Dim e As String = String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted SQL literal; for example, it's
    ''' becomes it''s.
    ''' </summary>
    Private Function SQLEncode(ByVal StringToFix As String) As String

        ' Replace a single quote(') with double quotes('') to handle SQLServer non-standard string processing

        Return StringToFix.Replace("'", "''")

    End Function

    ''' <summary>
    ''' Maps each clock event to its one-letter subtype. AlohaInsertTA uses the same letter both to
    ''' look up existing records and to write new ones, so the two stay consistent. A value outside
    ''' the enum returns Nothing.
    ''' </summary>
    Private Function RecordSubTypeForTAType(ByVal taType As TimeAttendType) As String

        Select Case taType

            Case TimeAttendType.ShiftStart
                Return "S"

            Case TimeAttendType.BreakStart
                Return "B"

            Case TimeAttendType.BreakEnd
                Return "K"

            Case TimeAttendType.ShiftEnd
                Return "E"

        End Select

    End Function

    ''' <summary>
    ''' Names written into the subtype description of TA rows; they match the enum member names.
    ''' </summary>
    Private Function SubTypeDescriptionForTAType(ByVal taType As TimeAttendType) As String

        Select Case taType

            Case TimeAttendType.ShiftStart
                Return "ShiftStart"

            Case TimeAttendType.BreakStart
                Return "BreakStart"

            Case TimeAttendType.BreakEnd
                Return "BreakEnd"

            Case TimeAttendType.ShiftEnd
                Return "ShiftEnd"

        End Select

    End Function


End Class
