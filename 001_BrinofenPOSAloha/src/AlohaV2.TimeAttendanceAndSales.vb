' Turns Aloha data already loaded into DataSets into tbSalesMain rows: time-and-attendance rows
' from the TIME table, and per-check header, deposit, service-type, order-mode and GNDSALE-type
' rows for sales. Most sales helpers take no arguments and read shared fields instead, chiefly
' CurrentCheck and CurrentDOB, so a caller must set those for a check before calling them.
' InsertDeposit and ProcessTA set CurrentDOB themselves from each row they read. Duplicate time
' rows are screened against MxTA, and duplicate deposits against MxTransactions, before inserting.
' Most methods log failures through LogEvent and carry on; GetTenderPayments, GetTipsAmount,
' GetPaymentTypes and InsertDeposit have no handler of their own, so their exceptions reach the
' caller.
Imports System.Text
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities

Partial Public Class AlohaV2


#Region "TA"
    ''' <summary>
    ''' Each qualifying TIME row yields a start row and, when an out time is present and allowed, an
    ''' end row. The type codes and descriptions come from the caller, so the same loop serves both
    ''' shifts and breaks. ParentTimeData is the shift data used to judge breaks, and CheckValid
    ''' narrows which rows are taken. An exception ends the whole loop and is logged.
    ''' </summary>
    Private Sub ProcessTA(StartType As String, StartTypeDesc As String, EndType As String, EndTypeDesc As String, MinDate As String, MaxDate As String, TimeData As DataSet, ParentTimeData As DataSet, CheckValid As Boolean)
        '********************************************************
        ' Purpose : The purpose of this procedure is to 
        '           Process data from the Aloha TIME table to
        '           create TIMEATTENDANCE records
        '********************************************************

        Try
            'Only insert new rows if min and max date have values and we have data to process
            If MinDate <> String.Empty AndAlso MaxDate <> String.Empty AndAlso TimeData IsNot Nothing AndAlso TimeData.Tables.Count > 0 Then
                Dim TimeRow As DataRow
                Dim TrueTime As New DateTime
                Dim EndTime As New DateTime
                Dim CurrentEmployeeName As String
                Dim CurrentEmployeeID As Integer
                Dim JobCode As String
                Dim Rate As Double
                Dim ShiftId As Integer
                ' CLOCKEDIN is optional in the TIME table; checking for it once here lets the loop
                ' read that column only when it exists.
                Dim clockedInColumnExists As Boolean = TimeData.Tables("TIME").Columns.Contains("CLOCKEDIN")
                ' Within the loop, a row is used when CheckValid is False. Otherwise it needs
                ' INVALID other than "Y" and either a SYSDATEOUT value or no SYSDATEIN at all.
                For Each TimeRow In TimeData.Tables("TIME").Rows
                    'Only process rows with no end time (negative time measurement) unless Checking for errors
                    If Not CheckValid OrElse (EvalNull(TimeRow("INVALID")) <> "Y" AndAlso (EvalNull(TimeRow("SYSDATEOUT")) <> String.Empty OrElse EvalNull(TimeRow("SYSDATEIN")) = String.Empty)) Then
                        ' CurrentDOB is a shared field, overwritten for each row. It then serves
                        ' as the date part of both the in time and the out time below.
                        CurrentDOB = Format(CDate(TimeRow("DATE")), "dd-MMM-yyyy")
                        '******************************************************
                        'Get Employee Info
                        '******************************************************
                        CurrentEmployeeName = String.Format("{0} {1}", EvalNull(TimeRow("FIRSTNAME")), EvalNull(TimeRow("LASTNAME"))).Trim
                        CurrentEmployeeID = CInt(EvalNull(TimeRow("EMPLOYEE")))

                        '******************************************************
                        'Get trued time for start type line.  
                        'If end type is break clock in time is used instead of true time.
                        '******************************************************
                        TrueTime = (CDate(String.Format("{0} {1:00}:{2:00}:00", CurrentDOB, CInt(EvalNull(TimeRow("INHOUR"), "0")), CInt(EvalNull(TimeRow("INMINUTE"), "0")))))


                        ' TrueTime was built from INHOUR and INMINUTE, zero-padded, on the
                        ' business day: hour 9 and minute 5 give 09:05:00, and seconds are always
                        ' 00. A null RATE, JOBCODE or SHIFT_ID falls back to 0, an empty string or
                        ' 0 respectively.
                        If TimeRow("RATE") IsNot DBNull.Value Then
                            Rate = CDbl(TimeRow("RATE"))
                        Else
                            Rate = 0.0
                        End If

                        If TimeRow("JOBCODE") IsNot DBNull.Value Then
                            JobCode = CStr(TimeRow("JOBCODE"))
                        Else
                            JobCode = ""
                        End If

                        If TimeRow("SHIFT_ID") IsNot DBNull.Value Then
                            ShiftId = CInt(TimeRow("SHIFT_ID"))
                        Else
                            ShiftId = 0
                        End If

                        ' A start row is inserted only when MxTA holds no tbSalesMain row with the
                        ' same subtype, clerk and poll time to the second. With MxTA Nothing, no
                        ' start row is inserted at all. Running the same data again therefore does
                        ' not duplicate rows already present in MxTA.
                        If MxTA IsNot Nothing AndAlso MxTA.Tables("tbSalesMain").Select(String.Format("RecordSubType='{0}' AND ClerkId={1} AND PollDate='{2:dd-MMM-yyyy HH:mm:ss}'", StartType, CInt(EvalNull(TimeRow("EMPLOYEE"), "0")), TrueTime)).Length = 0 Then
                            InsertTARow(StartType, StartTypeDesc, CurrentEmployeeID, CurrentEmployeeName, TrueTime, Rate, JobCode, ShiftId, CDate(CurrentDOB))
                        End If

                        ' The end row is written by default. It is held back for a row still
                        ' marked CLOCKEDIN "Y" when no parent shift data is given. It is also held
                        ' back for a break end ("K") whose shift IsShiftClockedOutForBreak reports
                        ' as still clocked in.
                        Dim insertTAEndRecord As Boolean = True
                        If clockedInColumnExists AndAlso EvalNull(TimeRow("CLOCKEDIN")) = "Y" AndAlso ParentTimeData Is Nothing Then
                            'Skipping the lunch/break row.  The records processed as shift on/off do not have a break type
                            insertTAEndRecord = False
                        ElseIf ParentTimeData IsNot Nothing AndAlso EndType = "K" Then
                            'adding an exception for insert the break out record only when it ClockedOut
                            insertTAEndRecord = IsShiftClockedOutForBreak(TimeRow, ParentTimeData)
                        End If

                        'Get Time for end type line
                        If insertTAEndRecord AndAlso EvalNull(TimeRow("OUTHOUR")) <> String.Empty AndAlso EvalNull(TimeRow("OUTMINUTE")) <> String.Empty Then
                            ' Both OUTHOUR and OUTMINUTE must be non-empty to reach here, and the
                            ' out time uses the same business day as the in time.
                            EndTime = (CDate(String.Format("{0} {1:00}:{2:00}:00", CurrentDOB, CInt(EvalNull(TimeRow("OUTHOUR"), "0")), CInt(EvalNull(TimeRow("OUTMINUTE"), "0")))))
                            ' An out time earlier than the in time means the period crossed
                            ' midnight: in at 22:00 and out at 02:00 becomes out at 02:00 on the
                            ' following day.
                            If EndTime < TrueTime Then
                                EndTime = EndTime.AddDays(1)
                            End If

                            ' The end row gets the same duplicate screening against MxTA as the
                            ' start row, keyed on the end type and EndTime.
                            If MxTA IsNot Nothing AndAlso MxTA.Tables("tbSalesMain").Select(String.Format("RecordSubType='{0}' AND ClerkId={1} AND PollDate='{2:dd-MMM-yyyy HH:mm:ss}'", EndType, CInt(EvalNull(TimeRow("EMPLOYEE"), "0")), EndTime)).Length = 0 Then

                                InsertTARow(EndType, EndTypeDesc, CurrentEmployeeID, CurrentEmployeeName, EndTime, Rate, JobCode, ShiftId, CDate(CurrentDOB))
                                ' Tips are recorded only alongside a newly inserted "E" end row,
                                ' so they follow the same duplicate screening. Each non-zero
                                ' CCTIPS or DECTIPS value becomes its own tips row at EndTime. The
                                ' amount goes in the pay-rate slot, and the job code is
                                ' CreditCardTips or CashTips.
                                If EndType = "E" Then
                                    'Aloha specific insertion of TIP types
                                    If TimeRow("CCTIPS") IsNot DBNull.Value Then
                                        '******************************************************
                                        'Get time for end type line
                                        '******************************************************
                                        Dim CCTipsTotal As Double = CDbl(TimeRow("CCTIPS"))
                                        If CCTipsTotal <> 0.0 Then
                                            InsertTARow(EnumUtils(Of TAARecordSubType).GetClassName(TAARecordSubType.TypeTips), EnumUtils(Of TAARecordSubType).GetClassName(TAARecordSubType.TypeTips), CurrentEmployeeID, CurrentEmployeeName, EndTime, CCTipsTotal, "CreditCardTips", ShiftId, CDate(CurrentDOB))
                                        End If
                                    End If

                                    If TimeRow("DECTIPS") IsNot DBNull.Value Then
                                        Dim DECTipsTotal As Double = CDbl(TimeRow("DECTIPS"))
                                        If DECTipsTotal <> 0.0 Then
                                            InsertTARow(EnumUtils(Of TAARecordSubType).GetClassName(TAARecordSubType.TypeTips), EnumUtils(Of TAARecordSubType).GetClassName(TAARecordSubType.TypeTips), CurrentEmployeeID, CurrentEmployeeName, EndTime, DECTipsTotal, "CashTips", ShiftId, CDate(CurrentDOB))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

            End If
        Catch ex As Exception
            ' Any exception abandons the remaining TIME rows; rows already inserted stay in place.
            LogEvent(EventLogEntryType.Error, "Process Time Attendance Exception: {0}", ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Writes one time-and-attendance row by building a literal SQL insert. The values list must
    ''' keep the same order and count as InsertFieldList, because fields are matched by position.
    ''' The record type is fixed to 'T', EntityID comes from the instance, and the insert time is
    ''' DateTime.Now.
    ''' </summary>
    Private Sub InsertTARow(ByVal RecordSubType As String, ByVal SubTypeDescription As String, ByVal ClerkId As Integer, ByVal ClerkName As String, ByVal TATime As Date, ByVal PayRate As Double, ByVal JobCode As String, ByVal ShiftID As Integer, ByVal BusinessDay As Date)
        Dim errorMessage As String = String.Empty
        Dim builder As New StringBuilder("Insert Into tbSalesMain ")

        ' ClerkName goes through EscapeSqlString, and JobCode has its single quotes doubled, with
        ' Nothing turned into an empty string; numbers are formatted in directly. TATime and the
        ' insert time use dd-MMM-yyyy HH:mm:ss, and the business day uses yyyy-MM-dd HH:mm:ss.
        builder.AppendFormat("({0}) Values ('T',0,'{1}','{2}',{3},null,'{4:dd-MMM-yyyy HH:mm:ss}',0,{5},{6},'{7}',null,100,0,'{8}',{9},null,null,null,0,'{10:dd-MMM-yyyy HH:mm:ss}',NULL,'{11:yyyy-MM-dd HH:mm:ss}',0,0,0,NULL)",
                             Me.InsertFieldList,
                             RecordSubType,
                             SubTypeDescription,
                             EntityID,
                             TATime,
                             PayRate,
                             ClerkId,
                             EscapeSqlString(ClerkName, True, True, False),
                             If(JobCode, String.Empty).Replace("'", "''"),
                             ShiftID,
                             DateTime.Now,
                             BusinessDay
                             )


        ' A failed insert is logged together with the full query instead of being thrown, so
        ' ProcessTA moves on to the next row.
        If Not RENVATECGeneric_Execute(builder.ToString, errorMessage) Then
            LogEvent(EventLogEntryType.Error, "Insert Time Attendance Error: {0}{1}Query: {2}", errorMessage, vbCrLf + vbCrLf, builder.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Answers True unless the shift containing the break's clock-in is still marked CLOCKEDIN "Y".
    ''' With no TimeData, no containing shift, no CLOCKEDIN column, or an exception, it stays True
    ''' and the break end row is written.
    ''' </summary>
    Private Function IsShiftClockedOutForBreak(ByVal breakRow As DataRow, ByVal TimeData As DataSet) As Boolean
        ' Return true if the shift ID the break is linked to was clocked out.
        Dim result As Boolean = True

        Try
            If TimeData IsNot Nothing Then
                Dim employeeID As Integer = CInt(EvalNull(breakRow("EMPLOYEE")))
                Dim DOB As String = Format(CDate(breakRow("DATE")), "dd-MMM-yyyy")
                Dim breakClcokInTime As DateTime = CDate(GetEventTime(breakRow, "SYSDATEIN", "INHOUR", "INMINUTE", ""))
                Dim clockedInColumnExists As Boolean = TimeData.Tables("TIME").Columns.Contains("CLOCKEDIN")
                ' Clocked in and clocked out for the same date and employee
                Dim timeDataRows As DataRow() = TimeData.Tables(0).Select(String.Format("DATE = '{0}' AND EMPLOYEE = '{1}'", DOB, employeeID))
                ' The filter above matches on the break row's date in dd-MMM-yyyy form and on its
                ' employee number, so only that employee's shifts for that day are scanned.
                Dim row As DataRow
                For Each row In timeDataRows
                    Dim clockInTime As DateTime = CDate(GetEventTime(row, "SYSDATEIN", "INHOUR", "INMINUTE", ""))
                    Dim clockOutTime As DateTime = CDate(GetEventTime(row, "SYSDATEOUT", "OUTHOUR", "OUTMINUTE", ""))
                    'Looking for the event that contains the break time 
                    'We have more than one event with the same type for the same day and employee 
                    'It will take the latest to make sure it was not clocked out in previous shift
                    'And it will look at the shift's clock out time
                    If (clockInTime <= breakClcokInTime AndAlso breakClcokInTime <= clockOutTime) Then
                        ' Only the first row in Select order whose in-to-out window includes the
                        ' break's clock-in decides the result, with both bounds inclusive. Exit
                        ' For stops there even when that shift is clocked out.
                        If clockedInColumnExists AndAlso EvalNull(row("CLOCKEDIN")) = "Y" Then
                            result = False
                        End If
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Process Time Attendance Exception: {0}", ex.ToString)
        End Try

        Return result
    End Function

#End Region

#Region "private functions"

    ''' <summary>
    ''' Refreshes store info, then rolls CurrentDOB forward when GndMinDate holds a value different
    ''' from the current business day. The change is logged and saved through UpdateStoreInfo.
    ''' Errors are logged and leave CurrentDOB as it stood at the point of failure.
    ''' </summary>
    Private Sub GetStoreInfoAndCurrentDOB()
        Try
            'get store info
            GetStoreInfo()

            'check for new trading day
            If CurrentDOB <> GndMinDate AndAlso GndMinDate <> Nothing Then
                LogEvent(EventLogEntryType.Information, "New trading day ({0:dd-MMM-yyyy HH:mm:ss}), previous day ({1})", GndMinDate, CurrentDOB)

                ' CurrentDOB is kept as dd-MMM-yyyy text, the form the DataTable filters elsewhere
                ' compare against DATE and DOB.
                CurrentDOB = Format(GndMinDate, "dd-MMM-yyyy")

                UpdateStoreInfo()

            End If


        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Get Store Info And CurrentDOB Exception: {0}", ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Inserts one deposit row from a GNDDEPST row. It first resets the shared Current* fields so
    ''' that InsertHeader and InsertRow see this deposit's values; type, tax, register and version
    ''' are zeroed for deposits.
    ''' </summary>
    Private Sub InsertDeposit(ByVal GNDDEPST_Row As DataRow)
        CurrentDOB = Format(CDate(GNDDEPST_Row.Item("DATE")), "dd-MMM-yyyy")
        ' The first five characters of TIME are taken as hours and minutes, and seconds are set to
        ' 00. A TIME of 14:05:33 gives the business day at 14:05:00, while a TIME shorter than
        ' five characters throws.
        CurrentTransactionTime = String.Format("{0} {1}:00", CurrentDOB, GNDDEPST_Row.Item("TIME").ToString.Substring(0, 5))
        CurrentCheck = EvalNull(GNDDEPST_Row.Item("ID"))
        CurrentEmployee = CInt(EvalNull(GNDDEPST_Row.Item("EMPID"), "0"))
        CurrentEmployeeName = GetEmployeeName(CurrentEmployee)
        CurrentType = 0
        CurrentApplyTax = 0
        CurrentRegisterID = 0
        CurrentTransactionVersion = 0

        ' The deposit ID serves as the transaction ID. If MxTransactions already has a tbSalesMain
        ' row with that ID, the deposit is skipped, and AndAlso keeps InsertHeader from running.
        ' Otherwise the deposit row is written only after the header insert reports success;
        ' amount and description default to 0 and an empty string.
        If MxTransactions.Tables("tbSalesMain").Select(String.Format("TransactionId = {0}", CurrentCheck)).Length = 0 AndAlso
            InsertHeader(EnumUtils(Of HeaderRecordSubType).GetClassName(HeaderRecordSubType.TypeTradingDay)) Then
            'Insert Payment record type.
            InsertRow(EnumUtils(Of BusinessObjects.LiveLink.SalesRecordType).GetClassName(BusinessObjects.LiveLink.SalesRecordType.TypeSales),
                      EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.TypeDeposits),
                      EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.TypeDeposits),
                      CLng(CurrentCheck),
                      CurrentTransactionTime, 1,
                      MxDataUtility.TryGetValueFromRow(GNDDEPST_Row, "AMOUNT", 0.0),
                      CurrentEmployee,
                      CurrentEmployeeName,
                      MxDataUtility.TryGetValueFromRow(GNDDEPST_Row, "DESCRIPTN", ""),
                      0,
                      CurrentRegisterID, 0, 0, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion, "", Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Sums AMOUNT over GNDTNDR rows of TYPE 1 for the current check and business day, returning 0
    ''' when none match. GNDTNDR is filtered on DATE, whereas GNDSALE and GNDREVN use DOB.
    ''' </summary>
    Private Function GetTenderPayments() As Double
        Dim checkTenderRows As DataRow()
        Dim returnValue As Double = 0.0

        checkTenderRows = GNDTNDR.Tables("GNDTNDR").Select(String.Format("CHECK = {0} AND TYPE IN ({1}) AND DATE = '{2}'", CurrentCheck, 1, CurrentDOB))

        For Each checkTenderRow In checkTenderRows
            Dim gndtndrPayment As Double = MxDataUtility.TryGetValueFromRow(checkTenderRow, "AMOUNT", 0.0)
            returnValue += gndtndrPayment
        Next

        Return returnValue

    End Function

    ''' <summary>
    ''' Sums the check's net sales (GNDSALE type 31) and takes its order mode from the TYPEID of
    ''' the first of those rows. The mode's name, or else its number, is looked up in the service
    ''' type mappings; a mode that no mapping names leaves serviceType as the caller set it.
    ''' Returns False when the check has no net sales row.
    ''' </summary>
    Private Function GetSalesAmountAndServiceType(ByRef amount As Double, ByRef serviceType As SalesServiceType, ByRef revenueID As Integer, ByRef revenueName As String) As Boolean
        Dim netSalesRows As DataRow() = GNDSALE.Tables("GNDSALE").Select(String.Format("CHECK = {0} AND TYPE = {1} AND DOB = '{2}'", CurrentCheck, CInt(AlohaTypes.NetSales), CurrentDOB))
        If netSalesRows Is Nothing OrElse netSalesRows.Length = 0 Then Return False

        amount = 0.0
        For Each netSalesRow As DataRow In netSalesRows
            amount += MxDataUtility.TryGetValueFromRow(netSalesRow, "AMOUNT", 0.0)
        Next
        ' Only the first net sales row supplies TYPEID, so the order mode comes from that row even
        ' if later rows carry another one.
        revenueID = MxDataUtility.TryGetValueFromRow(netSalesRows(0), "TYPEID", 0)
        revenueName = GetOrderModeName(revenueID)

        ' The upper-cased name is tried first and the numeric ID as text second. For example, with
        ' a mapping keyed "5" and none for the name, order mode 5 resolves through its ID.
        If _serviceMappings.ContainsKey(revenueName.ToUpper()) Then
            serviceType = _serviceMappings(revenueName.ToUpper())
        ElseIf _serviceMappings.ContainsKey(revenueID.ToString()) Then
            serviceType = _serviceMappings(revenueID.ToString())
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the check's net sales total and discards the service type and revenue details; with
    ''' no net sales rows it returns 0.
    ''' </summary>
    Private Function GetSalesAmount() As Double
        Dim insertAmount As Double
        Dim serviceTypeEnumeration As SalesServiceType
        Dim revenueID As Integer = 0
        Dim revenueName As String = String.Empty
        Try
            ' Any failure here is logged. The amount returned is whatever insertAmount held
            ' at that point, starting from 0.
            GetSalesAmountAndServiceType(insertAmount, serviceTypeEnumeration, revenueID, revenueName)
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Get Sales Amount - Get NetSales Amount Failed. Exception: {0}", ex.ToString)
        End Try
        Return insertAmount
    End Function

    ''' <summary>
    ''' Adds up TIP across the current check's type 1 tenders for the day whose TIP is non-zero.
    ''' Each value is trimmed and converted with CDbl, so text that is not a number throws to the
    ''' caller.
    ''' </summary>
    Private Function GetTipsAmount() As Double
        Dim returnValue As Double
        Dim cTipRows As DataRow()
        Dim tipRow As DataRow
        cTipRows = GNDTNDR.Tables("GNDTNDR").Select(String.Format("CHECK = {0} AND TYPE = 1 AND DATE = '{1}' AND TIP <> 0", CurrentCheck, CurrentDOB))
        If cTipRows IsNot Nothing Then
            For Each tipRow In cTipRows
                Dim tipsAmount As String = EvalNull(tipRow("TIP"), "0").ToString.Trim
                returnValue += CDbl(tipsAmount)
            Next
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Builds one string from the check's tenders, skipping types 2, 3, 10, 11 and 12. When
    ''' configured with a positive ID, one more tender type is skipped as well. Each tender adds
    ''' "Cash", unless it is type 1 with CASH other than "Y", in which case its NAME1 is used.
    ''' </summary>
    Private Function GetPaymentTypes() As String
        Dim checkTenderRows As DataRow()
        Dim checkTenderRow As DataRow
        Dim returnValue As String = String.Empty
        Dim SQLSelect As New StringBuilder(256)
        Dim excludedTenderTypeID As Integer = Brinofen.POS.Common.LiveLinkConfiguration.AlohaExcludeTenderTypeID

        'Following query select data from GNDTNDR file
        SQLSelect.AppendFormat("DATE = '{0}' AND CHECK = {1} AND TYPE NOT IN (2,3,10,11,12)", CurrentDOB, CurrentCheck)


        If excludedTenderTypeID > 0 Then
            SQLSelect.AppendFormat(" AND TYPE <> {0}", excludedTenderTypeID)
        End If

        checkTenderRows = GNDTNDR.Tables("GNDTNDR").Select(String.Format(SQLSelect.ToString))

        If checkTenderRows IsNot Nothing Then
            For Each checkTenderRow In checkTenderRows
                Dim paymentTypeDescription As String = "Cash"
                If EvalNull(checkTenderRow("TYPE")) = "1" AndAlso EvalNull(checkTenderRow("CASH")) <> "Y" Then
                    'Bring description for tenders of type 1 that are not cash
                    paymentTypeDescription = EvalNull(checkTenderRow("NAME1"))
                End If
                ' Descriptions are appended with no separator, so two cash tenders give
                ' "CashCash".
                returnValue += paymentTypeDescription
            Next
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Writes the check's "H" header row, taking net sales, service type and order mode from
    ''' GetSalesAmountAndServiceType. The row's count is 1 when net sales rows exist, and otherwise
    ''' 0 with amount 0. Each lookup has its own handler, so a failed lookup still lets the header
    ''' be written with defaults. False is returned only when the outer block fails.
    ''' </summary>
    Private Function InsertSaleHeader() As Boolean
        Dim returnValue As Boolean = True

        Try
            ' Set the default amount to push.
            Dim insertAmount As Double = 0.0
            ' TakeOut is the service type kept when no mapping matches the order mode.
            Dim serviceTypeEnumeration As SalesServiceType = SalesServiceType.TypeTakeOut
            Dim revenueID As Integer = 0
            Dim revenueName As String = String.Empty
            Dim isValid As Boolean = False

            Dim revenueCenterRows As DataRow()
            Dim revenueCenterValue As String = String.Empty

            Try
                isValid = GetSalesAmountAndServiceType(insertAmount, serviceTypeEnumeration, revenueID, revenueName)
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "Insert Sale Header - Get NetSales Amount Failed. Exception: {0}", ex.ToString)
            End Try

            ' The revenue center is the order mode name when so configured. Otherwise it is REVID
            ' from the first GNDREVN type 1 row for the check and day, or empty when there is
            ' none.
            If Brinofen.POS.Common.LiveLinkConfiguration.AlohaUseOrderModeAsRevenueCenter Then
                revenueCenterValue = revenueName
            Else
                Try
                    revenueCenterRows = GNDREVN.Tables("GNDREVN").Select(String.Format("CHECK = {0} AND TYPE = {1} AND DOB = '{2}'", CurrentCheck, 1, CurrentDOB))
                    If revenueCenterRows IsNot Nothing AndAlso revenueCenterRows.Length > 0 Then
                        revenueCenterValue = MxDataUtility.TryGetValueFromRow(revenueCenterRows(0), "REVID", String.Empty)
                    End If
                Catch ex As Exception
                    LogEvent(EventLogEntryType.Error, "Insert Sale Header - Get Revenue Center Failed. Exception: {0}", ex.ToString)
                End Try
            End If

            Dim orderChannel = serviceTypeEnumeration
            'Order Mode setting will allow default and custom order modes.
            If Brinofen.POS.Common.LiveLinkConfiguration.AlohaOrderChannelEnabled Then
                ' Puts the service type in the bits above the low 8 and the revenue ID in the low
                ' 8. A service type of value 2 with order mode 5 gives 2 << 8 = 512, then Or 5 =
                ' 517. The two parts read back cleanly only while the revenue ID is below 256.
                orderChannel = (serviceTypeEnumeration << 8) Or revenueID
            End If

            ' Insert tbSalesMain header record for check.
            InsertRow("H",
                       EnumUtils(Of HeaderRecordSubType).GetClassName(HeaderRecordSubType.TypeTradingDay),
                       EnumUtils(Of HeaderRecordSubType).GetClassName(HeaderRecordSubType.TypeTradingDay),
                       CLng(CurrentCheck),
                       CurrentTransactionTime, If(isValid, 1, 0), insertAmount, CurrentEmployee, CurrentEmployeeName, String.Empty,
                       0,
                       CurrentRegisterID, 0, orderChannel, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion,
                       revenueCenterValue, Nothing)


        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert Sale Header Exception: {0}", ex.ToString)
            returnValue = False
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' For a check with net sales, writes two rows, both carrying the net sales total. The first is
    ''' a service type row with the mapped type's name and value; the second is an order mode row
    ''' with its name and ID. With no net sales rows nothing is written, and a service type that no
    ''' mapping matches stays at the enum's zero value.
    ''' </summary>
    Private Sub InsertServiceType()
        Dim serviceTypeEnumeration As SalesServiceType
        Dim netSalesAmount As Double = 0.0
        Dim revenueID As Integer = 0
        Dim revenueName As String = String.Empty

        Try
            'Set the default amount to push.
            If GetSalesAmountAndServiceType(netSalesAmount, serviceTypeEnumeration, revenueID, revenueName) Then
                'Insert Service Type record.
                InsertRow(EnumUtils(Of BusinessObjects.LiveLink.SalesRecordType).GetClassName(BusinessObjects.LiveLink.SalesRecordType.TypeSales),
                               EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.TypeServiceType),
                               EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.TypeServiceType),
                               CLng(CurrentCheck),
                               CurrentTransactionTime, 1, netSalesAmount, CurrentEmployee, CurrentEmployeeName, EnumUtils(Of SalesServiceType).GetClassName(serviceTypeEnumeration), serviceTypeEnumeration, CurrentRegisterID, 0, serviceTypeEnumeration, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion, "", Nothing)

                InsertRow(EnumUtils(Of BusinessObjects.LiveLink.SalesRecordType).GetClassName(BusinessObjects.LiveLink.SalesRecordType.TypeSales),
                               "OrdreMode",
                               "OrdreMode",
                               CLng(CurrentCheck),
                               CurrentTransactionTime, 1, netSalesAmount, CurrentEmployee, CurrentEmployeeName, revenueName, revenueID, CurrentRegisterID, 0, revenueID, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion, "", Nothing)
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert Service Type Exception: {0}", ex.ToString)

        End Try

    End Sub

    'Insert Refund, Void, Tax
    Private Function InsertTypeFromGNDSALE(ByVal type As AlohaTypes, recordType As String, recordSubType As String, subTypeDescription As String) As Boolean

        ' Writes one row per GNDSALE row of the given type for the current check and day, using
        ' that row's COUNT and AMOUNT and the type's name and value. A failed InsertRow is logged
        ' and the loop continues; only an exception makes the result False.
        Dim returnValue As Boolean = True
        Dim checkSaleRows As DataRow()
        Dim recCount As Integer = 0
        Dim amount As Double = 0.0

        Try

            'Following query select records of the given type from GNDSALE file
            checkSaleRows = GNDSALE.Tables("GNDSALE").Select(String.Format("CHECK = {0} AND TYPE = {1} AND DOB = '{2}'", CurrentCheck, CInt(type), CurrentDOB))

            If checkSaleRows IsNot Nothing Then

                For Each checkSaleRow In checkSaleRows
                    'Grab values for the current row.
                    recCount = MxDataUtility.TryGetValueFromRow(checkSaleRow, "COUNT", 0)
                    amount = MxDataUtility.TryGetValueFromRow(checkSaleRow, "AMOUNT", 0.0)

                    If Not InsertRow(recordType,
                                      recordSubType,
                                      subTypeDescription,
                                      CLng(CurrentCheck),
                                      CurrentTransactionTime, recCount, amount, CurrentEmployee, CurrentEmployeeName, type.ToString, type, CurrentRegisterID, 0, 0, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion, "", Nothing) Then
                        LogEvent(EventLogEntryType.Error, "Insert Generic Type ({0}) from GNDSALE: Failed to insert tax record for check=[{1}], transaction time=[{2}]",
                                 type.ToString(), CurrentCheck, CurrentTransactionTime)
                    End If

                    ' Order mode charges and the two surcharge types also get an item row for the
                    ' same amount, under a PLU taken from configuration. Other types, or an empty
                    ' configured PLU, add no item row.
                    Dim pluCode As String = String.Empty
                    Select Case type
                        Case AlohaTypes.OrderModeCharges
                            pluCode = Brinofen.POS.Common.LiveLinkConfiguration.AlohaPluCodeForOrderModeChanges
                        Case AlohaTypes.NonCollectedSurcharges
                            pluCode = Brinofen.POS.Common.LiveLinkConfiguration.AlohaPluCodeForNonCollectedSurcharges
                        Case AlohaTypes.CollectedSurcharges
                            pluCode = Brinofen.POS.Common.LiveLinkConfiguration.AlohaPluCodeForCollectedSurcharges
                    End Select

                    If (Not String.IsNullOrEmpty(pluCode)) Then
                        Dim pluCodeId As Integer = 0
                        ' A PLU that is not an integer leaves pluCodeId at 0, while the PLU text is
                        ' still passed.
                        Integer.TryParse(pluCode, pluCodeId)

                        ' The item row has a count of 1 and empty subtype fields, and the PLU text
                        ' is passed alongside its numeric form.
                        InsertRow("I",
                                  String.Empty,
                                  String.Empty,
                                  CLng(CurrentCheck),
                                  CurrentTransactionTime, 1, amount, CurrentEmployee, CurrentEmployeeName, pluCode, pluCodeId, CurrentRegisterID, 0, 0, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion, "", Nothing)
                    End If

                Next

            End If

        Catch ex As Exception
            returnValue = False
            LogEvent(EventLogEntryType.Error, "Insert Generic Type ({0}) from GNDSALE. Exception: {1}", type.ToString, ex.ToString)
        End Try

        Return returnValue

    End Function


#End Region

End Class
