' Imports the day's drawer skims from the POS cash-management tables into local sales rows, and
' provides helpers for other imports: a revenue-centre SQL filter, the latest closed-check time,
' and stored-procedure lookups for check and SV reference details. Each skim becomes a header row
' and a cash row under a transaction id built from an event code, register and time of day. The id
' is then marked ready to send. A previously imported check is reversed by copying its latest
' version's rows as a new version, then re-pointing parent and void links to the new row ids.
' Progress messages go through one throttle that shows at most one message per second.
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.LiveLink

Namespace Micros3700
Partial Public Module Micros

#Region "Import Data"

    ''' <summary>
    ''' Returns how many skims were fully imported. A failed query is logged and gives 0, and any
    ''' exception gives -1. Rows imported before the exception stay written even though the count is
    ''' discarded.
    ''' </summary>
    Public Function MicrosImport_DrawerSkim_Data(ByVal tradingDate As Date,
                                                 ByVal entityId As Integer) As Integer

        Dim sError As String = String.Empty
        Dim sSQL As New StringBuilder
        Dim ds As DataSet = Nothing
        Dim rowImportSCount As Integer = 0

        Dim retryCount As Integer = 0
        Dim processStage As String = "Start"

        Try
            ' The register id is either the workstation object number, which needs the uws_def
            ' join added below, or the raw workstation sequence.
            sSQL.AppendFormat("SELECT {0} AS RegisterId, ", If(LiveLinkConfiguration.MicrosRegisterIdUseObjectNumber, "UWS.obj_num", "T.workstation_id"))
            sSQL.Append("T.base_item_amt AS PollAmount, T.transaction_time_loc AS PollDate, E.emp_seq, ")
            sSQL.AppendFormat("E.{0} first_name, E.{1} last_name, T.business_date ", LiveLinkConfiguration.MicrosFirstNameField, LiveLinkConfiguration.MicrosLastNameField)
            sSQL.AppendFormat("FROM {0}cm_transaction_dtl T ", TablePrefix)
            sSQL.AppendFormat("JOIN {0}cm_item_def I ", TablePrefix)
            sSQL.Append("ON I.cm_item_seq  = T.cm_item_seq ")
            ' An outer join, so a skim with no matching employee still comes back, with emp_seq
            ' and the names null. The import turns these into 0 and an empty name.
            sSQL.AppendFormat("LEFT OUTER JOIN {0}emp_def E ", TablePrefix)
            sSQL.Append("ON T.transaction_employee_seq = E.emp_seq ")
            If LiveLinkConfiguration.MicrosRegisterIdUseObjectNumber Then
                sSQL.Append("    JOIN micros.uws_def UWS on T.workstation_id = UWS.uws_seq ")
            End If
            ' Single quotes are doubled so the configured item name stays one SQL string literal.
            sSQL.AppendFormat("WHERE I.cm_item_name = '{0}' ", Replace(LiveLinkConfiguration.MicrosDrawerSkimNameField, "'", "''"))
            ' The window is half-open over the whole calendar day. A trading date of 15:30 is cut
            ' to midnight, and the next line's bound is the following midnight, which is excluded.
            sSQL.AppendFormat("AND T.transaction_time >= '{0}' ", Trim(Format$(tradingDate.Date, "yyyy-MM-dd HH:mm:ss")))
            sSQL.AppendFormat("AND T.transaction_time < '{0}' ", Trim(Format$(DateAdd(DateInterval.Day, 1, tradingDate.Date), "yyyy-MM-dd HH:mm:ss")))


            processStage = "Initial query built"
            If RENVATECGeneric_ListAll(True, sSQL.ToString, "DrawerSkims", ds, sError, True) Then

                processStage = "Drawer Skim query executed"

                If ds.Tables("DrawerSkims").Rows.Count > 0 Then
                    processStage = "Drawer Skim query returned positive row count"

                    ShowProgress("Drawer Skim processed: 0 (Trading Date: " & Format(tradingDate, "yyyy-MM-dd") & ")")
                    ' Called once before the loop, and only when the query returned rows.
                    MarkAsError(0, 0)
                End If

                processStage = "Start of Drawer Skim processing"

                For Each dr As DataRow In ds.Tables("DrawerSkims").Rows
                    Dim saveSuccess As Boolean = True
                    Dim transactionId As Integer
                    ' Missing or null columns fall back to register 0, the current time, and
                    ' amount 0.
                    Dim registerId As Integer = MxDataUtility.TryGetValueFromRow(dr, "RegisterId", 0)
                    Dim pollDate As Date = MxDataUtility.TryGetValueFromRow(dr, "PollDate", Date.Now)
                    Dim pollAmount As Double = MxDataUtility.TryGetValueFromRow(dr, "PollAmount", 0.0)
                    Dim submissionRecordType As String = Sales.GetRecordType(FinancialRecordSubType.DrawerSkim)
                    Dim saleDrDrawerSkim = dr
                    ' Returns -1 if the composed id does not fit an Integer, and the rows are
                    ' still imported under -1.
                    transactionId = GenerateTransactionId(ControlEvent.DrawerSkim, registerId, pollDate)
                    Dim businessDate As Date? = MxDataUtility.TryGetValueFromRow(Of Date?)(dr, "business_date", Nothing)
                    ' A row that fails this check is neither imported nor counted.
                    If CheckMicrosUnique("H", submissionRecordType, transactionId, entityId, registerId, pollDate, 0) Then
                        If saveSuccess Then
                            ' The header ("H") row passes 0 for the two numeric values that the
                            ' cash row fills with 1 and the skim amount.
                            saveSuccess = ImportMicrosRow("H", submissionRecordType, transactionId, entityId, registerId, pollDate, 0D, 0D,
                                                     CInt(EvalNull(saleDrDrawerSkim.Item("emp_seq"), "0")),
                                                     Trim(String.Format("{0} {1}", EvalNull(saleDrDrawerSkim.Item("first_name")), EvalNull(saleDrDrawerSkim.Item("last_name")))),
                                                     String.Empty, 0, 0, "0", 0, transactionId, 0, businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)

                        End If
                        If saveSuccess Then
                            ' The cash ("C") row is written only when the header succeeded, so a
                            ' cash row never exists without its header.
                            saveSuccess = ImportMicrosRow("C", submissionRecordType, transactionId, entityId, registerId, pollDate, 1D, pollAmount,
                                                          CInt(EvalNull(saleDrDrawerSkim.Item("emp_seq"), "0")),
                                                          Trim(String.Format("{0} {1}", EvalNull(saleDrDrawerSkim.Item("first_name")), EvalNull(saleDrDrawerSkim.Item("last_name")))),
                                                          String.Empty, 0, 0, "0", 1, transactionId, 0, businessDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                        End If
                    Else
                        saveSuccess = False
                    End If

                    ' Only a skim with both rows saved is counted and marked ready to send.
                    If saveSuccess Then
                        rowImportSCount += 1
                        MarkReadytoSend(transactionId)
                    End If

                    'Are we cancelling?
                    If CancelFlag Then
                        ShowProgress("User cancelled. Drawer Skims processed: " & rowImportSCount.ToString)
                        Exit For
                    Else
                        ShowProgress("Drawer Skims processed: " & rowImportSCount.ToString & " (Trading Date: " & Format(tradingDate, "yyyy-MM-dd") & ")")
                        Threading.Thread.Sleep(2)
                    End If
                    ' Despite its name, this counts loop passes, so the exception log can show how
                    ' far processing got.
                    retryCount += 1
                Next
            Else
                LogEvent("Micros Import Data SQL Error (Get Drawer Skims): " & sError & vbCrLf & vbCrLf & "Query: " & sSQL.ToString, EventLogEntryType.[Error], 0)

            End If
        Catch ex As Exception
            LogEvent("Micros Drawer Skims Import Data Error: " & ex.Message & vbCrLf & vbCrLf & "Process stage: " & processStage & vbCrLf & "Process loop: " & retryCount, EventLogEntryType.Error, 0)
            rowImportSCount = -1
        End Try
        Return rowImportSCount
    End Function

    ''' <summary>
    ''' The numeric value is the leading part of generated transaction ids. No member has the value
    ''' 13.
    ''' </summary>
    Friend Enum ControlEvent
        Reserved1 = 0
        Reserved2 = 1
        Reserved3 = 2
        Reserved4 = 3
        CashierSignon = 4
        TransactionCorrect = 5
        TransactionVoid = 6
        DrivethruBook = 7
        DrivethruPickUp = 8
        CashRoll = 9
        LineDisplayCleared = 10
        TransactionAbandoned = 11
        DrawerSkim = 12 'Not a control event per se, just used as a convenience
        Reserved5 = 14
        CashierChange = 15
        Reserved6 = 16
        MerchandiseIssue = 17
        MerchandiseReturn = 18
        Reserved7 = 19
        Reserved8 = 20
        Reserved9 = 21
        Reserved10 = 22
        Reserved11 = 23
        Reserved12 = 24
        Reserved13 = 25
        CashBreakRecordBegins = 26
        CashBreakRecordEnds = 120
    End Enum
    ''' <summary>
    ''' Concatenates the event number, the register id without padding, and HHmmss. Example:
    ''' DrawerSkim (12), register 5, 14:03:07 gives "125140307". Register 100 at the same time gives
    ''' "12100140307", which is above Integer.MaxValue (2147483647), so parsing fails and -1 is
    ''' returned.
    ''' </summary>
    Friend Function GenerateTransactionId(ByVal eventType As ControlEvent, ByVal registerId As Integer, ByVal pollDate As Date) As Integer
        Dim pollTime As String = pollDate.ToString("HHmmss")
        Dim transactionIdString As String = String.Format("{0}{1}{2}", CInt(eventType), registerId, pollTime)
        Dim transactionId As Integer = -1

        If Not Integer.TryParse(transactionIdString, transactionId) Then
            LogEvent("Micros Unique TransactionId generation failed: " & transactionIdString, EventLogEntryType.[Error], 0)
            Return -1
        End If
        Return transactionId
    End Function

#End Region

#Region "Get POS Data - Utility methods"

    ''' <summary>
    ''' Spaces are stripped, and an empty list or exactly "0" means no filter. "1, 3" on table C
    ''' yields " and (C.rvc_seq in (select rvc_seq from &lt;prefix&gt;rvc_def where obj_num in
    ''' (1,3))) ". A list such as "0,2" still filters. The leading and trailing spaces let the
    ''' result be appended directly.
    ''' </summary>
    Friend Function GetRevenueCentreFilter(RevenueCentreObjNumList As String, TableToFilter As String) As String
        If String.IsNullOrEmpty(RevenueCentreObjNumList) Then Return String.Empty
        RevenueCentreObjNumList = RevenueCentreObjNumList.Replace(" ", Nothing)
        If RevenueCentreObjNumList = String.Empty OrElse RevenueCentreObjNumList = "0" Then Return String.Empty
        Return String.Format(" and ({0}.rvc_seq in (select rvc_seq from {2}rvc_def where obj_num in ({1}))) ", TableToFilter.Trim, RevenueCentreObjNumList, TablePrefix)
    End Function

    ''' <summary>
    ''' Returns the latest check close time before tomorrow's midnight, by local clock. On a null
    ''' result, a query failure or an exception, Return Nothing yields DateTime's default value, not
    ''' a null.
    ''' </summary>
    Function Micros3700_GetLatestClosedCheck(RevenueCentreFilterObjNumList As String) As DateTime
        Dim dsClose As DataSet
        Dim sLastSuccess As String = String.Empty

        Try

            'need to set the query to check the micros chk_dtl table

            Dim sSQL As String
            ' Alternate mode uses the check's own close time, falling back to the latest
            ' end_date_tm among its trans_dtl rows. It considers only checks with chk_open = 'F'
            ' that have at least one trans_dtl row.
            If LiveLinkConfiguration.MicrosAlternateCheckClosedTimeEnabled Then
                sSQL = "SELECT Max(closed_date_time) FROM micros.chk_dtl C "
                sSQL = sSQL & "JOIN (Select coalesce(CD.chk_clsd_date_time,ACC.closed_time) as closed_date_time,CD.chk_seq from micros.chk_dtl CD "
                sSQL = sSQL & "JOIN (SELECT chk_seq,max(end_date_tm) as closed_time from micros.trans_dtl GROUP BY chk_seq ) as Acc on Acc.chk_seq=CD.chk_seq and CD.chk_open = 'F' "
                sSQL = sSQL & "WHERE closed_date_time < '" & Trim(Format$(DateAdd(DateInterval.Day, 1, Now.Date), "yyyy-MM-dd HH:mm:ss")) & "') as T on T.chk_seq=C.chk_seq "
                sSQL = sSQL & GetRevenueCentreFilter(RevenueCentreFilterObjNumList, "C")
            Else
                sSQL = "SELECT Max(chk_clsd_date_time) FROM micros.chk_dtl "
                sSQL = sSQL & "WHERE chk_clsd_date_time < '" & Trim(Format$(DateAdd(DateInterval.Day, 1, Now.Date), "yyyy-MM-dd HH:mm:ss")) & "' "
                sSQL = sSQL & GetRevenueCentreFilter(RevenueCentreFilterObjNumList, "micros.chk_dtl")
            End If

            If RENVATECGeneric_ListAll(True, sSQL, "chk_dtl", dsClose, sLastSuccess, True) Then
                ' MAX over no matching rows still returns one row holding DBNull, which is checked
                ' here before CDate.
                If dsClose.Tables("chk_dtl").Rows(0).Item(0) Is DBNull.Value Then Return Nothing
                Return CDate(dsClose.Tables("chk_dtl").Rows(0).Item(0))
            Else
                LogEvent("Micros3700_GetLatestClosedCheck SQL Error: " & sLastSuccess & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error, 0)
                Return Nothing
            End If
        Catch ex As Exception
            LogEvent("Micros3700_GetLatestClosedCheck Error: " & ex.Message, EventLogEntryType.Error, 0)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' The static timestamp starts at the first call and is shared by every caller. A message
    ''' arriving within a second of the last shown one is dropped, so the final count of a burst may
    ''' not appear. Exceptions from the status callback or DoEvents are ignored.
    ''' </summary>
    Private Sub ShowProgress(Msg As String)
        ' Split Each second. Timer can run a error occured over it.. 
        Static _dDelay As Date = Now
        Try
            If DateDiff(DateInterval.Second, _dDelay, Now) >= 1 Then
                If LogStatus IsNot Nothing Then LogStatus(Msg)
                ' Lets the window process pending messages during long imports, such as a click
                ' that sets the cancel flag.
                Application.DoEvents()
                _dDelay = Now
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " GetMicrosCheckDetails "
    ''' <summary>
    ''' The Row indicates the 1 closed check from Micros chk_dtl table.  The chk_sql property of the Row will be used to retieve the details of the check.
    ''' </summary>
    ''' <param name="MicrosCheck">The Row indicates the Micros Closed Check</param>
    ''' <param name="dsCheck">The chk_dtl dataset is filled with the required tables if retrieval is successful.</param>
    ''' <returns>Boolean.  True for success, False for failure.</returns>
    Function GetMicrosCheckDetails(ByVal MicrosCheck As DataRow, ByRef dsCheck As DataSet) As Boolean
        Dim sSQL As String
        Dim sErr As String = String.Empty

        Try

            ' The check's chk_seq value is appended as the procedure argument. On success the
            ' results are in dsCheck under the table name chk_dtl.
            sSQL = "EXEC spObleTia_GetCheck " & MicrosCheck("chk_seq")
            If RENVATECGeneric_ListAll(True, sSQL, "chk_dtl", dsCheck, sErr, True) Then
                Return True
            Else
                LogEvent("GetMicrosCheckDetails SQL Error: " & sErr & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error, 0)
                Return False
            End If

        Catch ex As Exception
            LogEvent("GetMicrosCheckDetails Error: " & ex.Message, EventLogEntryType.Error, 0)
            Return False
        End Try
    End Function

#End Region

#Region " GetSVRefDetails "
    ''' <summary>
    ''' Runs the SV reference procedure for one chk_seq and fills dsSVRef under the table name
    ''' SV_dtl. Returns False after logging on a query error or an exception.
    ''' </summary>
    Function GetSVRefDetails(ByVal chk_seq As Integer, ByRef dsSVRef As DataSet) As Boolean
        Dim sSQL As String
        Dim sErr As String = String.Empty

        Try

            sSQL = "EXEC spObleTia_GetSV_Ref_dtl " & chk_seq
            If RENVATECGeneric_ListAll(True, sSQL, "SV_dtl", dsSVRef, sErr, True) Then
                Return True
            Else
                LogEvent("GetMicrosSVRefDetails SQL Error: " & sErr & vbCrLf & vbCrLf & "Query: " & sSQL, EventLogEntryType.Error, 0)
                Return False
            End If

        Catch ex As Exception
            LogEvent("GetMicrosSVRefDetails Error: " & ex.Message, EventLogEntryType.Error, 0)
            Return False
        End Try
    End Function
#End Region

#Region " Cancel SalesMain "

    ''' <summary>
    ''' This procedure Cancel a SalesMain contends.
    ''' </summary>
    ''' <param name="MicrosRow">This parameter contends TransactionId</param>
    ''' <returns>Returns new version of the Transaction Id</returns>
    Private Function CancelPreviousCheck(ByVal MicrosRow As DataRow) As Integer
        ' Stays -1 when no previous header is found or the query fails. Example: the latest header
        ' is version 2 and not yet reversed, so its rows are copied as version 3 and 3 is
        ' returned. If version 2 is already a reversal, 2 is returned and nothing is written.
        Dim transactionVersion As Integer = -1
        Dim transactionId As Integer = 0
        Dim sSQL As String
        Dim dSQL As String

        Try

            Dim ds As DataSet
            Dim dt As DataTable
            Dim sLastError As String = String.Empty

            ' PriceLevel doubles as the transaction type here, and a null counts as 'Standard'.
            ' Only rows with Synced 0 or 1 are considered.
            sSQL = "SELECT TOP 1 TransactionVersion As Iterations, TransactionId, ISNULL(PriceLevel, 'Standard') As TransactionType "
            sSQL += "FROM tbSalesMain "
            sSQL += "WHERE (TransactionId = " & MicrosRow("TransactionId").ToString & ") "
            sSQL += "AND (RecordType = 'H') "
            sSQL += "AND ((Synced = 0) Or (Synced = 1)) "
            sSQL += "ORDER By TransactionVersion DESC "

            If RENVATECGeneric_ListAll(True, sSQL, "Iterations", ds, sLastError, True) Then
                dt = ds.Tables("Iterations")

                If dt.Rows.Count = 1 Then
                    transactionId = CInt(dt.Rows(0)("TransactionId"))
                    transactionVersion = CInt(EvalNull(dt.Rows(0)("Iterations"), "0"))

                    ' A header already marked as a reversal is not reversed again.
                    If dt.Rows(0)("TransactionType") <> cReversal Then
                        dSQL = "SELECT * FROM tbSalesMain "
                        dSQL = dSQL + "WHERE (TransactionId = " + transactionId.ToString + ") "
                        dSQL = dSQL + "AND (TransactionVersion = " + transactionVersion.ToString + ") "
                        dSQL = dSQL + "AND ((Synced = 0) Or (Synced = 1)) "
                        ' 'S' rows are not copied. Ordering by SalesMainID keeps the copies in the
                        ' original insert order.
                        dSQL += "AND (RecordType <> 'S') "
                        dSQL = dSQL + "ORDER BY SalesMainID "

                        ' The same DataSet is reused, so OldTx is added next to Iterations.
                        If RENVATECGeneric_ListAll(True, dSQL, "OldTx", ds, sLastError, True) Then

                            'increment transaction version
                            transactionVersion += 1

                            'there may be multiple items within a check to be cancelled
                            Dim reversingSalesList As New List(Of ReverseSalesMainParameters)
                            For Each drOldTx As DataRow In ds.Tables("OldTx").Rows
                                Dim reverseImportOldTx As New ReverseSalesMainParameters(drOldTx)
                                ' The new header records the new version in PluCodeId and sets
                                ' PriceLevel to the reversal marker, which the check above reads
                                ' on later calls.
                                If reverseImportOldTx.RecordType = "H" Then
                                    reverseImportOldTx.PluCodeId = transactionVersion
                                    reverseImportOldTx.PriceLevel = cReversal
                                End If

                                reverseImportOldTx.TransactionVersion = transactionVersion
                                ' The new row id is kept so the relinking steps can map old ids to
                                ' new ones.
                                reverseImportOldTx.SalesMainId = ImportMicrosItem(reverseImportOldTx)
                                reversingSalesList.Add(reverseImportOldTx)
                                Thread.Sleep(2)
                            Next

                            ' Runs only after every copy is inserted, because links are resolved
                            ' through new ids held in the list. Parents are relinked before void
                            ' flags.
                            UpdateParentId(reversingSalesList)
                            UpdateVoidItemFlag(reversingSalesList)

                            MarkReadytoSend(transactionId)

                        End If
                    End If
                End If

                dt = Nothing

            End If

            Return transactionVersion

        Catch ex As Exception
            ' transactionId is still 0 if the failure happened before the first query returned a
            ' row.
            LogEvent("CancelPreviousCheck failed for TransactionID " & transactionId.ToString & " with exception: " + ex.ToString(), EventLogEntryType.Error, 0)
        End Try

        Return transactionVersion

    End Function

    ''' <summary>
    ''' Each copied row's old parent id is matched to the copy whose OriginalSalesMainId equals it.
    ''' Example: rows 100 (header) and 101 (parent 100) are copied as 200 and 201, and 201 gets
    ''' parent 200. A parent outside the copied set leaves ParentId empty, and the database is not
    ''' touched.
    ''' </summary>
    Private Sub UpdateParentId(salesList As IEnumerable(Of ReverseSalesMainParameters))
        For Each sales In salesList.Where(Function(x) x.OriginalParentId.HasValue)
            Dim originalParentId As Long = sales.OriginalParentId.Value
            Dim parentSales = salesList.FirstOrDefault(Function(x) x.OriginalSalesMainId = originalParentId)

            sales.ParentId = If(parentSales Is Nothing, Nothing, parentSales.SalesMainId)

            If sales.ParentId.HasValue Then
                UpdateParentIdToDatabase(sales.SalesMainId.Value, sales.ParentId.Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' On "IV" rows, Flag holds the SalesMainID of the voided row. It is remapped to that row's
    ''' copy the same way parents are, and left unset if the voided row was not copied.
    ''' </summary>
    Private Sub UpdateVoidItemFlag(salesList As List(Of ReverseSalesMainParameters))
        For Each sales In salesList.Where(Function(x) x.RecordType = "IV" AndAlso x.OriginalFlag.HasValue)
            Dim originalFlag As Long = sales.OriginalFlag.Value
            Dim voidSales = salesList.FirstOrDefault(Function(x) x.OriginalSalesMainId = originalFlag)
            sales.Flag = If(voidSales Is Nothing, Nothing, voidSales.SalesMainId)

            If sales.Flag.HasValue Then
                UpdateSalesMainFlagToDatabase(sales.SalesMainId.Value, sales.Flag.Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The configured commit text is appended to the UPDATE. Failures are logged and return False,
    ''' a result the caller above does not check.
    ''' </summary>
    Private Function UpdateSalesMainFlagToDatabase(ByVal salesMainId As Long, ByVal flag As Long) As Boolean
        Dim dSQL As String = String.Format("UPDATE tbSalesMain SET Flag = {0} WHERE SalesMainID = {1}{2}", flag, salesMainId, SybaseCommitWork)
        Dim sLastError As String = Nothing

        If Not RENVATECGeneric_Execute(True, dSQL, sLastError) Then
            LogEvent(String.Format("UpdateSalesMainFlagToDatabase SQL Error: {0}{1}{1}Query: {2}", sLastError, vbCrLf, dSQL), EventLogEntryType.Error, 0)
            Return False
        End If
        Return True
    End Function

#End Region

End Module
End Namespace
