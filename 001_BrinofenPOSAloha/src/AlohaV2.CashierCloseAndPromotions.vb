' Turns the day's cashier-close rows from the exported ground-sale tables into operator event,
' shift, variance and no-sale rows in tbSalesMain, and decides whether promotions and comps on a
' check are recorded per item. ProcessCashierClose walks each close row and works out the employee
' name, the shift window and the close time. It derives a shift-and-checkout number and a
' transaction ID, then passes them to InsertCashierCloseRecords, which writes its rows in a fixed
' order through InsertRow and InsertNoSale. The insert helpers read shared class state
' (CurrentEmployee, CurrentEmployeeName, CurrentDOB, CurrentRegisterID,
' CurrentTransactionVersion), so ProcessCashierClose must set the employee fields for a row before
' calling them. The promo and comp checks read CurrentCheck and comma-separated name lists from
' LiveLinkConfiguration.
#Region " Imports "

Imports System.Runtime.InteropServices

Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common
Imports Brinofen.Services.LiveLink
Imports RENVATEC.Utilities

#End Region

Partial Public Class AlohaV2

#Region " Member Variables "

#End Region

#Region " Functions And Subs "

    ''' <summary>
    ''' Handles each close row for CurrentDOB on its own: it resolves the close time, skips a row
    ''' whose transaction is already stored for the employee, and writes the close records
    ''' otherwise. Any exception ends the loop, so the rows after the failing one are not processed.
    ''' </summary>
    Private Sub ProcessCashierClose()
        Dim ShiftAndCheckoutNumber As Integer

        Dim file As String = IO.Path.Combine(Me._importFilePath, "Aloha.ini")
        Dim sKey As String = Space(5)
        Dim GroupName As String = "IBERTECH"
        Dim KeyName As String = "OPENTIME"
        Dim DefValue As String = ""
        ' The OPENTIME value is read into a five-character buffer and is later parsed as HHMM from
        ' its first four characters. A value that CInt cannot convert throws, and the outer Catch
        ' logs it.
        GetPrivateProfileString(GroupName, KeyName, DefValue, sKey, 5, file)

        Dim dr As DataRow

        Try
            ' Type 22 rows with a close hour above zero are the close records; each row is one
            ' checkout within an employee's shift.
            Dim drGNDSALE() As DataRow = GNDSALE.Tables("GNDSALE").Select(String.Format("TYPE = {0} AND DOB = '{1}' AND CLOSEHOUR > 0", 22, CurrentDOB))

            If drGNDSALE Is Nothing = False Then
                For Each dr In drGNDSALE

                    ' We are modeling the Operator context in SalesMain. Therefore, we
                    ' need to identify two things about the record.
                    ' 1st. - Employee ID. We may need to trace this back in EMP.DBF
                    ' 2nd. - Cashier shift times from TIME.DBF

                    CurrentEmployee = CType(dr("EMPLOYEE"), Integer)
                    Dim drEMP() As DataRow = EMP.Tables("EMP").Select(String.Format("ID = {0}", CurrentEmployee))

                    ' An employee with no EMP row is logged and skipped, so no close records are
                    ' written for it.
                    If drEMP Is Nothing = True Or drEMP.Count = 0 Then
                        LogEvent(Diagnostics.EventLogEntryType.Error, "Process Cashier Close: No Employee record in EMP.DBF for employeeid {0}", CurrentEmployee)
                        Continue For
                    End If

                    With drEMP(0)
                        CurrentEmployeeName = String.Format("{0} {1}", EvalNull(.Item("FIRSTNAME")), EvalNull(.Item("LASTNAME"))).Trim
                    End With

                    Dim ShiftID As Integer = CType(dr("SHIFT"), Integer)

                    Dim TypeID2 As Integer = CType(dr("TYPEID2"), Integer)

                    ' The time table is queried with SHIFT_ID one below the sale row's SHIFT. For
                    ' example, SHIFT 2 looks up SHIFT_ID '1'. If no row matches, the close time
                    ' keeps the business date.
                    Dim drTIME() As DataRow = TIME.Tables(0).Select(String.Format("DATE = '{0}' AND EMPLOYEE = '{1}' AND SHIFT_ID='{2}'", CurrentDOB, CurrentEmployee, ShiftID - 1))

                    Dim shiftStartTime, shiftEndTime As DateTime
                    Dim cashierCloseTime As DateTime = CDate(GetEventTime(dr, "DOB", "ORDERHOUR", "ORDERMIN", ""))
                    Dim cashierCloseTimeAdjusted As Boolean = False

                    If drTIME IsNot Nothing AndAlso drTIME.Length > 0 Then
                        shiftStartTime = CDate(GetEventTime(drTIME(0), "SYSDATEIN", "INHOUR", "INMINUTE", ""))
                        shiftEndTime = CDate(GetEventTime(drTIME(0), "SYSDATEOUT", "OUTHOUR", "OUTMINUTE", ""))

                        'Handle the case of a close that crosses midnight
                        If cashierCloseTime < shiftStartTime Then
                            ' For example, a shift starting 22:00 on the business date with a
                            ' close stamped 01:15 on that same date sorts before the start, so the
                            ' close takes the shift end's date. The flag then blocks the OPENTIME
                            ' rollover below from adding a second day.
                            cashierCloseTime = New DateTime(shiftEndTime.Year, shiftEndTime.Month, shiftEndTime.Day, cashierCloseTime.Hour, cashierCloseTime.Minute, 0)
                            cashierCloseTimeAdjusted = True
                        End If
                    End If

                    ' Concatenates the shift with the checkout padded to three digits. Shift 2
                    ' with checkout 5 gives "2005", which becomes 2005.
                    ShiftAndCheckoutNumber = CType(String.Format("{0}{1}", ShiftID, TypeID2.ToString.PadLeft(3, "0"c)), Integer)
                    ' The transaction key prefixes 22 to the shift-and-checkout number, so 2005
                    ' becomes 222005.
                    Dim transactionId As Long = GetTransactionIdForShift(False, CurrentEmployee, CType(String.Format("{0}{1}", 22, ShiftAndCheckoutNumber), Integer))

                    Dim pollCount As Integer = EvalNull(dr("COUNT"), 0)
                    Dim pollAmount As Double = EvalNull(dr("AMOUNT"), 0)
                    Dim overShort As Double = 0.0

                    ' The over/short amount comes from the first type 42 row with the same
                    ' employee, checkout and shift. It stays 0 if no such row exists.
                    Dim overShortTest() As DataRow = GNDSALE.Tables("GNDSALE").Select(String.Format("TYPE = {0} AND DOB = '{1}' AND EMPLOYEE = '{2}' AND TYPEID2 = '{3}' AND SHIFT = '{4}'", 42, CurrentDOB, CurrentEmployee, TypeID2, ShiftID))

                    If overShortTest IsNot Nothing AndAlso overShortTest.Length > 0 Then
                        overShort = EvalNull(overShortTest(0)("AMOUNT"), 0)
                    End If

                    ' Rows whose transaction already exists for this employee and day are skipped,
                    ' so running the same day again writes no duplicate close records.
                    If SalesMainService.CheckExistsForEmployee(Me.EntityID, transactionId, CurrentEmployee, CDate(CurrentDOB)) = False Then
                        Dim closeHour As Integer = MxDataUtility.TryGetValueFromRow(Of Integer)(dr, "ORDERHOUR", 0)
                        Dim closeMinute As Integer = MxDataUtility.TryGetValueFromRow(Of Integer)(dr, "ORDERMIN", 0)

                        ' A drawer row in state 4 at the close's exact hour and minute supplies a
                        ' time with seconds. Without one, the minute-level close time is moved one
                        ' second later.
                        Dim drGNDDRWR() As DataRow = GNDDRWR.Tables("GNDDRWR").Select(String.Format("EMPLOYEE = {0} AND DOB = '{1}' AND STATE = {2} AND HOUR = {3} AND MINUTE = {4}", CurrentEmployee, CurrentDOB, 4, closeHour, closeMinute))

                        If drGNDDRWR IsNot Nothing AndAlso drGNDDRWR.Length > 0 Then
                            cashierCloseTime = CDate(GetEventTime(drGNDDRWR(0), "SYSDATE", "HOUR", "MINUTE", "SECOND"))
                            cashierCloseTimeAdjusted = True
                        Else
                            cashierCloseTime = cashierCloseTime.AddSeconds(1)
                        End If

                        ' Only unadjusted times are compared with OPENTIME. For example, with
                        ' OPENTIME "0600", a close at 02:30 compares 230 < 600 and is moved to the
                        ' next calendar day.
                        If Not cashierCloseTimeAdjusted AndAlso cashierCloseTime.Hour * 100 + cashierCloseTime.Minute < CInt(sKey.Substring(0, 2)) * 100 + CInt(sKey.Substring(2, 2)) Then
                            cashierCloseTime = cashierCloseTime.AddDays(1)
                        End If

                        InsertCashierCloseRecords(ShiftAndCheckoutNumber, transactionId, String.Format("{0:dd-MMM-yyyy HH:mm:ss}", cashierCloseTime), pollCount, pollAmount, overShort)
                    End If
                Next
            End If
        Catch ex As Exception
            LogEvent(Diagnostics.EventLogEntryType.Error, "Insert Cashier Close Failed. Exception: {0}", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes three rows under one transaction and timestamp: a CashierOpen operator event, an
    ''' operator shift row carrying pollCount, and a CashierOpen shift row.
    ''' </summary>
    Private Sub InsertCashierOpenRecords(pollCount As Integer, transactionId As Long, drwrEventTime As String)
        InsertRow(Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.OperatorEvents), "OperatorEvent", "OperatorEvent", transactionId, drwrEventTime, 0, 0,
                  CurrentEmployee, CurrentEmployeeName, "CashierOpen", 0, CurrentRegisterID, 0, 0, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion)

        InsertRow(Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.OperatorShift), "OperatorShift", "OperatorShift", transactionId, drwrEventTime,
                  pollCount, 0, CurrentEmployee, CurrentEmployeeName, "OperatorShift", 0, CurrentRegisterID, 0, 0, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion)

        InsertRow(Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.OperatorShift), "CashierOpen", "CashierOpen", transactionId, drwrEventTime, 0, 0, CurrentEmployee, CurrentEmployeeName, "CashierOpen", 0, CurrentRegisterID, 0,
                  0, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion)
    End Sub

    ''' <summary>
    ''' Writes rows in this order: the close event, the shift row (whose count carries the
    ''' shift-and-checkout number), the over/short variance as an amount, any no-sale counts, and
    ''' finally the close totals. All rows share the transaction ID and event time.
    ''' </summary>
    Private Sub InsertCashierCloseRecords(shiftAndCheckoutNumber As Integer, transactionId As Long, drwrEventTime As String, cashierCloseCount As Integer, cashierCloseAmount As Double, cashOverShort As Double)
        InsertRow(Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.OperatorEvents), "OperatorEvent", "OperatorEvent", transactionId, drwrEventTime,
                  0, 0, CurrentEmployee, CurrentEmployeeName, CashierCloseString, 0, CurrentRegisterID, 0, 0, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion)

        InsertRow(Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.OperatorShift), "OperatorShift", "OperatorShift", transactionId, drwrEventTime,
                  shiftAndCheckoutNumber, 0, CurrentEmployee, CurrentEmployeeName, "OperatorShift", 0, CurrentRegisterID, 0,
                  0, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion)

        InsertRow(Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.OperatorCount), "CashierCloseVariance", "CashierCloseVariance", transactionId, drwrEventTime, 0, cashOverShort, CurrentEmployee,
                  CurrentEmployeeName, String.Empty, 0, CurrentRegisterID, 0, 0, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion)

        ' InsertNoSale catches its own exceptions, so a failure there still lets the final
        ' close-total row be written.
        InsertNoSale(transactionId, drwrEventTime)

        InsertRow(Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.OperatorShift), CashierCloseString, CashierCloseString, transactionId, drwrEventTime, cashierCloseCount, cashierCloseAmount,
                  CurrentEmployee, CurrentEmployeeName, CashierCloseString, 0, CurrentRegisterID, 0, 0, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion)
    End Sub

    ''' <summary>
    ''' Finds which checkout of a shift contains punchTime. The checkouts are the employee's type 22
    ''' rows for the shift, sorted by TYPEID2. The first window starts at the shift start and each
    ''' later one starts at the previous close. For example, with a 10:00 start and closes at 14:00
    ''' (TYPEID2 1) and 18:00 (TYPEID2 2), a 15:30 punch returns 2. The result is 0 when no window
    ''' matches.
    ''' </summary>
    Private Function GetCheckoutNumber(shiftId As Integer, shiftStartTime As DateTime, shiftEndTime As DateTime, punchTime As DateTime) As Integer
        Dim currentCheckoutStartTime, currentCheckoutEndTime As DateTime
        Dim checkoutNumber As Integer

        Dim drGndSale() As DataRow = GNDSALE.Tables("GNDSALE").Select(String.Format("EMPLOYEE = '{0}' AND TYPE = {1} AND DOB = '{2}' AND SHIFT = '{3}'", CurrentEmployee, 22, CurrentDOB, shiftId), "TYPEID2 ASC")
        For i = 0 To drGndSale.Length - 1
            If i = 0 Then
                currentCheckoutStartTime = shiftStartTime
            Else
                currentCheckoutStartTime = CDate(GetEventTime(drGndSale(i - 1), "DOB", "ORDERHOUR", "ORDERMIN", ""))
            End If

            currentCheckoutEndTime = CDate(GetEventTime(drGndSale(i), "DOB", "ORDERHOUR", "ORDERMIN", ""))

            'Handle the case of an event that crosses midnight
            If currentCheckoutEndTime < currentCheckoutStartTime Then
                currentCheckoutEndTime = New DateTime(shiftEndTime.Year, shiftEndTime.Month, shiftEndTime.Day, currentCheckoutEndTime.Hour, currentCheckoutEndTime.Minute, 0)
            End If

            ' Both bounds are inclusive and the loop stops at the first match, so a punch exactly
            ' at a close time belongs to the earlier checkout.
            If punchTime >= currentCheckoutStartTime And punchTime <= currentCheckoutEndTime Then
                checkoutNumber = CType(drGndSale(i)("TYPEID2"), Integer)
                Exit For
            End If
        Next i

        Return checkoutNumber
    End Function

    Private Sub InsertNoSale(transactionId As Long, transactionTime As String)
        Dim CurrentNoSaleCount As Integer
        Dim CurrentNoSaleAmount As Double

        Try
            ' Type 47 rows hold the employee's no-sale count and amount for the business day.
            Dim drGNDSALE() As DataRow = GNDSALE.Tables("GNDSALE").Select(String.Format("EMPLOYEE = {0} AND TYPE = {1} AND DOB = '{2}'", CurrentEmployee, 47, CurrentDOB))

            If drGNDSALE Is Nothing = False Then
                For Each r In drGNDSALE
                    CurrentNoSaleCount = EvalNull(r("COUNT"), CStr(0))
                    CurrentNoSaleAmount = EvalNull(r("AMOUNT"), CStr(0))

                    ' Rows with a zero or missing count write nothing.
                    If CurrentNoSaleCount > 0 Then
                        InsertRow(EnumUtils(Of BusinessObjects.LiveLink.SalesRecordType).GetClassName(BusinessObjects.LiveLink.SalesRecordType.OperatorCount), "NoSale", "NoSale", transactionId, transactionTime, CurrentNoSaleCount, CurrentNoSaleAmount,
                                  CurrentEmployee, CurrentEmployeeName, String.Empty, 0, CurrentRegisterID, 0, 0, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion)
                    End If
                Next
            End If
        Catch ex As Exception
            LogEvent(Diagnostics.EventLogEntryType.Error, "Insert NoSale Exception: {0}", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Convenience overload: passes Parent 0, which the full overload writes as NULL, and discards
    ''' the new row's identity.
    ''' </summary>
    Private Function InsertRow(ByVal RecordType As String, RecordSubType As String, SubTypeDescription As String, TransactionId As Long, PollDate As String, PollCount As Integer, PollAmount As Double,
                               ClerkId As Integer, ClerkName As String, PLUCode As String, PLUCodeID As Integer, RegisterID As Integer, ApplyTax As Integer, Flag As Integer,
                               BusinessDay As DateTime, Optional ItemTax As Double = 0, Optional ItemDiscount As Double = 0, Optional TransactionVersion As Integer = 0, Optional PriceLevel As String = "", Optional AdditionalInfo As String = Nothing) As Boolean
        Dim dummy As Integer

        Return InsertRow(RecordType, RecordSubType, SubTypeDescription, TransactionId, PollDate, PollCount, PollAmount, ClerkId, ClerkName, PLUCode, PLUCodeID, RegisterID, ApplyTax, 0, Flag, BusinessDay, ItemTax, ItemDiscount, TransactionVersion, PriceLevel, dummy, AdditionalInfo)
    End Function

    Private Function InsertRow(ByVal RecordType As String, RecordSubType As String, SubTypeDescription As String, TransactionId As Long, PollDate As String,
                               PollCount As Double, PollAmount As Double, ClerkId As Integer, ClerkName As String, PLUCode As String, PLUCodeID As Integer, RegisterID As Integer,
                               ApplyTax As Integer, Parent As Integer, Flag As Integer, BusinessDay As DateTime, ItemTax As Double, ItemDiscount As Double, TransactionVersion As Integer,
                               PriceLevel As String, ByRef SalesMainId As Integer, Optional AdditionalInfo As String = Nothing) As Boolean
        Dim bolRet As Boolean = True
        Dim strMsg As String = String.Empty

        ' The column list comes from InsertFieldList. Placeholders are not in argument order:
        ' PriceLevel ({23}) comes before the POS transaction ID ({16}), and AdditionalInfo ({24})
        ' comes last. Any change to the field list must keep these positions aligned.
        Dim sb As New Text.StringBuilder("Insert Into tbSalesMain ")

        ' The POS transaction ID uses ReplacedPOSTransactionID only when the order-number option
        ' is on and that value is positive; otherwise it repeats TransactionId. Quoted text
        ' columns are escaped without NULL handling and coalesced to empty first. PriceLevel and
        ' AdditionalInfo become NULL when empty.
        sb.AppendFormat("({0}) Values ('{1}',{2},'{3}','{4}',{5},{6},'{7}',{8},{9},{10},'{11}',null,100,{12},'{13}',null,{14},{15},{23},{16},'{17:dd-MMM-yyyy HH:mm:ss}',{18},'{19:yyyy-MM-dd HH:mm:ss}',{20},{21},{22},{24}) select SCOPE_IDENTITY()",
                        InsertFieldList, EscapeSqlString(If(RecordType, String.Empty), False, False, False), TransactionId, EscapeSqlString(If(RecordSubType, String.Empty), False, False, False),
                        EscapeSqlString(If(SubTypeDescription, String.Empty), False, False, False), EntityID, RegisterID, EscapeSqlString(If(PollDate, String.Empty), False, False, False), PollCount, PollAmount, ClerkId, _
                        IIf(String.IsNullOrEmpty(ClerkName), String.Empty, EscapeSqlString(ClerkName, True, True, False)), PLUCodeID, SQLEncode(PLUCode), _
                        Flag, ApplyTax, If(LiveLinkConfiguration.AlohaUseOrderNumberForPOSTransactionID AndAlso ReplacedPOSTransactionID > 0, ReplacedPOSTransactionID, TransactionId), DateTime.Now, IIf(Parent <> 0, Parent, "NULL"), BusinessDay, ItemTax, ItemDiscount, TransactionVersion, EscapeSqlString(PriceLevel, True, True, True), EscapeSqlString(AdditionalInfo, True, True, True))

        ' The trailing SCOPE_IDENTITY select lets the insert helper return the new row's identity
        ' through SalesMainId. On failure the message and the full query are logged, and the
        ' function returns False.
        If RENVATECGeneric_Insert(sb.ToString, SalesMainId, strMsg) = False Then
            LogEvent(EventLogEntryType.Error, "Insert Error: {0}{1}Query: {2}", strMsg, vbCrLf & vbCrLf, sb.ToString)

            bolRet = False
        End If

        Return bolRet
    End Function

    ''' <summary>
    ''' Nothing or empty input returns the literal NULL when allowNull is set. Empty input does so
    ''' only if nullOnEmpty is also set; otherwise it falls through. Callers passing allowNull False
    ''' coalesce to empty first.
    ''' </summary>
    Private Shared Function EscapeSqlString(value As String, Optional allowNull As Boolean = True, Optional nullOnEmpty As Boolean = True, Optional enclose As Boolean = True) As String
        If String.IsNullOrEmpty(value) Then
            If allowNull Then
                If value Is Nothing OrElse nullOnEmpty Then
                    Return "NULL"
                End If
            End If
        End If

        ' Single quotes are doubled, so O'Neil becomes 'O''Neil' when enclosed and O''Neil when
        ' not.
        Return If(enclose, "'" & value.Replace("'", "''") & "'", String.Concat(value.Replace("'", "''")))
    End Function

