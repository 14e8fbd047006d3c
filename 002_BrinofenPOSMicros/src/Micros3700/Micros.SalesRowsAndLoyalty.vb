' Turns a POS check's raw detail rows into rows in tbSalesMain, and adds surcharge and loyalty
' records for the same transaction. GetCheckDetails replays the check's detail journal (insert,
' amend, replace, delete and status rows) into one ordered list of DataRows and returns it. Every
' write goes through ImportMicrosRow or ImportMicrosItem. Both build their INSERT text with
' BuildInsertSalesMainQuery and differ only in whether the new identity value is read back.
' Loyalty helpers read status and benefit text from the detail line columns using configured
' prefixes and write it as "C" and "F" records, and several steps return early without writing
' when their configuration value is empty. The gift card payment mapping is parsed from
' configuration on first use and cached in a module field for all later calls.
Imports System.Data.SqlClient

Imports Brinofen.POS.Common.modLiveLink

Imports Brinofen.BusinessObjects.LiveLink

Imports Brinofen.POS.Common

Imports System.Threading
Imports RENVATEC.Utilities

Namespace Micros3700

Partial Public Module Micros

#Region "Private Variables"

#End Region

    ''' <summary>
    ''' Writes the check's surcharge as a "C" row whose subtype is the mapped category and, when
    ''' configured, also as an "I" sales item row whose PLU code is that category. Returns the
    ''' surcharge only when it passed the category check and was written; otherwise returns Nothing.
    ''' Both rows reuse the check record's register, clerk, dates, detail sequence and check number.
    ''' </summary>
    Private Function AddSurcharge(ByVal microsRecord As MicrosRow, ByVal entityId As Int32, _
                                  ByVal transactionVersion As Int32) As MicrosSurcharge

        Dim currentSurcharge As MicrosSurcharge
        Dim mappedSurcharge As String

        ' An empty category filter turns surcharge handling off before any lookup is made for the
        ' check.
        If String.IsNullOrEmpty(LiveLinkConfiguration.MicrosSurchargeCategoryIdFilter) Then
            Return Nothing
        End If

        currentSurcharge = GetSurchargesForCheck(microsRecord.TransactionId)

        If Not currentSurcharge Is Nothing Then

            ' Surcharges outside the configured category list are ignored and give Nothing, just
            ' as if the check had none.
            If IsSurchargeInCategoryWhiteList(currentSurcharge) Then

                mappedSurcharge = MapSurchargeCategory(currentSurcharge)

                If LiveLinkConfiguration.MicrosAddSurchargeAsSalesItem Then

                    ' Only this item row carries the surcharge tax, with ApplyTax 1. The "C" row
                    ' below leaves ItemTax unset and uses ApplyTax 0.
                    ImportMicrosRow( _
                    New SalesMainParameters With { _
                        .EntityId = entityId, _
                        .RegisterId = microsRecord.RegisterId, _
                        .TransactionId = microsRecord.TransactionId, _
                        .RecordType = "I", _
                        .RecordSubType = "", _
                        .PollDate = microsRecord.PollDate, _
                        .BusinessDay = microsRecord.BusinessDay, _
                        .PollCount = 1, _
                        .PollAmount = currentSurcharge.NetAmount, _
                        .ItemTax = currentSurcharge.Tax, _
                        .ClerkId = microsRecord.ClerkId, _
                        .ClerkName = microsRecord.ClerkName, _
                        .PluCode = mappedSurcharge, _
                        .PluCodeId = 0, _
                        .ApplyTax = 1, _
                        .PriceLevel = "", _
                        .SequenceNo = microsRecord.CheckNumDetail, _
                        .MicrosId = microsRecord.CheckNumber, _
                        .TransactionVersion = transactionVersion _
                    })

                End If

                ' The "C" row is written whether or not the item row was. ImportMicrosRow's result
                ' is not checked here, so a failed insert still returns the surcharge to the
                ' caller.
                ImportMicrosRow( _
                New SalesMainParameters With { _
                    .EntityId = entityId, _
                    .RegisterId = microsRecord.RegisterId, _
                    .TransactionId = microsRecord.TransactionId, _
                    .RecordType = "C", _
                    .RecordSubType = mappedSurcharge, _
                    .PollDate = microsRecord.PollDate, _
                    .BusinessDay = microsRecord.BusinessDay, _
                    .PollCount = 1, _
                    .PollAmount = currentSurcharge.NetAmount, _
                    .ClerkId = microsRecord.ClerkId, _
                    .ClerkName = microsRecord.ClerkName, _
                    .PluCode = "", _
                    .PluCodeId = 0, _
                    .ApplyTax = 0, _
                    .PriceLevel = "", _
                    .SequenceNo = microsRecord.CheckNumDetail, _
                    .MicrosId = microsRecord.CheckNumber, _
                    .TransactionVersion = transactionVersion _
                })

                Return currentSurcharge
            End If
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Timestamps held by the speed-of-service info. GetSpeedOfServiceEventTime has cases for
    ''' BumpTime, ConfirmedTime, DeliveryTime, DispatchTime, PromiseTime and TransferTime only.
    ''' </summary>
    Enum SpeedOfServiceEvents
        AccessTime
        BumpTime
        ConfirmedTime
        DeliveryTime
        DispatchTime
        PromiseTime
        SendTime
        TransferTime
        VoidTime
        ProductDoneTime
        DrawerBumpTime
    End Enum

    ''' <summary>
    ''' Returns the matching nullable timestamp from sosInfo. Members without a case, such as
    ''' AccessTime or VoidTime, fall to Case Else and give Nothing.
    ''' </summary>
    Private Function GetSpeedOfServiceEventTime(ByVal sosInfo As MicrosSpeedOfServiceInfo, ByVal eventEnum As SpeedOfServiceEvents) As Date?

        Select Case eventEnum
            Case SpeedOfServiceEvents.BumpTime
                Return sosInfo.BumpTime
            Case SpeedOfServiceEvents.ConfirmedTime
                Return sosInfo.ConfirmedTime
            Case SpeedOfServiceEvents.DeliveryTime
                Return sosInfo.DeliveryTime
            Case SpeedOfServiceEvents.DispatchTime
                Return sosInfo.DispatchTime
            Case SpeedOfServiceEvents.PromiseTime
                Return sosInfo.PromiseTime
            Case SpeedOfServiceEvents.TransferTime
                Return sosInfo.TransferTime
            Case Else
                Return Nothing
        End Select

    End Function


    ''' <summary>
    ''' Replays the detail rows in table order. Each row's dtl_index minus NumCheckInfoLines gives a
    ''' zero-based position in checkDetails: "I" inserts there, "R" replaces, "D" removes and "A"
    ''' appends. "S" status rows are held apart and appended last. Any exception is rethrown wrapped
    ''' with the row count, current types, index and list size, so the failing row can be located.
    ''' </summary>
    Private Function GetCheckDetails(ByVal dsCheck As DataSet, ByVal TransactionId As Integer, ByVal NumCheckInfoLines As Integer) As List(Of DataRow)

        Dim currentRecordType As String
        Dim currentDetailType As String
        Dim currentIndex As Integer = -1
        Dim rowCount As Integer = 0

        Dim checkDetails As New List(Of DataRow)
        Dim loyaltyStatusRows As New List(Of DataRow)

        Try

            ' Cloning the schema and importing the first row gives a writable row with the same
            ' columns. It is reset below to neutral values and used as the template for padding
            ' rows. An empty check table throws here, which is then wrapped.
            Dim table1 As DataTable = dsCheck.Tables(0).Clone()
            table1.ImportRow(dsCheck.Tables(0).Rows(0))

            Dim blankRow As DataRow = table1.Rows(0)

            blankRow("record_type") = "X"
            blankRow("dtl_type") = "X"
            blankRow("SequenceNo") = 0
            blankRow("PollCount") = 0
            blankRow("PollAmount") = 0
            blankRow("Tax") = 0
            blankRow("PLUCode") = ""
            blankRow("PLUCodeId") = -1
            blankRow("PriceLevel") = ""

            Dim priorDtlType As String = String.Empty
            Dim PriorRecType As String = String.Empty
            Dim priorSequenceNumber As Integer = -1

            For Each currentRow As DataRow In dsCheck.Tables(0).Rows
                currentRecordType = EvalNull(currentRow("record_type"))
                currentDetailType = EvalNull(currentRow("dtl_type"))

                ' Worked example: with NumCheckInfoLines = 3, a dtl_index of 5 gives position 2.
                currentIndex = CInt(currentRow("dtl_index") - NumCheckInfoLines)

                ' A missing sequence number becomes -1, which never exceeds a prior number plus
                ' one, so it never triggers padding.
                Dim CurrentSeqNumber As Integer = EvalNull(currentRow("SequenceNo"), -1)

                Dim CurrentVoidFlag As String = EvalNull(currentRow("VoidFlag"))

                '................If the previous row is an item and the current rows 
                'index is the same as the previous row index, then change the
                'current status to amend...................

                If (currentRecordType = "I" And checkDetails.Count = currentIndex) Then
                    currentRecordType = "A"
                End If

                ' An unvoided insert that follows an amended condiment row (prior "A" with
                ' dtl_type "C") and skips sequence numbers is treated as an append. Example: prior
                ' sequence 4, current 7, list count 3, index 5 makes the row an "A".
                If currentRecordType = "I" And checkDetails.Count <= currentIndex _
                    And PriorRecType = "A" And priorDtlType = "C" And CurrentSeqNumber > priorSequenceNumber + 1 And CurrentVoidFlag = "" Then

                    currentRecordType = "A"

                End If


                Select Case currentRecordType
                    Case "A"
                        ' The same gap case adds one placeholder row of type "X" for each skipped
                        ' sequence number before the current row. For example, prior 4 and current
                        ' 7 add rows numbered 5 and 6.
                        If PriorRecType = "A" And priorDtlType = "C" And CurrentSeqNumber > priorSequenceNumber + 1 And CurrentVoidFlag = "" Then

                            'Forcing additional item row

                            For iCount = priorSequenceNumber + 1 To CurrentSeqNumber - 1

                                blankRow("SequenceNo") = iCount

                                ' The row added is the template itself. Importing a copy into
                                ' table1 and pointing blankRow at that copy means the next pass
                                ' edits a new row rather than one already in the list.
                                checkDetails.Add(blankRow)

                                table1.ImportRow(blankRow)
                                blankRow = table1.Rows(table1.Rows.Count - 1)

                            Next

                        End If

                        checkDetails.Add(currentRow)

                    Case "R"

                        ' A replace happens only when the position exists and its dtl_type
                        ' matches. Otherwise a warning is logged and the list is left unchanged.
                        If currentIndex >= 0 And currentIndex < checkDetails.Count Then
                            'Replace the branding record, if the dtl_type of the replacement row matches the one in our collection
                            If checkDetails(currentIndex)("dtl_type") = currentRow("dtl_type") Then
                                checkDetails.RemoveAt(currentIndex)
                                checkDetails.Insert(currentIndex, currentRow)
                            Else
                                LogEvent("ProcessMicrosCheck: Skipping replace due to mismatched dtl_type. " + vbNewLine + vbNewLine + "Transaction Id: " + CStr(TransactionId), EventLogEntryType.Warning)
                            End If
                        Else
                            LogEvent("ProcessMicrosCheck (R): Skipping replace due to index out of range" + vbNewLine + vbNewLine + "Transaction Id: " + CStr(TransactionId) + vbNewLine + vbNewLine + "dtl_index: " + CStr(currentIndex + NumCheckInfoLines), EventLogEntryType.Warning, 1001)
                        End If

                    ' There is no bounds check. An index equal to Count was already turned into
                    ' "A" above, so only a smaller index inserts, and a larger one throws and ends
                    ' the method through the wrapped exception.
                    Case "I"
                        'Insert the current row
                        checkDetails.Insert(currentIndex, currentRow)

                    ' Guarded like "R"; an out-of-range delete is logged with event id 1001 and
                    ' skipped.
                    Case "D"
                        'Delete the current row
                        If currentIndex >= 0 And currentIndex < checkDetails.Count Then
                            checkDetails.RemoveAt(currentIndex)
                        Else
                            LogEvent("ProcessMicrosCheck (D): Skipping replace due to index out of range" + vbNewLine + vbNewLine + "Transaction Id: " + CStr(TransactionId) + vbNewLine + vbNewLine + "dtl_index: " + CStr(currentIndex + NumCheckInfoLines), EventLogEntryType.Warning, 1001)
                        End If

                    Case "S"
                        'Do not add the Modifiers for Loyalty transactions. ISSUE 7375
                        If currentDetailType = "M" Then
                            Exit Select
                        End If

                        ' Held back so that CombineDetailItems never sees status rows; they are
                        ' appended after combining.
                        loyaltyStatusRows.Add(currentRow)

                    ' Any other record type, including placeholder "X" values arriving in the
                    ' data, is logged as an error and skipped without stopping the loop.
                    Case Else
                        LogEvent("ProcessMicrosCheck Error: Unhandled record type: " + currentRecordType + vbNewLine + vbNewLine + "Transaction Id: " + CStr(TransactionId), EventLogEntryType.Error)
                End Select

                ' The prior record type is the possibly rewritten one, so an "I" turned into "A"
                ' counts as "A" for the next row's gap test. The prior dtl_type comes from the raw
                ' row.
                priorDtlType = currentRow("dtl_type")
                PriorRecType = currentRecordType
                priorSequenceNumber = CurrentSeqNumber

                rowCount += 1

                ' Each row adds a 2 ms pause, so processing time grows with the number of detail
                ' rows.
                Thread.Sleep(2)

            Next

            ' Logic to combine detail items goes here
            If LiveLinkConfiguration.MicrosItemMappingEnabled Then
                ' Combining applies only to the ordered detail rows, before the status rows are
                ' appended.
                checkDetails = CombineDetailItems(checkDetails)
            End If


            ' Status rows keep their table order and always end up after every detail row.
            checkDetails.AddRange(loyaltyStatusRows)

            Return checkDetails

        Catch ex As Exception
            ' currentRecordType and currentDetailType hold the last row's values, or Nothing if
            ' the failure came before the loop.
            Throw New MicrosGetChecksDetailsException(ex, TransactionId, "GetCheckDetails", rowCount, currentRecordType, currentDetailType, currentIndex, checkDetails.Count)
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when the mapping field is set and holds at least one entry; both Nothing
    ''' and an empty collection give False.
    ''' </summary>
    Private Function UseCombineServiceType() As Boolean

        If Not _combineServiceMappings Is Nothing _
            AndAlso _combineServiceMappings.Count > 0 Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' A configured revenue centre of -1 turns the check off, so even a revenue centre of -1 is
    ''' never reported as a gift card sale.
    ''' </summary>
    Private Function IsSaleOfAGiftCard(ByVal revenueCentre As Integer) As Boolean

        If LiveLinkConfiguration.MicrosGiftCardRevenueCentre = -1 Then
            Return False
        End If

        If revenueCentre = LiveLinkConfiguration.MicrosGiftCardRevenueCentre Then
            Return True

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' On the first call, builds a card-prefix-to-payment-type map from configuration text of the
    ''' form "key=value;key=value" and keeps it in _giftCardMapping for all later calls. Entries
    ''' without exactly one "=" are skipped, keys are not trimmed, and a repeated key overwrites the
    ''' earlier value. Example: "A1=GC;B2=EGC" maps prefix "A1" to "GC"; any prefix not in the map
    ''' returns defaultValue.
    ''' </summary>
    Private Function GetGiftcardPaymentType(ByVal cardPrefix As String, ByVal defaultValue As String) As String

        If _giftCardMapping Is Nothing Then
            _giftCardMapping = New Dictionary(Of String, String)

            Dim paymentMappings As String() = LiveLinkConfiguration.MicrosGiftCardPaymentTypeMapping.Split(CChar(";"))

            For Each paymentMap As String In paymentMappings
                Dim keyAndValue As String() = paymentMap.Split(CChar("="))

                If keyAndValue.Length = 2 Then
                    Try
                        _giftCardMapping(keyAndValue(0)) = keyAndValue(1)
                    Catch ex As ArgumentException
                        LogEvent(EventLogEntryType.Warning, "Giftcard mappings in configuration file are invalid.{0} is not a valid key, (value is {1}), Error: {2}", keyAndValue(0), keyAndValue(1), ex)
                    End Try
                End If
            Next

        End If

        ' Lookup uses the dictionary's default comparer, so prefixes must match in case and
        ' spacing.
        If _giftCardMapping.ContainsKey(cardPrefix) Then
            Return _giftCardMapping.Item(cardPrefix)
        End If

        Return defaultValue

    End Function

    ''' <summary>
    ''' When configured and a discount tax is present, it is added to the item tax. For example, tax
    ''' 1.50 with a discount tax of -0.30 gives 1.20. With no value, or with the setting off, the
    ''' item tax is returned unchanged.
    ''' </summary>
    Private Function CalculateItemTax(ByVal itemTax As Double, ByVal itemDiscountTax As Decimal?) As Double

        If LiveLinkConfiguration.MicrosRemoveItemDiscountTaxFromItemTax _
            AndAlso itemDiscountTax.HasValue Then
            Return itemTax + CDbl(itemDiscountTax.Value)
        End If

        Return itemTax

    End Function

    ''' <summary>
    ''' Unpacks the parameter object into the positional overload. Its Boolean result is dropped, so
    ''' callers of this overload cannot tell whether the insert succeeded. Fields left out of an
    ''' initializer pass their defaults, such as Nothing for ItemDiscount, ParentId and Flag.
    ''' </summary>
    Private Sub ImportMicrosRow(ByVal parameters As SalesMainParameters)

        ImportMicrosRow( _
             parameters.RecordType, _
             parameters.RecordSubType, _
             parameters.TransactionId, _
             parameters.EntityId, _
             parameters.RegisterId, _
             parameters.PollDate, _
             parameters.PollCount, _
             parameters.PollAmount, _
             parameters.ClerkId, _
             parameters.ClerkName, _
             parameters.PluCode, _
             parameters.PluCodeId, _
             parameters.ApplyTax, _
             parameters.PriceLevel, _
             parameters.SequenceNo, _
             parameters.MicrosId, _
             parameters.TransactionVersion, _
             parameters.BusinessDay, _
             parameters.ItemDiscount, _
             parameters.ParentId, _
             parameters.CustomerId, _
             parameters.ItemTax, _
             parameters.Flag
         )

    End Sub

    ' Return True if insert succeeded, false otherwise
    Friend Function ImportMicrosRow(ByVal RecordType As String, ByVal RecordSubType As String, ByVal TransactionId As Integer, _
                                    ByVal EntityId As Integer, ByVal RegisterId As Integer, ByVal PollDate As Date, ByVal PollCount As Double, _
                                    ByVal PollAmount As Double, ByVal ClerkId As Integer, ByVal ClerkName As String, ByVal PLUCode As String, _
                                    ByVal PLUCodeId As Integer, ByVal ApplyTax As Integer, ByVal PriceLevel As String, _
                                    ByVal SequenceNo As Integer, ByVal MicrosId As Integer, ByVal TransactionVersion As Integer, _
                                    ByVal businessDate As Date?, ByVal ItemDiscount As Decimal?, _
                                    ByVal parentId As Long?, ByVal customerId As String, ByVal ItemTax As Decimal?, ByVal flag As Long?) As Boolean

        ' Failures while building or running the query are logged and reported as False rather
        ' than thrown.
        Dim errMsg As String = String.Empty

        Try

            'DD-119 tbSalesMain gets updated with a new amount column PollDiscountAmount for discount records
            Dim str As String = BuildInsertSalesMainQuery(RecordType, RecordSubType, TransactionId, EntityId, RegisterId, PollDate, PollCount, _
                                                            PollAmount, ClerkId, ClerkName, PLUCodeId, PLUCode, SequenceNo, ApplyTax, PriceLevel, _
                                                            ItemDiscount, MicrosId, businessDate, customerId, parentId, TransactionVersion, ItemTax, flag)


            ' BuildInsertSalesMainQuery leaves the VALUES list open. This closes it and appends
            ' the commit statement, so each row is committed by its own call.
            str &= ")" & SybaseCommitWork

            If Not RENVATECGeneric_Execute(True, str, errMsg) Then
                LogEvent("ImportMicrosRow SQL Error: " + errMsg + vbNewLine + vbNewLine + "Query: " + str, EventLogEntryType.Error)
                Return False
            End If

        Catch ex As Exception
            LogEvent("ImportMicrosRow Error: " + ex.Message, EventLogEntryType.Error)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Returns the Value of the positional overload's result. When that overload returns Nothing,
    ''' reading Value throws InvalidOperationException, so callers of this overload see failure as
    ''' an exception rather than a null.
    ''' </summary>
    Private Function ImportMicrosItem(ByVal parameters As SalesMainParameters) As Long

        Return ImportMicrosItem( _
                parameters.RecordType, _
                parameters.RecordSubType, _
                parameters.TransactionId, _
                parameters.EntityId, _
                parameters.RegisterId, _
                parameters.PollDate, _
                parameters.PollCount, _
                parameters.PollAmount, _
                parameters.ClerkId, _
                parameters.ClerkName, _
                parameters.PluCode, _
                parameters.PluCodeId, _
                parameters.ApplyTax, _
                parameters.PriceLevel, _
                parameters.SequenceNo, _
                parameters.MicrosId, _
                parameters.TransactionVersion, _
                parameters.BusinessDay, _
                parameters.ItemDiscount, _
                parameters.ParentId, _
                parameters.CustomerId, _
                parameters.ItemTax, _
                parameters.Flag).Value

    End Function

    ''' <summary>
    ''' Inserts one row and reads back its generated SalesMainID in the same batch. Any failure is
    ''' logged and returns Nothing. LongValue is given -1 as its fallback for the identity column.
    ''' </summary>
    Private Function ImportMicrosItem(ByVal RecordType As String, ByVal RecordSubType As String, ByVal TransactionId As Integer, _
                                    ByVal EntityId As Integer, ByVal RegisterId As Integer, ByVal PollDate As Date, ByVal PollCount As Double, _
                                    ByVal PollAmount As Double, ByVal ClerkId As Integer, ByVal ClerkName As String, ByVal PLUCode As String, _
                                    ByVal PLUCodeId As Integer, ByVal ApplyTax As Integer, ByVal PriceLevel As String, _
                                    ByVal SequenceNo As Integer, ByVal MicrosId As Integer, ByVal TransactionVersion As Integer, _
                                    ByVal businessDate As Date?, ByVal ItemDiscount As Decimal?, _
                                    ByVal parentId As Long?, ByVal CustomerId As String, ByVal ItemTax As Decimal?, ByVal flag As Long?) As Long?

        Dim errMsg As String = String.Empty
        Dim query As String

        Dim ds As DataSet = Nothing
        Dim salesMainId As Long? = Nothing

        Try
            query = BuildInsertSalesMainQuery(RecordType, RecordSubType, TransactionId, EntityId, RegisterId, PollDate, PollCount, _
                                            PollAmount, ClerkId, ClerkName, PLUCodeId, PLUCode, SequenceNo, ApplyTax, PriceLevel, _
                                            ItemDiscount, MicrosId, businessDate, CustomerId, parentId, TransactionVersion, ItemTax, flag)

            ' Closes the VALUES list and selects @@IDENTITY in the same batch as the insert, so
            ' the value comes from this session's last insert, then commits.
            query &= "); "
            query &= "SELECT SalesMainID=@@IDENTITY "
            query &= "; commit work; "
            If Not RENVATECGeneric_ListAll(True, query.ToString(), tbSalesMain, ds, errMsg, True) Then
                LogEvent(EventLogEntryType.Error, "ImportMicrosItem SQL Error: {0}{1}{1}Query:{2}", errMsg, vbCrLf, query.ToString())
                Return Nothing
            End If

            ' A missing dataset or an empty result table counts as failure, even when the query
            ' itself reported success.
            If ds Is Nothing OrElse ds.Tables(tbSalesMain).Rows.Count <= 0 Then
                LogEvent(EventLogEntryType.Error, "ImportMicrosItem: Failed to return @@IDENTITY value from item insert")
                Return Nothing
            End If

            salesMainId = MxDataUtility.LongValue(ds.Tables(0).Rows(0)("SalesMainID"), -1)

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "ImportMicrosItem Error: {0}", ex.Message)
            Return Nothing
        End Try

        Return salesMainId

    End Function

    ''' <summary>
    ''' Builds the INSERT text up to, but not including, the closing parenthesis of VALUES; each
    ''' caller appends ")" or ");" plus its own trailing statements. The column list and value list
    ''' must stay in the same order, so a new column goes into both at matching positions. Synced is
    ''' always written as 100, and only flag, the last value, is encoded with False.
    ''' </summary>
    Private Function BuildInsertSalesMainQuery(ByVal recordType As String, ByVal recordSubType As String, ByVal transactionId As Integer, _
                            ByVal entityId As Integer, ByVal registerId As Integer, ByVal pollDate As Date, ByVal pollCount As Double, _
                            ByVal pollAmount As Double, ByVal clerkId As Integer, ByVal clerkName As String, ByVal pluCodeId As Integer, ByVal pluCode As String, _
                            ByVal sequenceNo As Integer, ByVal applyTax As Integer, ByVal priceLevel As String, _
                            ByVal itemDiscount As Decimal?, ByVal microsId As Integer, ByVal businessDay As Date?, ByVal customerId As String, ByVal parentId As Long?, _
                            ByVal transactionVersion As Integer, ByVal itemTax As Decimal?, ByVal flag As Long?) As String

        Return "INSERT INTO tbSalesMain (RecordType, " _
                   + "RecordSubType, " _
                   + "TransactionId, " _
                   + "EntityId, " _
                   + "RegisterId, " _
                   + "PollDate, " _
                   + "PollCount, " _
                   + "PollAmount, " _
                   + "ClerkId, " _
                   + "ClerkName, " _
                   + "Synced, " _
                   + "PLUCodeId, " _
                   + "PLUCode, " _
                   + "SequenceNo, " _
                   + "ApplyTax, " _
                   + "PriceLevel, " _
                   + "ItemDiscount, " _
                   + "MicrosId, " _
                   + "BusinessDay, " _
                   + "CustomerID, " _
                   + "ParentID, " _
                   + "TransactionVersion,ItemTax,Flag" _
                   + ") VALUES (" _
                           + SQLEncode(recordType, True) _
                           + SQLEncode(recordSubType, True) _
                           + SQLEncode(transactionId, True) _
                           + SQLEncode(entityId, True) _
                           + SQLEncode(registerId, True) _
                           + SQLEncode(pollDate, True) _
                           + SQLEncode(pollCount, True) _
                           + SQLEncode(pollAmount, True) _
                           + SQLEncode(clerkId, True) _
                           + SQLEncode(clerkName, True) _
                           + SQLEncode(100, True) _
                           + SQLEncode(pluCodeId, True) _
                           + SQLEncode(pluCode, True) _
                           + SQLEncode(sequenceNo, True) _
                           + SQLEncode(applyTax, True) _
                           + SQLEncode(priceLevel, True) _
                           + SQLEncode(itemDiscount, True) _
                           + SQLEncode(microsId, True) _
                           + SQLEncode(businessDay, True) _
                           + SQLEncode(customerId, True) _
                           + SQLEncode(parentId, True) _
                           + SQLEncode(transactionVersion, True) _
                           + SQLEncode(itemTax, True) _
                           + SQLEncode(flag, False)

    End Function

    ''' <summary>
    ''' Parsed by name from the text after the status prefix. NOTUSED means the prefix is not
    ''' configured, and UNKNOWN covers missing, unprefixed or unrecognised text.
    ''' </summary>
    Friend Enum LoyaltyStatus
        NOTUSED
        UNKNOWN
        INELIGIBLE
        ELIGIBLE
        NOCARD
    End Enum

    ''' <summary>
    ''' Returns the status named after the configured prefix. Example: with prefix "LS:", "LS:
    ''' ELIGIBLE" trims to "ELIGIBLE" and gives ELIGIBLE. "LS: eligible" gives UNKNOWN because
    ''' Enum.IsDefined matches names case-sensitively, and a numeric string such as "3" is also not
    ''' a defined name.
    ''' </summary>
    Friend Function GetLoyaltyStatus(ByVal lineInfo As String) As LoyaltyStatus

        If String.IsNullOrEmpty(LiveLinkConfiguration.MicrosLoyaltyStatusPrefix) Then
            Return LoyaltyStatus.NOTUSED
        End If

        If String.IsNullOrEmpty(lineInfo) Then
            Return LoyaltyStatus.UNKNOWN
        End If

        ' lineInfo is not trimmed first, so leading spaces before the prefix give UNKNOWN.
        If lineInfo.IndexOf(LiveLinkConfiguration.MicrosLoyaltyStatusPrefix) <> 0 Then
            Return LoyaltyStatus.UNKNOWN
        End If

        Dim result As String = lineInfo.Remove(0, LiveLinkConfiguration.MicrosLoyaltyStatusPrefix.Length).Trim()

        If String.IsNullOrEmpty(result) Then
            Return LoyaltyStatus.UNKNOWN
        End If

        If Not [Enum].IsDefined(GetType(LoyaltyStatus), result) Then
            Return LoyaltyStatus.UNKNOWN
        End If

        Return CType([Enum].Parse(GetType(LoyaltyStatus), result), LoyaltyStatus)
    End Function

    ''' <summary>
    ''' Collects benefit codes when line_03 starts with the benefit prefix after trimming, then adds
    ''' codes found in line_04 to line_16. Returns Nothing when the prefix is not configured,
    ''' line_03 is blank or unprefixed, or nothing follows the prefix. Example: divider ",", line_03
    ''' "BEN: A,B" and line_04 "C" give A, B and C.
    ''' </summary>
    Friend Function GetLoyaltyBenefit(ByVal row As DataRow) As List(Of String)

        If (String.IsNullOrEmpty(LiveLinkConfiguration.MicrosLoyaltyBenefitPrefix)) Then
            Return Nothing
        End If

        Dim lineInfo As String = MxDataUtility.TryGetValueFromRow(row, "line_03", String.Empty)
        Dim lineInfo2 As String = String.Empty

        If (String.IsNullOrEmpty(lineInfo) OrElse String.IsNullOrEmpty(lineInfo.Trim())) Then
            Return Nothing
        End If

        lineInfo = lineInfo.Trim()

        If (lineInfo.IndexOf(LiveLinkConfiguration.MicrosLoyaltyBenefitPrefix) <> 0) Then
            Return Nothing
        End If

        Dim result As String = lineInfo.Remove(0, LiveLinkConfiguration.MicrosLoyaltyBenefitPrefix.Length).Trim()

        If (String.IsNullOrEmpty(result)) Then
            Return Nothing
        End If

        Dim resultList As New List(Of String)()
        ' Splits on every character of the divider and drops empty pieces. The pieces are not
        ' trimmed here; ProcessLoyaltyBenefit trims them before writing.
        resultList.AddRange(result.Split(LiveLinkConfiguration.MicrosLoyaltyBenefitDivider.ToCharArray(), System.StringSplitOptions.RemoveEmptyEntries))

        'Micros line 04 - 16 may contain the benefits
        For index As Integer = 4 To 16
            ' Each line from line_04 to line_16 is read with an empty string as the fallback
            ' value.
            lineInfo2 = MxDataUtility.TryGetValueFromRow(row, String.Format("line_{0:00}", index), String.Empty)
            ' Unlike line_03, these lines need no leading prefix. Replace removes every occurrence
            ' of the prefix wherever it appears.
            lineInfo2 = lineInfo2.Replace(LiveLinkConfiguration.MicrosLoyaltyBenefitPrefix, "").Trim()

            If (Not String.IsNullOrEmpty(lineInfo2)) Then
                resultList.AddRange(lineInfo2.Split(LiveLinkConfiguration.MicrosLoyaltyBenefitDivider.ToCharArray(), System.StringSplitOptions.RemoveEmptyEntries))
            End If
        Next

        Return resultList
    End Function

    ''' <summary>
    ''' For a detail row whose ObjectNumber is one of the loyalty card codes, writes a "C"
    ''' LoyaltyCardNumber row and then an "F" LoyaltyCardActivation row. Both use the trimmed ref
    ''' field as the PLU code, and only the "F" row carries cardNumber as the customer id. It
    ''' returns True without writing when the card code is not configured, ObjectNumber is empty or
    ''' not listed, or ref is empty. Only the second insert's result is returned.
    ''' </summary>
    Friend Function ProcessLoyaltyCard(ByVal detailRow As DataRow, ByVal TransactionId As Integer, ByVal EntityId As Integer, _
                                    ByVal RegisterId As Integer, ByVal PollDate As Date, ByVal PollCount As Double, _
                                    ByVal PollAmount As Double, ByVal ClerkId As Integer, ByVal ClerkName As String, ByVal PLUCode As String, _
                                    ByVal PLUCodeId As Integer, ByVal ApplyTax As Integer, ByVal PriceLevel As String, _
                                    ByVal SequenceNo As Integer, ByVal MicrosId As Integer, ByVal TransactionVersion As Integer, _
                                    ByVal businessDate As Date?, ByVal cardNumber As String) As Boolean

        If String.IsNullOrEmpty(LiveLinkConfiguration.MicrosLoyaltyCardCode) Then
            Return True
        End If

        Dim microsCode As String = MxDataUtility.TryGetValueFromRow(detailRow, "ObjectNumber", "")

        If (String.IsNullOrEmpty(microsCode)) Then
            Return True
        End If

        ' Array.IndexOf matches by equality, so codes must match exactly. It throws
        ' ArgumentNullException if _loyaltyCardCodes is Nothing.
        If (Array.IndexOf(_loyaltyCardCodes, microsCode) = -1) Then
            Return True
        End If

        ' ref is read by direct column index, so that column must exist, whereas ObjectNumber
        ' above falls back to an empty string.
        Dim refField As String = MxDataUtility.StringValue(detailRow("ref"), String.Empty)

        If (String.IsNullOrEmpty(refField)) Then
            Return True
        End If

        'insert the plucode=MICROS Plucode with record type c
        '(design should determine if LoyaltyCardNumber needs to be at RecordSubType)
        ImportMicrosRow( _
            New SalesMainParameters() With { _
            .RecordType = "C", _
            .RecordSubType = "LoyaltyCardNumber", _
            .TransactionId = TransactionId, _
            .EntityId = EntityId, _
            .RegisterId = RegisterId, _
            .PollDate = PollDate, _
            .PollCount = PollCount, _
            .PollAmount = PollAmount, _
            .ClerkId = ClerkId, _
            .ClerkName = ClerkName, _
            .PluCode = refField.Trim(), _
            .PluCodeId = PLUCodeId, _
            .ApplyTax = ApplyTax, _
            .PriceLevel = PriceLevel, _
            .SequenceNo = SequenceNo, _
            .MicrosId = MicrosId, _
            .TransactionVersion = TransactionVersion, _
            .BusinessDay = businessDate, _
            .ItemDiscount = Nothing, _
            .ParentId = Nothing, _
            .CustomerId = Nothing, _
            .ItemTax = Nothing, _
            .Flag = Nothing
        })

        ' Insert custom record type F via ref field
        'with record subtype LoyaltyCardActivation
        Return ImportMicrosRow( _
                    "F", _
                    "LoyaltyCardActivation", _
                    TransactionId, _
                    EntityId, _
                    RegisterId, _
                    PollDate, _
                    PollCount, _
                    PollAmount, _
                    ClerkId, _
                    ClerkName, _
                    refField.Trim(), _
                    PLUCodeId, _
                    ApplyTax, _
                    PriceLevel, _
                    SequenceNo, _
                    MicrosId, _
                    TransactionVersion, _
                    businessDate, _
                    Nothing, _
                    Nothing, _
                    cardNumber, _
                    Nothing, _
                    Nothing _
                )

    End Function

    ''' <summary>
    ''' Writes one "F" LoyaltyCardBenefit row per non-blank benefit, with the trimmed benefit as the
    ''' PLU code, zero for PLU id, apply tax and sequence, and "0" as the price level. Every benefit
    ''' carries cardNumber as the customer id.
    ''' </summary>
    Friend Function ProcessLoyaltyBenefit(ByVal loyaltyBenefits As List(Of String), ByVal TransactionId As Integer, ByVal EntityId As Integer, _
                                          ByVal RegisterId As Integer, ByVal PollDate As Date, ByVal PollCount As Double, _
                                          ByVal PollAmount As Double, ByVal ClerkId As Integer, ByVal ClerkName As String, _
                                          ByVal MicrosId As Integer, ByVal TransactionVersion As Integer, _
                                          ByVal businessDate As Date?, ByVal cardNumber As String) As Boolean

        'just ignore benefits if element does not exist
        If loyaltyBenefits Is Nothing OrElse loyaltyBenefits.Count <= 0 Then
            Return True
        End If

        Dim result As Boolean = True

        For Each benefit As String In loyaltyBenefits
            If String.IsNullOrEmpty(benefit) OrElse String.IsNullOrEmpty(benefit.Trim()) Then
                Continue For
            End If

            benefit = benefit.Trim()

            ' Because And does not short-circuit, a failed insert does not stop the later ones;
            ' the result is True only if every insert succeeded.
            result = result And ImportMicrosRow( _
                    "F", _
                    "LoyaltyCardBenefit", _
                    TransactionId, _
                    EntityId, _
                    RegisterId, _
                    PollDate, _
                    PollCount, _
                    PollAmount, _
                    ClerkId, _
                    ClerkName, _
                    benefit, _
                    0, _
                    0, _
                    0, _
                    0, _
                    MicrosId, _
                    TransactionVersion, _
                    businessDate, _
                    Nothing, _
                    Nothing, _
                    cardNumber, _
                    Nothing, _
                    Nothing _
                )
        Next

        ' Also True when every benefit was blank and nothing was written.
        Return result

    End Function

    ''' <summary>
    ''' Sets PollCount to 0 on the header ("H") rows of this transaction and version, leaving other
    ''' versions untouched. SQL errors are logged and give False.
    ''' </summary>
    Friend Function DoNotCountAsTransaction(ByVal transactionId As Integer, ByVal transactionVersion As Integer) As Boolean

        Dim query As String = String.Format("UPDATE tbSalesMain SET PollCount = 0 WHERE RecordType = 'H' And TransactionId = {0} And TransactionVersion = {1}{2}", transactionId, transactionVersion, SybaseCommitWork)
        Dim sybErrorMessage As String = Nothing

        If (Not RENVATECGeneric_Execute(True, query.ToString(), sybErrorMessage)) Then
            LogEvent(String.Format("DoNotCountAsTransaction SQL Error: {0}{1}{1}Query: {2}", sybErrorMessage, vbCrLf, query.ToString()), EventLogEntryType.Error, 0)
            Return False
        End If

        Return True

    End Function

End Module

End Namespace
