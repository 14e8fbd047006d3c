' Imports one trading day of Micros 3700 data into the local tbSalesMain store and related
' targets. Micros3700_ImportData first loads the service, order channel, surcharge and loyalty
' mappings into module fields. It then queries closed checks not yet imported, and fetches and
' processes each one. After that it runs the time and attendance, no-sale, drawer skim, cancelled
' sale, paid in/out and shift imports, each gated by configuration flags and the shared
' CancelFlag. GetTaxType builds an optional tax class lookup for check processing, and
' MicrosImport_NoSales_Data writes each no-sale transaction as a header row plus a detail row.
Imports System.Text
Imports System.Windows.Forms
Imports System.Threading
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common.modLiveLink
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.LiveLinkConfiguration
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common.PMSAttributeQuery

Namespace Micros3700

    Partial Public Module Micros

        ''' <summary>
        ''' Both date formats carry a time part, so a date-only value is written as its midnight
        ''' timestamp in every SQL literal built from them.
        ''' </summary>
        Public Const SybaseDateFormat As String = "yyyy-MM-dd HH:mm:ss"
        Public Const SybaseShortDateFormat As String = "yyyy-MM-dd HH:mm:ss"
        Private Const tbSalesMain As String = "tbSalesMain"
        Public Const SybaseCommitWork As String = "; commit work; "
        Private Const UseODBC As Boolean = True
        ''' <summary>
        ''' Prepended to every Micros table name in the generated SQL; the local tbSalesmain table
        ''' is joined without it.
        ''' </summary>
        Private Const TablePrefix As String = "micros."

        Private Const cReversal As String = "Reversal"

        ''' <summary>
        ''' Milliseconds passed to Thread.Sleep after each check or no-sale record, yielding the CPU
        ''' between records during long imports.
        ''' </summary>
        Private Const CPUSleep As Integer = 2
        Private Const _fieldSplit As String = ">><<"

        Private Const ItemRecordSubType As String = ""
        Private Const NonSalesItemRecordSubType As String = "NonSalesItem"

        Private _giftCardMapping As Dictionary(Of String, String)
        ''' <summary>
        ''' These module-level mappings and loyalty codes are shared with the check processing code;
        ''' the Prepare calls at the start of Micros3700_ImportData fill them before any check is
        ''' handled.
        ''' </summary>
        Private _combineServiceMappings As Dictionary(Of Brinofen.BusinessObjects.LiveLink.SalesServiceType, Brinofen.BusinessObjects.LiveLink.SalesServiceType)
        Private _serviceMappings As Dictionary(Of Integer, SalesServiceType)
        Private _surchargeCategoryMappings As Dictionary(Of Integer, String)
        Private _orderChannelMappings As Dictionary(Of String, Brinofen.BusinessObjects.LiveLink.SalesOrderChannel)
        Private _loyaltyCardCodes As String()

        Public LogStatus As Brinofen.LiveLink.Interface.StatusController = Nothing

        ''' <summary>
        ''' Returns True only if the closed-check query, every check and the whole run succeed
        ''' without cancellation. A failed check sets the result to False but the loop moves on to
        ''' the next check. Only ChecksProcessed and TimeRecordsProcessed are zeroed here;
        ''' NoSaleRecordsProcessed and controlInfoRecordsProcessed keep the caller's values unless
        ''' their step runs.
        ''' </summary>
        Public Function Micros3700_ImportData(ByVal TradingDate As Date,
                                                 ByVal EntityId As Integer,
                                                 ByVal MicrosGatewayVersion As String,
                                                 ByRef ChecksProcessed As Integer,
                                                 ByRef TimeRecordsProcessed As Integer, ByRef NoSaleRecordsProcessed As Integer,
                                                 ByVal MicrosUseCheckDetailTax As Boolean, ByVal RevenueCentreFilterObjNumList As String, ByRef controlInfoRecordsProcessed As Integer) As Boolean

            Dim ChecksTable As DataSet = Nothing
            Dim CheckDetails As DataSet = Nothing
            Dim result As Boolean = True
            ' processStage and processLoop are only read by the Catch block, to report where in
            ' the run an exception happened.
            Dim processStage As String = "Start"
            Dim processLoop As Integer = 0
            ' These Prepare calls sit outside the Try, so an exception in them propagates to the
            ' caller instead of being logged and turned into a False result.
            PrepareServiceTypeMappings()
            PrepareCombineServiceTypeMappings()
            PrepareOrderChannelMappings(Brinofen.POS.Common.LiveLinkConfiguration.MicrosOrderChannelMapping)
            PrepareSurchargeCategoryMappings(Brinofen.POS.Common.LiveLinkConfiguration.MicrosSurchargeCategoryMapping)
            PrepareLoyaltyCardCodes()
            Try
                ChecksProcessed = 0 ''local for each day we import (or re-import)
                TimeRecordsProcessed = 0
                Dim SQL1 As New StringBuilder

                ' Selects each distinct closed, uncancelled, non-training check that has
                ' transaction detail on the trading date, restricted by the revenue centre filter
                ' on alias C.
                SQL1.AppendFormat("select DISTINCT(C.chk_seq) from {0}chk_dtl C ", TablePrefix)
                SQL1.AppendFormat("JOIN {0}trans_dtl T ", TablePrefix)
                SQL1.Append("ON C.chk_seq = T.chk_seq ")
                SQL1.Append("WHERE (C.chk_open = 'F') ")
                ' TradingDate.Date formatted with SybaseDateFormat gives the day at 00:00:00,
                ' which is compared for equality with business_date.
                SQL1.AppendFormat("AND (T.business_date = '{0}') ", Trim(Format(TradingDate.Date, SybaseDateFormat)))

                SQL1.Append("AND (C.ob_ccs05_chk_cancelled = 'F') ")
                SQL1.Append("AND (C.training_status = 0) ")

                SQL1.Append(GetRevenueCentreFilter(RevenueCentreFilterObjNumList, "C"))


                ' We are excluding the closed checks based on the sequence no  which we
                ' inserted in console. If seq no present in tbsalesmain then we have
                ' already imported that transaction and not required to re import again
                ' Also this is being done for performance as the earlier query was taking lot
                ' of time because of the use of union clause if a the store has very large number
                ' of checks
                SQL1.Append("AND C.chk_seq NOT IN ( ")
                ' The subquery removes checks that already have a header row in tbSalesmain with
                ' Synced 0 or 1. A check that was reopened or edited is removed only while its
                ' num_dtl still equals the stored SequenceNo. For example, if the header holds
                ' SequenceNo 12 and an edit raises num_dtl to 14, the check is selected again and
                ' re-imported.
                SQL1.Append("  SELECT S.TransactionId FROM ")
                SQL1.AppendFormat("  {0}chk_dtl C ", TablePrefix)
                SQL1.AppendFormat("   JOIN {0}trans_dtl T ", TablePrefix)
                SQL1.Append("   ON C.chk_seq = T.chk_seq ")
                SQL1.Append("  JOIN tbSalesmain S ")
                SQL1.Append("  ON C.chk_seq = S.TransactionId ")
                SQL1.Append("  WHERE (S.RecordType = 'H') ")
                SQL1.Append("  AND (S.Synced IN (0, 1)) ")
                SQL1.Append("  AND (C.chk_open = 'F') ")
                SQL1.AppendFormat("  AND (T.business_date = '{0}') ", Trim(Format(TradingDate.Date, SybaseDateFormat)))

                SQL1.Append("  AND (C.ob_ccs05_chk_cancelled = 'F') ")
                SQL1.Append("  AND (C.training_status = 0) ")

                SQL1.Append("  AND ")
                SQL1.Append("  ( ")
                SQL1.Append("    ( ")
                SQL1.Append("     C.ob_chk_reopened = 'F' ")
                SQL1.Append("     AND C.ob_ccs11_chk_edited = 'F' ")
                SQL1.Append("    ) ")
                SQL1.Append("    OR ")
                SQL1.Append("    ( ")
                SQL1.Append("      ((C.ob_chk_reopened = 'T') OR (C.ob_ccs11_chk_edited = 'T')) ")
                SQL1.Append("      AND (C.num_dtl = SequenceNo) ")
                SQL1.Append("    ) ")
                SQL1.Append("  ) ")
                SQL1.Append(") ")
                SQL1.Append("ORDER BY C.chk_seq")


                processStage = "Initial query built"

                Dim errmsg As String = String.Empty

                ' On success ChecksTable holds a "ClosedChecks" table. On failure errmsg is logged
                ' with the query, and the check, time and attendance and no-sale steps are all
                ' skipped.
                If RENVATECGeneric_ListAll(True, SQL1.ToString, "ClosedChecks", ChecksTable, errmsg, True) Then
                    processStage = "Closed check query executed"
                    If ChecksTable.Tables("ClosedChecks").Rows.Count > 0 Then
                        processStage = "Closed check query returned positive row count"
                        ShowProgress("Checks processed: 0 (Trading Date: " & Format(TradingDate, "yyyy-MM-dd") & ")")
                        MarkAsError(0, 0) '' Get the previous errors from database
                    End If

                    ''Check if TaxType is enabled in configuration file
                    Dim TaxTypeList As Dictionary(Of Integer, Brinofen.BusinessObjects.LiveLink.Micros.TaxType)

                    ' TaxTypeList stays Nothing when tax types are disabled or when GetTaxType's
                    ' query fails, and it is passed to ProcessMicrosCheck in that state.
                    If Brinofen.POS.Common.LiveLinkConfiguration.MicrosTaxTypeEnabled Then
                        TaxTypeList = GetTaxType()
                    End If

                    processStage = "Start of closed check processing"
                    ' Each check is processed in two steps: GetMicrosCheckDetails fills
                    ' CheckDetails, then ProcessMicrosCheck consumes it. ChecksProcessed counts
                    ' only checks where both steps succeeded.
                    For Each row As DataRow In ChecksTable.Tables("ClosedChecks").Rows
                        processLoop += 1
                        processStage = "Getting check details"
                        If GetMicrosCheckDetails(row, CheckDetails) Then
                            processStage = "Check details complete"
                            If ProcessMicrosCheck(CheckDetails, EntityId, MicrosGatewayVersion, MicrosUseCheckDetailTax, TaxTypeList) Then
                                processStage = "Micros check processing complete"
                                ChecksProcessed += 1
                            Else
                                ' there was an error getting the check details
                                result = False
                            End If
                        Else
                            ' there was an error getting one or more of the check details
                            result = False
                        End If
                        ' Cancellation is checked after each check, so the check in progress
                        ' always finishes before the loop stops.
                        If CancelFlag Then
                            result = False
                            ShowProgress("User cancelled. Checks processed: " & ChecksProcessed.ToString)
                            Exit For
                        Else
                            ShowProgress("Checks processed: " & ChecksProcessed.ToString & " (Trading Date: " & Format(TradingDate, "yyyy-MM-dd") & ")")
                        End If
                        Thread.Sleep(CPUSleep)
                    Next

                    ''Added code for time and attendance data import from micros

                    If Not CancelFlag Then
                        ' Time and attendance and no-sale imports run only when the closed-check
                        ' query succeeded and the user has not cancelled. A no-sale import that
                        ' throws returns -1, which ends up in NoSaleRecordsProcessed.
                        TimeRecordsProcessed = MicrosImport_TA_Data(TradingDate, EntityId, RevenueCentreFilterObjNumList)
                    End If
                    If Not CancelFlag Then
                        NoSaleRecordsProcessed = MicrosImport_NoSales_Data(TradingDate, EntityId, RevenueCentreFilterObjNumList)
                    End If
                Else
                    LogEvent("Micros Import Data SQL Error (Get Closed Checks): " & errmsg & vbCrLf & vbCrLf & "Query: " & SQL1.ToString, EventLogEntryType.Error)
                    result = False
                End If

                ' The drawer skim import is outside the closed-check branch, so it still runs when
                ' that query failed, as long as the user has not cancelled.
                If Not CancelFlag Then

                    ' Download Drawer Skim data
                    If Brinofen.POS.Common.LiveLinkConfiguration.MicrosProcessDrawerSkims Then
                        controlInfoRecordsProcessed = MicrosImport_DrawerSkim_Data(TradingDate, EntityId)
                    End If

                End If

                ' The cancelled sales import is not gated by CancelFlag, and its count is only
                ' shown as progress; it does not change the result.
                If Brinofen.POS.Common.LiveLinkConfiguration.MicrosCancelledSaleEnabled Then
                    Dim cancelledSalesProcessed As Integer = MicrosImport_CancelledSales_Data(TradingDate, EntityId)
                    ShowProgress("Cancelled sales processed: " & cancelledSalesProcessed.ToString & " (Trading Date: " & Format(TradingDate, "yyyy-MM-dd") & " , Entity: " & EntityId & ")")
                End If

                ' Paid in/out and shift records are first collected into one list through the
                ' IMicros3700 interface, and are only written by the Add loop below.
                Dim dataList As New List(Of IMicros3700)

                If (Brinofen.POS.Common.LiveLinkConfiguration.MicrosPaidInOutEnabled AndAlso Not CancelFlag) Then
                    ' Two separate passes over the same detail type, one for PaidIn and one for
                    ' PaidOut tenders, both appending to dataList.
                    MicrosTransDetail.GetDetail(dataList, TradingDate, TablePrefix, RevenueCentreFilterObjNumList, MicrosTransDetail.DtlType.PaidInOut, MicrosTransDetail.TmedType.PaidIn, "F", "PaidIn")

                    MicrosTransDetail.GetDetail(dataList, TradingDate, TablePrefix, RevenueCentreFilterObjNumList, MicrosTransDetail.DtlType.PaidInOut, MicrosTransDetail.TmedType.PaidOut, "F", "PaidOut")
                End If

                If (Brinofen.POS.Common.LiveLinkConfiguration.MicrosShiftsEnabled AndAlso Not CancelFlag) Then
                    ' Earlier days are collected oldest first, then the trading date itself. For
                    ' example, with a setting of 3 the days are TradingDate-3, -2, -1 and then
                    ' TradingDate.
                    If Brinofen.POS.Common.LiveLinkConfiguration.MicrosShiftsPreviousDaysToProcess > 0 Then
                        For previousDaysCounter As Integer = Brinofen.POS.Common.LiveLinkConfiguration.MicrosShiftsPreviousDaysToProcess To 1 Step -1
                            MicrosDay.GetDays(dataList, TradingDate.AddDays(-previousDaysCounter), TablePrefix)
                        Next
                    End If
                    MicrosDay.GetDays(dataList, TradingDate, TablePrefix)
                End If

                ' Each collected record is written with the entity id. Add's outcome does not
                ' change the result, and cancellation stops the loop before the next record.
                For Each row As IMicros3700 In dataList
                    If CancelFlag Then
                        Exit For
                    End If

                    row.Add(EntityId)

                Next 'row

            Catch exMicros3700_ImportData As Exception
                LogEvent("Micros Import Data Error: " & exMicros3700_ImportData.Message & vbCrLf & vbCrLf & _
                         "Process stage: " & processStage & vbCrLf & _
                         "Process loop: " & processLoop, _
                         EventLogEntryType.Error)
                result = False
            End Try
            Return result

        End Function

        ''' <summary>
        ''' Maps each tax class sequence to a TaxType built from its row. Returns Nothing when the
        ''' query fails, so callers must allow for a missing lookup.
        ''' </summary>
        Private Function GetTaxType() As Dictionary(Of Integer, Brinofen.BusinessObjects.LiveLink.Micros.TaxType)

            Dim SQL1 As New Text.StringBuilder
            Dim errmsg As String = String.Empty
            Dim dsetTaxType As DataSet = Nothing

            SQL1.Append(" SELECT tax_class_seq as TaxClassSeq, ")
            ' Each CASE picks the lowest-numbered active tax slot of the class. For example, a
            ' class with slots 2 and 5 active gets tax rate 2's sequence, name, type and
            ' percentage. A class with no active slot gets NULL in all four columns.
            SQL1.Append(" case when tax_class_def.ob_tax_1_active = 'T' then (select tax_rate_seq from micros.tax_rate_def where tax_rate_seq = 1) ")
            SQL1.Append(" when tax_class_def.ob_tax_2_active = 'T' then (select tax_rate_seq from micros.tax_rate_def where tax_rate_seq = 2) ")
            SQL1.Append(" when tax_class_def.ob_tax_3_active = 'T' then (select tax_rate_seq from micros.tax_rate_def where tax_rate_seq = 3) ")
            SQL1.Append(" when tax_class_def.ob_tax_4_active = 'T' then (select tax_rate_seq from micros.tax_rate_def where tax_rate_seq = 4) ")
            SQL1.Append(" when tax_class_def.ob_tax_5_active = 'T' then (select tax_rate_seq from micros.tax_rate_def where tax_rate_seq = 5) ")
            SQL1.Append(" when tax_class_def.ob_tax_6_active = 'T' then (select tax_rate_seq from micros.tax_rate_def where tax_rate_seq = 6) ")
            SQL1.Append(" when tax_class_def.ob_tax_7_active = 'T' then (select tax_rate_seq from micros.tax_rate_def where tax_rate_seq = 7) ")
            SQL1.Append(" when tax_class_def.ob_tax_8_active = 'T' then (select tax_rate_seq from micros.tax_rate_def where tax_rate_seq = 8) ")
            SQL1.Append(" end TaxRateSeq, ")

            SQL1.Append(" case when tax_class_def.ob_tax_1_active = 'T' then (select name from micros.tax_rate_def where tax_rate_seq = 1) ")
            SQL1.Append(" when tax_class_def.ob_tax_2_active = 'T' then (select name from micros.tax_rate_def where tax_rate_seq = 2) ")
            SQL1.Append(" when tax_class_def.ob_tax_3_active = 'T' then (select name from micros.tax_rate_def where tax_rate_seq = 3) ")
            SQL1.Append(" when tax_class_def.ob_tax_4_active = 'T' then (select name from micros.tax_rate_def where tax_rate_seq = 4) ")
            SQL1.Append(" when tax_class_def.ob_tax_5_active = 'T' then (select name from micros.tax_rate_def where tax_rate_seq = 5) ")
            SQL1.Append(" when tax_class_def.ob_tax_6_active = 'T' then (select name from micros.tax_rate_def where tax_rate_seq = 6) ")
            SQL1.Append(" when tax_class_def.ob_tax_7_active = 'T' then (select name from micros.tax_rate_def where tax_rate_seq = 7) ")
            SQL1.Append(" when tax_class_def.ob_tax_8_active = 'T' then (select name from micros.tax_rate_def where tax_rate_seq = 8) ")
            SQL1.Append(" end TaxRateName, ")

            SQL1.Append(" case when tax_class_def.ob_tax_1_active = 'T' then (select type from micros.tax_rate_def where tax_rate_seq = 1) ")
            SQL1.Append(" when tax_class_def.ob_tax_2_active = 'T' then (select type from micros.tax_rate_def where tax_rate_seq = 2) ")
            SQL1.Append(" when tax_class_def.ob_tax_3_active = 'T' then (select type from micros.tax_rate_def where tax_rate_seq = 3) ")
            SQL1.Append(" when tax_class_def.ob_tax_4_active = 'T' then (select type from micros.tax_rate_def where tax_rate_seq = 4) ")
            SQL1.Append(" when tax_class_def.ob_tax_5_active = 'T' then (select type from micros.tax_rate_def where tax_rate_seq = 5) ")
            SQL1.Append(" when tax_class_def.ob_tax_6_active = 'T' then (select type from micros.tax_rate_def where tax_rate_seq = 6) ")
            SQL1.Append(" when tax_class_def.ob_tax_7_active = 'T' then (select type from micros.tax_rate_def where tax_rate_seq = 7) ")
            SQL1.Append(" when tax_class_def.ob_tax_8_active = 'T' then (select type from micros.tax_rate_def where tax_rate_seq = 8) ")
            SQL1.Append(" end TaxRateType, ")

            SQL1.Append(" case when tax_class_def.ob_tax_1_active = 'T' then (select percentage from micros.tax_rate_def where tax_rate_seq = 1) ")
            SQL1.Append(" when tax_class_def.ob_tax_2_active = 'T' then (select percentage from micros.tax_rate_def where tax_rate_seq = 2) ")
            SQL1.Append(" when tax_class_def.ob_tax_3_active = 'T' then (select percentage from micros.tax_rate_def where tax_rate_seq = 3) ")
            SQL1.Append(" when tax_class_def.ob_tax_4_active = 'T' then (select percentage from micros.tax_rate_def where tax_rate_seq = 4) ")
            SQL1.Append(" when tax_class_def.ob_tax_5_active = 'T' then (select percentage from micros.tax_rate_def where tax_rate_seq = 5) ")
            SQL1.Append(" when tax_class_def.ob_tax_6_active = 'T' then (select percentage from micros.tax_rate_def where tax_rate_seq = 6) ")
            SQL1.Append(" when tax_class_def.ob_tax_7_active = 'T' then (select percentage from micros.tax_rate_def where tax_rate_seq = 7) ")
            SQL1.Append(" when tax_class_def.ob_tax_8_active = 'T' then (select percentage from micros.tax_rate_def where tax_rate_seq = 8) ")
            SQL1.Append(" end TaxRatePercentage ")

            ' There is no WHERE clause, so every tax class is returned and rows without an active
            ' rate are removed in code.
            SQL1.AppendFormat(" from {0}tax_class_def", TablePrefix)

            If RENVATECGeneric_ListAll(True, SQL1.ToString(), "TaxTypes", dsetTaxType, errmsg, True) Then
                Dim _taxType As Dictionary(Of Integer, Brinofen.BusinessObjects.LiveLink.Micros.TaxType)
                _taxType = New Dictionary(Of Integer, Brinofen.BusinessObjects.LiveLink.Micros.TaxType)

                For Each dRow As DataRow In dsetTaxType.Tables("TaxTypes").Rows
                    ' The defaults 0, empty string and Long.MinValue act as "missing" markers for
                    ' the filter below, which covers NULL columns from classes with no active tax
                    ' slot.
                    Dim TaxClassSeq As Integer = RENVATEC.Utilities.MxDataUtility.TryGetValueFromRow(Of Integer)(dRow, "TaxClassSeq", 0)
                    Dim TaxRateName As String = RENVATEC.Utilities.MxDataUtility.TryGetValueFromRow(Of String)(dRow, "TaxRateName", String.Empty)
                    Dim TaxRateSeq As Long = RENVATEC.Utilities.MxDataUtility.TryGetValueFromRow(Of Long)(dRow, "TaxRateSeq", Long.MinValue)

                    ' Rows are kept only if they have a class sequence, a rate name and a rate
                    ' sequence; a class whose active rate has an empty name is also dropped.
                    If TaxClassSeq <> 0 AndAlso TaxRateName <> String.Empty AndAlso TaxRateSeq <> Long.MinValue Then
                        ' Dictionary.Add throws on a repeated TaxClassSeq. In the import run that
                        ' exception reaches Micros3700_ImportData's Catch and ends the run.
                        _taxType.Add(TaxClassSeq, New Brinofen.BusinessObjects.LiveLink.Micros.TaxType(dRow))
                    End If
                Next

                Return _taxType

            Else
                LogEvent("Micros Get TaxTypes Error: " & errmsg, EventLogEntryType.Error)
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Returns the number of no-sales fully written, 0 when the query fails (the failure is
        ''' only logged), or -1 when an exception occurs. Stops at the first record that fails to
        ''' import.
        ''' </summary>
        Public Function MicrosImport_NoSales_Data(ByVal tradingDate As Date, ByVal entityId As Integer, ByVal revenueCentreFilterObjNumList As String) As Integer

            Dim errmsg As String = String.Empty
            Dim SQL1 As New StringBuilder
            Dim noSalesData As DataSet = Nothing

            Dim result As Boolean = True
            Dim processStage As String = "Start"
            Dim processLoop As Integer = 0
            Dim recordsAdded As Integer = 0

            Try
                Dim recordsProcessed As Integer = 0

                ' The transaction sequence is negated to form TransactionId; for example,
                ' trans_seq 4521 is stored as -4521. The same negation is used in the tbSalesmain
                ' join below to find no-sales already imported.
                SQL1.Append("SELECT T.trans_seq * -1 AS TransactionId, ")
                ' RegisterId comes from the workstation object number or the drawer number,
                ' depending on configuration. The uws_def join needed for the first option is
                ' added only in that case.
                SQL1.AppendFormat("RegisterId = {0}, ", If(Brinofen.POS.Common.LiveLinkConfiguration.MicrosRegisterIdUseObjectNumber, "UWS.obj_num", "N.drwr_num"))
                ' The employee name columns are taken from configuration and inserted directly
                ' into the SELECT list.
                SQL1.AppendFormat("E.emp_seq, E.{0} first_name, E.{1} last_name, T.start_date_tm, T.business_date ", Brinofen.POS.Common.LiveLinkConfiguration.MicrosFirstNameField, Brinofen.POS.Common.LiveLinkConfiguration.MicrosLastNameField)
                SQL1.AppendFormat("FROM {0}no_sale_dtl N ", TablePrefix)
                SQL1.AppendFormat("JOIN {0}trans_dtl T ", TablePrefix)
                SQL1.Append("ON N.trans_seq = T.trans_seq ")
                If Brinofen.POS.Common.LiveLinkConfiguration.MicrosRegisterIdUseObjectNumber Then
                    SQL1.Append(" JOIN micros.uws_def UWS on T.uws_seq = UWS.uws_seq ")
                End If

                SQL1.AppendFormat("LEFT OUTER JOIN {0}emp_def E ", TablePrefix)
                SQL1.Append("ON T.trans_emp_seq = E.emp_seq ")

                ' The left join, together with the IS NULL test, keeps only no-sales with no
                ' header row yet. Unlike the check query, there is no Synced condition, so any
                ' existing header row excludes the record.
                SQL1.Append("LEFT OUTER JOIN tbSalesmain S ")
                SQL1.Append("ON T.trans_seq * -1 = S.TransactionId AND S.RecordType = 'H' ")

                SQL1.Append("WHERE S.Transactionid IS NULL ")

                ' always excludes training mode data
                SQL1.Append("AND T.training_status = 0 ")

                ' No-sales are selected by their start time, from the trading date's midnight up
                ' to but not including the next midnight, not by business_date. The business_date
                ' is still read so it can be passed on as the occupancy date.
                SQL1.AppendFormat("AND T.start_Date_tm >= '{0}' ", Trim(Format(tradingDate.Date, SybaseDateFormat)))
                SQL1.AppendFormat("AND T.start_Date_tm < '{0}' ", Trim(Format(DateAdd(DateInterval.Day, 1, tradingDate.Date), SybaseDateFormat)))

                ' The revenue centre filter is applied to the transaction alias T here, not to a
                ' check alias.
                SQL1.Append(GetRevenueCentreFilter(revenueCentreFilterObjNumList, "T"))

                processStage = "Initial query built"
                If RENVATECGeneric_ListAll(True, SQL1.ToString, "NoSales", noSalesData, errmsg, True) Then
                    processStage = "No Sales query executed"
                    If noSalesData.Tables("NoSales").Rows.Count > 0 Then
                        processStage = "No Sales query returned positive row count"
                        ShowProgress("No Sales processed: 0 (Trading Date: " & Format(tradingDate, "yyyy-MM-dd") & ")")
                        MarkAsError(0, 0)
                    End If
                    processStage = "Start of No Sales processing"
                    For Each row As DataRow In noSalesData.Tables("NoSales").Rows
                        With row
                            Dim noSalesTransactionId As Integer
                            Dim msgCount = 0
                            Dim transactionId = 0
                            ' The header row counts the no-sale as a transaction only when this
                            ' setting is on; the "C" row below always passes 1.
                            If Brinofen.POS.Common.LiveLinkConfiguration.MicrosIncrementTransactionCountForNoSale Then
                                msgCount = 1
                            End If
                            noSalesTransactionId = CInt(row.Item("TransactionId"))
                            Dim occupancyDate = MxDataUtility.TryGetValueFromRow(Of Date?)(row, "business_date", Nothing)
                            ' The "H" header row and the "NoSale" detail row share the negative
                            ' id. The value passed later as CInt(TransactionId * -1) is the
                            ' original positive trans_seq. And does not short-circuit, so the
                            ' detail row is still written even if the header row failed.
                            result = result And ImportMicrosRow("H", String.Empty, _
                                                                noSalesTransactionId, entityId, CInt(EvalNull(row.Item("RegisterId"), "0")), CDate(row.Item("start_Date_tm")), _
                                                                msgCount, 0, CInt(EvalNull(row.Item("emp_seq"), "0")), _
                                                                Trim(String.Format("{0} {1}", EvalNull(row.Item("first_name")), EvalNull(row.Item("last_name")))), _
                                                                String.Empty, 0, 0, "0", 0, CInt(row.Item("TransactionId") * -1), transactionId, occupancyDate, Nothing, Nothing, Nothing, Nothing, Nothing)
                            result = result And ImportMicrosRow("C", "NoSale", noSalesTransactionId, entityId, CInt(EvalNull(row.Item("RegisterId"), "0")), CDate(row.Item("start_Date_tm")), 1, 0, CInt(EvalNull(row.Item("emp_seq"), "0")), _
                                                                Trim(String.Format("{0} {1}", EvalNull(row.Item("first_name")), EvalNull(row.Item("last_name")))), _
                                                                String.Empty, 0, 0, "0", 0, CInt(row.Item("TransactionId") * -1), transactionId, occupancyDate, Nothing, Nothing, Nothing, Nothing, Nothing)

                            ' add to recordsAdded and update Synced in tbSalesMain upon successful commit
                            If result Then
                                recordsAdded += 1
                                ' MarkReadytoSend is called only when both rows for this no-sale
                                ' succeeded.
                                MarkReadytoSend(noSalesTransactionId)
                            End If
                            recordsProcessed += 1
                            If CancelFlag Then
                                ShowProgress("User cancelled. No Sales processed: " & recordsProcessed.ToString)
                                Exit For
                            Else
                                ShowProgress("No Sales processed: " & recordsProcessed.ToString & " (Trading Date: " & Format(tradingDate, "yyyy-MM-dd") & ")")
                            End If
                            Thread.Sleep(CPUSleep)
                        End With
                        processLoop += 1
                        ' Unlike the check loop, the first failed record ends the no-sale import,
                        ' and later no-sales wait for a future run.
                        If Not result Then
                            Exit For
                        End If
                    Next
                Else
                    ' A query failure is logged with the full SQL and leaves recordsAdded at 0, so
                    ' the caller cannot tell it apart from a day with no no-sales.
                    LogEvent("Micros Import Data SQL Error (Get No Sales): " & errmsg & vbCrLf & vbCrLf & "Query: " & SQL1.ToString, EventLogEntryType.Error)
                End If
            Catch exNoSales As Exception
                LogEvent("Micros No Sales Import Data Error: " & exNoSales.Message & vbCrLf & vbCrLf & _
                         "Process stage: " & processStage & vbCrLf & _
                         "Process loop: " & processLoop, _
                         EventLogEntryType.Error)
                ' -1 tells the caller that an exception occurred. No-sales already written and
                ' marked before the exception stay in place.
                recordsAdded = -1
            End Try

            Return recordsAdded

        End Function

    End Module

End Namespace
