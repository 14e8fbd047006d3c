' Reads the Aloha grind data for the business day and turns it into LiveLink records: time and
' attendance, petty cash, cashier open and close, closed checks with their items, voids and
' tenders, deposits and speed-of-service timings. Process drives the whole run and pushes each
' batch out with MarkReadytoSend. The per-check Insert methods take few or no arguments, so they
' depend on shared fields such as CurrentCheck, CurrentDOB, CurrentEmployee and
' CurrentTransactionTime, which Process sets first. CancelProcess sets the Cancel flag, which the
' closed-check loop reads, and GetTransactionTime and ShouldProcessTransaction help decide and
' time each check.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common
Imports Brinofen.Services.LiveLink

Partial Public Class AlohaV2

    ''' <summary>
    ''' Returns False only when an exception is caught. A cancelled run and an early return after
    ''' WaitForEODToComplete both return True, and neither reaches ProcessDayClose.
    ''' </summary>
    Public Function Process() As Boolean
        Dim bSuccess As Boolean
        Dim p_DayCloseTransactionEncountered As Boolean

        bSuccess = True

        If WaitForEODToComplete() Then
            Return True
        End If

        ' The flag from SyncOnEOD goes into every reversal call below. It also turns on the
        ' reconciliation of existing sales headers after the closed-check loop.
        p_DayCloseTransactionEncountered = SyncOnEOD()

        Try
            Dim PrecheckTransaction As String = String.Empty
            Dim reversedLastTransaction As Boolean

            GetStoreInfoAndCurrentDOB()

            ' Shift pairs use the S/E codes and break pairs use the B/K codes. For shifts, the
            ' last argument depends on whether the configured service type is QuickService,
            ' compared without regard to case. Breaks always pass True.
            If GetGrindDataForTimeAttendance() Then
                If _serviceType.ToUpper() = "QUICKSERVICE" Then
                    ProcessTA("S", "ShiftStart", "E", "ShiftEnd", TAMinDate, TAMaxDate, TIME, Nothing, True)
                Else
                    ProcessTA("S", "ShiftStart", "E", "ShiftEnd", TAMinDate, TAMaxDate, TIME, Nothing, False)
                End If
                ProcessTA("B", "BreakStart", "K", "BreakEnd", BreakMinDate, BreakMaxDate, GNDBREAK, TIME, True)

                MarkReadytoSend()
            End If
            If GetGrindDataDBF() Then
                If GetMxTransactions() Then
                    ProcessCashierOpen()

                    If LiveLinkConfiguration.AlohaUseGndPettyCashFile Then
                        ProcessPettyCashWithGNDPettyCash()
                    Else
                        ProcessPettyCashWithoutGNDPettyCash()
                    End If

                    If Not ClosedChecks Is Nothing Then
                        For Each ClosedCheck_Row As DataRow In ClosedChecks.Tables("CHECKS").Rows

                            ' Leaving the Try block with GoTo still runs the Finally block, so
                            ' shared connections are closed. The jump goes past ProcessDayClose,
                            ' and the function returns bSuccess, which is still True at this
                            ' point.
                            If Cancel Then
                                GoTo Cancelled
                            End If

                            ' Rows with a null or empty check number are skipped before
                            ' CurrentCheck is touched. CurrentCheck therefore keeps the last real
                            ' check for UpdateStoreInfoDate.
                            If EvalNull(ClosedCheck_Row("CHECK"), String.Empty) = String.Empty Then
                                Continue For
                            End If

                            CurrentCheck = ClosedCheck_Row("CHECK")

                            Dim OpenItemList() As DataRow = Nothing

                            ' A closed check that also appears among the open checks is skipped on
                            ' this run. For example, if check 1042 is in both tables, it gets no
                            ' records until a later run no longer finds it open.
                            If Not OpenChecks Is Nothing Then
                                If OpenChecks.Tables("CHECKS").Rows.Count > 0 Then OpenItemList = OpenChecks.Tables("CHECKS").Select(String.Format("CHECK = {0}", CurrentCheck))
                            End If

                            If Not (OpenItemList Is Nothing) AndAlso OpenItemList.Length > 0 Then
                                Continue For
                            End If

                            ' Only the immediately preceding row is compared here. Duplicate check
                            ' rows are skipped only when they are adjacent in ClosedChecks.
                            If CurrentCheck <> PrecheckTransaction Then ' if same as last transaction then skip it since we already processed it


                                ' The check number goes into the filter unquoted, so CurrentCheck
                                ' must be numeric text or DataTable.Select throws. That exception
                                ' is caught by the outer handler and ends the whole run.
                                Dim GNDItemList() As DataRow = GNDITEM.Tables("GNDITEM").Select(String.Format("CHECK = {0}", CurrentCheck))

                                ' When this returns False, control goes to the Else branch. That
                                ' branch handles the check only as voids.
                                If ShouldProcessTransaction(GNDItemList) Then

                                    'Get DOB from GNDITEM file
                                    If EvalNull(GNDItemList(0).Item("DOB")) <> String.Empty AndAlso CDate(GNDItemList(0).Item("DOB")) > #1/1/2000# Then
                                        ' This branch runs only when the first item row's DOB is
                                        ' present and later than 1/1/2000. The check's business
                                        ' day comes from that row, replaces the value loaded by
                                        ' GetStoreInfoAndCurrentDOB, and is kept in dd-MMM-yyyy
                                        ' form.
                                        CurrentDOB = Format(CDate(GNDItemList(0).Item("DOB")), "dd-MMM-yyyy")

                                        CurrentRegisterID = EvalNull(GNDItemList(0).Item("TERMID"), "0")
                                        CurrentTransactionTime = GetTransactionTime(GNDItemList(0))

                                        ' With the option on, the employee comes from the first
                                        ' GNDSALE row for the check. If there is no such row, or
                                        ' the option is off, it comes from the first item row. A
                                        ' missing value becomes "0".
                                        If (_useEmployeeThatClosedCheck) Then 'Grab the employee that closed the check (most recent bill dropped) and use it to credit the employee for the transaction.
                                            Dim gndSaleList() As DataRow = GNDSALE.Tables("GNDSALE").Select(String.Format("CHECK = {0}", CurrentCheck))
                                            If Not gndSaleList Is Nothing AndAlso gndSaleList.Length > 0 Then
                                                CurrentEmployee = EvalNull(gndSaleList(0).Item("EMPLOYEE"), "0")
                                            Else
                                                CurrentEmployee = EvalNull(GNDItemList(0).Item("EMPLOYEE"), "0")
                                            End If
                                        Else
                                            CurrentEmployee = EvalNull(GNDItemList(0).Item("EMPLOYEE"), "0")
                                        End If


                                        CurrentEmployeeName = GetEmployeeName(CurrentEmployee)
                                        CurrentTransactionVersion = 0
                                        Dim salesAmount As Decimal = GetSalesAmount()
                                        Dim tipsAmount As Decimal = GetTipsAmount()
                                        Dim paymentTypes = GetPaymentTypes()

                                        ' The sales total, tips, payment types, employee and time
                                        ' are handed to the service before anything is written. A
                                        ' False result jumps to NextSale, so nothing is inserted
                                        ' for this check, but it is still recorded as the last
                                        ' check processed.
                                        reversedLastTransaction = SalesMainService.ReversePreviousTransactionOnTransactionTimeChange(EntityID, CurrentDOB, 0, CurrentCheck, CurrentTransactionTime, salesAmount, tipsAmount, paymentTypes, CurrentEmployee, p_DayCloseTransactionEncountered, CurrentTransactionVersion)

                                        If Not reversedLastTransaction Then GoTo NextSale

                                        CurrentType = EvalNull(GNDItemList(0).Item("TYPE"), "0")
                                        CurrentApplyTax = EvalNull(GNDItemList(0).Item("TAXID"), "0")

                                        ' These calls take no check argument and run in this fixed
                                        ' order, all before the item rows. They rely on
                                        ' CurrentCheck, CurrentDOB, CurrentEmployee, CurrentType
                                        ' and the other fields set just above.
                                        ReplacePOSTransactionID()
                                        InsertSaleHeader()
                                        InsertOperatorShift()
                                        InsertServiceType()
                                        InsertCovers()
                                        InsertRounding()
                                        InsertRefunds()
                                        InsertTender()
                                        InsertVoids(True)
                                        InsertTax(GNDItemList)
                                        InsertDeletionsBefore()
                                        InsertGSTInvoiceNumber()
                                        InsertDeliveryInfo()
                                        InsertDriverSOS()
                                        InsertExtraControlInfoData()
                                        InsertTypeFromGNDSALE(AlohaV2.AlohaTypes.AutoGratuityByCheckNumber, "F", "G", "Tips")
                                        InsertTypeFromGNDSALE(AlohaV2.AlohaTypes.NonCollectedSurcharges, "F", "NonCollectedSurcharges", "NonCollectedSurcharges")
                                        InsertTypeFromGNDSALE(AlohaV2.AlohaTypes.CollectedSurcharges, "F", "CollectedSurcharges", "CollectedSurcharges")
                                        InsertTypeFromGNDSALE(AlohaV2.AlohaTypes.OrderModeCharges, "F", "OrderModeCharges", "OrderModeCharges")

                                        ' With QuickServiceSOS off, the order and close hour and
                                        ' minute come from the check's first GNDSALE row, and a
                                        ' missing value becomes "0". With it on, these timings are
                                        ' written in bulk by InsertQuickServiceSOS after the loop.
                                        If Not QuickServiceSOS Then
                                            Dim GNDSale_Rows() As DataRow = GNDSALE.Tables("GNDSALE").Select(String.Format("CHECK = {0}", CurrentCheck))
                                            If Not GNDSale_Rows Is Nothing AndAlso GNDSale_Rows.Length > 0 Then
                                                InsertSOS(EvalNull(GNDSale_Rows(0).Item("ORDERHOUR"), "0"), EvalNull(GNDSale_Rows(0).Item("ORDERMIN"), "0"), EvalNull(GNDSale_Rows(0).Item("CLOSEHOUR"), "0"), EvalNull(GNDSale_Rows(0).Item("CLOSEMIN"), "0"))
                                            End If
                                        End If


                                        ' These trackers are declared once per check and carry
                                        ' state from one item row to the next. Item rows must
                                        ' arrive in order, with each parent ahead of its
                                        ' sub-items.
                                        Dim lTransactionID As Long = 0
                                        Dim lComboParentItemID As Long = 0
                                        Dim lItemID As Long = 0
                                        Dim lComboScheduleID As Long = 0
                                        Dim lComboItemID As Long = 0
                                        Dim sComboItemEntryID As String = String.Empty
                                        Dim nComboItemTaxID As Integer = 0
                                        Dim bComboItemBonus As Boolean = False
                                        Dim lComboItemParentIDSub As Long = 0
                                        Dim alComboItemList As New List(Of Long)

                                        For Each GNDItem_Row As DataRow In GNDItemList

                                            ' A combo id above zero means the row belongs to a
                                            ' combo. Combo ids are reset to zero for non-combo
                                            ' rows, so such a row is not linked to the combo of
                                            ' the item before it.
                                            lComboScheduleID = GetComboId(GNDItem_Row)
                                            If lComboScheduleID > 0 Then
                                                sComboItemEntryID = EvalNull(GNDItem_Row.Item("ENTRYID"), "0")
                                                nComboItemTaxID = EvalNull(GNDItem_Row.Item("TAXID"), "0")
                                                bComboItemBonus = EvalNull(GNDItem_Row.Item("TYPE"), "0") = 1

                                                InsertComboItem(CLng(sComboItemEntryID), nComboItemTaxID, lComboItemID, lComboItemParentIDSub, bComboItemBonus, alComboItemList)
                                            Else
                                                lComboItemID = 0
                                                lComboItemParentIDSub = 0
                                            End If

                                            'if parent = 0 then parentid = 0 if subitem parentid = lTransactionID
                                            If EvalNull(GNDItem_Row.Item("PARENT"), "0") = 0 Then
                                                lComboParentItemID = 0
                                            Else
                                                lComboParentItemID = lTransactionID
                                            End If

                                            ' DoEvents pumps Windows Forms messages while items
                                            ' are inserted. This keeps the UI responsive and lets
                                            ' CancelProcess run, though the flag is only read at
                                            ' the next closed check.
                                            Application.DoEvents()

                                            InsertItem(GNDItem_Row, lComboParentItemID, lComboItemParentIDSub, lComboScheduleID, lItemID)

                                            'force a parent if parentid = 0 the next item will be a subitem
                                            If lComboParentItemID = 0 Then
                                                ' Example trace: a row with PARENT 0 is inserted
                                                ' with parent id 0 and receives item id 501, so
                                                ' lComboParentItemID and lTransactionID both become
                                                ' 501. Each following row with a non-zero PARENT is
                                                ' then inserted under 501, and lTransactionID stays
                                                ' 501 until the next top-level row.
                                                lComboParentItemID = lItemID
                                            End If
                                            If lComboParentItemID <> lTransactionID Then
                                                lTransactionID = lItemID
                                            End If
                                            'added to slow insert to ensure all FK constraints are met
                                            System.Threading.Thread.Sleep(5)
                                        Next

                                        ' Each fully written check is released on its own, not
                                        ' once for the whole file.
                                        MarkReadytoSend()
                                    Else
                                        ' The check is logged and gets no records. It is still
                                        ' stored as PrecheckTransaction.
                                        LogEvent(EventLogEntryType.Error, "Process error: DOB is empty in GNDITEM for check=[{0}]", CurrentCheck)
                                    End If
                                Else
                                    ' The default is True, so when GNDVOID has no rows for the
                                    ' check, InsertVoids(False) runs without a reversal call.
                                    ' CurrentDOB here is not refreshed; it holds whatever the
                                    ' previous check or GetStoreInfoAndCurrentDOB left. No
                                    ' employee is passed in this branch.
                                    Dim lastVoidTransactionReversed = True
                                    Dim GNDVOID_Rows() As DataRow = GNDVOID.Tables("GNDVOID").Select(String.Format("DATE = '{0}' AND CHECK = {1}", CurrentDOB, CurrentCheck))
                                    If Not GNDVOID_Rows Is Nothing AndAlso GNDVOID_Rows.Length > 0 Then
                                        ' The GNDVOID row is passed as if it were an item row. It
                                        ' must carry HOUR and MINUTE, plus SYSDATE when the item
                                        ' SYSDATE column is flagged as present.
                                        CurrentTransactionTime = GetTransactionTime(GNDVOID_Rows(0))
                                        CurrentTransactionVersion = 0
                                        Dim salesAmount As Decimal = GetSalesAmount()
                                        Dim tipsAmount As Decimal = GetTipsAmount()
                                        Dim paymentTypes = GetPaymentTypes()
                                        lastVoidTransactionReversed = SalesMainService.ReversePreviousTransactionOnTransactionTimeChange(EntityID, CurrentDOB, 0, CurrentCheck, CurrentTransactionTime, salesAmount, tipsAmount, paymentTypes, 0, p_DayCloseTransactionEncountered, CurrentTransactionVersion)
                                    End If
                                    If lastVoidTransactionReversed Then
                                        InsertVoids(False)
                                        MarkReadytoSend()
                                    End If
                                End If
