Imports System.Data.SqlClient
Imports System.Text
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common

Namespace Micros3700
Partial Public Module Micros

    ''' <summary>
    ''' Imports the cancelled checks for one trading date. For each check it writes a header row and
    ''' a cancelled-sale row through ImportMicrosRow, plus a stored value cancel row when stored
    ''' value validation is enabled. It returns the number of checks whose rows all imported. It
    ''' returns 0 when the query fails (after logging) and -1 when an exception is caught. A failed
    ''' check stops the loop, but the count of checks imported so far is still returned.
    ''' </summary>
    Public Function MicrosImport_CancelledSales_Data(ByVal tradingDate As Date, entityId As Integer) As Integer

        '-------------------------------------------------------------------------------
        'Action   : Import cancelled sales data
        'Remarks  : Returns record insert count, or -1 if error, or No. of imported records
        '-------------------------------------------------------------------------------

        Dim sErrString As String = ""
        ' Filled by RENVATECGeneric_ListAll with a "CancelledSales" table; stays Nothing if the
        ' query does not run.
        Dim oDataSet As DataSet = Nothing
        ' Shared across all checks and combined with And, so once False it stays False and the
        ' loop exits after the current check.
        Dim bResult As Boolean = True

        ' sProcessStage and iProcessLoop are only written to the event log when an exception is
        ' caught, to show how far processing got.
        Dim sProcessStage As String = "Start"
        Dim iProcessLoop As Integer = 0
        Dim iImportRowCount As Integer = 0

        Try
            sProcessStage = "Initial query built"

            Dim rowCount As Integer = 0
            ' The query already leaves out checks whose header row exists in tbSalesmain, so
            ' repeated runs for the same date only pick up new cancellations.
            Dim sSQL As String = BuildGetCancelledSalesQuery(tradingDate)

            'get cancelled sales data
            If RENVATECGeneric_ListAll(True, sSQL, "CancelledSales", oDataSet, sErrString, True) = True Then

                sProcessStage = "Cancelled Sales query executed"


                ' The initial zero progress message and MarkAsError(0, 0) run only when at least
                ' one cancelled check was found; an empty result skips the loop and returns 0.
                If oDataSet.Tables("CancelledSales").Rows.Count > 0 Then

                    sProcessStage = "Cancelled Sales query returned positive row count"

                    ShowProgress("Cancelled Sales processed: 0" & " (Trading Date: " & Format(tradingDate, "yyyy-MM-dd") & ")")
                    MarkAsError(0, 0)
                End If

                sProcessStage = "Start of Cancelled Sales processing"

                ' Loop thru Sales records

                For Each oDataRow As DataRow In oDataSet.Tables("CancelledSales").Rows

                    Dim transactionId As Integer

                    'header record
                    Dim incrementTransactionCount As Integer = 0
                    ' With this configuration flag off, the header row carries a count of 0; the
                    ' cancelled-sale row always carries a count of 1.
                    If LiveLinkConfiguration.MicrosIncrementTransactionCountForCancelledSale Then
                        incrementTransactionCount = 1
                    End If
                    With oDataRow
                        ' TransactionId is the check's chk_seq negated by the query. For example,
                        ' chk_seq 1234 arrives as -1234, the same value the query matches against
                        ' existing tbSalesmain headers.
                        transactionId = CInt(.Item("TransactionId"))
                        ' Business date and cancel total are read with fallbacks of Nothing and 0;
                        ' cancel_ttl is null whenever the left join to cancel_dtl found no row.
                        Dim businessDate = MxDataUtility.TryGetValueFromRow(Of Date?)(oDataRow, "business_date", Nothing)
                        Dim cancelledValue = MxDataUtility.TryGetValueFromRow(Of Decimal)(oDataRow, "cancel_ttl", 0)
                        ' VB's And evaluates both sides, so each ImportMicrosRow call for a check
                        ' runs even if an earlier one for the same check returned False. The
                        ' employee name is first and last name joined by a space and trimmed, so
                        ' an empty part leaves no stray space. CDate on a null start_Date_tm
                        ' throws and sends control to the Catch, which returns -1.
                        bResult = bResult And _
                        ImportMicrosRow( _
                                         "H", "", transactionId, EntityId, CInt(EvalNull(.Item("RegisterId"), "0")), CDate(.Item("start_Date_tm")), incrementTransactionCount, 0, CInt(EvalNull(.Item("emp_seq"), "0")), Trim(String.Format("{0} {1}", EvalNull(.Item("first_name")), EvalNull(.Item("last_name")))), "", 0, 0, "0", 0, CInt(EvalNull(.Item("Chk_Num"))), 0, businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)

                        'cancelled sale record
                        bResult = bResult And _
                        ImportMicrosRow( _
                                         "C", "CancelledSale", transactionId, EntityId, CInt(EvalNull(.Item("RegisterId"), "0")), CDate(.Item("start_Date_tm")), 1, Convert.ToDouble(cancelledValue), CInt(EvalNull(.Item("emp_seq"), "0")), Trim(String.Format("{0} {1}", EvalNull(.Item("first_name")), EvalNull(.Item("last_name")))), "", 0, 0, "0", 0, CInt(EvalNull(.Item("Chk_Num"))), 0, businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)

                        ' Import Micros Cancel Stored Value transaction
                        If Brinofen.POS.Common.LiveLinkConfiguration.MicrosStoredValueValidationEnabled Then
                            ' The stored value row uses count 1 and amount 0. Unlike the other two
                            ' rows, it reads RegisterId without an explicit "0" default.
                            bResult = bResult And
                                          ImportMicrosRow(
                                                    "STOREDVALUE", "CancelActivity", transactionId, EntityId, CInt(EvalNull(.Item("RegisterId"))),
                                                    CDate(.Item("start_Date_tm")), 1, 0, CInt(EvalNull(.Item("emp_seq"), "0")),
                                                    Trim(String.Format("{0} {1}", EvalNull(.Item("first_name")), EvalNull(.Item("last_name")))), String.Empty, 0, 0, String.Empty, 0, CInt(EvalNull(.Item("Chk_Num"))), 0, businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                        End If
                    End With

                    ' A check is counted and passed to MarkReadytoSend only when the header,
                    ' cancelled-sale and any stored value rows all returned True.
                    If bResult = True Then

                        iImportRowCount += 1
                        MarkReadytoSend(transactionId)

                    End If

                    ' rowCount counts every check handled, successful or not, and only feeds the
                    ' progress text; iImportRowCount is what the function returns.
                    rowCount += 1

                    ' Checked only after the current check's rows are all written, so a user
                    ' cancel never stops this loop partway through a check.
                    If CancelFlag = True Then
                        ShowProgress("User cancelled. Cancelled Sales processed: " & rowCount.ToString())
                        Exit For
                    End If

                    ShowProgress("Cancelled Sales processed: " & rowCount.ToString() & " (Trading Date: " & Format(tradingDate, "yyyy-MM-dd") & ")")

                    'Add additional sleep to avoid high CPU
                    Threading.Thread.Sleep(2)

                    ' iProcessLoop is only reported in the exception log entry.
                    iProcessLoop += 1

                    ' The failed check is already counted in rowCount but not in iImportRowCount,
                    ' so the function returns the successes before it rather than -1.
                    If bResult = False Then

                        Exit For

                    End If

                Next oDataRow


            Else  'Windows service - write log
                ' The log entry includes the full SQL text; the function then returns 0 because no
                ' rows were processed.
                LogEvent("Micros Import Data SQL Error (Get No Sales): " & sErrString & vbCrLf & vbCrLf & "Query: " & sSQL,
                             EventLogEntryType.Error, 0)
            End If

        Catch ex As Exception 'Windows Service - write Brinofen error log and error down

            LogEvent("Micros Canceled Sales Import Data Error: " & ex.Message & vbCrLf & vbCrLf & "Process stage: " & sProcessStage & vbCrLf & "Process loop: " & iProcessLoop,
                     EventLogEntryType.Error, 0)
            ' Rows imported before the exception stay written; -1 only signals the failure to the
            ' caller.
            iImportRowCount = -1

        End Try

        'Return result for Windows Service or invoking process to analyse
        Return iImportRowCount

    End Function

    ''' <summary>
    ''' Builds the SELECT for checks flagged as cancelled whose transaction started within the
    ''' trading day. It yields one row per matching trans_dtl row, and per matching cancel_dtl row
    ''' for it, each keyed by the negated chk_seq.
    ''' </summary>
    Private Function BuildGetCancelledSalesQuery(ByVal tradingDate As Date) As String
        Dim sSQL As New StringBuilder
        ' The negated chk_seq is both the TransactionId written by the import and the value
        ' matched against tbSalesmain below, so the two expressions must stay identical.
        sSQL.Append("SELECT C.chk_seq * -1 AS TransactionId, E.emp_seq, ")
        ' RegisterId is either the workstation object number, which needs the uws_def join added
        ' further down, or the raw last_uws_seq. Both places test the same flag, so the selected
        ' column and the join always agree.
        sSQL.AppendFormat("RegisterId = {0}", If(LiveLinkConfiguration.MicrosRegisterIdUseObjectNumber, "UWS.obj_num", "C.last_uws_seq"))
        sSQL.Append(", C.Chk_Num, ")
        ' First and last name column names come from configuration and are spliced into the SQL.
        ' They are aliased to first_name and last_name, which the import loop reads.
        sSQL.AppendFormat("E.{0} first_name, E.{1} last_name, T.start_date_tm, T.business_date ", LiveLinkConfiguration.MicrosFirstNameField, LiveLinkConfiguration.MicrosLastNameField)
        sSQL.Append(", CD.cancel_ttl ")
        sSQL.AppendFormat("FROM {0}chk_dtl C ", TablePrefix)
        sSQL.AppendFormat("JOIN {0}trans_dtl T ", TablePrefix)
        sSQL.Append("ON C.chk_seq = T.chk_seq ")
        sSQL.AppendFormat("LEFT OUTER JOIN {0}emp_def E ", TablePrefix)
        sSQL.Append("ON T.trans_emp_seq = E.emp_seq ")
        ' Together with WHERE S.Transactionid IS NULL, this is an anti-join. A check is returned
        ' only if tbSalesmain holds no header row ('H') with its negated chk_seq.
        sSQL.Append("LEFT OUTER JOIN tbSalesmain S ") 'do not re-import records
        sSQL.Append("ON C.chk_seq * -1 = S.TransactionId AND S.RecordType = 'H' ")
        If LiveLinkConfiguration.MicrosRegisterIdUseObjectNumber Then
            ' This is an inner join, so with the object-number option on, checks whose
            ' last_uws_seq has no uws_def row are dropped.
            sSQL.Append("    JOIN micros.uws_def UWS on C.last_uws_seq = UWS.uws_seq ")
        End If
        ' The left join keeps checks that have no cancel_dtl row; for those, cancel_ttl is null.
        sSQL.Append("LEFT OUTER JOIN micros.cancel_dtl CD on T.trans_seq = CD.trans_seq ")
        sSQL.Append("WHERE S.Transactionid IS NULL ")
        ' Only transactions with training_status 0 on checks whose cancelled flag is 'T' are
        ' returned.
        sSQL.Append("AND T.training_status = 0 ")
        sSQL.Append("AND C.ob_ccs05_chk_cancelled='T' ")
        ' Half-open day window. A trading date with a time of 14:30 gives start_Date_tm from that
        ' day's 00:00:00 up to, but not including, the next day's 00:00:00, because .Date drops
        ' the time part.
        sSQL.AppendFormat("AND T.start_Date_tm >= '{0}' ", Trim(Format(tradingDate.Date, "yyyy-MM-dd HH:mm:ss")))
        sSQL.AppendFormat("AND T.start_Date_tm < '{0}' ", Trim(Format(DateAdd(DateInterval.Day, 1, tradingDate.Date), "yyyy-MM-dd HH:mm:ss")))

        Return sSQL.ToString
    End Function

    ''' <summary>
    ''' Imports time card clock-ins and clock-outs for one trading date as tbSalesMain records of
    ''' type 'T', in two passes: clock-ins first, then clock-outs. Each pass reads Micros time
    ''' cards, loads the existing 'T' rows for the same day, and inserts only the time cards not
    ''' found there. It returns the number of successful inserts across both passes, or -1 when an
    ''' exception is caught.
    ''' </summary>
    Private Function MicrosImport_TA_Data(ByVal TradingDate As Date,
                                          ByVal EntityId As Integer,
                                          ByVal RevenueCentreFilterObjNumList As String) As Integer

        '-------------------------------------------------------------------------------
        'Action   : Import time and attendamce records for specified trading date
        'Synopsis : Retrieves all Micros t/a records for the specified trading date
        '                   tm_card_seq: unique entry number
        '                   emp_seq:     employee 
        '                   emp_def.first_name:   employee name
        '                   emp_def.last_name:    employee name
        '                   job_seq:    job code
        '                   clk_in_date_tm:        clock in time
        '                   clk_in_status:         clock in convention
        '                   clk_out_date_tm:       clock out time
        '                   clk_out_status:        clock out convention
        '                   emp_def.obj_num:      card no on badge
        '                   job_def.deflt_reg_pay_rate:      default pay rate
        'Remarks  : Create tbSalesMain records for data that doesn't already exist
        '-------------------------------------------------------------------------------

        Dim oDataSet, oDRs As DataSet
        Dim oDataRow, oDataRow2 As DataRow
        Dim sSQL As String
        Dim sErrString As String = ""

        ' True during the first pass and False in the second. It selects the Flag value (0 or 1)
        ' and the RecordSubType mapping.
        Dim bClockIn As Boolean = True

        Dim sProcessStage As String = "Build initial query (clock-ins)"
        Dim iProcessLoop = 0
        Dim iTACount As Integer = 0

        ' These column names are spliced into the query. Pass one uses the clock-in columns, which
        ' are switched to the clock-out columns at the end of that pass.
        Dim sClockInOutTime As String = "clk_in_date_tm"
        Dim sClockInOutConvention As String = "clk_in_status"

        Try

            ShowProgress("Time Records processed: 0" & " (Trading Date: " & Format(TradingDate, "yyyy-MM-dd") & ")")

            'do once for each clock in/out
            For loop1 = 1 To 2

                'select Micros time & attendance records for specified date 
                'where NOT exists already in tbSalesMain
                sSQL = "SELECT T.tm_card_seq, T.emp_seq, E.obj_num, E." & LiveLinkConfiguration.MicrosFirstNameField & " first_name, E." & LiveLinkConfiguration.MicrosLastNameField & " last_Name, "
                sSQL = sSQL & "J.job_seq, J.name, J.deflt_reg_pay_rate, J.lab_cat, J.job_type, "
                ' Both passes alias the chosen columns to ClockTime and ClockStatus, so the insert
                ' code reads the same names either way.
                sSQL = sSQL & sClockInOutTime & " AS ClockTime, " & sClockInOutConvention & " AS ClockStatus "
                sSQL = sSQL & "FROM micros.time_card_dtl T "
                sSQL = sSQL & "JOIN micros.emp_def E on T.emp_seq = E.emp_seq "
                sSQL = sSQL & "JOIN micros.job_def J on T.job_seq = J.job_seq "
                ' The same half-open day window as the cancelled sales query, applied to the clock
                ' time column of the current pass.
                sSQL = sSQL & "WHERE (" & sClockInOutTime & " >= '" & Trim(Format(TradingDate.Date, "yyyy-MM-dd HH:mm:ss")) & "') "
                sSQL = sSQL & "AND (" & sClockInOutTime & " < '" & Trim(Format(DateAdd(DateInterval.Day, 1, TradingDate.Date), "yyyy-MM-dd HH:mm:ss")) & "') "
                ' Time cards with no status for this pass, or employees with no object number, are
                ' skipped; obj_num becomes ClerkId and part of the lookup key.
                sSQL = sSQL & "AND (" & sClockInOutConvention & " IS NOT NULL) AND (E.obj_num IS NOT NULL) "
                ' GetRevenueCentreFilter appends the revenue centre condition against alias T.
                sSQL = sSQL & GetRevenueCentreFilter(RevenueCentreFilterObjNumList, "T")

                If RENVATECGeneric_ListAll(True, sSQL, "TA", oDataSet, sErrString, True) = True Then

                    sProcessStage = "Micros T/A retrieved "
                    If bClockIn = True Then
                        sProcessStage = sProcessStage & "(Clock in)"
                    Else
                        sProcessStage = sProcessStage & "(Clock out)"
                    End If

                    With oDataSet
                        ' When no Micros rows come back, the tbSalesMain lookup is skipped and the
                        ' pass ends.
                        If .Tables("TA").Rows.Count > 0 Then

                            'get sbl table records matching what was got from micros
                            sSQL = "SELECT TransactionId, ClerkId, Flag, RecordSubType "
                            sSQL = sSQL & "FROM tbSalesMain "
                            ' Existing 'T' rows are matched by PollDate over the same window.
                            ' PollDate is written from the clock time, so a record inserted
                            ' earlier for this day falls inside the window.
                            sSQL = sSQL & "WHERE (PollDate >= '" & Trim(Format(TradingDate.Date, "yyyy-MM-dd HH:mm:ss")) & "') "
                            sSQL = sSQL & "AND (PollDate < '" & Trim(Format(DateAdd(DateInterval.Day, 1, TradingDate.Date), "yyyy-MM-dd HH:mm:ss")) & "') "
                            sSQL = sSQL & "AND (RecordType = 'T') "

                            sProcessStage = "tbSalesMain query built "
                            If bClockIn = True Then
                                sProcessStage = sProcessStage & "(Clock in)"
                            Else
                                sProcessStage = sProcessStage & "(Clock out)"
                            End If

                            If RENVATECGeneric_ListAll(True, sSQL, "mxTA", oDRs, sErrString, True) = True Then

                                sProcessStage = "tbSalesMain T/A retrieved "
                                If bClockIn = True Then
                                    sProcessStage = sProcessStage & "(Clock in)"
                                Else
                                    sProcessStage = sProcessStage & "(Clock out)"
                                End If

                                With oDRs.Tables("mxTA")
                                    ' The key (TransactionId, ClerkId, Flag) lets Rows.Find test
                                    ' for an existing record per time card, employee and
                                    ' direction. Setting a primary key over duplicate values
                                    ' throws, which ends the import in the Catch with -1.
                                    Dim pkColumns() As DataColumn = {.Columns("TransactionId"), .Columns("ClerkId"), .Columns("Flag")}
                                    .PrimaryKey = pkColumns
                                End With

                                With oDataSet.Tables("TA")

                                    ' Loop thru Micros T/A records

                                    iProcessLoop = 0

                                    For Each oDataRow In .Rows

                                        With oDRs.Tables("mxTA")
                                            ' Flag 0 marks a clock-in and 1 a clock-out, so one
                                            ' time card can hold two 'T' rows with the same
                                            ' TransactionId and ClerkId.
                                            oDataRow2 = .Rows.Find(New Object() {oDataRow("tm_card_seq"), oDataRow("obj_num"), IIf(bClockIn = True, 0, 1)})
                                        End With

                                        'If T/A record does not already exist in tbSalesMain
                                        If oDataRow2 Is Nothing Then

                                            'build tbSalesMain insert record SQL from Micros record data

                                            'Clock in/out record
                                            sSQL = "INSERT INTO tbSalesMain ("
                                            sSQL = sSQL & "RecordType, TransactionId, RecordSubType, EntityId, RegisterId, "
                                            sSQL = sSQL & "PollDate, PollCount, PollAmount, ClerkId, ClerkName, Synced, "
                                            sSQL = sSQL & "PLUCodeId, PLUCode, SequenceNo, Flag, ApplyTax "
                                            sSQL = sSQL & ") VALUES ("
                                            sSQL = sSQL & SQLEncode("T", True)
                                            sSQL = sSQL & SQLEncode(CInt(oDataRow("tm_card_seq")), True)

                                            If bClockIn = True Then
                                                ' A clock-in with status A, C, E or T gets subtype
                                                ' "K", and any other status gets "S". A clock-out
                                                ' with B or P gets "B", and any other gets "E". For
                                                ' example, a clock-out with status "P" is stored as
                                                ' subtype "B".
                                                Select Case oDataRow("ClockStatus")
                                                    Case "A", "C", "E", "T"
                                                        sSQL = sSQL & SQLEncode("K", True)
                                                    Case Else 'break
                                                        sSQL = sSQL & SQLEncode("S", True)
                                                End Select
                                            Else
                                                Select Case oDataRow("ClockStatus")
                                                    Case "B", "P"
                                                        sSQL = sSQL & SQLEncode("B", True)
                                                    Case Else
                                                        sSQL = sSQL & SQLEncode("E", True)
                                                End Select
                                            End If

                                            sSQL = sSQL & SQLEncode(EntityId, True)
                                            sSQL = sSQL & SQLEncode(0, True) 'Micros T/A records don't have a Micros register id

                                            sSQL = sSQL & SQLEncode(CDate(oDataRow("ClockTime")), True)
                                            sSQL = sSQL & SQLEncode(0, True) 'not used for Micros
                                            ' PollAmount holds the job's default regular pay rate,
                                            ' or 0 when it is null.
                                            sSQL = sSQL & SQLEncode(CDbl(EvalNull(oDataRow("deflt_reg_pay_rate"), "0")), True)

                                            ' ClerkId is the employee object number, not emp_seq,
                                            ' which matches the key used in the lookup above.
                                            sSQL = sSQL & SQLEncode(CLng(oDataRow("obj_num")), True)
                                            sSQL = sSQL & SQLEncode(EvalNull(oDataRow("first_name")) & " " & EvalNull(oDataRow("last_name")), True)
                                            sSQL = sSQL & SQLEncode(0, True) 'synced

                                            ' The job sequence and job name go into PLUCodeId and
                                            ' PLUCode, and the labour category goes into
                                            ' SequenceNo.
                                            sSQL = sSQL & SQLEncode(CInt(EvalNull(oDataRow("job_seq"), "0")), True)
                                            sSQL = sSQL & SQLEncode(EvalNull(oDataRow("name")), True)

                                            sSQL = sSQL & SQLEncode(CInt(EvalNull(oDataRow("lab_cat"), "0")), True)

                                            sSQL = sSQL & SQLEncode(CInt(IIf(bClockIn = True, 0, 1)), True)

                                            ' ApplyTax is the last value and the only one passed
                                            ' with False as the second argument.
                                            sSQL = sSQL & SQLEncode(0, False)

                                            sSQL = sSQL & ")"

                                            sProcessStage = "INSERT sql built "
                                            If bClockIn = True Then
                                                sProcessStage = sProcessStage & "(Clock in)"
                                            Else
                                                sProcessStage = sProcessStage & "(Clock out)"
                                            End If

                                            ' A failed insert is logged and not counted, but the
                                            ' loop continues with the next time card. The
                                            ' cancelled sales import, by contrast, stops on
                                            ' failure.
                                            If RENVATECGeneric_Execute(True, sSQL, sErrString) = False Then

                                                LogEvent("Micros Import TA Data SQL Error (Insert new data): " & sErrString & vbCrLf & vbCrLf & "Query: " & sSQL _
                                                        & vbCrLf & vbCrLf & "Process stage: " & sProcessStage & vbCrLf & "Process loop: " & iProcessLoop, EventLogEntryType.Error, 0)

                                            Else
                                                iTACount = iTACount + 1
                                            End If

                                        End If

                                        iProcessLoop = iProcessLoop + 1

                                        '// WindowsService
                                        'Display no. of records processed so far
                                        ShowProgress("Checks processed: " & iTACount.ToString() & " (Trading Date: " & Format(TradingDate, "yyyy-MM-dd") & ")")

                                        'Add additional sleep to avoid high CPU
                                        Threading.Thread.Sleep(2)

                                    Next oDataRow
                                End With
                            Else 'windows service - write mx log and skip to next day
                                ' A failed lookup query skips the inserts for this pass only; the
                                ' clock-out pass still runs.
                                LogEvent("Micros Import TA Data SQL Error (Get tbSalesMain TA data): " & sErrString & vbCrLf & vbCrLf & "Query: " & sSQL _
                                         & vbCrLf & vbCrLf & "Process stage: " & sProcessStage & vbCrLf & "Process loop: " & iProcessLoop, EventLogEntryType.Error, 0)
                            End If
                        End If
                    End With
                Else 'windows service - write mx log and skip to next day
                    ' Likewise, a failed Micros query only ends the current pass.
                    LogEvent("Micros Import TA Data SQL Error (Get Micros TA data): " & sErrString & vbCrLf & vbCrLf & "Query: " & sSQL _
                                   & vbCrLf & vbCrLf & "Process stage: " & sProcessStage & vbCrLf & "Process loop: " & iProcessLoop, EventLogEntryType.Error, 0)

                End If

                ' Switches the query to the clock-out columns for the second pass. After that pass
                ' the loop ends, so the reassignment then has no further effect.
                sClockInOutTime = "clk_out_date_tm"
                sClockInOutConvention = "clk_out_status"

                bClockIn = False

            Next

        Catch ex As Exception

            'No clean up necessary
            LogEvent("Micros Import TA Data Error: " & ex.Message _
                           & vbCrLf & vbCrLf & "Process stage: " & sProcessStage & vbCrLf & "Process loop: " & iProcessLoop,
                     EventLogEntryType.Error, 0)
            ' Inserts made before the exception stay in tbSalesMain; -1 replaces the count built
            ' so far.
            iTACount = -1 'return error

        End Try

        'Return result for Windows Service or invoking process to analyse
        Return iTACount

    End Function

End Module
End Namespace
