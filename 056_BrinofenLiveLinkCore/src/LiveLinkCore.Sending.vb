' Moves unsynced point-of-sale sales and attendance rows from the local database to the LiveLink
' web service in batches, then writes the server's result for each row back locally.
' SendDataToServer checks, in order, whether sending is allowed, whether data is due and whether a
' session key exists. It then runs up to _flowIterations sales batches and then the same number of
' attendance batches through one shared service object, and sends extended data (future orders and
' user fingerprints) one item at a time afterward. Failures call BackOffCommunications and saved
' results call SuccessfulCommunications. CancelFlag is checked between batches, and Option Strict
' Off lets the result columns be compared directly with enum values.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Diagnostics

Imports Brinofen.LiveLink.Interface
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.eRetailer
Imports RENVATEC.Utilities
Imports System.Data.SqlClient

Imports Brinofen.POS.Radiant
Imports Newtonsoft.Json

Imports Brinofen.BusinessObjects.LiveLink.Custom
Imports Brinofen.Services.LiveLink
Imports Brinofen.Services.BaseSystem.Polling

Partial Public Class LiveLinkCore
    Implements ILiveLinkCore

#Region " Private Data "
#End Region

#Region " Private data "

#End Region

#Region " ILiveLinkCore Methods "

    ''' <summary>
    ''' Each early exit leaves the local database untouched: nothing is tokened or sent unless
    ''' sending is allowed, data is due and a session key exists. The sales phase runs before the
    ''' attendance phase, and both share the service object, the operation name and the error text.
    ''' Extended data and the summary messages come after the Try, so they still run when either
    ''' phase ends in an exception.
    ''' </summary>
    Private Sub SendDataToServer()
        Dim NewData As DataSet
        Dim DetailData As DataSet
        Dim SourceListData As DataSet
        Dim AttendanceData As DataSet
        Dim response As LiveLinkResponse

        Dim slt As String  'sql for list load
        Dim sut As String  'sql for updating token on server
        Dim syncedFlagSql As String

        Dim i As Integer
        Dim batchCount As Integer
        Dim subList As String
        Dim errorMessage As String

        ' These flags start as False and are handed to isDataToSend. Each later phase runs only if
        ' its flag is True when that call returns.
        Dim dueTransactions As Boolean
        Dim dueAttendance As Boolean
        Dim dueExtended As Boolean

        Dim so As LiveLinkWebService
        Dim operation As String


        Dim RecordCount As Integer

        Dim tableName As String

        ' These count only result rows whose Result is Sync. They feed the summary messages at the
        ' end.
        Dim SuccessfulTransactionCount As Integer
        Dim SuccessfulAttendanceCount As Integer


        'determine what services are due to be processed
        dueTransactions = False
        dueAttendance = False
        dueExtended = False

        UserAccess(False)
        If Not Is_OK_To_Send() Then Exit Sub
        If Not isDataToSend(dueTransactions, dueAttendance, dueExtended) Then
            LogStatus.Invoke("Waiting...", "No data to send.")
            Exit Sub
        End If

        ' Cleared here so that a cancel from an earlier run does not stop this one. Both batch
        ' loops read the flag only after a whole batch has been sent.
        CancelFlag = False

        ' Startup information is sent only while _startupSent is False, and it goes before the
        ' lease and session-key check.
        If Not _startupSent Then
            SendStartupInfo()
        End If


        ' The lease is taken before _sessionKey is checked. An empty key ends the run without a
        ' send. The "not yet activated" message is shown only when _conditionalSessionKey is
        ' non-empty, so a site with neither key exits with no message.
        GetLease(True)
        If _sessionKey = String.Empty Then
            If _conditionalSessionKey <> "" And _sessionKey = String.Empty Then 'check for pin validation.
                LogStatus.Invoke("", "Site not yet activated.")
            End If
            Exit Sub
        End If

        SetStatus.Invoke("Sending...")


        subList = "*"

        Dim useODBC_DBConnect As Boolean = LiveLinkConfiguration.Use_ODBC_DB_Connect
        ' The value is clamped so that negatives become 0, 1 to 6 become 7, and 0 or 7 and above
        ' stay as they are. For example, 3 becomes 7 and 10 stays 10.
        Dim lbd As Integer = LiveLinkConfiguration.DaysBeforeObsolete
        If lbd < 0 Then lbd = 0
        If (lbd > 0) And (lbd < 7) Then lbd = 7
        ' The POS type is trimmed here and upper-cased wherever it is compared. A configured
        ' "micros " therefore matches the MICROS case, and the same trimmed text goes to the
        ' service on every send.
        Dim posType As String = LiveLinkConfiguration.POSType.Trim()
        'Override some values for customers that can't install RENVATEC (Micros and Pixel Point)
        Select Case posType.ToUpper()
            Case "MICROS", "PIXELPOINT"
                ' _noMSA_Flag is passed to every RENVATECGeneric_ListAll call below, so the POS
                ' type decides how all local reads are made for this run.
                _noMSA_Flag = True
            Case Else
                _noMSA_Flag = False
        End Select
        ' This replaces the "*" default. The field list is passed only to
        ' sqlSelectAllRecordsForTransaction when each transaction's detail is loaded.
        subList = GettbSalesMainFields(posType.ToUpper)

        'Set up service object
        operation = "SalesDataWithToken"

        ' One service object is built per run and used for both the sales and the attendance
        ' sends. LoadProxy must run before the first Send_POSData2 call.
        so = New LiveLinkWebService
        so.Url = LiveLinkConfiguration.WebService_URL
        LoadProxy(so)

        'Process sales data
        sut = ""
        syncedFlagSql = ""
        errorMessage = ""
        SuccessfulTransactionCount = 0
        SuccessfulAttendanceCount = 0
        ' A System.Net.WebException backs off with False and logs only its message. Any other
        ' exception backs off with True and logs the full text. Either one ends both phases at
        ' once.
        Try
            If dueTransactions Then
                LogStatus.Invoke("Started", "Preparing batches - " & _flowIterations.ToString & " batches of " & _flowTxInBatch.ToString & " transactions.")

                ' Get newly entered data (nothing has a token)
                For i = 1 To _flowIterations
                    ' A fresh DataSet for each batch holds one table per transaction. That is why
                    ' SourceListData.Tables.Count is used below as the transaction count.
                    SourceListData = New DataSet
                    batchCount = 0

                    'update duplicate TransactionIDs as errors
                    MarkDuplicateTransactionIdsAsErrors(posType, useODBC_DBConnect)

                    'Pick up the next set of unsynced headers to process and load it into a dataset (NewData)
                    slt = sqlSelectTopNonSyncedHeaders(posType, _flowTxInBatch, LiveLinkCore.DataType.SalesData)


                    ' When a load or execute call fails, errorMessage holds the error text; that is
                    ' why it is logged as "Error:" after each failure.
                    If RENVATECGeneric_ListAll(useODBC_DBConnect, slt, "SalesData", NewData, errorMessage, _noMSA_Flag) Then

                        'For each row that we just loaded into "NewData"
                        ' 1) Get the sql to mark it as sent and send to local database 
                        ' 2) load all of its detail
                        ' 3) Add the resulting detail, including the header row, to the "SourceListData" data set
                        '    The entire data set will be sent to the rest service

                        For Each Trecord As DataRow In NewData.Tables("SalesData").Rows

                            'First mark the header record as sent (token will be set locally)
                            sut = sqlUpdateSyncToken(posType, Trecord, LiveLinkCore.DataType.SalesData)
                            ' An empty SQL string means no token update could be built from this
                            ' header. Exit For leaves only the header loop, so any transactions
                            ' already gathered in SourceListData are still sent below.
                            If sut <> "" Then
                                If RENVATECGeneric_Execute(useODBC_DBConnect, sut, errorMessage) Then
                                    Application.DoEvents()
                                Else
                                    LogStatus.Invoke("Error...", "Unable to set local token.")
                                    LogStatus.Invoke("", errorMessage)
                                    ' The failing SQL is written to the event log with the error
                                    ' text, so the exact statement can be rerun by hand.
                                    LogEvent("Unable to set local token" & vbCrLf & "Error: " & errorMessage & vbCrLf & "SQL: " & sut, EventLogEntryType.Error, 0)
                                    BackOffCommunications(True, -1)
                                    Exit For
                                End If
                            Else
                                LogStatus.Invoke("Error...", "Unable to set local token from header record.")
                                BackOffCommunications(True, -1)
                                Exit For
                            End If


                            ' sut is reused here for the detail query. The header already holds
                            ' its local token, so this transaction counts as sent even if loading
                            ' its detail fails below.
                            sut = sqlSelectAllRecordsForTransaction(posType, useODBC_DBConnect, Trecord, subList)

                            If sut <> "" Then
                                ' Each transaction becomes its own table named by CreateTableName.
                                ' Names must differ within one batch, because
                                ' DataTableCollection.Add rejects a duplicate name with an
                                ' exception that the outer Catch handles.
                                tableName = CreateTableName(posType, Trecord)

                                If RENVATECGeneric_ListAll(useODBC_DBConnect, sut, tableName, DetailData, errorMessage, _noMSA_Flag) Then
                                    Application.DoEvents()

                                    'transfer tranasction table to SourceListData
                                    Dim dt As DataTable = DetailData.Tables(tableName)
                                    ' A DataTable can belong to only one DataSet, so the schema is
                                    ' cloned into SourceListData first. Merge then copies the rows
                                    ' into the table with the matching name.
                                    SourceListData.Tables.Add(dt.Clone)
                                    SourceListData.Merge(DetailData.Tables(tableName))

                                    'add record count to batch count
                                    batchCount += dt.Rows.Count

                                    'dispose dt
                                    dt = Nothing
                                Else
                                    ' The Try only swallows a failure while building the log text,
                                    ' for example a missing TransactionID column. On a detail
                                    ' failure the header loop goes on to the next header rather
                                    ' than exiting.
                                    Try
                                        LogStatus.Invoke("Sending data to server...", "Unable to retrieve detail for transaction " & Trecord("TransactionID").ToString & ")")
                                    Catch ex As Exception
                                    End Try
                                    LogStatus.Invoke("", errorMessage)
                                    BackOffCommunications(True, -1)
                                End If
                            Else
                                LogStatus.Invoke("Error...", "Unable to retrieve transaction detail - (sql error)")
                                BackOffCommunications(True, -1)
                            End If

                            'release DetailData
                            DetailData = Nothing

                            ' The record limit is tested after this transaction's rows are added,
                            ' so a batch can overrun it by one transaction. With _flowMaxRecords =
                            ' 500, a batch at 480 rows that adds 60 reaches 540, which is more
                            ' than 500, and is sent with 540 rows.
                            If batchCount > _flowMaxRecords Then Exit For

                            Application.DoEvents()
                            ' The transaction limit stops the batch once it holds _flowTxInBatch
                            ' tables. If detail loads failed, that can take more headers than
                            ' tables, since only successful loads add tables.
                            If SourceListData.Tables.Count >= _flowTxInBatch Then Exit For
                        Next Trecord

                        'send SourceListData dataset to livelink
                        If SourceListData.Tables.Count > 0 Then

                            'check for messages to send to server
                            PreSendProcess(SourceListData)

                            ' i is the one-based batch number. The record count is the total of
                            ' detail rows across all tables in the batch.
                            LogStatus.Invoke("Sending data to server...", "Batch " & i.ToString & ". Sending " & SourceListData.Tables.Count.ToString & " transactions (" & batchCount.ToString() & " records)")
                            ' The lease is renewed just before the call, and _sessionKey is read
                            ' as an argument at the moment of the send.
                            GetLease(True)
                            Application.DoEvents()
                            ' The whole batch DataSet is compressed with Deflated in the Custom
                            ' format and sent as a single SalesDataWithToken call, along with
                            ' EntityID and the trimmed POS type.
                            response = so.Send_POSData2(_liveLinkID, _sessionKey, operation, CompressDataSet(SourceListData, CompressionFormat.Custom, Xceed.Compression.CompressionMethod.Deflated), EntityID, posType)
                            Application.DoEvents()


                            'Process results of SendPOSData2
                            'Each of the rows in response will contain a sql statement to mark the record as sent.
                            'The sql statement is built in the call to sqlUpdateSyncedFlag

                            With response
                                ' Any non-Success code is handed to ProcessResponse and ends the
                                ' sales loop. The headers in this batch keep the local token they
                                ' were given above.
                                Select Case .ResponseCode
                                    Case POS.Common.eRetailer.LiveLinkResponseCode.Success
                                        ' _messageWaiting is updated only on a Success response.
                                        _messageWaiting = response.ResponseMessageWaiting
                                        If Not (.ResponseData Is Nothing) Then
                                            ' A count mismatch only warns and backs off with
                                            ' False; the returned rows are still saved. For
                                            ' example, if 10 tables are sent and 9 rows come back,
                                            ' the 9 rows are saved and the tenth header keeps only
                                            ' its local token.
                                            If .ResponseData.Tables("SalesDataResults").Rows.Count <> SourceListData.Tables.Count Then
                                                LogStatus.Invoke("Warning ...", "Response count differs from transactions sent")
                                                BackOffCommunications(False, -1)
                                            End If
                                            ' Each result row gets its own update built by
                                            ' sqlUpdateSyncedFlag and runs on its own. A failed
                                            ' update is logged and the loop moves on to the next
                                            ' row.
                                            For Each responseRow As DataRow In .ResponseData.Tables("SalesDataResults").Rows
                                                syncedFlagSql = sqlUpdateSyncedFlag(posType, responseRow, LiveLinkCore.DataType.SalesData)
                                                If syncedFlagSql <> "" Then
                                                    If RENVATECGeneric_Execute(useODBC_DBConnect, syncedFlagSql, errorMessage) Then
                                                        ' Unsynced, DataError and WrongEntity only log a
                                                        ' warning, Sync adds to the success count, and any
                                                        ' other Result value does neither.
                                                        ' SuccessfulCommunications is called for every row
                                                        ' whose update ran, whatever its Result.
                                                        If responseRow("Result") = LiveLinkTransactionResponseCode.Unsynced Then
                                                            LogStatus.Invoke("", "Warning: Transaction [" & responseRow("TransactionID").ToString & "] remains unsynced.")
                                                        ElseIf responseRow("Result") = LiveLinkTransactionResponseCode.DataError Then
                                                            LogStatus.Invoke("", "Warning: Transaction [" & responseRow("TransactionID").ToString & "] is invalid.")
                                                        ElseIf responseRow("Result") = LiveLinkTransactionResponseCode.WrongEntity Then
                                                            LogStatus.Invoke("", "Warning: Transaction [" & responseRow("TransactionID").ToString & "] is for the wrong store.")
                                                        ElseIf responseRow("Result") = LiveLinkTransactionResponseCode.Sync Then
                                                            SuccessfulTransactionCount += 1
                                                        End If
                                                        SuccessfulCommunications()
                                                    Else
                                                        ' This Try guards only the TransactionID lookup used
                                                        ' in the status text.
                                                        Try
                                                            LogStatus.Invoke("Error ...", "Unable to save results for transaction " & responseRow("TransactionID").ToString)
                                                        Catch ex As Exception
                                                        End Try
                                                        LogStatus.Invoke("", errorMessage)
                                                        LogEvent("Unable to save results for transaction " & responseRow("TransactionID").ToString & vbCrLf & "Error: " & errorMessage & vbCrLf & "SQL: " & syncedFlagSql, EventLogEntryType.Error, 0)
                                                        BackOffCommunications(True, -1)
                                                    End If
                                                Else
                                                    LogStatus.Invoke("Error ...", "Unable to save results - (sql error)")
                                                    BackOffCommunications(True, -1)
                                                End If
                                                Application.DoEvents()
                                            Next responseRow
                                        Else
                                            ' A Success response with no ResponseData backs off
                                            ' with False and ends the sales loop.
                                            LogStatus.Invoke("Error ...", "No results were returned")
                                            BackOffCommunications(False, -1)
                                            Exit For
                                        End If
                                    Case Else
                                        ProcessResponse(response, True)
                                        Exit For
                                End Select
                            End With


                        Else
                            ' A batch that yields no tables ends the sales loop, so the remaining
                            ' iterations are skipped.
                            LogStatus.Invoke("Waiting...", "No data to send.")
                            Exit For
                        End If

                    Else
                        ' If the header query fails, its error text is shown and the sales loop
                        ' ends.
                        LogStatus.Invoke("Error", "Unable to retrieve unsynced headers")
                        LogStatus.Invoke("", errorMessage)
                        BackOffCommunications(True, -1)
                        Exit For
                    End If

                    Application.DoEvents()

                    ' A cancel is honoured only here, after a batch has been sent and its results
                    ' saved.
                    If CancelFlag Then
                        LogStatus.Invoke("", "Sending has been cancelled")
                        Exit For
                    End If

                    'release SourceListData
                    SourceListData = Nothing
                Next i

            End If


            'Process Attendance
            If Not CancelFlag And dueAttendance Then
                ' Attendance uses _flowMaxRecords both as the number of rows fetched and as the
                ' cap on rows sent per batch. There is no separate detail load.
                LogStatus.Invoke("Started", "Preparing Attendance batches - " & _flowIterations.ToString & " batches of " & _flowMaxRecords.ToString & " records.")

                ' Only the operation name changes. The same service object, session key and
                ' compression are used for attendance.
                operation = "AttendanceData"

                For a As Integer = 1 To _flowIterations

                    batchCount = 0

                    'Pick up the next set of unsynced records to process and load it into a dataset (AttendanceData)
                    slt = sqlSelectTopNonSyncedHeaders(posType, _flowMaxRecords, LiveLinkCore.DataType.AttendanceData)


                    If RENVATECGeneric_ListAll(useODBC_DBConnect, slt, "AttendanceData", AttendanceData, errorMessage, _noMSA_Flag) Then

                        RecordCount = 0

                        For Each Arecord As DataRow In AttendanceData.Tables("AttendanceData").Rows

                            'mark attendance record as sent
                            sut = sqlUpdateSyncToken(posType, Arecord, LiveLinkCore.DataType.AttendanceData)
                            If sut <> "" Then
                                ' After the update runs, the token is read back with
                                ' sqlGetSyncToken and copied into the row's SyncToken column, so
                                ' that the row sent carries the same token stored locally.
                                If RENVATECGeneric_Execute(useODBC_DBConnect, sut, errorMessage) Then

                                    'get check back token
                                    sut = sqlGetSyncToken(posType, Arecord, LiveLinkCore.DataType.AttendanceData)

                                    If sut <> "" Then
                                        ' The read-back must return exactly one row. Zero rows or
                                        ' several rows are treated as a failure and stop the row
                                        ' loop.
                                        If RENVATECGeneric_ListAll(useODBC_DBConnect, sut, "SyncToken", DetailData, errorMessage, _noMSA_Flag) AndAlso _
                                                (DetailData.Tables("SyncToken").Rows.Count = 1) Then
                                            Arecord("SyncToken") = DetailData.Tables("SyncToken").Rows(0)("SyncToken")
                                        Else
                                            LogStatus.Invoke("Error...", "Unable to set retrieve local token (attendance).")
                                            LogStatus.Invoke("", errorMessage)
                                            BackOffCommunications(True, -1)
                                            ' Leaving the row loop here keeps RecordCount at the
                                            ' number of rows fully tokened before the failure. For
                                            ' example, if 50 rows were loaded and the 21st fails,
                                            ' RecordCount is 20, the trim below removes indices 49
                                            ' down to 20, and 20 rows are sent.
                                            Exit For
                                        End If
                                    Else
                                        LogStatus.Invoke("Error...", "Unable to retrieve local token (attendance) from header record.")
                                        BackOffCommunications(True, -1)
                                        Exit For
                                    End If


                                Else
                                    LogStatus.Invoke("Error...", "Unable to set local token (attendance).")
                                    LogStatus.Invoke("", errorMessage)
                                    ' In this branch sut still holds the token update, so the
                                    ' logged SQL is the statement that failed.
                                    LogEvent("Unable to set local token (attendance)" & vbCrLf & "Error: " & errorMessage & vbCrLf & "SQL: " & sut, EventLogEntryType.Error, 0)
                                    BackOffCommunications(True, -1)
                                    Exit For
                                End If
                            Else
                                LogStatus.Invoke("Error...", "Unable to set local token (attendance) from header record.")
                                BackOffCommunications(True, -1)
                                Exit For
                            End If


                            Application.DoEvents()

                            ' RecordCount grows only after a row's token has been set and read
                            ' back. The trim below depends on this.
                            RecordCount += 1

                            ' Stops at _flowMaxRecords rows. The query already asks for that many,
                            ' so this only matters if more rows come back.
                            If RecordCount >= _flowMaxRecords Then Exit For

                        Next Arecord


                        ' Rows past the RecordCount rows given a local token by the loop above are
                        ' dropped, so only those rows are sent and counted below.
                        For r As Integer = AttendanceData.Tables("AttendanceData").Rows.Count - 1 To RecordCount Step -1
                            AttendanceData.Tables("AttendanceData").Rows.RemoveAt(r)
                        Next r
                        ' If the first row fails, RecordCount is 0 and every row is removed. The
                        ' batch then reports no data and the attendance loop ends.
                        If AttendanceData.Tables("AttendanceData").Rows.Count > 0 Then
                            LogStatus.Invoke("Sending attendance data to server...", "Attendance Batch " & a.ToString & ". Sending " & AttendanceData.Tables("AttendanceData").Rows.Count & " records")
                            GetLease(True)
                            Application.DoEvents()

                            ' The whole AttendanceData DataSet is compressed and sent as one
                            ' AttendanceData call, including any tables it holds besides
                            ' "AttendanceData".
                            response = so.Send_POSData2(_liveLinkID, _sessionKey, operation, CompressDataSet(AttendanceData, CompressionFormat.Custom, Xceed.Compression.CompressionMethod.Deflated), EntityID, posType)
                            Application.DoEvents()


                            'Process results of SendPOSData2
                            With response
                                Select Case .ResponseCode
                                    Case POS.Common.eRetailer.LiveLinkResponseCode.Success
                                        If Not (.ResponseData Is Nothing) Then

                                            ' Compared against the rows sent.
                                            If .ResponseData.Tables("AttendanceDataResults").Rows.Count <> AttendanceData.Tables("AttendanceData").Rows.Count Then
                                                LogStatus.Invoke("Warning ...", "Response count differs from attendance records sent")
                                                BackOffCommunications(False, -1)
                                            End If
                                            ' Attendance results are identified by SalesMainID in
                                            ' the logs. Each row gets its own update from
                                            ' sqlUpdateSyncedFlag, as in the sales phase.
                                            For Each responseRow As DataRow In .ResponseData.Tables("AttendanceDataResults").Rows
                                                syncedFlagSql = sqlUpdateSyncedFlag(posType, responseRow, LiveLinkCore.DataType.AttendanceData)
                                                If syncedFlagSql <> "" Then
                                                    If RENVATECGeneric_Execute(useODBC_DBConnect, syncedFlagSql, errorMessage) Then
                                                        ' As with sales, only Sync adds to the count, and
                                                        ' SuccessfulCommunications follows every update that
                                                        ' ran.
                                                        If responseRow("Result") = LiveLinkTransactionResponseCode.Unsynced Then
                                                            LogStatus.Invoke("", "Warning: Record [" & responseRow("SalesMainID").ToString & "] remains unsynced.")
                                                        ElseIf responseRow("Result") = LiveLinkTransactionResponseCode.DataError Then
                                                            LogStatus.Invoke("", "Warning: Record [" & responseRow("SalesMainID").ToString & "] is invalid.")
                                                        ElseIf responseRow("Result") = LiveLinkTransactionResponseCode.WrongEntity Then
                                                            LogStatus.Invoke("", "Warning: Record [" & responseRow("SalesMainID").ToString & "] is for the wrong store.")
                                                        ElseIf responseRow("Result") = LiveLinkTransactionResponseCode.Sync Then
                                                            SuccessfulAttendanceCount += 1
                                                        End If
                                                        SuccessfulCommunications()
                                                    Else
                                                        ' This Try guards only the SalesMainID lookup used
                                                        ' in the status text.
                                                        Try
                                                            LogStatus.Invoke("Error ...", "Unable to save results for record " & responseRow("SalesMainID").ToString)
                                                        Catch ex As Exception
                                                        End Try
                                                        LogStatus.Invoke("", errorMessage)
                                                        LogEvent("Unable to save results for record " & responseRow("SalesMainID").ToString & vbCrLf & "Error: " & errorMessage & vbCrLf & "SQL: " & syncedFlagSql, EventLogEntryType.Error, 0)
                                                        BackOffCommunications(True, -1)
                                                    End If
                                                Else
                                                    LogStatus.Invoke("Error ...", "Unable to save attendance results - (sql error)")
                                                    BackOffCommunications(True, -1)
                                                End If
                                                Application.DoEvents()
                                            Next responseRow
                                        Else
                                            ' A Success response with no ResponseData backs off
                                            ' with False and ends the attendance loop.
                                            LogStatus.Invoke("Error ...", "No attendance results were returned")
                                            BackOffCommunications(False, -1)
                                            Exit For
                                        End If
                                    Case Else
                                        ' Any non-Success code is handed to ProcessResponse and
                                        ' ends the attendance loop. The rows sent keep their local
                                        ' token.
                                        ProcessResponse(response, True)
                                        Exit For
                                End Select
                            End With

                        Else
                            LogStatus.Invoke("Waiting...", "No data to send.")
                            Exit For
                        End If

                    Else
                        ' If the attendance query fails, its error text is shown and the
                        ' attendance loop ends.
                        LogStatus.Invoke("Error", "Unable to retrieve attendance data")
                        LogStatus.Invoke("", errorMessage)
                        BackOffCommunications(True, -1)
                        Exit For
                    End If

                    Application.DoEvents()

                    ' As in the sales phase, a cancel takes effect only after the current batch's
                    ' results are saved.
                    If CancelFlag Then
                        LogStatus.Invoke("", "Sending has been cancelled")
                        Exit For
                    End If

                    'release AttendanceData
                    AttendanceData = Nothing

                Next a
            End If
        Catch ex As System.Net.WebException
            ' Only the message is logged for network errors, and the back-off is called with False
            ' rather than the True used for other exceptions.
            LogStatus.Invoke("Error", ex.Message)
            BackOffCommunications(False, -1)
        Catch ex As Exception
            LogStatus.Invoke("Error", ex.ToString())
            BackOffCommunications(True, -1)
        End Try

        'send extended data
        If dueExtended Then
            ' Extended data is sent even after a cancel or an exception above, using whatever
            ' _sessionKey holds at this point.
            SendExtendedPOSData(_liveLinkID, _sessionKey)
        End If

        ' The summary is shown only for phases that were due. The count appears only when at least
        ' one row came back as Sync.
        If dueTransactions Then
            If SuccessfulTransactionCount > 0 Then
                LogStatus.Invoke("Waiting...", "Sales transmission complete - " & SuccessfulTransactionCount.ToString & " successful transactions.")
            Else
                LogStatus.Invoke("Waiting...", "Sales transmission complete")
            End If
        End If

        If dueAttendance Then
            If SuccessfulAttendanceCount > 0 Then
                LogStatus.Invoke("Waiting...", "Attendance transmission complete - " & SuccessfulAttendanceCount.ToString & " successful records.")
            Else
                LogStatus.Invoke("Waiting...", "Attendance transmission complete")
            End If

        End If

        ' Clears the "Sending..." status set before the batches began.
        SetStatus.Invoke("")

    End Sub


#End Region


#Region "Extended Data methods"
    ''' <summary>
    ''' Future orders are sent only when the trimmed, upper-cased POS type is RADIANT, and always
    ''' before fingerprints. User fingerprints are sent for every POS type.
    ''' </summary>
    Public Sub SendExtendedPOSData(livelinkId As String, sessionKey As String)
        If (LiveLinkConfiguration.POSType.Trim.ToUpper = "RADIANT") Then
            SendExtendedData(livelinkId, sessionKey, ExtendedPOSData.ActionTypeEnum.FutureOrder)
        End If

        SendExtendedData(livelinkId, sessionKey, ExtendedPOSData.ActionTypeEnum.UserFingerprint)
    End Sub


    ''' <summary>
    ''' A new service object with the configured URL and proxy is built on each call. Unsynced items
    ''' of the given type are fetched and each one is sent by its own call, with no batching and no
    ''' CancelFlag check. Any other action type fetches and sends nothing.
    ''' </summary>
    Public Sub SendExtendedData(liveLinkId As String, sessionKey As String, actionType As ExtendedPOSData.ActionTypeEnum)
        Dim futureOrders As ExtendedPOSDataList
        Dim userFingerprintUpdates As ExtendedPOSDataList

        Dim myPosData As LiveLinkWebService = New LiveLinkWebService()
        myPosData.Url = LiveLinkConfiguration.WebService_URL
        LoadProxy(myPosData)

        If actionType = ExtendedPOSData.ActionTypeEnum.FutureOrder Then
            LogStatus.Invoke("Future Orders", "Getting future Orders")
            futureOrders = ExtendedPOSDataService.SelectUnSyncedItems(ExtendedPOSData.ActionTypeEnum.FutureOrder)
            For Each order As ExtendedPOSData In futureOrders
                ProcessFutureOrder(order, myPosData, liveLinkId, sessionKey)
                Application.DoEvents()
            Next
        ElseIf actionType = ExtendedPOSData.ActionTypeEnum.UserFingerprint Then
            LogStatus.Invoke("User Fingerprints", "Getting user fingerprints to sync")
            userFingerprintUpdates = ExtendedPOSDataService.SelectUnSyncedItems(ExtendedPOSData.ActionTypeEnum.UserFingerprint)
            For Each fingerprintItem As ExtendedPOSData In userFingerprintUpdates
                ProcessSyncUserFingerprint(fingerprintItem, myPosData, liveLinkId, sessionKey)
                Application.DoEvents()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Any exception from the service call becomes a Fail response. The order is then recorded as
    ''' UnknownError by ProcessExtendedPOSDataResponse, and the loop in SendExtendedData goes on to
    ''' the next item.
    ''' </summary>
    Private Sub ProcessFutureOrder(FutureOrder As ExtendedPOSData, MyPosData As LiveLinkWebService, liveLinkId As String, sessionKey As String)
        Dim extendedPosResponse As LiveLinkResponse
        Dim posType As String

        posType = LiveLinkConfiguration.POSType.Trim.ToUpper

        LogStatus.Invoke("Future Order", "Sending transactionid " & FutureOrder.ExtendedPOSId)

        Try
            ' The stored POSData is sent as it is, with the entity ID taken from the
            ' ExtendedPOSData record.
            extendedPosResponse = MyPosData.SaveFutureOrdersData(liveLinkId, sessionKey, FutureOrder.EntityId, FutureOrder.POSData, posType)
        Catch ex As Exception
            extendedPosResponse = New LiveLinkResponse()
            extendedPosResponse.ResponseCode = POS.Common.eRetailer.LiveLinkResponseCode.Fail
            LogStatus.Invoke("Error ...", ex.Message)
        End Try

        ProcessExtendedPOSDataResponse(extendedPosResponse, FutureOrder)
    End Sub

    ''' <summary>
    ''' POSData is deserialized into a UserFingerprint before it is sent. A parse failure and a call
    ''' failure both end as a Fail response, so the item is recorded as UnknownError rather than
    ''' stopping the fingerprint loop.
    ''' </summary>
    Private Sub ProcessSyncUserFingerprint(fingerprintItem As ExtendedPOSData, myPosData As LiveLinkWebService, liveLinkId As String, sessionKey As String)
        Dim extendedPosResponse As LiveLinkResponse
        Dim posType As String

        posType = LiveLinkConfiguration.POSType.Trim.ToUpper

        ' Malformed or empty POSData is treated as a failed send for this item.
        Dim fingerPrint As UserFingerprint
        Try
            fingerPrint = JsonConvert.DeserializeObject(Of UserFingerprint)(fingerprintItem.POSData)
        Catch ex As Exception
            fingerPrint = Nothing
            LogStatus.Invoke("Error ...", ex.Message)
        End Try
        If fingerPrint Is Nothing Then
            extendedPosResponse = New LiveLinkResponse()
            extendedPosResponse.ResponseCode = POS.Common.eRetailer.LiveLinkResponseCode.Fail
            ProcessExtendedPOSDataResponse(extendedPosResponse, fingerprintItem)
            Exit Sub
        End If

        LogStatus.Invoke("User Fingerprint", "Sending data for user " & fingerPrint.UserId)

        Try
            ' Unlike future orders, the entity ID comes from the deserialized fingerprint JSON
            ' rather than from the ExtendedPOSData record.
            extendedPosResponse = myPosData.UpdateUserFingerprint(liveLinkId, sessionKey, fingerPrint.EntityId, posType, fingerPrint.UserId, fingerPrint.Fingerprint)
        Catch ex As Exception
            extendedPosResponse = New LiveLinkResponse()
            extendedPosResponse.ResponseCode = POS.Common.eRetailer.LiveLinkResponseCode.Fail
            LogStatus.Invoke("Error ...", ex.Message)
        End Try

        ProcessExtendedPOSDataResponse(extendedPosResponse, fingerprintItem)
    End Sub

    ''' <summary>
    ''' Maps each response code to a stored status: Success becomes Synced, InvalidEntity becomes
    ''' InvalidEntity, Fail becomes UnknownError, and any other code becomes DataError. Only Success
    ''' calls SuccessfulCommunications. Non-success codes do not back off; only an exception while
    ''' saving the status logs an event and backs off with True.
    ''' </summary>
    Private Sub ProcessExtendedPOSDataResponse(response As LiveLinkResponse, order As ExtendedPOSData)
        With response
            Try
                Select Case .ResponseCode
                    Case POS.Common.eRetailer.LiveLinkResponseCode.Success
                        ExtendedPOSDataService.SetExtendedPOSDataSyncStatus(order.ExtendedPOSId, ExtendedPOSData.EnumSyncStatus.Synced)
                        SuccessfulCommunications()
                    Case POS.Common.eRetailer.LiveLinkResponseCode.InvalidEntity
                        ExtendedPOSDataService.SetExtendedPOSDataSyncStatus(order.ExtendedPOSId, ExtendedPOSData.EnumSyncStatus.InvalidEntity)
                        LogStatus.Invoke("Error ...", "Unable to save results for record " & order.ExtendedPOSId.ToString & " Error - Invalid Entity")
                    Case POS.Common.eRetailer.LiveLinkResponseCode.Fail
                        ExtendedPOSDataService.SetExtendedPOSDataSyncStatus(order.ExtendedPOSId, ExtendedPOSData.EnumSyncStatus.UnknownError)
                        LogStatus.Invoke("Error ...", "Unable to save results for record " & order.ExtendedPOSId.ToString & " Error - Unknown Error")
                    Case Else
                        ExtendedPOSDataService.SetExtendedPOSDataSyncStatus(order.ExtendedPOSId, ExtendedPOSData.EnumSyncStatus.DataError)
                        LogStatus.Invoke("Error ...", "Data Error for record " & order.ExtendedPOSId.ToString)
                End Select
            Catch ex As Exception
                LogEvent("Unable to save results for record " & order.ExtendedPOSId.ToString & vbCrLf & "Error: " & ex.Message, EventLogEntryType.Error, 0)
                BackOffCommunications(True, -1)
            End Try

        End With
    End Sub
#End Region


End Class
