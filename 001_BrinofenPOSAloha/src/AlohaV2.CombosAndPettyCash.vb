' Turns rows from the Aloha grind tables into sales records through InsertRow, in three areas:
' combo items on the current check, petty cash movements for the business day, and cashier drawer
' opens. The petty cash area has two paths. One reads GNDSALE alone; the other walks GNDPETTYCASH
' and matches each row back to a GNDSALE row. Both build a deterministic transaction id from the
' row's time fields and ask SalesMainService whether that id already exists before inserting, so a
' rerun skips work already done. Shared members such as CurrentCheck, CurrentDOB, CurrentEmployee
' and CurrentTransactionVersion are read by the inserts, and some are set here, so the calling
' order matters.
Imports RENVATEC.Utilities.MxDataUtility
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common
Imports Brinofen.Services.LiveLink

Partial Public Class AlohaV2

#Region "Private Member Variables"

#End Region
#Region "Insert Polls"

    ''' <summary>
    ''' Inserts the record for combo items, such as V, L, R.
    ''' </summary>
    ''' <returns>True if a combo item was inserted.</returns>
    Private Function InsertComboItem(ByVal entryId As Long, ByVal applyTax As Integer, ByRef previousComboId As Long, Optional ByRef comboSalesMainId As Integer = -1, Optional ByRef isRefund As Boolean = False, Optional ByRef previousComboIDs As List(Of Long) = Nothing) As Boolean
        ' An entry id of zero never reaches the table lookup and counts as not inserted.
        If entryId = 0 Then Return False

        Try

            Dim records As DataRow()
            'look for combos of every kind V,L,R, NOT modifiers
            records = GNDLINEPRO.Tables(0).Select(String.Format("CHECKID = {0} AND ENTRYID = {1}", CurrentCheck, entryId))
            If records IsNot Nothing And records.Length > 0 Then
                'get the combo id for the item
                Dim comboId As Long = EvalNull(records(0).Item("ID"), "0")
                ' previousComboId and previousComboIDs are ByRef and are updated after a
                ' successful insert, so later calls for other lines of the same combo return False
                ' here and the combo is written only once.
                If previousComboId = comboId OrElse previousComboIDs.Contains(comboId) Then
                    'this is a combo and the check for the combo has already been processed
                    Return False
                End If
                'the combo has not yet been inserted
                Dim sizeSuffix As String = GetComboSizeSuffix(comboId)

                Dim tempTypeId As Integer = EvalNull(records(0).Item("TYPEID"))
                ' The PLU code is the TYPEID text followed by the size suffix; for example, TYPEID
                ' 105 with a "_V" match gives "105_V", and with no match it stays "105".
                Dim tempPluCode As String = String.Format("{0}{1}", EvalNull(records(0).Item("TYPEID")), sizeSuffix)
                Dim inventoryUse As Integer

                'Set the inventoryUse value based on whether or not this is a sale of refund
                If isRefund Then
                    ' For a refund, configuration decides whether inventory usage is zeroed or
                    ' reversed to -1; a sale always uses 1. The value goes into the quantity slot
                    ' of the inserted row.
                    inventoryUse = If(Common.LiveLinkConfiguration.AlohaSetRefundedInventoryUsageToZero, 0, -1)
                Else
                    inventoryUse = 1
                End If

                Dim taxDescription As String = GetTaxDescription(applyTax)

                ' Writes one "I" row for the combo on the current check, with empty subtypes, zero
                ' amounts, the current employee, register and business date, and the caller's
                ' comboSalesMainId.
                Me.InsertRow("I",
                             String.Empty,
                             String.Empty,
                             CurrentCheck,
                             CurrentTransactionTime,
                             inventoryUse,
                             0,
                             CurrentEmployee,
                             CurrentEmployeeName,
                             tempPluCode,
                             tempTypeId,
                             CurrentRegisterID,
                             applyTax,
                             0,
                             0,
                             CurrentDOB,
                             0,
                             0,
                             CurrentTransactionVersion,
                             taxDescription,
                             comboSalesMainId,
                             Nothing)

                previousComboId = comboId
                previousComboIDs.Add(comboId)
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Any exception is logged rather than rethrown, and control falls through to the final
            ' Return False.
            LogEvent(EventLogEntryType.Error, "Insert Combo Item Exception: {0}", ex.ToString)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Picks the suffix in a fixed order. A non-head line (ITEMID &gt; 0) of TYPE 14 for this combo
    ''' id gives "_V". Otherwise the head line (ITEMID = 0) decides: TYPE 16 gives "_R" and TYPE 17
    ''' gives "_L". Any other case returns an empty string.
    ''' </summary>
    Private Function GetComboSizeSuffix(ByVal currentComboId As Long) As String
        'look if it's a "V" combo. Alcohol combos are not V
        Dim comboCheck As DataRow() = GNDLINEPRO.Tables(0).Select(String.Format("CHECKID = {0} AND ID = {1}  AND ITEMID > 0 AND TYPE = {2}", CurrentCheck, currentComboId, 14))
        If Me.HasRecord(comboCheck) Then Return "_V"
        'look for a combo head "R" or "L"
        Dim records As DataRow() = GNDLINEPRO.Tables(0).Select(String.Format("CHECKID = {0} AND ID = {1} AND ITEMID = 0", CurrentCheck, currentComboId))
        If Me.HasRecord(records) Then
            ' A null TYPE evaluates to 0, which matches neither head type and so yields no suffix.
            Dim value As Integer = CInt(EvalNull(records(0)("TYPE"), "0"))
            If value = 16 Then Return "_R"
            If value = 17 Then Return "_L"

        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Treats both a null array and an empty array as "no match", so callers can index element 0
    ''' right after a True result.
    ''' </summary>
    Private Function HasRecord(records As DataRow()) As Boolean
        Return records IsNot Nothing AndAlso records.Length > 0
    End Function

#End Region
#Region "Petty Cash"

    ''' <summary>
    ''' Builds petty cash transactions from GNDSALE rows with TYPE 15 and OCCASION 1 for the current
    ''' business date, using the sort order given in the Select. Each row becomes a header, an
    ''' operator shift and a financial record, and all three share one transaction id.
    ''' </summary>
    Private Sub ProcessPettyCashWithoutGNDPettyCash()

        'Delete archived version 3 transactions that are PettyCash
        SalesMainService.ReverseArchivedTransactionVersionPettyCashTransactions(EntityID, CurrentDOB)
        CurrentTransactionVersion = 4

        Try
            ''There may be multiple Start Float, Drawer Skim, or Drawer Loan transactions for the business day.
            ''For each row, see if that transaction id has been inserted for the business day.
            ''If not, insert the transaction header and financial records.
            Dim filter As String = String.Format("TYPE = {0} AND DOB = '{1}' AND OCCASION = 1", 15, CurrentDOB)

            Dim salesRecords As DataRow() = GNDSALE.Tables("GNDSALE").Select(filter, "DOB, TYPE, EMPLOYEE, TYPEID, OPENHOUR, OPENMIN ASC")
            If salesRecords IsNot Nothing AndAlso salesRecords.Length > 0 Then

                For Each pettyCashGrindRow In salesRecords
                    Dim clerkId As Integer = TryGetValueFromRow(Of Integer)(pettyCashGrindRow, "EMPLOYEE", 0)
                    Dim pettyCashId As Integer = TryGetValueFromRow(Of Integer)(pettyCashGrindRow, "TYPEID", 0)
                    ' Gives an integer built from SHIFT and CLOSEHOUR (see
                    ' GetShiftAndCheckoutNumber). It feeds only the operator shift record here.
                    Dim shiftAndCheckoutNumber As Integer = GetShiftAndCheckoutNumber(pettyCashGrindRow)
                    Dim pettyCashTypeAndRunningCount As Integer = GetTypeIdAndPettyCashRunningCountWithoutGNDPettyCash(pettyCashGrindRow)
                    ' The third argument is the row's TYPEID, so the transaction id depends on
                    ' employee, open hour, open minute and TYPEID; two rows that share all four
                    ' resolve to the same id.
                    Dim transactionId As Long = GetTransactionIdWithoutGNDPettyCash(pettyCashGrindRow, clerkId, pettyCashTypeAndRunningCount)

                    'Check if the transaction has already been inserted
                    If SalesMainService.CheckExistsForEmployee(EntityID, transactionId, clerkId, CurrentDOB) = False Then
                        'The transaction has not yet been inserted
                        Dim clerkName As String = GetEmployeeName(clerkId)
                        ' The register comes from the DRAWERID column, defaulting to 0 when it
                        ' cannot be read.
                        Dim registerId As Integer = TryGetValueFromRow(Of Integer)(pettyCashGrindRow, "DRAWERID", 0)
                        Dim pettyCashCodeName As String = GetPettyCashPluCode(pettyCashId)
                        Dim recordSubType As String = GetPettyCashRecordSubType(pettyCashId)
                        Dim pollCount As Integer = TryGetValueFromRow(Of Integer)(pettyCashGrindRow, "COUNT", 0)
                        Dim pollAmount As Double = GetPollAmount(pettyCashGrindRow, pettyCashId)
                        ' The subtype is passed in because start float, drawer loan and drawer
                        ' skim rows may take their time from the drawer table instead of the sale
                        ' row.
                        Dim transactionTimeString As String = GetTransactionTimeString(pettyCashGrindRow, clerkId, recordSubType)

                        ' The three inserts run in this order with the same transaction id and
                        ' time string; the header carries the subtype and the financial row
                        ' carries the signed amount and PLU code.
                        InsertHeaderRecord(clerkId, transactionId, transactionTimeString, clerkName, recordSubType, registerId)
                        InsertOperatorShiftRecord(clerkId, shiftAndCheckoutNumber, transactionId, transactionTimeString, clerkName, registerId)
                        InsertFinancialRecord(clerkId, pettyCashId, transactionId, pollAmount, transactionTimeString, clerkName, recordSubType, registerId, pollCount, pettyCashCodeName)
                    End If
                Next
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert Petty Cash Exception: {0}", ex.ToString)
        End Try

    End Sub

    Private Function GetTypeIdAndPettyCashRunningCountWithoutGNDPettyCash(ByVal pettyCashGrindRow As DataRow) As Integer
        ' TYPEID is read as an integer (0 if missing), held as text and parsed back, so the result
        ' is just the TYPEID value.
        Dim typeStr As String = TryGetValueFromRow(Of Integer)(pettyCashGrindRow, "TYPEID", 0)

        Return Integer.Parse(typeStr)
    End Function

    Private Function GetTransactionIdWithoutGNDPettyCash(ByVal GNDSALE_PettyCashRow As DataRow,
                                            ByVal clerkId As Integer,
                                            ByVal shiftAndCheckoutNumber As Integer) As Long

        Dim openHour As Integer = TryGetValueFromRow(Of Integer)(GNDSALE_PettyCashRow, "OPENHOUR", 0)
        Dim openMinute As Integer = TryGetValueFromRow(Of Integer)(GNDSALE_PettyCashRow, "OPENMIN", 0)

        ' The GNDSALE row gives only hour and minute, so ids in this path have no seconds
        ' component, unlike the GNDPETTYCASH path.
        Dim row As Long = GenerateUniqueIdForPettyCashRowWithoutGNDPettyCash(openHour, openMinute, shiftAndCheckoutNumber)
        Return GetTransactionIdForShiftLong(False, clerkId, row)

    End Function

    ''' <summary>
    ''' Generates a unique id for the petty cash row.
    ''' </summary>
    ''' <remarks>{petty cash design time id}{open hour}{open min}{shift and checkout num}</remarks>
    Private Function GenerateUniqueIdForPettyCashRowWithoutGNDPettyCash(ByVal openHour As Integer, ByVal openMinute As Integer, ByVal shiftAndCheckoutNumber As Integer) As Long
        ' Hour and minute are each left-padded to two digits so that the later concatenation has a
        ' fixed width in the middle.
        Dim milliseconds As String = String.Format("{0}{1}", openHour.ToString.PadLeft(2, "0"c), openMinute.ToString.PadLeft(2, "0"c))
        ' The prefix 15 is followed by HHMM and then the last value unpadded; for example, hour 9,
        ' minute 5 and value 23 give "15" + "0905" + "23" = 15090523. A large trailing value could
        ' make the result exceed Long and make the parse throw.
        Return Long.Parse(String.Format("{0}{1}{2}", 15, milliseconds, shiftAndCheckoutNumber))
    End Function

    ''' <summary>
    ''' Drives petty cash from the GNDPETTYCASH table in MXPETTY. Each row is matched to its GNDSALE
    ''' counterpart, which supplies the shift, count, amount and time used in the inserts. Rows
    ''' without a counterpart are logged and skipped.
    ''' </summary>
    Private Sub ProcessPettyCashWithGNDPettyCash()

        'Delete archived version 3 transactions that are PettyCash
        SalesMainService.ReverseArchivedTransactionVersionPettyCashTransactions(EntityID, CurrentDOB)
        CurrentTransactionVersion = 4

        ' Only OCCASION is filtered here; the business date is enforced later through the GNDSALE
        ' match, which requires DOB = CurrentDOB.
        Dim filter As String = String.Format("OCCASION = 1")

        Dim records As DataRow() = MXPETTY.Tables("GNDPETTYCASH").Select(filter, "PETYCASHID, EMPLOYEE, PETYCASHID, HOUR, MINUTE, SECOND ASC")
        For Each petty As DataRow In records

            Dim clerkId As Integer = TryGetValueFromRow(Of Integer)(petty, "EMPLOYEE", 0)
            Dim registerId As Integer = TryGetValueFromRow(Of Integer)(petty, "DRAWER", 0)
            Dim hour As Integer = TryGetValueFromRow(Of Integer)(petty, "HOUR", 0)
            Dim minute As Integer = TryGetValueFromRow(Of Integer)(petty, "MINUTE", 0)
            Dim second As Integer = TryGetValueFromRow(Of Integer)(petty, "SECOND", 0)
            Dim pettyCashId As Integer = TryGetValueFromRow(Of Integer)(petty, "TYPEID", 0)
            ' PETYCASHID is the value compared to GNDSALE's TYPEID and used for the PLU code and
            ' subtype. The TYPEID read just above is used only in the transaction id.
            Dim pettyCashReferenceNum As Integer = TryGetValueFromRow(Of Integer)(petty, "PETYCASHID", 0)
            Dim pollAmount As Double = TryGetValueFromRow(Of Double)(petty, "AMOUNT", 0)

            ' Each field is matched exactly against GNDSALE: the drawer against REVENUE, HOUR and
            ' MINUTE against OPENHOUR and OPENMIN, and the amount against AMOUNT. A difference in
            ' any one of them leaves the petty cash row unmatched.
            Dim filter2 = String.Format("TYPE = {0} AND DOB = '{1}' AND OCCASION = 1 AND EMPLOYEE = {2} AND REVENUE = {3} AND OPENHOUR = {4} AND OPENMIN = {5} AND TYPEID = {6} AND AMOUNT = {7}", 15, CurrentDOB, clerkId, registerId, hour, minute, pettyCashReferenceNum, pollAmount)
            'select *  from GNDSALE where TYPE = 15 AND DOB = '22-Mar-2016' AND occasion = 1 AND EMPLOYEE = 258 AND REVENUE = 1 AND OPENHOUR = 22 AND OPENMIN = 35 AND TYPEID = 23 AND AMOUNT = 20
            Dim GNDSALE_records = GNDSALE.Tables("GNDSALE").Select(filter2, "DOB, TYPE, EMPLOYEE, TYPEID, OPENHOUR, OPENMIN ASC")
            If GNDSALE_records Is Nothing Or GNDSALE_records.Length = 0 Then
                LogEvent(EventLogEntryType.Warning, $"GNDPettyCash record (Employee:{clerkId},Hour:{hour},Minute:{minute},Second:{second},Amount:{pollAmount}) is missing a GNDSALE record")
                Continue For
            End If
            ' When several GNDSALE rows match, only a warning is logged and the first row in the
            ' sort order is used.
            If GNDSALE_records.Count > 1 Then
                LogEvent(EventLogEntryType.Warning, $"Multiple GNSALE records for GNDPettyCash record (Employee:{clerkId},Hour:{hour},Minute:{minute},Second:{second},Amount:{pollAmount})")
            End If
            Dim GNDSALE_PettyCashRow As DataRow = GNDSALE_records.FirstOrDefault()

            Dim shiftAndCheckoutNumber As Integer = GetShiftAndCheckoutNumber(GNDSALE_PettyCashRow)
            ' The id uses hour, minute and second from GNDPETTYCASH plus its TYPEID, so two
            ' entries in the same minute still get different ids when their seconds differ.
            Dim transactionId As Long = GetTransactionIdWithGNDPettyCash(hour, minute, second, clerkId, pettyCashId)

            'Check if the transaction has already been inserted
            If SalesMainService.CheckExistsForEmployee(EntityID, transactionId, clerkId, CurrentDOB) = False Then
                'The transaction has not yet been inserted
                Dim clerkName As String = GetEmployeeName(clerkId)

                Dim pettyCashCodeName As String = GetPettyCashPluCode(pettyCashReferenceNum)
                Dim recordSubType As String = GetPettyCashRecordSubType(pettyCashReferenceNum)
                Dim pollCount As Integer = TryGetValueFromRow(Of Integer)(GNDSALE_PettyCashRow, "COUNT", 0)

                Dim transactionTimeString As String = GetTransactionTimeString(GNDSALE_PettyCashRow, clerkId, recordSubType)
                ' The amount written comes from the matched GNDSALE row, sign-adjusted by type,
                ' not from the GNDPETTYCASH AMOUNT read earlier, which served only for matching
                ' and logging.
                Dim pollAmt As Double = GetPollAmount(GNDSALE_PettyCashRow, pettyCashReferenceNum)

                InsertHeaderRecord(clerkId, transactionId, transactionTimeString, clerkName, recordSubType, registerId)
                InsertOperatorShiftRecord(clerkId, shiftAndCheckoutNumber, transactionId, transactionTimeString, clerkName, registerId)
                InsertFinancialRecord(clerkId, pettyCashReferenceNum, transactionId, pollAmt, transactionTimeString, clerkName, recordSubType, registerId, pollCount, pettyCashCodeName)
            End If

        Next

    End Sub

    Private Function GetTransactionIdWithGNDPettyCash(ByVal hour As Integer,
                                            ByVal minute As Integer,
                                            ByVal second As Integer,
                                            ByVal clerkId As Integer,
                                            ByVal shiftAndCheckoutNumber As Integer) As Long

        Dim row As Long = GenerateUniqueIdForPettyCashRowWithGNDPettyCash(hour, minute, second, shiftAndCheckoutNumber)
        Return GetTransactionIdForShiftLong(False, clerkId, row)

    End Function

    ''' <summary>
    ''' Generates a unique id for the petty cash row.
    ''' </summary>
    ''' <remarks>{petty cash design time id}{hour}{min}{second}{shiftAndCheckoutNumber}</remarks>
    Private Function GenerateUniqueIdForPettyCashRowWithGNDPettyCash(ByVal hour As Integer,
                                                         ByVal minute As Integer,
                                                         ByVal second As Integer,
                                                         ByVal shiftAndCheckoutNumber As Integer) As Long
        ' Each time part is padded to two digits; for example, 9:05:07 gives "090507".
        Dim milliseconds As String = String.Format("{0}{1}{2}", hour.ToString.PadLeft(2, "0"c), minute.ToString.PadLeft(2, "0"c), second.ToString.PadLeft(2, "0"c))
        ' For example, prefix 15, "090507" and value 23 give 1509050723.
        Return Long.Parse(String.Format("{0}{1}{2}", 15, milliseconds, shiftAndCheckoutNumber))
    End Function

    ''' <summary>
    ''' Joins SHIFT with CLOSEHOUR padded to three digits; for example, shift 2 and close hour 14
    ''' give "2" + "014" = 2014. Missing values default to 0, so the result is 0 when both are
    ''' missing.
    ''' </summary>
    Private Function GetShiftAndCheckoutNumber(ByVal GNDSALE_PettyCashRow As DataRow) As Integer

        Dim shiftId As Integer = TryGetValueFromRow(Of Integer)(GNDSALE_PettyCashRow, "SHIFT", 0)
        Dim closeHour As Integer = TryGetValueFromRow(Of Integer)(GNDSALE_PettyCashRow, "CLOSEHOUR", 0)
        Return Integer.Parse(String.Format("{0}{1}", shiftId, closeHour.ToString.PadLeft(3, "0"c)))

    End Function

    ''' <summary>
    ''' Counts GNDSALE petty cash rows for the same employee, open hour, open minute and TYPEID on
    ''' the current date, and is True only when more than one row shares that key.
    ''' </summary>
    Private Function HasDuplicatePettyCashOccurancesByHourAndMinute(ByVal pettyCashGrindRow As DataRow) As Boolean

        Dim clerkId As Integer = TryGetValueFromRow(Of Integer)(pettyCashGrindRow, "EMPLOYEE", 0)
        Dim openHour As Integer = TryGetValueFromRow(Of Integer)(pettyCashGrindRow, "OPENHOUR", 0)
        Dim openMin As Integer = TryGetValueFromRow(Of Integer)(pettyCashGrindRow, "OPENMIN", 0)
        Dim pettyCashId As Integer = TryGetValueFromRow(Of Integer)(pettyCashGrindRow, "TYPEID", 0)
        Dim filter As String = String.Format("TYPE = {0} AND DOB = '{1}' AND OCCASION = 1 AND EMPLOYEE = {2} AND OPENHOUR = {3} AND OPENMIN = {4} AND TYPEID = {5}", 15, CurrentDOB, clerkId, openHour, openMin, pettyCashId)

        Dim records As DataRow() = GNDSALE.Tables("GNDSALE").Select(filter)
        Return records.Length > 1

    End Function

    ''' <summary>
    ''' PettyCash is the default. The branches are tested in order, so an id listed under several
    ''' configured types takes the first match: loan or start float first, then skim, paid in and
    ''' paid out.
    ''' </summary>
    Private Function GetPettyCashRecordSubType(ByVal pettyCashId As Integer) As String

        ' The returned text is later compared in GetTransactionTimeString to choose where the
        ' event time comes from.
        Dim recordSubType As String = Sales.GetRecordType(FinancialRecordSubType.PettyCash)
        If IsPettyCashTypeDrawerLoan(pettyCashId) OrElse IsPettyCashTypeStartFloat(pettyCashId) Then
            recordSubType = Sales.GetRecordType(FinancialRecordSubType.FloatDecreaseCashIn)
        ElseIf IsPettyCashTypeDrawerSkim(pettyCashId) Then
            recordSubType = Sales.GetRecordType(FinancialRecordSubType.FloatIncreaseCashOut)
        ElseIf IsPettyCashTypePaidIn(pettyCashId) Then
            recordSubType = Sales.GetRecordType(FinancialRecordSubType.PaidIn)
        ElseIf IsPettyCashTypePaidOut(pettyCashId) Then
            recordSubType = Sales.GetRecordType(FinancialRecordSubType.PaidOut)
        End If

        Return recordSubType

    End Function

    ''' <summary>
    ''' Start float, skim and loan ids get fixed codes, tested in that order. All other ids,
    ''' including paid in and paid out, use the name from the PET table.
    ''' </summary>
    Private Function GetPettyCashPluCode(ByVal pettyCashId As Integer) As String

        If IsPettyCashTypeStartFloat(pettyCashId) Then
            Return "StartingFloat"
        ElseIf IsPettyCashTypeDrawerSkim(pettyCashId) Then
            Return "DrawerSkim"
        ElseIf IsPettyCashTypeDrawerLoan(pettyCashId) Then
            Return "DrawerLoan"
        Else
            Return GetPettyCashName(pettyCashId)
        End If

    End Function

    ''' <summary>
    ''' Returns an empty string when the PET table is not loaded or has no row with this id.
    ''' </summary>
    Private Function GetPettyCashName(pettyCashId As Integer) As String
        Dim result As String = String.Empty
        If PET IsNot Nothing Then
            Dim petRecords As DataRow() = PET.Tables("PET").Select(String.Format("ID = {0}", pettyCashId))
            If petRecords IsNot Nothing AndAlso petRecords.Length > 0 Then
                result = EvalNull(petRecords(0)("NAME"))
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Same lookup pattern as GetPettyCashName, but against the ODR table; an empty string means no
    ''' table or no row.
    ''' </summary>
    Private Function GetOrderModeName(orderModeId As Integer) As String
        Dim result As String = String.Empty
        If ODR IsNot Nothing Then
            Dim orderRecords As DataRow() = ODR.Tables("ODR").Select(String.Format("ID = {0}", orderModeId))
            If orderRecords IsNot Nothing AndAlso orderRecords.Length > 0 Then
                result = EvalNull(orderRecords(0)("NAME"))
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Skim and paid out amounts are negated so that money leaving the drawer is negative; for
    ''' example, an AMOUNT of 20 for a skim id becomes -20. Other types keep the stored sign.
    ''' </summary>
    Private Function GetPollAmount(ByVal GNDSALE_PettyCashRow As DataRow, ByVal pettyCashId As Integer) As Double

        Dim pollAmount As Double = TryGetValueFromRow(Of Double)(GNDSALE_PettyCashRow, "AMOUNT", 0)
        If IsPettyCashTypeDrawerSkim(pettyCashId) OrElse IsPettyCashTypePaidOut(pettyCashId) Then pollAmount *= -1
        Return pollAmount

    End Function

    ''' <summary>
    ''' Compares exact strings after splitting on commas, so a configured entry with surrounding
    ''' spaces such as " 5" does not match id 5.
    ''' </summary>
    Private Function IsIdInList(id As Integer, list As String) As Boolean
        Dim ids = list.Split(","c)
        Return ids.Contains(id.ToString)
    End Function

    Private Function IsPettyCashTypeStartFloat(ByVal pettyCashId As Integer) As Boolean
        Return IsIdInList(pettyCashId, Common.LiveLinkConfiguration.AlohaPettyCashStartFloatIDs)
    End Function

    Private Function IsPettyCashTypeDrawerSkim(ByVal pettyCashId As Integer) As Boolean
        Return IsIdInList(pettyCashId, Common.LiveLinkConfiguration.AlohaPettyCashDrawerSkimIDs)
    End Function

    Private Function IsPettyCashTypeDrawerLoan(ByVal pettyCashId As Integer) As Boolean
        Return IsIdInList(pettyCashId, Common.LiveLinkConfiguration.AlohaPettyCashDrawerLoanIDs)
    End Function

    Private Function IsPettyCashTypePaidIn(ByVal pettyCashId As Integer) As Boolean
        Return IsIdInList(pettyCashId, Common.LiveLinkConfiguration.AlohaPettyCashPaidInIDs)
    End Function

    Private Function IsPettyCashTypePaidOut(ByVal pettyCashId As Integer) As Boolean
        Return IsIdInList(pettyCashId, Common.LiveLinkConfiguration.AlohaPettyCashPaidOutIDs)
    End Function

    Private Function InsertHeaderRecord(ByVal clerkId As Integer,
                                           ByVal transactionId As Long,
                                           ByVal transactionTimeString As String,
                                           ByVal clerkName As String,
                                           ByVal RecordSubType As String,
                                          ByVal registerID As Integer) As Boolean

        ' Writes the transaction header with CheckHeader as both subtypes. The petty cash subtype
        ' goes in the slot that InsertFinancialRecord fills with the PLU code, and all amounts are
        ' zero.
        Return InsertRow(Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.Header),
                         Sales.GetRecordType(HeaderRecordSubType.CheckHeader),
                         Sales.GetRecordType(HeaderRecordSubType.CheckHeader),
                         transactionId,
                         transactionTimeString,
                         0,
                         0,
                         clerkId,
                         clerkName,
                         RecordSubType,
                         0,
                         registerID,
                         0,
                         0,
                         CurrentDOB,
                         0.0,
                         0.0,
                         CurrentTransactionVersion,
                         "",
                         Nothing)

    End Function

    Private Sub InsertOperatorShiftRecord(ByVal clerkId As Integer,
                                             ByVal shiftAndCheckoutNumber As Integer,
                                             ByVal transactionId As Long,
                                             ByVal transactionTimeString As String,
                                             ByVal clerkName As String,
                                             ByVal registerID As Integer)

        ' Writes the OperatorShift business event, with shiftAndCheckoutNumber placed in both
        ' slots that the financial record uses for count and amount.
        InsertRow(Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.BusinessEvent),
                  "OperatorShift",
                  "OperatorShift",
                  transactionId,
                  transactionTimeString,
                  shiftAndCheckoutNumber,
                  shiftAndCheckoutNumber,
                  clerkId,
                  clerkName,
                  "OperatorShift",
                  0,
                  registerID,
                  0,
                  0,
                  CurrentDOB,
                  0.0,
                  0.0,
                  CurrentTransactionVersion,
                  "",
                  Nothing)

    End Sub

    Private Sub InsertFinancialRecord(ByVal clerkId As Integer,
                                             ByVal PLUCodeID As Integer,
                                             ByVal transactionId As Long,
                                             ByVal pollAmount As Double,
                                              ByVal transactionTimeString As String,
                                              ByVal clerkName As String,
                                              ByVal RecordSubType As String,
                                              ByVal registerID As Integer,
                                              ByVal pollCount As Integer,
                                              ByVal PLUCode As String)

        ' Writes the money movement: the subtype is used for both subtype slots, and the count,
        ' signed amount, PLU code and petty cash id go in the positions the other records leave at
        ' zero.
        InsertRow(Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.Financial),
                  RecordSubType,
                  RecordSubType,
                  transactionId,
                  transactionTimeString,
                  pollCount,
                  pollAmount,
                  clerkId,
                  clerkName,
                  PLUCode,
                  PLUCodeID,
                  registerID,
                  0,
                  0,
                  CurrentDOB,
                  0.0,
                  0.0,
                  CurrentTransactionVersion,
                  "",
                  Nothing)

    End Sub

    Private Function GetTransactionTimeString(ByVal dataRow As DataRow, clerkId As Long, recordSubType As String) As String
        Dim result As DateTime
        Dim hour As Integer = TryGetValueFromRow(Of Integer)(dataRow, "OPENHOUR", 0)
        Dim minute As Integer = TryGetValueFromRow(Of Integer)(dataRow, "OPENMIN", 0)

        Dim isStartFloat As Boolean = False, isDrawerSkim As Boolean = False
        ' Only the two float subtypes are recognised. Start float and drawer loan both map to
        ' FloatDecreaseCashIn and so take the start float branch, and skim maps to
        ' FloatIncreaseCashOut.
        If recordSubType = Sales.GetRecordType(Of FinancialRecordSubType)(FinancialRecordSubType.FloatDecreaseCashIn) Then
            isStartFloat = True
        ElseIf recordSubType = Sales.GetRecordType(Of FinancialRecordSubType)(FinancialRecordSubType.FloatIncreaseCashOut) Then
            isDrawerSkim = True
        End If

        Dim drawerRecords As DataRow()
        If isDrawerSkim Then
            ' Skim times come from drawer rows with STATE 1 or 2; all other subtypes query STATE 3
            ' rows. In both cases the row must match on employee, date, hour and minute.
            drawerRecords = GNDDRWR.Tables("GNDDRWR").Select($"EMPLOYEE = {clerkId} AND DOB = '{CurrentDOB}' AND HOUR = {hour} AND MINUTE = {minute} AND (STATE = {1} OR STATE = {2})")
        Else
            drawerRecords = GNDDRWR.Tables("GNDDRWR").Select($"EMPLOYEE = {clerkId} AND DOB = '{CurrentDOB}' AND STATE = {3} AND HOUR = {hour} AND MINUTE = {minute}")
        End If
        ' Drawer rows are used only for the two float subtypes, and then the first row's SYSDATE
        ' and seconds give the time. Other subtypes, or float rows with no drawer match, fall back
        ' to DOB and OPENHOUR/OPENMIN with no seconds, which gives a :00 seconds value.
        If drawerRecords IsNot Nothing AndAlso drawerRecords.Length > 0 AndAlso (isStartFloat OrElse isDrawerSkim) Then
            result = GetEventTime(drawerRecords(0), "SYSDATE", "HOUR", "MINUTE", "SECOND")
        Else
            result = GetEventTime(dataRow, "DOB", "OPENHOUR", "OPENMIN", "")
        End If
        ' Formats the time as day, abbreviated month name, four-digit year and 24-hour time, the
        ' same pattern ProcessCashierOpen uses.
        Return String.Format("{0:dd-MMM-yyyy HH:mm:ss}", result)
    End Function