#End Region

#Region " Promotions And Comps "

    ''' <summary>
    ''' Discount type 2 uses the promotion line table and promo list; any other type uses the comp
    ''' line table and comp list. Returns True as soon as one line of this tender on CurrentCheck
    ''' qualifies at item level.
    ''' </summary>
    Private Function ShouldTenderPromoItemsBeRecordedOnItemLevel(tenderId As String, discountType As Integer) As Boolean
        Dim record As Boolean = False
        Dim promoIdList As List(Of String)

        If discountType = 2 Then
            promoIdList = LiveLinkConfiguration.AlohaRecordThesePromosOnItemLevel.Split(","c).Where(Function(promo) (Not String.IsNullOrEmpty(promo))).ToList
        Else
            promoIdList = LiveLinkConfiguration.AlohaRecordTheseCompsOnItemLevel.Split(","c).Where(Function(promo) (Not String.IsNullOrEmpty(promo))).ToList
        End If

        ' An empty configured list returns False here before the item checks run, so the global
        ' item-level flag has no effect through this path unless a list is set.
        If promoIdList.Any() = False OrElse String.IsNullOrEmpty(tenderId) Then
            Return record
        End If

        Dim drList() As DataRow

        If discountType = 2 Then
            ' All lines of this tender on the current check are checked, one per ENTRYID.
            drList = GNDLINEPRO.Tables("GNDLINEPRO").Select(String.Format("ID = {0} AND CHECKID = {1}", tenderId, CurrentCheck))
        Else
            drList = GNDLINECMP.Tables("GNDLINECMP").Select(String.Format("ID = {0} AND CHECKID = {1}", tenderId, CurrentCheck))
        End If

        For Each dr In drList
            Dim entryId As String = EvalNull(dr("ENTRYID"))

            If discountType = 2 Then
                record = ShouldPromoItemBeRecordedOnItemLevel(tenderId, entryId)
            Else
                record = ShouldCompItemBeRecordedOnItemLevel(tenderId, entryId)
            End If

            If record Then
                Exit For
            End If
        Next

        Return record
    End Function

    ''' <summary>
    ''' The global item-level setting makes every promotion line item-level. Otherwise the line must
    ''' exist for this entry, check and tender, and its NAME must be in the configured list.
    ''' </summary>
    Private Function ShouldPromoItemBeRecordedOnItemLevel(tenderId As Long, entryId As Long) As Boolean
        If LiveLinkConfiguration.AlohaItemLevelPromoComp Then
            Return True
        End If

        Dim promoIdList As List(Of String) = LiveLinkConfiguration.AlohaRecordThesePromosOnItemLevel.Split(","c).Where(Function(promo) (Not String.IsNullOrEmpty(promo))).ToList()

        If promoIdList.Any() = False OrElse String.IsNullOrEmpty(entryId) Then
            Return False
        End If

        Dim dr() As DataRow = GNDLINEPRO.Tables("GNDLINEPRO").Select(String.Format("ENTRYID = {0} AND CHECKID = {1} AND ID = {2}", entryId, CurrentCheck, tenderId))

        ' Only the first matching row's NAME is compared. Comparison is exact and list entries are
        ' not trimmed, so "A, B" yields " B", which does not match a name "B".
        If dr.Any() Then
            ' This one actually applied to the item
            Dim promoName As String = EvalNull(dr(0)("NAME"))

            ' Now check if the promo matches the promo list from the config file
            Return promoIdList.Select(Function(promoTest) (promoTest)).Any(Function(promoCondition) (promoCondition = promoName))
        End If

        Return False
    End Function

    ''' <summary>
    ''' Mirrors the promotion check against the comp line table and the comp list, with the same
    ''' exact-name matching on the first matching row.
    ''' </summary>
    Private Function ShouldCompItemBeRecordedOnItemLevel(tenderId As Long, entryId As Long) As Boolean
        If LiveLinkConfiguration.AlohaItemLevelPromoComp Then
            Return True
        End If

        Dim compIdList As List(Of String) = LiveLinkConfiguration.AlohaRecordTheseCompsOnItemLevel.Split(","c).Where(Function(comp) (Not String.IsNullOrEmpty(comp))).ToList()

        If compIdList.Any() = False OrElse String.IsNullOrEmpty(entryId) Then
            Return False
        End If

        Dim dr() As DataRow = GNDLINECMP.Tables("GNDLINECMP").Select(String.Format("ENTRYID = {0} AND CHECKID = {1} AND ID = {2}", entryId, CurrentCheck, tenderId))

        If dr.Any() Then
            ' This one actually applied to the item
            Dim CompName As String = EvalNull(dr(0)("NAME"))

            ' Now check if the comp matches the comp list from the config file
            Return compIdList.Select(Function(promoTest) (promoTest)).Any(Function(compCondition) (compCondition = CompName))
        End If

        Return False
    End Function

#End Region

End Class
