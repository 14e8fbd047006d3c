' Turns one polled Micros check into imported sales records. The first row of the check table
' serves as the header. It is validated first: service-type wait windows, uws_seq, and the
' expected against actual detail count. Header-level records follow: header, counts, void and
' refund, loyalty card, covers and tax, delivery and speed of service, stored value. Each detail
' row from GetCheckDetails is then classified as an item, financial or ignored record. Modifiers,
' combo parts, voids and discounts are linked to earlier items through dictionaries that fill as
' items are created, so row order matters. Surcharge, loyalty benefits, the tax sum and zero-check
' handling come last, then the check is marked ready to send.
Option Explicit On
Imports System.Windows.Forms
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities
Imports RENVATEC.Utilities.MxDataUtility

Namespace Micros3700
Partial Public Module Micros

#Region "Check Processing"

    ''' <summary>
    ''' Returns True when the check was imported, found empty, or skipped for an invalid detail
    ''' count. Returns False when any import call fails, when the check is left for a later poll
    ''' (speed of service not ready, or uws_seq set), or when an exception is caught. dicTaxTypes is
    ''' keyed by tax_class_seq and is read only when MicrosTaxTypeEnabled is on.
    ''' </summary>
    Public Function ProcessMicrosCheck(dsCheck As DataSet,
                                       EntityId As Integer,
                                       MicrosGatewayVersion As String,
                                       MicrosUseCheckDetailTax As Boolean,
                                       dicTaxTypes As Dictionary(Of Integer, Global.Brinofen.BusinessObjects.LiveLink.Micros.TaxType)) As Boolean

        ' Declared outside the Try so both Catch blocks can pass them to MarkAsError. If a failure
        ' happens before the header is read, both are still 0.
        Dim transactionId As Integer
        Dim transactionVersion As Integer
        Dim rowLoopIndex As Integer
        Dim record_type As String = Nothing
        Dim dtl_type As String = Nothing

        ' Every import result is folded in with the non-short-circuit And. A failed import
        ' therefore does not stop later imports from running, but one False makes the whole call
        ' return False.
        Dim result As Boolean = True

        ' Starts as an empty list so the error log in the generic Catch can read alDtl.Count even
        ' when the failure comes before GetCheckDetails runs.
        Dim alDtl As New List(Of DataRow)

        ' funcName and funcCount record the stage and the row count reached, and only feed the
        ' error message in the generic Catch.
        Dim funcName As String = "Start"
        Dim funcCount As Integer = 0

        Try

            Dim drCheck As DataRow
            Dim rwCheck As MicrosRow

            ' When the first table has no rows, nothing is imported or marked, and the function
            ' returns True.
            Dim checkCount As Integer = dsCheck.Tables(0).Rows.Count
            Dim checkNumDetail As Integer
            Dim checkAdded As String = ""
            Dim checkReopened As String = ""
            Dim checkEdited As String = ""
            Dim checkInfoLineCount As Integer
            Dim taxAmount As Double = 0
            Dim clerkId As Integer
            Dim clerkName As String = String.Empty
            Dim posId As Integer
            Dim detailPollDate As Date
            Dim checkNumber As Integer = 0
            Dim businessDay As Date?
            Dim itemCount As Integer = 0
            Dim checkLoyaltyStatus As LoyaltyStatus
            Dim loyaltyBenefits As List(Of String)
            Dim microsCheck_DetailItemCount As Integer = 0
            Dim filteredDtl As Integer = 0
            Dim voidCheckNumDetail As Integer?
            Dim voidLastDetailNum As Integer?
            Dim voidCheckSeq As Integer?
            Dim voidCheckNum As Integer?
            Dim reasonSeq As Integer?
            Dim uwsSeq As Integer?
            Dim microsItemMasterID As Long?

            ' sales is keyed by (dtl_seq, trans_seq) and serves modifiers and non-item rows that
            ' name a parent_dtl_seq. itemSales and itemSalesForVoid are keyed by SequenceNo: the
            ' first links discounts via parent_dtl_id, the second links item voids to earlier
            ' items. Each dictionary keeps the first item added for a key.
            Dim sales As New Dictionary(Of CompositeKey, SalesMain)
            Dim itemSales As New Dictionary(Of Integer, SalesMain)
            Dim itemSalesForVoid As New Dictionary(Of Integer, SalesMain)

            'Insert an entry to the check
            If checkCount > 0 Then

                '   Grab header data for the check
                drCheck = dsCheck.Tables(0).Rows(0)

                '   Get a micros row
                rwCheck = New MicrosRow(drCheck)

                ' Only CheckAdded is acted on later. A value of "T" suppresses the covers and
                ' header-tax records and turns every detail row into an "X" row.
                checkAdded = EvalNull(drCheck("CheckAdded"))
                checkReopened = EvalNull(drCheck("CheckReopened"))
                checkEdited = EvalNull(drCheck("CheckEdited"))

                checkNumDetail = rwCheck.CheckNumDetail
                ' The version for every record of this import is one more than CancelPreviousCheck
                ' returns. For example, a return of 2 gives version 3. It must be computed before
                ' any import so all records share it.
                transactionVersion = CancelPreviousCheck(drCheck) + 1
                transactionId = rwCheck.TransactionId
                ' Despite the name, taxAmount holds CheckTotal. It is used as the header amount,
                ' the refund amount, the stored-value header amount, and in the zero-value check
                ' test at the end.
                taxAmount = CDbl(EvalNull(drCheck("CheckTotal")))

                ' Each void field falls back to Nothing. A check counts as a void check below only
                ' when VoidCheckNumDetail and ReasonSeq both have values.
                voidCheckNumDetail = TryGetValueFromRow(Of Integer?)(drCheck, "VoidCheckNumDetail", Nothing)
                voidLastDetailNum = TryGetValueFromRow(Of Integer?)(drCheck, "VoidLastDetailNum", Nothing)
                voidCheckSeq = TryGetValueFromRow(Of Integer?)(drCheck, "VoidCheckSeq", Nothing)
                voidCheckNum = TryGetValueFromRow(Of Integer?)(drCheck, "VoidCheckNum", Nothing)
                reasonSeq = TryGetValueFromRow(Of Integer?)(drCheck, "ReasonSeq", Nothing)
                uwsSeq = TryGetValueFromRow(Of Integer?)(drCheck, "uws_seq", Nothing)

                '-------------------------------------------------------------------------------------
                ' Get the service type and the speed of service information
                '-------------------------------------------------------------------------------------
                Dim posServiceTypeString = String.Empty
                ' Stays Nothing unless service types are enabled, the header carries
                ' PosServiceType, and speed of service or delivery detail is enabled. The delivery
                ' and speed-of-service import block later depends on this.
                Dim speedOfServiceInfo As MicrosSpeedOfServiceInfo = Nothing
                Dim posServiceType As Integer?
                If LiveLinkConfiguration.MicrosServiceTypeEnabled Then
                    posServiceType = TryGetValueFromRow(Of Integer?)(drCheck, "PosServiceType", Nothing)

                    If posServiceType.HasValue Then
                        ' The raw POS value is converted to a SalesServiceType first. The combine
                        ' step below works on that enum value, not on the raw number.
                        Dim serviceTypeValue As SalesServiceType = GetServiceType(posServiceType.Value)

                        ' Convert the service type if configured to combine service types
                        If UseCombineServiceType() Then
                            ' When a combined type exists, the original type's name is saved in
                            ' posServiceTypeString, and a separate "C" record is written for it
                            ' after the header. Without a mapping, the string stays empty and no
                            ' extra record is written.
                            Dim combineServiceType As SalesServiceType? = GetCombineServiceType(serviceTypeValue)

                            If combineServiceType.HasValue Then
                                posServiceTypeString = serviceTypeValue.ToString()
                                serviceTypeValue = combineServiceType.Value
                            End If
                        End If

                        ' The enum value, possibly already replaced by the combined type, is
                        ' stored back as an integer for GetFlagForHeader.
                        posServiceType = serviceTypeValue

                        If LiveLinkConfiguration.MicrosSpeedOfServiceEnabled OrElse LiveLinkConfiguration.MicrosGetDeliveryDetailEnabled Then
                            speedOfServiceInfo = GetSpeedOfServiceInfoForCheck(transactionId)

                            ' Minutes since the check was polled. This drives both wait windows
                            ' below.
                            Dim waitingTime As TimeSpan = Date.Now - CDate(drCheck("PollDate"))
                            Dim waitingTimeInMinutes As Double = waitingTime.TotalMinutes

                            ' While the check is younger than the window, a missing bump time
                            ' returns False before anything is imported, so the check waits for a
                            ' later pass. For example, with a window of 10 and a check polled 4
                            ' minutes ago without BumpTime, the function returns False. At 12
                            ' minutes it proceeds whether or not the bump time exists.
                            If waitingTimeInMinutes < LiveLinkConfiguration.MicrosWaitingWindowForSpeedOfServiceInfo Then
                                If speedOfServiceInfo Is Nothing OrElse Not speedOfServiceInfo.BumpTime.HasValue Then
                                    Return False
                                End If
                            End If

                            ' The same wait rule applies to delivery checks, using DeliveryTime
                            ' and its own window. It applies only when delivery detail is enabled
                            ' and the combined or converted type is Delivery.
                            If serviceTypeValue = SalesServiceType.Delivery AndAlso LiveLinkConfiguration.MicrosGetDeliveryDetailEnabled AndAlso
                               waitingTimeInMinutes < LiveLinkConfiguration.MicrosWaitingWindowForDeliveryInfo Then
                                If speedOfServiceInfo Is Nothing OrElse Not speedOfServiceInfo.DeliveryTime.HasValue Then
                                    Return False
                                End If
                            End If
                        End If

                    End If
                End If

                ' The channel stays Nothing when the feature is off or the column is empty.
                ' Otherwise MapOrderChannel translates it before it feeds the header flag.
                Dim orderChannel As Integer? = Nothing

                If LiveLinkConfiguration.MicrosOrderChannelEnabled Then

                    orderChannel = TryGetValueFromRow(Of Integer?)(drCheck, "PosOrderChannel", Nothing)

                    If orderChannel.HasValue Then
                        orderChannel = MapOrderChannel(orderChannel.Value)
                    End If

                End If

                Try
                    ' The count of info lines is subtracted from CheckNumDetail below to get the
                    ' expected detail count, and is also passed to GetCheckDetails.
                    checkInfoLineCount = CType(drCheck("num_chk_info_lines"), Integer) 'Number of info lines is stored here.  1 line = 5 info rows.
                Catch ex As Exception
                    checkInfoLineCount = 0
                    modLiveLink.LogEvent("ProcessMicrosCheck Warning: num_check_info_lines not found - upgrade spObleTia_GetCheck stored procedure", EventLogEntryType.Warning, 0)
                End Try

                ' An empty card number suppresses the LoyaltyCardNumber record. It is still passed
                ' to the header, to each item's loyalty processing, and to loyalty benefits.
                Dim cardNumber As String = rwCheck.CardNumber

                ' Info line two of the header is read as the geography code that decides the
                ' loyalty status carried on the header and count records.
                Dim geographyCodeText As String = EvalNull(drCheck("line_02"))

                checkLoyaltyStatus = GetLoyaltyStatus(geographyCodeText)

                ' Read from the header now but applied only after all detail rows have been
                ' imported.
                loyaltyBenefits = GetLoyaltyBenefit(drCheck)

                Dim isMicrosCheck_DetailCountInvalid As Boolean = False
                Dim allowDuplicatedCheck_DetailCount As Boolean = False

                ' Any exception while comparing counts is logged and the check is treated as
                ' valid, so processing continues. allowDuplicatedCheck_DetailCount keeps whatever
                ' value it had reached. When sequence validation is on, a non-null uws_seq returns
                ' False before any import.
                Try
                    'UWS_SEQ must be NULL for processing to continue
                    If LiveLinkConfiguration.MicrosSequenceValidationEnabled AndAlso uwsSeq.HasValue Then
                        modLiveLink.LogEvent(EventLogEntryType.Warning, "ProcessMicrosCheck Warning: UWS_SEQ is not NULL for check # {0}. Skipping check", transactionId, microsCheck_DetailItemCount, filteredDtl)
                        Return False
                    End If

                    ' obtain filtered details count
                    Dim arrFilteredDtls As DataRow() = dsCheck.Tables(0).Select("dtl_index<=0")
                    If arrFilteredDtls IsNot Nothing Then
                        filteredDtl = arrFilteredDtls.Length
                    End If

                    ' calculates current expected item+noitem records
                    microsCheck_DetailItemCount = checkNumDetail - checkInfoLineCount

                    ' compares actual dtl rows with expected
                    If microsCheck_DetailItemCount <> filteredDtl Then
                        ' On a void check a mismatch can be cleared. If the highest SequenceNo
                        ' among all rows reaches VoidLastDetailNum (for example, 15 against 15),
                        ' the count is accepted. When VoidLastDetailNum is null, the comparison is
                        ' Nothing, If treats it as false, and the "could be a partial sale" branch
                        ' logs.
                        isMicrosCheck_DetailCountInvalid = True
                        If voidCheckNumDetail.HasValue Then
                            modLiveLink.LogEvent(EventLogEntryType.Warning, "ProcessMicrosCheck Warning: Possible invalid detail count for a void check # {0}. Expected: {1} Actual: {2}. ", transactionId, microsCheck_DetailItemCount, filteredDtl)

                            Dim maxSeqNo = 0
                            For Each dr As DataRow In dsCheck.Tables(0).Rows
                                Dim seqNo As Integer = TryGetValueFromRow(Of Integer)(dr, "SequenceNo", 0)
                                If seqNo > maxSeqNo Then
                                    maxSeqNo = seqNo
                                End If
                            Next

                            Dim isPartOfOriginalCheck As Boolean? = If(voidLastDetailNum.HasValue, maxSeqNo >= voidLastDetailNum, Nothing)

                            If isPartOfOriginalCheck Then
                                modLiveLink.LogEvent(EventLogEntryType.Warning, "ProcessMicrosCheck Warning: Original check detail matches expected in void # {0}. The last sequenceNo ({1}) also matches indicating it should not be a partial sale.", transactionId, maxSeqNo)
                                isMicrosCheck_DetailCountInvalid = False
                            Else
                                modLiveLink.LogEvent(EventLogEntryType.Warning, "ProcessMicrosCheck Warning: Original check detail matches expected in void # {0}. The last sequenceNo ({1}) does not match indicating it could be a partial sale.", transactionId, maxSeqNo)
                            End If
                        End If

                        ' allow the check when the actual count is exactly double the expected count
                        If filteredDtl = microsCheck_DetailItemCount * 2 Then
                            ' Exactly double the expected count is flagged separately. For
                            ' example, expected 10 and actual 20 sets it, while 19 or 21 does not.
                            ' It only matters when the duplicate-count configuration is also on.
                            allowDuplicatedCheck_DetailCount = True
                        End If

                    End If

                Catch ex As Exception
                    isMicrosCheck_DetailCountInvalid = False
                    modLiveLink.LogEvent(EventLogEntryType.Error, "ProcessMicrosCheck Error: Failed to compare expected detail count with actual detail count. Row count ({0}). Exception: {1}", dsCheck.Tables(0).Rows.Count, ex.ToString)
                End Try

                ' When verification is on and the count is invalid, the check is skipped unless
                ' both MicrosAllowDuplicateDetailCount and the exact-double case hold. A skip
                ' returns True with nothing imported or marked. When verification is off, an
                ' invalid check continues and receives an InvalidDetailCount record.
                If LiveLinkConfiguration.MicrosVerifyDetailCount AndAlso isMicrosCheck_DetailCountInvalid Then
                    If Not LiveLinkConfiguration.MicrosAllowDuplicateDetailCount OrElse Not allowDuplicatedCheck_DetailCount Then

                        modLiveLink.LogEvent(EventLogEntryType.Warning, "ProcessMicrosCheck Warning: Invalid detail count for check # {0}. Expected: {1} Actual: {2}. Skipping check", transactionId, microsCheck_DetailItemCount, filteredDtl)
                        Return True

                    Else
                        modLiveLink.LogEvent(EventLogEntryType.Warning, "ProcessMicrosCheck Warning: Invalid detail count for check # {0}. Expected: {1} Actual: {2}. Allowing duplicated check (configuration enabled)", transactionId, microsCheck_DetailItemCount, filteredDtl)
                    End If

                End If


                '---------------------------------------  Header Record ----------------------------------------------- 

                funcName = "Inserting Header"

                ' businessDay and clerkId start from the header here. Both are overwritten by each
                ' detail row in the loop below.
                businessDay = rwCheck.BusinessDay
                clerkId = rwCheck.ClerkId
                ' Combines the converted service type and the mapped order channel. Either can be
                ' Nothing.
                Dim headerFlag As Long? = GetFlagForHeader(posServiceType, orderChannel)

                ' The header record uses the gateway version as its sub type and CheckTotal as its
                ' amount. transactionVersion is passed in two argument positions.
                result = result And ImportMicrosRow("H", MicrosGatewayVersion,
                                                    transactionId,
                                                    EntityId,
                                                    CInt(EvalNull(drCheck("RegisterId"), 0)),
                                                    CDate(drCheck("PollDate")),
                                                    1,
                                                    taxAmount,
                                                    clerkId,
                                                    EvalNull(drCheck("ClerkName")),
                                                    EvalNull(drCheck("AmountDueTotal"), 0),
                                                    transactionVersion,
                                                    checkLoyaltyStatus,
                                                    EvalNull(drCheck("RevenueCentre"), ""),
                                                    checkNumDetail,
                                                    CInt(EvalNull(drCheck("CheckNumber"))),
                                                    transactionVersion,
                                                    businessDay,
                                                    Nothing,
                                                    Nothing,
                                                    cardNumber,
                                                    Nothing,
                                                    headerFlag)

                ' Import the original POS service type when it was combined into another service type
                If Not String.IsNullOrEmpty(posServiceTypeString) Then

                    ' Written only when the service type was combined. It records the original
                    ' type's name with a count of 1 and an amount of 0, under the same header
                    ' flag.
                    result = result And
                                ImportMicrosRow("C", posServiceTypeString,
                                                transactionId,
                                                EntityId,
                                                CInt(EvalNull(drCheck("RegisterId"), 0)),
                                                CDate(drCheck("PollDate")),
                                                1,
                                                0,
                                                clerkId,
                                                EvalNull(drCheck("ClerkName")),
                                                "0",
                                                transactionVersion,
                                                checkLoyaltyStatus,
                                                "",
                                                checkNumDetail,
                                                CInt(EvalNull(drCheck("CheckNumber"))),
                                                transactionVersion,
                                                businessDay,
                                                Nothing,
                                                Nothing,
                                                cardNumber,
                                                Nothing,
                                                headerFlag)

                End If


                '--------------------------------------- Header Counts --------------------------------------------- 

                '   There are two pollcounts...either there is an invalid DetailCount pollcount,
                '   or a valid one
                If isMicrosCheck_DetailCountInvalid Then

                    ' Exactly one count record is written per check. Both variants carry the
                    ' expected count, the actual dtl_index count and the total row count of the
                    ' table. Only the sub type differs.
                    result = result And
                                ImportMicrosRow("C", "InvalidDetailCount",
                                                transactionId,
                                                EntityId,
                                                CInt(EvalNull(drCheck("RegisterId"))),
                                                CDate(drCheck("PollDate")),
                                                microsCheck_DetailItemCount,
                                                filteredDtl,
                                                clerkId,
                                                EvalNull(drCheck("ClerkName")),
                                                EvalNull(drCheck("AmountDueTotal"), 0),
                                                dsCheck.Tables(0).Rows.Count,
                                                0,
                                                EvalNull(drCheck("RevenueCentre"), ""),
                                                checkNumDetail,
                                                CInt(EvalNull(drCheck("CheckNumber"))),
                                                transactionVersion,
                                                businessDay,
                                                Nothing,
                                                Nothing,
                                                Nothing,
                                                Nothing,
                                                Nothing)

                Else

                    result = result And
                        ImportMicrosRow("C", "DetailCount",
                                        transactionId,
                                        EntityId,
                                        CInt(EvalNull(drCheck("RegisterId"))),
                                        CDate(drCheck("PollDate")),
                                        microsCheck_DetailItemCount,
                                        filteredDtl,
                                        clerkId,
                                        EvalNull(drCheck("ClerkName")),
                                        EvalNull(drCheck("AmountDueTotal"), 0),
                                        dsCheck.Tables(0).Rows.Count,
                                        0,
                                        EvalNull(drCheck("RevenueCentre"), ""),
                                        checkNumDetail,
                                        CInt(EvalNull(drCheck("CheckNumber"))),
                                        transactionVersion,
                                        businessDay,
                                        Nothing,
                                        Nothing,
                                        Nothing,
                                        Nothing,
                                        Nothing)

                End If

                '----------------------------- VOID Count --------------------------------------------------

                '   Writes the original check sequence and number for a void check

                If voidCheckNumDetail.HasValue AndAlso reasonSeq.HasValue Then
                    ' Precondition: with VoidCheckNumDetail and ReasonSeq present, VoidCheckSeq
                    ' and VoidCheckNum must also be non-null. A null .Value throws, and the
                    ' generic Catch marks the check as an error. The Refund record then repeats
                    ' CheckTotal against the voided check's number.
                    result = result And
                    ImportMicrosRow("C", "VoidCheckNumber",
                                    transactionId,
                                    EntityId,
                                    CInt(EvalNull(drCheck("RegisterId"))),
                                    CDate(drCheck("PollDate")),
                                    voidCheckSeq.Value,
                                    voidCheckNum.Value,
                                    clerkId,
                                    EvalNull(drCheck("ClerkName")),
                                    EvalNull(drCheck("AmountDueTotal"), 0),
                                    dsCheck.Tables(0).Rows.Count,
                                    0,
                                    EvalNull(drCheck("RevenueCentre"), ""),
                                    checkNumDetail,
                                    CInt(EvalNull(drCheck("CheckNumber"))),
                                    transactionVersion,
                                    businessDay,
                                    Nothing,
                                    Nothing,
                                    Nothing,
                                    Nothing,
                                    Nothing)

                    ' Import a refund record showing the check total of the voided check
                    result = result And
                        ImportMicrosRow("C", "Refund",
                                        transactionId,
                                        EntityId,
                                        CInt(EvalNull(drCheck("RegisterId"))),
                                        CDate(drCheck("PollDate")),
                                        1,
                                        taxAmount,
                                        clerkId,
                                        EvalNull(drCheck("ClerkName")),
                                        "",
                                        voidCheckNum.Value,
                                        0,
                                        EvalNull(drCheck("RevenueCentre"), ""),
                                        checkNumDetail,
                                        CInt(EvalNull(drCheck("CheckNumber"))),
                                        transactionVersion,
                                        businessDay,
                                        Nothing,
                                        Nothing,
                                        Nothing,
                                        Nothing,
                                        Nothing)
                End If


                '------------------------------ Card Number ------------------------------------------------

                ' Write the Loyalty card number to the header
                If Not String.IsNullOrEmpty(cardNumber) Then
                    ' Uses the named-parameter form, with values taken from the MicrosRow header
                    ' wrapper rather than the raw row. Its return value is not folded into result.
                    ImportMicrosRow(New SalesMainParameters() With {
                        .RecordType = "C",
                        .RecordSubType = "LoyaltyCardNumber",
                        .TransactionId = rwCheck.TransactionId,
                        .EntityId = EntityId,
                        .RegisterId = rwCheck.RegisterId,
                        .PollDate = rwCheck.PollDate,
                        .PollCount = 1,
                        .PollAmount = 0,
                        .ClerkId = rwCheck.ClerkId,
                        .ClerkName = rwCheck.ClerkName,
                        .PluCode = cardNumber,
                        .PluCodeId = 0,
                        .ApplyTax = 0,
                        .PriceLevel = rwCheck.RevenueCentre,
                        .SequenceNo = rwCheck.CheckNumDetail,
                        .MicrosId = rwCheck.CheckNumber,
                        .TransactionVersion = transactionVersion,
                        .BusinessDay = businessDay, .ItemDiscount = Nothing, .ParentId = Nothing, .CustomerId = Nothing, .ItemTax = Nothing, .Flag = Nothing})
                End If

                '------------------------- Pollcount F - number of covers -----------------------------------

                If checkAdded <> "T" Then
                    ' Covers use CoverCount as the count and CheckTotal as the amount. Both this
                    ' record and the header tax below are skipped for added checks.
                    result = result And
                    ImportMicrosRow("F", "C",
                                    transactionId,
                                    EntityId,
                                    CInt(EvalNull(drCheck("RegisterId"))),
                                    CDate(drCheck("PollDate")),
                                    CDbl(EvalNull(drCheck("CoverCount"))),
                                    CDbl(EvalNull(drCheck("CheckTotal"))),
                                    clerkId,
                                    EvalNull(drCheck("ClerkName")),
                                    "",
                                    0,
                                    0,
                                    "",
                                    0,
                                    CInt(EvalNull(drCheck("CheckNumber"))),
                                    transactionVersion,
                                    businessDay,
                                    Nothing,
                                    Nothing,
                                    Nothing,
                                    Nothing,
                                    Nothing)

                    ' Only a non-zero tax_ttl from the header produces an F/T record. This is
                    ' separate from the "Item sum" tax record built from the detail rows at the
                    ' end.
                    If MicrosUseCheckDetailTax Then
                        ' The header tax record is labelled "from Check Detail" to tell it apart
                        ' from the later "Item sum" tax record.
                        If drCheck("tax_ttl") <> 0 Then
                            result = result And
                            ImportMicrosRow("F", "T",
                                            transactionId,
                                            EntityId,
                                            CInt(EvalNull(drCheck("RegisterId"))),
                                            CDate(drCheck("PollDate")),
                                            0,
                                            CDbl(drCheck("tax_ttl")),
                                            clerkId,
                                            EvalNull(drCheck("ClerkName")),
                                            "from Check Detail",
                                            0,
                                            0,
                                            "",
                                            0,
                                            CInt(EvalNull(drCheck("CheckNumber"))),
                                            transactionVersion,
                                            businessDay,
                                            Nothing,
                                            Nothing,
                                            Nothing,
                                            Nothing,
                                            Nothing)
                        End If
                    End If
                End If

                '----------- Import the delivery time and the speed of service event times
                If speedOfServiceInfo IsNot Nothing Then

                    ' Requires DeliveryTime. The promise time is optional and becomes an empty
                    ' string after the field separator when missing. Both times are formatted as
                    ' yyyy-MM-dd HH:mm:ss so they can be parsed back.
                    If LiveLinkConfiguration.MicrosGetDeliveryDetailEnabled Then
                        If speedOfServiceInfo.DeliveryTime.HasValue Then
                            Dim pluCodeComments As String = EvalNull(drCheck("line_06"))

                            ' Formats the delivery time as text because the DELIVERYGRID record
                            ' carries it in a string field rather than as a date.
                            Dim deliveryTime As String = Format(speedOfServiceInfo.DeliveryTime.Value, "yyyy-MM-dd HH:mm:ss")
                            Dim promisedTime As String = ""

                            If speedOfServiceInfo.PromiseTime.HasValue Then
                                promisedTime = Format(speedOfServiceInfo.PromiseTime.Value, "yyyy-MM-dd HH:mm:ss")
                            End If

                            ' The dispatch count, dispatch id, driver clerk, the comment from info
                            ' line six and the delivery duration all come from speedOfServiceInfo.
                            ' The header's clerk and amount fill the usual fields.
                            result = result And
                            ImportMicrosRow("DELIVERYGRID",
                                            "DELIVERYGRID",
                                            transactionId,
                                            EntityId,
                                            CInt(EvalNull(drCheck("RegisterId"), 0)),
                                            CDate(drCheck("PollDate")),
                                            speedOfServiceInfo.NumberOfOrdersDispatched,
                                            taxAmount,
                                            clerkId,
                                            EvalNull(drCheck("ClerkName")),
                                            String.Concat(deliveryTime, _fieldSplit, promisedTime),
                                            speedOfServiceInfo.DispatchId,
                                            0,
                                            speedOfServiceInfo.ClerkId,
                                            checkNumDetail,
                                            CInt(EvalNull(drCheck("CheckNumber"))),
                                            transactionVersion,
                                            businessDay,
                                            Nothing,
                                            Nothing,
                                            pluCodeComments,
                                            Nothing,
                                            speedOfServiceInfo.DeliveryDuration)
                        End If
                    End If

                    '   Import the speed of service event times
                    If LiveLinkConfiguration.MicrosSpeedOfServiceEnabled Then
                        ' Walks every value of SpeedOfServiceEvents and writes one "S" record per
                        ' event that has a time. The enum member name is the sub type and the
                        ' formatted time is the text. Events without a time are skipped.
                        For Each speedOfServiceEvent As SpeedOfServiceEvents In [Enum].GetValues(GetType(SpeedOfServiceEvents))
                            Dim eventTime As Date? = GetSpeedOfServiceEventTime(speedOfServiceInfo, speedOfServiceEvent)

                            If eventTime.HasValue Then
                                result = result And
                                         ImportMicrosRow("S",
                                                         speedOfServiceEvent.ToString(),
                                                         transactionId,
                                                         EntityId,
                                                         CInt(EvalNull(drCheck("RegisterId"))),
                                                         CDate(drCheck("PollDate")),
                                                         1,
                                                         0,
                                                         clerkId,
                                                         EvalNull(drCheck("ClerkName")),
                                                         Format(eventTime.Value, "yyyy-MM-dd HH:mm:ss"),
                                                         0,
                                                         0,
                                                         Nothing,
                                                         0,
                                                         CInt(EvalNull(drCheck("CheckNumber"))),
                                                         transactionVersion,
                                                         businessDay,
                                                         Nothing,
                                                         Nothing,
                                                         Nothing,
                                                         Nothing,
                                                         Nothing)
                            End If
                        Next
                    End If

                End If

                ' When the lookup returns rows, each becomes a STOREDVALUE record with its
                ' Activity as the sub type. When it returns none, a single header record is
                ' written instead so pollcounts stay consistent.
                If LiveLinkConfiguration.MicrosStoredValueValidationEnabled Then

                    Dim importStoredValueHeader As Boolean = True
                    Dim dsRefDtls As DataSet = Nothing

                    ' GetSVRefDetails fills dsRefDtls by reference. The Boolean result and the
                    ' table and row checks must all pass before any detail is used.
                    If GetSVRefDetails(transactionId, dsRefDtls) AndAlso dsRefDtls IsNot Nothing AndAlso dsRefDtls.Tables.Count > 0 AndAlso dsRefDtls.Tables(0).Rows.Count > 0 Then

                        importStoredValueHeader = False

                        For Each dtlRow As DataRow In dsRefDtls.Tables(0).Rows

                            Dim checkNum As Integer = TryGetValueFromRow(Of Integer)(dtlRow, "Chk_Num", 0)
                            Dim actAuthCode As String = TryGetValueFromRow(Of String)(dtlRow, "Auth_Code", String.Empty)
                            Dim aCardNum As String = TryGetValueFromRow(Of String)(dtlRow, "CN_Clear", String.Empty)
                            Dim exRate As Decimal? = TryGetValueFromRow(Of Decimal?)(dtlRow, "Ex_Rate", Nothing)
                            Dim currency As String = TryGetValueFromRow(Of String)(dtlRow, "Currency", String.Empty)
                            Dim balance As Double? = TryGetValueFromRow(Of Double?)(dtlRow, "Balance", Nothing)
                            Dim extAuthCode As Integer = TryGetValueFromRow(Of Integer)(dtlRow, "Ext_Auth_Code", 0)
                            Dim activity As String = TryGetValueFromRow(Of String)(dtlRow, "Activity", String.Empty)
                            Dim offlineFlag As Integer? = TryGetValueFromRow(Of Integer?)(dtlRow, "OfflineFlag", Nothing)
                            Dim svAmount As Double? = TryGetValueFromRow(Of Double?)(dtlRow, "Amount", Nothing)

                            ' For void checks the sequence is the voided check's number, otherwise
                            ' the Chk_Num from the stored-value row.
                            Dim sequence As Long? = If(voidCheckNumDetail.HasValue AndAlso reasonSeq.HasValue, voidCheckNum, checkNum)

                            ' OfflineFlag and Amount are read with .Value, so a stored-value row
                            ' with either column null throws and the whole check is marked as an
                            ' error.
                            result = result And
                                ImportMicrosRow("STOREDVALUE",
                                                activity,
                                                transactionId,
                                                EntityId,
                                                CInt(EvalNull(drCheck("RegisterId"))),
                                                CDate(drCheck("PollDate")),
                                                offlineFlag.Value,
                                                svAmount.Value,
                                                clerkId,
                                                EvalNull(drCheck("ClerkName")),
                                                currency,
                                                extAuthCode,
                                                0,
                                                actAuthCode,
                                                0,
                                                CInt(EvalNull(drCheck("CheckNumber"))),
                                                transactionVersion,
                                                businessDay,
                                                exRate,
                                                sequence,
                                                aCardNum,
                                                balance,
                                                Nothing)

                        Next

                    End If

                    'When no stored value transaction is found, a stored value header is still imported to preserve pollcounts.
                    If importStoredValueHeader Then

                        ' VoidActivity or NoActivity, using the same void test as elsewhere. The
                        ' voided check's number is passed only for void checks.
                        Dim currActivity As String = If(voidCheckNumDetail.HasValue AndAlso reasonSeq.HasValue, "VoidActivity", "NoActivity")

                        result = result And
                            ImportMicrosRow("STOREDVALUE",
                                            currActivity,
                                            transactionId,
                                            EntityId,
                                            CInt(EvalNull(drCheck("RegisterId"))),
                                            CDate(drCheck("PollDate")),
                                            1,
                                            taxAmount,
                                            clerkId,
                                            EvalNull(drCheck("ClerkName")),
                                            String.Empty,
                                            0,
                                            0,
                                            String.Empty,
                                            0,
                                            CInt(EvalNull(drCheck("CheckNumber"))),
                                            transactionVersion,
                                            businessDay,
                                            Nothing,
                                            If(voidCheckNumDetail.HasValue AndAlso reasonSeq.HasValue, voidCheckNum, Nothing),
                                            cardNumber,
                                            Nothing,
                                            Nothing)

                    End If
                End If


                '----------------------------- get Detail ------------------------------------------- 

                drCheck = Nothing

                ' The header row reference was dropped just above. Code after this point reads
                ' header data only through rwCheck.
                funcName = "Analysing Micros detail"

                ' Detail rows come back as a list filtered with the info line count. A
                ' MicrosGetChecksDetailsException from here is handled by the first Catch, which
                ' logs only its message.
                alDtl = GetCheckDetails(dsCheck, transactionId, checkInfoLineCount)

                funcName = "Completing Micros detail analysis"

                funcCount = 0

                ' For an added check every detail row is relabelled in place before the loop. For
                ' example, record type "I" with detail type "M" becomes dtl_type "CheckAdded-R:I
                ' D:M" and record type "X". The loop then imports each such row as an "X" row with
                ' that text as its activity.
                If checkAdded = "T" Then
                    For Each drDtl As DataRow In alDtl
                        drDtl("dtl_type") = "CheckAdded-R:" & drDtl("record_type") & " D:" & drDtl("dtl_type")
                        drDtl("record_type") = "X"
                        funcCount += 1
                    Next
                End If

                ' Sums tax from menu items and from discount rows, plus any surcharge tax. A
                ' non-zero total is imported once as an "Item sum" F/T record after the loop.
                Dim checkTaxTotal As Double = 0

                funcName = "Inserting detail records"

                funcCount = 0

                ' A pending modifier-prefix row carried between loop iterations. Key, text, price,
                ' tax and count are held until an item with a matching price level absorbs them,
                ' then cleared.
                Dim receiptTtlKey As String = String.Empty
                Dim receiptTtlText As String = String.Empty
                Dim receiptTtlPrice As Double = 0.0
                Dim receiptTtlTax As Double = 0.0
                Dim receiptTtlCount As Double? = Nothing
                ' Only used to decide whether an item is the sale of a gift card.
                Dim rev_cntr As Integer = -1

                ' Row order matters. Parents, combo masters and earlier items must be processed
                ' before the rows that refer to them through the dictionaries and
                ' microsItemMasterID.
                For Each drDtl As DataRow In alDtl

                    ' Keeps the Windows Forms message loop responsive while a long check is
                    ' processed.
                    Application.DoEvents()

                    '   Extract all needed information from the detail row
                    record_type = EvalNull(drDtl("record_type"))
                    dtl_type = EvalNull(drDtl("dtl_type"))
                    Dim serviceType As String = EvalNull(drDtl("ServiceType"))
                    Dim voidFlag As String = EvalNull(drDtl("VoidFlag"))
                    Dim chk_num_dtl As Integer = CInt(drDtl("SequenceNo"))
                    ' A missing or unusable revenue centre becomes -1.
                    rev_cntr = IntegerValue(drDtl("RevenueCentre"), -1)
                    Dim fdType As String = "X"
                    Dim fdActivity As String = ""

                    posId = CInt(EvalNull(drDtl("RegisterId")))

                    detailPollDate = CDate(drDtl("PollDate"))
                    Dim detailPollCount As Double = CDbl(EvalNull(drDtl("PollCount")))
                    Dim detailPollAmount As Double = CDbl(EvalNull(drDtl("PollAmount")))
                    Dim detailTax As Double = CDbl(EvalNull(drDtl("Tax")))

                    ' The clerk, register, poll date and check number from the last detail row are
                    ' still in these variables after the loop. They feed the loyalty benefit and
                    ' item sum records. For an empty detail list, posId and checkNumber stay 0 and
                    ' the clerk stays the header's.
                    If LiveLinkConfiguration.MicrosAlternateClerkID Then
                        clerkId = CInt(EvalNull(drDtl("ClerkId2")))
                    Else
                        clerkId = CInt(EvalNull(drDtl("ClerkId")))
                    End If
                    clerkName = EvalNull(drDtl("ClerkName"))
                    Dim rcType As String = EvalNull(drDtl("PLUCode"))
                    ' An empty PLUCodeId becomes -1.
                    Dim ctr_ID As Integer = CInt(EvalNull(drDtl("PLUCodeId"), -1))
                    Dim applyTax As Integer = CInt(EvalNull(drDtl("ApplyTax")))
                    Dim priceLevel As String = EvalNull(drDtl("PriceLevel"))
                    ' Defaults for the item's tax fields. The tax type lookup may replace them,
                    ' but they go only to ImportMicrosItem. Void and non-item records use applyTax
                    ' and priceLevel as read.
                    Dim txSubType As String = priceLevel
                    Dim txRef As Integer = applyTax

                    ' Overwritten per row, so after the loop checkNumber holds the last row's
                    ' value.
                    checkNumber = CInt(EvalNull(drDtl("CheckNumber")))
                    Dim comboMealNumber As Integer = IntegerValue(drDtl("ComboMealNumber"), 0)
                    Dim comboGroupSeq As Integer = IntegerValue(drDtl("ComboGroupSeq"), 0)
                    Dim modifierDetailSeq As Integer? = IntegerValue(drDtl("ModifierDetailSeq"), 0)
                    Dim modifierParentDetailSeq As Integer? = IntegerValue(drDtl("ModifierParentDetailSeq"), 0)

                    Dim dtl_seq As Integer = TryGetValueFromRow(Of Integer)(drDtl, "dtl_seq", 0)
                    Dim parent_dtl_seq As Integer = TryGetValueFromRow(Of Integer)(drDtl, "parent_dtl_seq", 0)
                    Dim parent_dtl_id As Integer = TryGetValueFromRow(Of Integer)(drDtl, "parent_dtl_id", 0)

                    ' Overwrites the header's business day per row and becomes Nothing if the row
                    ' lacks one. The value left by the last row is used by the records written
                    ' after the loop.
                    businessDay = TryGetValueFromRow(Of Date?)(drDtl, "BusinessDay", Nothing)
                    Dim itemDiscount As Decimal? = TryGetValueFromRow(Of Decimal?)(drDtl, "ItemDiscount", Nothing)
                    Dim itemDiscountTax As Decimal? = TryGetValueFromRow(Of Decimal?)(drDtl, "ItemDiscountTax", Nothing)
                    Dim modifierPrefixOverrideLevel As String = TryGetValueFromRow(Of String)(drDtl, "ModifierPrefixOverrideLevel", String.Empty)
                    Dim transactionSequence As Integer = TryGetValueFromRow(Of Integer)(drDtl, "trans_seq", 0)

                    Dim dtl_row_seq_no As Integer
                    ' The sequence stored on each record is SequenceNo when transaction discounts
                    ' are applied to items, so it matches the itemSales keys. Otherwise it is
                    ' dtl_seq.
                    If LiveLinkConfiguration.MicrosApplyTransactionDiscountToItems Then
                        dtl_row_seq_no = chk_num_dtl
                    Else
                        dtl_row_seq_no = dtl_seq
                    End If

                    ' createItem becomes False only for a modifier prefix row that is being held
                    ' for the next item.
                    Dim RecordAsVoid As Boolean = False
                    Dim createItem As Boolean = True

                    Dim salesMainItemUpdate As Long? = Nothing

                    ' Rows relabelled "X" (added checks) keep fdType "X" and carry their
                    ' relabelled detail type as activity.
                    If record_type = "X" Then

                        fdActivity = dtl_type

                    Else

                        ' Maps each detail type to an import type. "I" is an item, "F" a financial
                        ' record, "X" a row kept only for reference. Unknown types become "X" with
                        ' an "Err:" activity and a logged warning, so the check still imports.
                        Select Case dtl_type

                            Case "M"

                                ' Any non-empty VoidFlag causes a negating reversal record after
                                ' the item is created. The flag value becomes the reversal's
                                ' activity.
                                If voidFlag <> "" Then
                                    RecordAsVoid = True
                                End If

                                fdType = "I"
                                fdActivity = ""

                                checkTaxTotal = checkTaxTotal + detailTax

                            Case "D"

                                ' Discount rows split on ServiceType. "S" becomes a G financial
                                ' row with its tax folded into the amount; for example, 5.00 plus
                                ' 0.40 tax is imported as 5.40. "D" becomes a Discount row.
                                Select Case serviceType

                                    Case "S"

                                        fdType = "F"
                                        fdActivity = "G"

                                        detailPollAmount = detailPollAmount + detailTax

                                    Case "D"

                                        fdType = "F"
                                        fdActivity = "Discount"

                                        ' For discounts the price level field carries ref2, and
                                        ' the tax goes into checkTaxTotal instead of the amount.
                                        priceLevel = TryGetValueFromRow(Of String)(drDtl, "ref2", Nothing)

                                        checkTaxTotal += detailTax

                                    Case Else

                                        fdType = "X"
                                        fdActivity = "Err:" & record_type & "-" & dtl_type & "-S:" & serviceType
                                        LogEvent("ProcessMicrosCheck Error: Unhandled service type: " & serviceType & vbCrLf & vbCrLf & "Transaction Id: " & transactionId, EventLogEntryType.Warning, 0)
                                End Select

                            ' Tender rows are imported as Payment, with ref3 as the price level.
                            Case "T" 'Tender/Media

                                fdType = "F"
                                fdActivity = "Payment"
                                priceLevel = TryGetValueFromRow(Of String)(drDtl, "ref3", "")

                                ' Map gift card payments to their configured payment type
                                If LiveLinkConfiguration.MicrosOverrideGiftCardPaymentType AndAlso Not String.IsNullOrEmpty(LiveLinkConfiguration.MicrosGiftCardPaymentTypeMapping) AndAlso priceLevel.Length > 3 Then
                                    ' Gift card remapping looks only at the first three characters
                                    ' of ref3, and only when ref3 has four or more characters.
                                    ' Shorter values keep the original PLU code.
                                    rcType = GetGiftcardPaymentType(priceLevel.Substring(0, 3), rcType)
                                End If

                                ' A non-empty ref2 adds a PaymentReference record with zero count
                                ' and amount ahead of the payment row itself. Its text is trimmed.
                                ' Its return value is not folded into result.
                                Dim paymentReference As String = TryGetValueFromRow(Of String)(drDtl, "ref2", Nothing)

                                If Not String.IsNullOrEmpty(paymentReference) Then
                                    ImportMicrosRow("F",
                                                    "PaymentReference",
                                                    transactionId,
                                                    EntityId,
                                                    posId,
                                                    detailPollDate,
                                                    0,
                                                    0,
                                                    clerkId,
                                                    clerkName,
                                                    paymentReference.Trim(),
                                                    ctr_ID,
                                                    applyTax,
                                                    priceLevel,
                                                    dtl_row_seq_no,
                                                    checkNumber,
                                                    transactionVersion,
                                                    businessDay,
                                                    Nothing,
                                                    Nothing,
                                                    Nothing,
                                                    Nothing,
                                                    Nothing)
                                End If

                            ' Rows of type R, C and V are kept as "X" rows, with the type letter
                            ' as activity.
                            Case "R"

                                fdType = "X"
                                fdActivity = "R"

                            Case "C"

                                fdType = "X"
                                fdActivity = "C"

                            Case "V"

                                fdType = "X"
                                fdActivity = "V"

                            ' Unknown detail types still import as "X" rows. Their activity
                            ' records record and detail type for later diagnosis.
                            Case Else

                                fdType = "X"
                                fdActivity = "Err:" & record_type & "-" & dtl_type
                                LogEvent("ProcessMicrosCheck Error: Unhandled detail type: " & dtl_type & vbCrLf & vbCrLf & "Transaction Id: " & transactionId, EventLogEntryType.Warning, 0)

                        End Select

                    End If

                    ' Pauses two milliseconds per detail row.
                    Threading.Thread.Sleep(2)

                    ' Item rows run through combo, modifier, tax type and prefix handling before
                    ' creation. Every other row type goes to the parent lookup in the Else branch.
                    If fdType = "I" Then

                        ' A combo component (meal > 0 and group > 0) is linked to the combo master
                        ' id saved when its meal row was created. Any non-combo item clears that
                        ' id, so components must follow their master without another item in
                        ' between.
                        If comboMealNumber > 0 AndAlso comboGroupSeq > 0 Then
                            salesMainItemUpdate = microsItemMasterID
                        Else
                            microsItemMasterID = Nothing
                        End If

                        ' A modifier is linked only when both ModifierParentDetailSeq and
                        ' trans_seq are positive and the parent was already stored in sales. It
                        ' then becomes "IM" with the parent's id, replacing any combo link.
                        If LiveLinkConfiguration.MicrosModifiersEnabled Then

                            Dim parentSale As SalesMain = Nothing

                            ' Starts as True or False from the parent sequence test. It is then
                            ' forced to False when trans_seq is zero or less.
                            Dim canProcessModifer As Boolean? = modifierParentDetailSeq > 0

                            canProcessModifer = If(canProcessModifer.HasValue AndAlso Not canProcessModifer.Value, False, If(transactionSequence > 0, canProcessModifer, False))

                            If canProcessModifer Then
                                Dim key As New CompositeKey(modifierParentDetailSeq.Value, transactionSequence)

                                If sales.TryGetValue(key, parentSale) Then
                                    salesMainItemUpdate = parentSale.SalesMainID
                                    fdType = "IM"

                                    ' For zero or negative modifiers under this option the PLU id
                                    ' and code are combined with the parent's. For example,
                                    ' modifier id 12 under parent id 345 gives 1200345, and codes
                                    ' "M" and "P" give "M:P".
                                    If LiveLinkConfiguration.MicrosModifiersWithValueAsNormalItems AndAlso detailPollAmount <= 0 Then
                                        ctr_ID = ctr_ID * 100000 + parentSale.PluCodeIdOfParent
                                        rcType = String.Concat(rcType, ":", parentSale.PluCodeOfParent)
                                    End If
                                End If

                            End If

                        End If

                        ' A tax_class_seq with no entry in dicTaxTypes leaves txSubType and txRef
                        ' at the price level and ApplyTax values.
                        If LiveLinkConfiguration.MicrosTaxTypeEnabled Then
                            Dim TaxClassSeq As Integer = TryGetValueFromRow(Of Integer)(drDtl, "tax_class_seq", 0)
                            If dicTaxTypes.ContainsKey(TaxClassSeq) Then
                                txSubType = dicTaxTypes.Item(TaxClassSeq).TaxRateName
                                txRef = CInt(dicTaxTypes.Item(TaxClassSeq).TaxRateSeq)
                            End If
                        End If

                        If LiveLinkConfiguration.MicrosModifierPrefixEnabled Then

                            ' Treats a missing item discount tax as 0 so the additions below never
                            ' involve Nothing.
                            itemDiscountTax = If(itemDiscountTax.HasValue, itemDiscountTax.Value, 0)

                            ' A prefix row is held back and not created, unless the
                            ' ignore-override option is on and its level is "L1". A later item
                            ' whose price level equals the held text absorbs it. Items that do not
                            ' match are created unchanged and the held prefix stays.
                            If Not String.IsNullOrEmpty(modifierPrefixOverrideLevel) Then

                                If LiveLinkConfiguration.MicrosIgnorePriceOverrideLevelEnabled AndAlso modifierPrefixOverrideLevel = "L1" Then

                                    createItem = True

                                Else

                                    ' A second prefix before any match overwrites the held values,
                                    ' so only the latest prefix is kept.
                                    receiptTtlKey = rcType
                                    receiptTtlText = modifierPrefixOverrideLevel
                                    receiptTtlPrice = detailPollAmount
                                    receiptTtlTax = detailTax
                                    receiptTtlCount = itemDiscountTax

                                    createItem = False

                                End If

                            ElseIf Not String.IsNullOrEmpty(receiptTtlText) AndAlso receiptTtlText = priceLevel Then

                                ' Merging example: held "P" at level "L2" with 0.50 and tax 0.05,
                                ' then item "X" at "L2" with 3.00 and tax 0.30. The result is
                                ' rcType "P-X" at 3.50 with tax 0.35. The held fields are then
                                ' cleared.
                                rcType = receiptTtlKey & "-" & rcType
                                priceLevel = receiptTtlText

                                detailPollAmount = receiptTtlPrice + detailPollAmount
                                detailTax = receiptTtlTax + detailTax

                                Dim count = If(receiptTtlCount.HasValue, receiptTtlCount.Value, 0)
                                itemDiscountTax = count + itemDiscountTax

                                receiptTtlKey = String.Empty
                                receiptTtlText = String.Empty
                                receiptTtlPrice = 0.0
                                receiptTtlTax = 0.0
                                receiptTtlCount = Nothing

                                createItem = True

                            End If

                        End If

                        ' The id returned for the created item is used for linking below. When it
                        ' has no value, the check's result becomes False.
                        Dim salesMainItemCreatedId As Long? = Nothing

                        If createItem Then

                            ' A gift card sale is imported as a non-sales item plus a CardNumber
                            ' record holding ref. Setting fdType back to "I" also undoes any "IM"
                            ' from the modifier step.
                            If IsSaleOfAGiftCard(rev_cntr) Then
                                fdType = "I"
                                fdActivity = NonSalesItemRecordSubType

                                result = result And
                                    ImportMicrosRow("F",
                                                    "CardNumber",
                                                    transactionId,
                                                    EntityId,
                                                    CInt(EvalNull(drDtl("RegisterId"))),
                                                    detailPollDate,
                                                    detailPollCount,
                                                    detailPollAmount,
                                                    clerkId,
                                                    clerkName,
                                                    TryGetValueFromRow(Of String)(drDtl, "ref", Nothing),
                                                    0,
                                                    0,
                                                    "",
                                                    0,
                                                    checkNumber,
                                                    transactionVersion,
                                                    businessDay,
                                                    Nothing,
                                                    Nothing,
                                                    Nothing,
                                                    Nothing,
                                                    Nothing)
                            End If

                            ' For non-void items with a negative amount, the return reason is
                            ' taken from the first audit row for this transaction, trans_seq and
                            ' SequenceNo. The lookup is expected to fill dsAudit with at least one
                            ' table.
                            Dim dsAudit As DataSet = Nothing
                            Dim reasonText As String = Nothing
                            If Not RecordAsVoid AndAlso detailPollAmount < 0 AndAlso LiveLinkConfiguration.MicrosVoidAndReturnReasonsEnabled Then
                                Micros3700_GetAuditInfoForTransactionItem(transactionId, transactionSequence, chk_num_dtl, dsAudit)
                                If dsAudit.Tables(0).Rows.Count > 0 Then
                                    reasonText = EvalNull(dsAudit.Tables(0).Rows(0)("ReasonText"))
                                End If
                            End If

                            ' The item's tax is derived from the detail tax and the (possibly
                            ' merged) item discount tax. Its parent is the combo master or
                            ' modifier parent found above, if any.
                            salesMainItemCreatedId = ImportMicrosItem(fdType,
                                             fdActivity,
                                             transactionId,
                                             EntityId,
                                             posId,
                                             detailPollDate,
                                             detailPollCount,
                                             detailPollAmount,
                                             clerkId,
                                             clerkName,
                                             rcType,
                                             ctr_ID,
                                             txRef,
                                             txSubType,
                                             dtl_row_seq_no,
                                             checkNumber,
                                             transactionVersion,
                                             businessDay,
                                             itemDiscount,
                                             salesMainItemUpdate,
                                             reasonText,
                                             CalculateItemTax(detailTax, itemDiscountTax),
                                             Nothing)

                            ' Voided items get a reversal with the count and amount negated. For
                            ' example, 1 × 4.50 becomes -1 × -4.50. The reversal uses ApplyTax and
                            ' the price level, not the tax type values.
                            If RecordAsVoid = True Then

                                fdType = "F"
                                fdActivity = voidFlag
                                Dim SVoid As Long? = Nothing

                                ' With item voids enabled, the reversal is "IV" and points at the
                                ' item just created. SVoid points at an earlier item with the same
                                ' SequenceNo, because this row's own entry is added to
                                ' itemSalesForVoid only afterwards.
                                If LiveLinkConfiguration.MicrosItemVoidEnabled Then
                                    fdType = "IV"
                                    fdActivity = voidFlag

                                    salesMainItemUpdate = salesMainItemCreatedId

                                    ' A SequenceNo of zero or less never links to an earlier item.
                                    If chk_num_dtl > 0 AndAlso itemSalesForVoid.ContainsKey(chk_num_dtl) Then
                                        SVoid = itemSalesForVoid(chk_num_dtl).SalesMainID
                                    End If

                                    ' Void reasons are looked up only for negative amounts and
                                    ' never for flag "E". The lookup may overwrite the reason
                                    ' found for the item itself.
                                    If LiveLinkConfiguration.MicrosVoidAndReturnReasonsEnabled AndAlso detailPollAmount < 0 AndAlso
                                        voidFlag <> "E" Then
                                        Micros3700_GetAuditInfoForTransactionItem(transactionId, transactionSequence, chk_num_dtl, dsAudit)
                                        If dsAudit.Tables(0).Rows.Count > 0 Then
                                            reasonText = EvalNull(dsAudit.Tables(0).Rows(0)("ReasonText"))
                                        End If
                                    End If
                                Else
                                    ' Without item voids the reversal is a plain F record with no
                                    ' parent link.
                                    salesMainItemUpdate = Nothing
                                End If

                                ' IIf turns an empty reason into Nothing so an empty string is
                                ' never stored.
                                result = result And
                                            ImportMicrosRow(fdType,
                                                            fdActivity,
                                                            transactionId,
                                                            EntityId,
                                                            posId,
                                                            detailPollDate,
                                                            -detailPollCount,
                                                            -detailPollAmount,
                                                            clerkId,
                                                            clerkName,
                                                            rcType,
                                                            ctr_ID,
                                                            applyTax,
                                                            priceLevel,
                                                            dtl_row_seq_no,
                                                            checkNumber,
                                                            transactionVersion,
                                                            businessDay,
                                                            Nothing,
                                                            salesMainItemUpdate,
                                                            IIf(String.IsNullOrEmpty(reasonText), Nothing, reasonText),
                                                            Nothing,
                                                            SVoid)

                            End If 'Record item reversal

                            ' Runs for every created item, voided or not, with the item's final
                            ' code, amount and sequence.
                            result = result And ProcessLoyaltyCard(drDtl, transactionId, EntityId, posId, detailPollDate, detailPollCount, detailPollAmount, clerkId, clerkName, rcType, ctr_ID, applyTax, priceLevel, dtl_row_seq_no, checkNumber, transactionVersion, businessDay, cardNumber)

                            ' A missing id makes the check fail, but the row is still counted in
                            ' itemCount. Only ids with positive dtl_seq and trans_seq are
                            ' registered in sales, and the first id per key is kept.
                            If Not salesMainItemCreatedId.HasValue Then
                                result = False
                            ElseIf dtl_seq > 0 AndAlso transactionSequence > 0 Then
                                ' Builds the same (sequence, trans_seq) key shape the modifier
                                ' lookup and non-item parent lookup use.
                                Dim key = New CompositeKey(dtl_seq, transactionSequence)

                                If Not sales.ContainsKey(key) Then
                                    sales.Add(key, New SalesMain(salesMainItemCreatedId.Value, ctr_ID, rcType))
                                End If
                            End If
                            ' Registers the item under its SequenceNo so later discount rows can
                            ' reach it through parent_dtl_id.
                            If LiveLinkConfiguration.MicrosApplyTransactionDiscountToItems Then
                                If salesMainItemCreatedId.HasValue AndAlso chk_num_dtl > 0 AndAlso Not itemSales.ContainsKey(chk_num_dtl) Then
                                    itemSales.Add(chk_num_dtl, New SalesMain(salesMainItemCreatedId.Value, ctr_ID, rcType))
                                End If
                            End If
                            ' Registers the item under its SequenceNo so a later void of the same
                            ' sequence can point at it.
                            If LiveLinkConfiguration.MicrosItemVoidEnabled Then
                                If salesMainItemCreatedId.HasValue AndAlso chk_num_dtl > 0 AndAlso Not itemSalesForVoid.ContainsKey(chk_num_dtl) Then
                                    itemSalesForVoid.Add(chk_num_dtl, New SalesMain(salesMainItemCreatedId.Value, ctr_ID, rcType))
                                End If
                            End If

                            ' The combo's own meal row (group zero or less) becomes the master for
                            ' the components that follow.
                            If comboMealNumber > 0 AndAlso comboGroupSeq <= 0 Then
                                microsItemMasterID = salesMainItemCreatedId
                            End If

                            ' Counts created items only. Held prefix rows and non-item rows do not
                            ' count, which feeds the zero-value check test.
                            itemCount = itemCount + 1

                        End If

                    Else
                        ' Non-item rows inherit a parent via parent_dtl_seq in sales. With
                        ' transaction discounts applied to items, a match on parent_dtl_id in
                        ' itemSales takes precedence.
                        If parent_dtl_seq > 0 AndAlso transactionSequence > 0 Then

                            Dim key = New CompositeKey(parent_dtl_seq, transactionSequence)

                            If sales.ContainsKey(key) Then
                                salesMainItemUpdate = sales.Item(key).SalesMainID
                            End If
                        End If

                        ' Overrides any parent found through sales, so under this option
                        ' parent_dtl_id decides the link.
                        If LiveLinkConfiguration.MicrosApplyTransactionDiscountToItems Then
                            If parent_dtl_id > 0 AndAlso itemSales.ContainsKey(parent_dtl_id) Then
                                salesMainItemUpdate = itemSales.Item(parent_dtl_id).SalesMainID
                            End If
                        End If

                        ' Non-item rows pass their raw detail tax as the item tax, with no item
                        ' discount.
                        result = result And ImportMicrosRow(fdType,
                                                            fdActivity,
                                                            transactionId,
                                                            EntityId,
                                                            posId,
                                                            detailPollDate,
                                                            detailPollCount,
                                                            detailPollAmount,
                                                            clerkId,
                                                            clerkName,
                                                            rcType,
                                                            ctr_ID,
                                                            applyTax,
                                                            priceLevel,
                                                            dtl_row_seq_no,
                                                            checkNumber,
                                                            transactionVersion,
                                                            businessDay,
                                                            Nothing,
                                                            salesMainItemUpdate,
                                                            Nothing,
                                                            detailTax,
                                                            Nothing)

                    End If

                    ' Counts rows processed, reported as "Processing Loop" if the generic Catch
                    ' fires.
                    funcCount += 1

                Next

                ' Get service charge and tips
                Dim surcharge As MicrosSurcharge = AddSurcharge(rwCheck, EntityId, transactionVersion)
                ' Surcharge tax joins the item sum. The loyalty benefit call that follows uses the
                ' register, date, clerk, check number and business day left by the last detail
                ' row.
                If surcharge IsNot Nothing Then
                    checkTaxTotal = checkTaxTotal + surcharge.Tax
                End If

                ' Apply the loyalty benefits associated with the check
                result = result And ProcessLoyaltyBenefit(loyaltyBenefits, transactionId, EntityId, posId, detailPollDate, 1, 0, clerkId, clerkName, checkNumber, transactionVersion, businessDay, cardNumber)

                ' Import the item sum
                If checkTaxTotal <> 0 Then

                    ' Writes the accumulated item, discount and surcharge tax once, labelled "Item
                    ' sum". A total of exactly 0 writes nothing.
                    result = result And
                        ImportMicrosRow("F",
                                        "T",
                                        transactionId,
                                        EntityId,
                                        posId,
                                        detailPollDate,
                                        0,
                                        checkTaxTotal,
                                        clerkId,
                                        clerkName,
                                        "Item sum",
                                        0,
                                        0,
                                        "",
                                        0,
                                        checkNumber,
                                        transactionVersion,
                                        businessDay,
                                        Nothing,
                                        Nothing,
                                        Nothing,
                                        Nothing,
                                        Nothing)

                End If


                'Processing of 0 value check 
                If itemCount = 0 And taxAmount = 0 Then
                    ' A check with no created items and a zero CheckTotal is passed to
                    ' DoNotCountAsTransaction. MarkReadytoSend then runs on this path only; every
                    ' early return skips it, and its result does not affect the return value.
                    result = result And DoNotCountAsTransaction(transactionId, transactionVersion)
                End If

                ' Mark the microsCheck as processed.
                MarkReadytoSend(transactionId)

            End If

        Catch cge As MicrosGetChecksDetailsException

            ' Only the exception message is logged here, without the stage details the generic
            ' handler adds.
            LogEvent(cge.Message, EventLogEntryType.Error, 0)

            ' Uses the id and version set from the header, so the error mark applies to the
            ' version created for this import.
            MarkAsError(transactionId, transactionVersion)

            result = False

        Catch ex As Exception

            ' The stage name, loop count and last record and detail types show how far processing
            ' got before the failure.
            LogEvent("ProcessMicrosCheck Error: " & ex.Message & vbCrLf & vbCrLf &
                     "Transaction Id: " & transactionId & vbCrLf & vbCrLf &
                     "Processing Stage   : " & funcName & vbCrLf &
                     "Processing Loop    : " & funcCount.ToString() & vbCrLf &
                     "Micros Record Type : " & record_type & vbCrLf &
                     "Micros Detail Type : " & dtl_type & vbCrLf &
                     "Micros Detail Index: " & rowLoopIndex.ToString() & vbCrLf &
                     "Check Details Size : " & alDtl.Count.ToString(),
                     EventLogEntryType.Error, 0)

            ' Any unexpected failure marks the check as an error and returns False. Records
            ' imported before the failure are not removed here.
            MarkAsError(transactionId, transactionVersion)

            result = False

        End Try

        ' True only when the check was empty, skipped for an invalid count, or every folded import
        ' and step succeeded.
        Return result

    End Function

#End Region
End Module
End Namespace