#End Region
#Region "CashierOpen"

    ''' <summary>
    ''' Creates cashier open transactions from STATE 3 drawer rows for the business date, taken in
    ''' ACCTIME order. Each row is tied to the employee's shift in TIME by its clock time.
    ''' CurrentEmployee and CurrentEmployeeName are overwritten on each iteration and stay set after
    ''' the loop.
    ''' </summary>
    Private Sub ProcessCashierOpen()
        Dim shiftAndCheckoutNumber As Integer
        Dim transactionId As Long
        Try
            'select * from GNDDRWR where DOB = '22-Mar-2017' AND STATE = 3 order by ACCTIME ASC
            Dim records As DataRow() = GNDDRWR.Tables("GNDDRWR").Select(String.Format("DOB = '{0}' AND STATE = {1}", CurrentDOB, 3), "ACCTIME ASC")
            For Each Opn As DataRow In records
                Dim shiftId As Integer = 0
                CurrentEmployee = Opn.Item("EMPLOYEE")
                ' Drawer rows whose employee is missing from EMP are logged and skipped before any
                ' shift lookup.
                If EMP.Tables("EMP").Select(String.Format("ID = {0}", CurrentEmployee)) Is Nothing Or EMP.Tables("EMP").Select(String.Format("ID = {0}", CurrentEmployee)).Count = 0 Then
                    LogEvent(EventLogEntryType.Error, "Process Cashier Open: No Employee record in EMP.DBF for employeeid {0}", CurrentEmployee)
                    Continue For
                End If

                Dim empRow As DataRow = EMP.Tables("EMP").Select(String.Format("ID = {0}", CurrentEmployee))(0)
                ' The name is first and last name joined by a space and trimmed, so a missing part
                ' leaves no stray space.
                CurrentEmployeeName = String.Format("{0} {1}", EvalNull(empRow.Item("FIRSTNAME")), EvalNull(empRow.Item("LASTNAME"))).Trim
                Dim Clck As DateTime = GetEventTime(Opn, "SYSDATE", "HOUR", "MINUTE", "SECOND")
                Dim lastInTime As DateTime
                Dim lastOutTime As DateTime
                If Not TIME Is Nothing Then
                    'Loop through the employee shifts
                    Dim shifts As DataRow() = TIME.Tables(0).Select((String.Format("DATE = '{0}' AND EMPLOYEE = '{1}'", CurrentDOB, CurrentEmployee)))
                    For Each Shft As DataRow In shifts
                        lastInTime = GetEventTime(Shft, "SYSDATEIN", "INHOUR", "INMINUTE", "")
                        lastOutTime = GetEventTime(Shft, "SYSDATEOUT", "OUTHOUR", "OUTMINUTE", "")

                        ' A shift matches when the drawer time is at or after clock-in and before
                        ' one minute past clock-out, so an event in the clock-out minute still
                        ' counts. The first matching shift wins.
                        If Clck >= lastInTime And Clck < lastOutTime.AddMinutes(1) Then
                            shiftId = Shft.Item("SHIFT_ID")
                            ' SHIFT_ID is raised by one so that a matched SHIFT_ID of 0 still
                            ' gives a nonzero value; shiftId = 0 then means only that no shift
                            ' matched.
                            shiftId += 1
                            Exit For
                        End If
                    Next
                    If shiftId <> 0 Then

                        'Check If the Employee ClockedIn within this turn
                        shiftAndCheckoutNumber = GetCheckoutNumber(shiftId, lastInTime, lastOutTime, Clck)

                        If shiftAndCheckoutNumber <> 0 Then

                            ' The id is the digit 3, the employee padded to five digits, the shift
                            ' padded to two and the checkout number padded to two, converted from
                            ' text to Long. For example, employee 258, shift 2 and checkout 1 give
                            ' 3002580201.
                            transactionId = $"{3}{CurrentEmployee.ToString.PadLeft(5, "0"c)}{shiftId.ToString.PadLeft(2, "0"c)}{shiftAndCheckoutNumber.ToString.PadLeft(2, "0"c)}"
                            ' The count joins the shift with the checkout number padded to three
                            ' digits; for example, shift 2 and checkout 1 give 2001.
                            Dim count As Integer = $"{shiftId}{shiftAndCheckoutNumber.ToString.PadLeft(3, "0"c)}"

                            'Check if the transaction has already been inserted
                            If SalesMainService.CheckExistsForEmployee(EntityID, transactionId, CurrentEmployee, CurrentDOB) = False Then
                                InsertCashierOpenRecords(count, transactionId, $"{Clck:dd-MMM-yyyy HH:mm:ss}")
                            End If

                        End If


                    End If
                End If
            Next

        Catch ex As Exception
            ' A failure on any row is logged and ends the whole loop, so drawer rows after the
            ' failing one are not processed in this call.
            LogEvent(EventLogEntryType.Error, "Process Cashier Open. Exception: {0}", ex.ToString)
        End Try

    End Sub

#End Region

End Class