' Reached both by falling through and by the GoTo after a refused reversal. Both paths record the
' check.
NextSale:
                                PrecheckTransaction = CurrentCheck 'record the last transaction processed so we don't process it twice
                            End If
                        Next 'ClosedCheck_Row (ClosedChecks)

                        ' After a day close, every existing sales header for the day is checked
                        ' against the grind data. A header whose check is missing from
                        ' ClosedChecks is reversed with zero amounts at the current time. A header
                        ' whose check is present but has no void, item or type-15 sale rows is
                        ' reversed the same way. This block is skipped when ClosedChecks is
                        ' Nothing.
                        If p_DayCloseTransactionEncountered Then
                            Dim existingMXSales As SalesList
                            existingMXSales = SalesMainService.GetRegularSalesHeaderRecords(EntityID, CurrentDOB, Nothing)
                            For Each HeaderRec As Sales In existingMXSales
                                Dim GNDSale_VoidRows() As DataRow
                                Dim GNDItem_Rows2() As DataRow
                                Dim GNDSale_Rows2() As DataRow
                                If ClosedChecks.Tables("CHECKS").Select(String.Format("CHECK = {0}", HeaderRec.POSTransactionID)).Length = 0 Then
                                    SalesMainService.ReversePreviousTransactionOnTransactionTimeChange(EntityID, CurrentDOB, 0, HeaderRec.POSTransactionID, Date.Now, 0, 0, String.Empty, 0, p_DayCloseTransactionEncountered, CurrentTransactionVersion)
                                Else
                                    GNDSale_VoidRows = GNDVOID.Tables("GNDVOID").Select(String.Format("DATE = '{0}' AND CHECK = {1}", CurrentDOB, HeaderRec.POSTransactionID))
                                    GNDItem_Rows2 = GNDITEM.Tables("GNDITEM").Select(String.Format("CHECK = {0}", HeaderRec.POSTransactionID))
                                    GNDSale_Rows2 = GNDSALE.Tables("GNDSALE").Select(String.Format("CHECK = {0} AND TYPE = {1} AND DOB = '{2}'", HeaderRec.POSTransactionID, 15, CurrentDOB))
                                    If GNDSale_VoidRows Is Nothing OrElse GNDSale_VoidRows.Length = 0 Then
                                        If GNDItem_Rows2 Is Nothing OrElse GNDItem_Rows2.Length = 0 Then
                                            If GNDSale_Rows2 Is Nothing OrElse GNDSale_Rows2.Length = 0 Then
                                                SalesMainService.ReversePreviousTransactionOnTransactionTimeChange(EntityID, CurrentDOB, 0, HeaderRec.POSTransactionID, Date.Now, 0, 0, String.Empty, 0, p_DayCloseTransactionEncountered, CurrentTransactionVersion)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If

                    End If

                    ' One deposit record is written for each GNDDEPST row, and the batch is
                    ' released once after all of them.
                    If Not GNDDEPST Is Nothing Then
                        For Each GNDDEPST_Row As DataRow In GNDDEPST.Tables("GNDDEPST").Rows
                            InsertDeposit(GNDDEPST_Row)
                        Next
                        MarkReadytoSend()
                    End If

                    If Me.QuickServiceSOS Then
                        InsertQuickServiceSOS()
                    End If

                End If

                ' Runs whenever the grind DBF loaded, even if GetMxTransactions returned False and
                ' no checks were processed.
                ProcessCashierClose()

                MarkReadytoSend()

                ' The date and check stored here are the last ones set during the run. They may
                ' still be the values from GetStoreInfoAndCurrentDOB if no check set them.
                UpdateStoreInfoDate(Me.CurrentDOB, Me.CurrentCheck)

            End If

        Catch ex As Exception
            ' A failure at any step ends the remaining steps and is logged. The Finally block
            ' closes all shared connections, and ProcessDayClose still runs afterwards.
            bSuccess = False
            LogEvent(EventLogEntryType.Error, "Process Exception: {0}", ex.ToString())
        Finally
            CloseSharedConnection(modLiveLink.ConnectionType.All)
        End Try
        ProcessDayClose()
Cancelled:
        Return bSuccess
    End Function

    ''' <summary>
    ''' Only sets the flag. Processing stops at the next closed-check row, not in the middle of a
    ''' check.
    ''' </summary>
    Public Sub CancelProcess()
        Cancel = True
    End Sub

    ''' <summary>
    ''' The statement has no WHERE clause, so every row of tbStoreInfo gets the date and check. If
    ''' the date text cannot be parsed, CDate throws and the caller's handler catches it. A failed
    ''' execute is only logged as a warning.
    ''' </summary>
    Private Sub UpdateStoreInfoDate(ByVal sCurrentDOB As String, ByVal sCurrentCheck As Long)
        Dim sErrorMessage As String = String.Empty
        If Not RENVATECGeneric_Execute("Update tbStoreInfo Set Lastdate='" & Format(CDate(sCurrentDOB).Date, "dd-MMM-yyyy") & "', LastTransaction=" & sCurrentCheck, sErrorMessage) Then
            LogEvent(sErrorMessage, EventLogEntryType.Warning, 0)
        End If
    End Sub

    ''' <summary>
    ''' Returns False for a null or empty item list. With AlohaCheckNetSalesTax on, it also returns
    ''' False when the sales amount is zero but tender payments are positive. For example, sales 0
    ''' with tender 12.50 sends the check to the void-only branch.
    ''' </summary>
    Private Function ShouldProcessTransaction(ByVal GNDITEM_RowList As DataRow()) As Boolean
        Dim transactionHasItems As Boolean = Not (GNDITEM_RowList Is Nothing) AndAlso GNDItem_RowList.Length > 0

        If transactionHasItems AndAlso LiveLinkConfiguration.AlohaCheckNetSalesTax Then
            Dim salesAmount As Double = GetSalesAmount()
            Dim tenderPayments As Double = GetTenderPayments()
            If salesAmount = 0.0 AndAlso tenderPayments > 0 Then
                Return False
            End If
        End If

        Return transactionHasItems
    End Function

    ''' <summary>
    ''' The time source is chosen in this order: the first matching tender row's SYSDATE, hour and
    ''' minute, when tender rows exist and that column is present; otherwise the given row's
    ''' SYSDATE, hour and minute; otherwise CurrentDOB with the row's hour and minute. Hour 9 and
    ''' minute 5 give a time part of 09:05.
    ''' </summary>
    Private Function GetTransactionTime(ByVal GNDItem_Row As DataRow) As String

        Dim sWhere As New System.Text.StringBuilder(256)
        sWhere.AppendFormat("DATE = '{0}' AND CHECK = {1}", CurrentDOB, CurrentCheck)

        ' A configured excluded tender type keeps those tenders from supplying the time. This can
        ' leave no rows and move the choice to the item row.
        If LiveLinkConfiguration.AlohaExcludeTenderTypeID > 0 Then
            sWhere.AppendFormat(" AND TYPE <> {0}", LiveLinkConfiguration.AlohaExcludeTenderTypeID)
        End If

        Dim GNDTNDR_Rows() As DataRow = GNDTNDR.Tables("GNDTNDR").Select(String.Format(sWhere.ToString()))

        If GNDTNDR_Rows.Length > 0 AndAlso _gndTndrSysDateColumnExists Then 'if tender exists and sysdate does exist then use it.
            Dim sBusinessDay As String = Format(CDate(GNDTNDR_Rows(0).Item("SYSDATE")), "dd-MMM-yyyy")
            Return String.Format("{0} {1:00}:{2:00}", sBusinessDay, CInt(EvalNull(GNDTNDR_Rows(0).Item("HOUR"))), CInt(EvalNull(GNDTNDR_Rows(0).Item("MINUTE"))))
        ElseIf _gndItemSysDateColumnExists Then 'else if the item sysdate column actually exists to use it.
            Dim sBusinessDay As String = Format(CDate(GNDItem_Row.Item("SYSDATE")), "dd-MMM-yyyy")
            Return String.Format("{0} {1:00}:{2:00}", sBusinessDay, CInt(EvalNull(GNDItem_Row.Item("HOUR"))), CInt(EvalNull(GNDItem_Row.Item("MINUTE"))))
        Else 'else just use the business date and item hour/min to try and get a proper time.
            Return String.Format("{0} {1:00}:{2:00}", CurrentDOB, CInt(EvalNull(GNDItem_Row.Item("HOUR"))), CInt(EvalNull(GNDItem_Row.Item("MINUTE"))))
        End If
    End Function

    ''' <summary>
    ''' Generates an event timestamp string from a sales event datarow and field information
    ''' </summary>
    ''' <param name="gndDataRow">A datarow that contains SYSDATE, HOUR and MINUTE columns (by default), although specific column names can be specified. A seconds column is only read when secondField is non-empty.</param>
    ''' <param name="businessDay">(optional) name of the column in gndDataRow that represents the business day for the event</param>
    ''' <param name="hourField">(optional) name of the column in gndDataRow that represents the hour when the event occurred</param>
    ''' <param name="minuteField">(optional) name of the column in gndDataRow that represents the minute when the event occurred</param>
    ''' <param name="secondField">(optional) name of the column in gndDataRow that represents the second when the event occurred</param>
    ''' <returns>string representation in the format "dd-MMM-yyyy HH:mm" or "dd-MMM-yyyy HH:mm:ss", or CurrentDOB when no data row is given</returns>
    Private Function GetEventTime(ByVal gndDataRow As DataRow, Optional ByVal businessDay As String = "SYSDATE", Optional ByVal hourField As String = "HOUR", Optional ByVal minuteField As String = "MINUTE", Optional ByVal secondField As String = "") As String
        ' check for a record to work with
        If gndDataRow IsNot Nothing Then
            ' Get the business day from the named column
            Dim sBusinessDay As String = Format(CDate(gndDataRow.Item(businessDay)), "dd-MMM-yyyy")

            ' Get the hour and minute from the gndDataRow
            Dim eventTime As String
            ' An empty secondField selects the shorter form. For example, hour 14, minute 7 and
            ' second 3 give 14:07:03 when a seconds column is named, and 14:07 when it is not.
            If secondField = "" Then
                eventTime = String.Format("{0} {1:00}:{2:00}", sBusinessDay, CInt(EvalNull(gndDataRow.Item(hourField))), CInt(EvalNull(gndDataRow.Item(minuteField))))
            Else
                eventTime = String.Format("{0} {1:00}:{2:00}:{3:00}", sBusinessDay, CInt(EvalNull(gndDataRow.Item(hourField))), CInt(EvalNull(gndDataRow.Item(minuteField))), CInt(EvalNull(gndDataRow.Item(secondField))))
            End If

            Return eventTime
        End If

        ' With no row, the result is CurrentDOB alone, with no time part.
        Return CurrentDOB
    End Function

End Class
