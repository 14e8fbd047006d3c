' Loads a set of grind tables into DataSets held by the class, then fetches matching rows from a
' second source for the same date windows. GetGrindDataDBF first reads the earliest business date
' from the item table and stores it in GndMinDate and CurrentDOB, then runs one query per table. A
' query that reports failure is logged and clears the result, but the queries after it still run.
' Time and attendance take a separate path: GetGrindDataForTimeAttendance loads time and break
' rows, which set the string bounds TAMinDate/TAMaxDate and BreakMinDate/BreakMaxDate, and GetMxTA
' then queries with those bounds. GetMxTransactions needs CurrentDOB and GetEmployeeName needs the
' EMP DataSet, so GetGrindDataDBF must run before either of them.
Imports System.Data.OleDb
Imports System.IO
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.LiveLinkConfiguration

Partial Public Class AlohaV2
    Inherits ClsLLContextBase

#Region "Operations-Get Grind Data"

    ''' <summary>
    '''     Gets Grind Data from the Aloha grind files and, if configured, the ATO database.
    ''' </summary>
    Private Function GetGrindDataDBF() As Boolean
        ' ErrMsg is shared by every query below, so each logged message is whatever the failing
        ' call left in it.
        Dim ErrMsg As String = String.Empty
        Dim tblSalesDateMin As DataSet = Nothing

        ' The result starts True and every failure path below only ever sets it to False, so True
        ' means every step reported success.
        GetGrindDataDBF = True
        Try

            ' Get the Min check date for to process from the Aloha Grind
            If RENVATECGeneric_OleDB_ListAll(DBFConnection, MINDATE_Query, "GNDITEM", tblSalesDateMin, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (MIN(DOB)) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, MINDATE_Query)
                GetGrindDataDBF = False
            Else
                ' An empty result or a blank MINDATE clears the result. CurrentDOB then keeps its
                ' earlier value, and the remaining tables are still loaded.
                If tblSalesDateMin IsNot Nothing AndAlso tblSalesDateMin.Tables("GNDITEM").Rows.Count > 0 Then
                    If EvalNull(tblSalesDateMin.Tables("GNDITEM").Rows(0)("MINDATE")) <> String.Empty Then
                        ' CDate is only reached once the value has been checked as non-blank.
                        GndMinDate = CDate(tblSalesDateMin.Tables("GNDITEM").Rows(0)("MINDATE"))
                        UpdateStoreInfoDate(GndMinDate, 0)
                        ' CurrentDOB set here is the date GetMxTransactions later uses for its
                        ' one-day query window.
                        CurrentDOB = GndMinDate
                        If IsDataFolder() Then
                            If GndMinDate <> Nothing Then
                                ' Worked example: with 3 days to check and 2 to include, the limit
                                ' is 3+2+1 = 6 days. A minimum date 10 days back plus 6 is still 4
                                ' days before today, so it is too old; a minimum date 5 days back
                                ' plus 6 lands tomorrow and passes.
                                If GndMinDate.AddDays(AlohaPreviousDaysToCheck + AlohaPreviousDaysToIncludeInProcess + 1) < Date.Today Then
                                    LogEvent(EventLogEntryType.Warning, "GndMinDate {0} is too old to process.", GndMinDate)
                                    GetGrindDataDBF = False
                                End If
                            End If
                        End If
                    Else
                        GetGrindDataDBF = False
                    End If
                Else
                    GetGrindDataDBF = False
                End If
            End If

            ' When time and attendance is enabled, time rows are loaded by
            ' GetGrindDataForTimeAttendance through GetTimeAndAttendanceData instead, so they are
            ' not fetched twice.
            If TimeAttendanceEnabled = False Then GetTimeData()

            ' Get the open checks from the Aloha Grind
            If RENVATECGeneric_OleDB_ListAll(DBFConnection, OpenChecks_Query, "CHECKS", OpenChecks, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (open checks) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, OpenChecks_Query)
                GetGrindDataDBF = False
            End If

            Dim query As String
            ' The closed-check source is chosen per configuration, but both choices load into the
            ' same ClosedChecks DataSet under the table name CHECKS.
            If AlohaGetClosedChecksFromGNDTurn = True Then
                query = GndTurnClosedChecks_Query
            Else
                query = ClosedChecks_Query
            End If

            ' Get the closed checks from the Aloha Grind, or the GNDTURN
            If RENVATECGeneric_OleDB_ListAll(DBFConnection, query, "CHECKS", ClosedChecks, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (closed checks) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDSALE_Query, "GNDSALE", GNDSALE, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (GNDSALE) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDSALE_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDITEM_Query, "GNDITEM", GNDITEM, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (GNDITEM) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDITEM_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDITEMCAT_Query, "GNDITEMCAT", GNDITEMCAT, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (GNDITEMCAT) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDITEMCAT_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDLINEPRO_Query, "GNDLINEPRO", GNDLINEPRO, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (GNDLINEPRO) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDLINEPRO_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDLINECMP_Query, "GNDLINECMP", GNDLINECMP, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (GNDLINECMP) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDLINECMP_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDTNDR_Query, "GNDTNDR", GNDTNDR, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (GNDTNDR) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDTNDR_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDVOID_Query, "GNDVOID", GNDVOID, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (GNDVOID) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDVOID_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDTURN_Query, "GNDTURN", GNDTURN, ErrMsg) = False Then
                ' GNDTURN failures are logged at Warning level only, yet they still clear the
                ' result like the Error-level failures.
                LogEvent(EventLogEntryType.Warning, "Get Grind Data (GNDTURN) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDTURN_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, PRO_Query, "PRO", PRO, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (PRO) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, PRO_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, CMP_Query, "CMP", CMP, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (CMP) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, CMP_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDDEPST_Query, "GNDDEPST", GNDDEPST, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (GNDDEPST) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDDEPST_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDDRWR_Query, "GNDDRWR", GNDDRWR, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (GNDDRWR) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDDRWR_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDREVN_Query, "GNDREVN", GNDREVN, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (GNDREVN) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDREVN_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, GCHKINFO_Query, "GCHKINFO", GCHKINFO, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (GCHKINFO) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GCHKINFO_Query)
                GetGrindDataDBF = False
            End If


            ' The delivery tables come from a separate connection string rather than
            ' DBFConnection. They are only read when delivery capture is on and that string is
            ' non-empty; otherwise those DataSets are left untouched.
            If AlohaCaptureDeliveryInformation = True AndAlso AlohaATOConnectionString <> "" Then
                If RENVATECGeneric_ListAll(AlohaATOConnectionString, HISTORICALORDERHEADER_Query, "HISTORICALORDERHEADER", HISTORICALORDERHEADER, ErrMsg) = False Then
                    LogEvent(EventLogEntryType.Error, "Get ATO Data (HISTORICALORDERHEADER) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, HISTORICALORDERHEADER_Query)
                    GetGrindDataDBF = False
                End If

                If RENVATECGeneric_ListAll(AlohaATOConnectionString, DRIVER_Query, "DRIVER", DRIVER, ErrMsg) = False Then
                    LogEvent(EventLogEntryType.Error, "Get ATO Data (DRIVER) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, DRIVER_Query)
                    GetGrindDataDBF = False
                End If

                If RENVATECGeneric_ListAll(AlohaATOConnectionString, ADDRESS_Query, "ADDRESS", ADDRESS, ErrMsg) = False Then
                    LogEvent(EventLogEntryType.Error, "Get ATO Data (ADDRESS) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, ADDRESS_Query)
                    GetGrindDataDBF = False
                End If

                If RENVATECGeneric_ListAll(AlohaATOConnectionString, GUEST_Query, "GUEST", GUEST, ErrMsg) = False Then
                    LogEvent(EventLogEntryType.Error, "Get ATO Data (GUEST) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GUEST_Query)
                    GetGrindDataDBF = False
                End If

                If RENVATECGeneric_ListAll(AlohaATOConnectionString, DELIVERYRUNORDERASSIGNMENT_Query, "DELIVERYRUNORDERASSIGNMENT", DELIVERYRUNORDERASSIGNMENT, ErrMsg) = False Then
                    LogEvent(EventLogEntryType.Error, "Get ATO Data (DELIVERYRUNORDERASSIGNMENT) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, DELIVERYRUNORDERASSIGNMENT_Query)
                    GetGrindDataDBF = False
                End If

                If RENVATECGeneric_ListAll(AlohaATOConnectionString, ORDERHEADER_Query, "ORDERHEADER", ORDERHEADER, ErrMsg) = False Then
                    LogEvent(EventLogEntryType.Error, "Get ATO Data (ORDERHEADER) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, ORDERHEADER_Query)
                    GetGrindDataDBF = False
                End If

                If RENVATECGeneric_ListAll(AlohaATOConnectionString, DELIVERYRUN_Query, "DELIVERYRUN", DELIVERYRUN, ErrMsg) = False Then
                    LogEvent(EventLogEntryType.Error, "Get ATO Data (DELIVERYRUN) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, DELIVERYRUN_Query)
                    GetGrindDataDBF = False
                End If

                If RENVATECGeneric_ListAll(AlohaATOConnectionString, ORDERADDRESS_Query, "ORDERADDRESS", ORDERADDRESS, ErrMsg) = False Then
                    LogEvent(EventLogEntryType.Error, "Get ATO Data (ORDERADDRESS) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, ORDERADDRESS_Query)
                    GetGrindDataDBF = False
                End If
            End If

            'Every store Aloha version/customer customized query is different, customized Income export specifically uses the SYSDATE column, but not every GND customer has this column
            If GNDTNDR.Tables.Count > 0 AndAlso GNDTNDR.Tables(0).Columns.Contains("SYSDATE") Then
                ' These flags are only ever set to True in this method, so a table without SYSDATE
                ' leaves whatever value the flag already held.
                _gndTndrSysDateColumnExists = True
            End If

            ' Tables.Count is checked first because a failed GNDITEM load above may leave the
            ' DataSet with no table, and Tables(0) would then throw.
            If GNDITEM.Tables.Count > 0 AndAlso GNDITEM.Tables(0).Columns.Contains("SYSDATE") Then
                _gndItemSysDateColumnExists = True
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, TAX_Query, "TAX", TAX, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (TAX) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, TAX_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, MODCODE_Query, "MODCODE", MODCODE, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (MODCODE) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, MODCODE_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, EMP_Query, "EMP", EMP, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (EMP) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, EMP_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, PET_Query, "PET", PET, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (PET) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, PET_Query)
                GetGrindDataDBF = False
            End If

            If RENVATECGeneric_OleDB_ListAll(DBFConnection, ODR_Query, "ODR", ODR, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get Grind Data (ODR) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, ODR_Query)
                GetGrindDataDBF = False
            End If

            ' get the aloha general petty cash table if it exists
            ' copy it over the mx version before calling RENVATECGeneric_OleDB_ListAll
            Dim GndConfig As OleDbConnection = New OleDbConnection(DBFConnection)
            ' The Data Source of the grind connection string is used as the folder holding the
            ' .dbf files, so both paths point into that folder.
            Dim sourceFile = Path.Combine(GndConfig.DataSource, "GNDPETTYCASH.dbf")
            Dim destFile = Path.Combine(GndConfig.DataSource, "MXPETTY.dbf")
            ' The connection is only built to parse the connection string and is never opened;
            ' Close on an unopened connection does nothing.
            GndConfig.Close()

            Dim fileCopyErrorMsg As String

            ' When the setting is off, MXPETTY is not queried at all, so it is left without data
            ' from this run.
            If AlohaUseGndPettyCashFile Then

                Try
                    ' Overwrite is True so that any existing MXPETTY.dbf is replaced by the
                    ' current petty cash file before the query reads it.
                    File.Copy(sourceFile, destFile, True)

                    ' The query reads the copied file, but the result is stored under the table
                    ' name GNDPETTYCASH.
                    If RENVATECGeneric_OleDB_ListAll(DBFConnection, MXPETTY_Query, "GNDPETTYCASH", MXPETTY, ErrMsg) = False Then
                        LogEvent(EventLogEntryType.Error, "Get Grind Data (MXPETTY) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, MXPETTY_Query)
                        GetGrindDataDBF = False
                    End If
                Catch ex As Exception
                    ' The inner Try keeps a copy failure local: it is logged, the MXPETTY query is
                    ' skipped and the result cleared, while the outer handler is not reached.
                    fileCopyErrorMsg = "Client uses GNDPETTYCASH, but error with file access while trying to copy it. Skipping. Location: " + sourceFile

                    LogEvent(EventLogEntryType.Error, "{0}{1}Exception: {2}", fileCopyErrorMsg, ControlChars.NewLine + ControlChars.NewLine, ex.ToString())
                    GetGrindDataDBF = False
                End Try
            End If
        Catch ex As Exception
            ' An unexpected exception ends the method at that point, so any tables not yet loaded
            ' stay as they were.
            GetGrindDataDBF = False
            LogEvent(EventLogEntryType.Error, "Get Grind Data Exception: {0}", ex.ToString())
        End Try
    End Function

    ''' <summary>
    '''     Gets time and attendance data when time and attendance is enabled.
    ''' </summary>
    Private Function GetGrindDataForTimeAttendance() As Boolean
        ' Starting at False means the method returns False when time and attendance is disabled,
        ' even though nothing failed.
        GetGrindDataForTimeAttendance = False
        Try
            If TimeAttendanceEnabled Then
                GetTimeAndAttendanceData()
                ' The result comes only from GetMxTA, because the loads just before it only log
                ' warnings and return nothing.
                GetGrindDataForTimeAttendance = GetMxTA()
            End If

        Catch ex As Exception
            GetGrindDataForTimeAttendance = False
            LogEvent(EventLogEntryType.Error, "Get Grind Data For Time Attendance Exception: {0}", ex.ToString())
        End Try
    End Function


    ''' <summary>
    '''     Gets time break data.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetTimeBreaksData()
        Dim ErrMsg As String = String.Empty
        Dim tblSalesDateMin As DataSet

        ' GNDBREAK rows are stored under the table name TIME in GNDBREAK. A failure here is only a
        ' warning and does not stop the min/max query below.
        If (RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDBREAK_Query, "TIME", GNDBREAK, ErrMsg) = False) Then
            LogEvent(EventLogEntryType.Warning, "Get Grind Data (GNDBREAK) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDBREAK_Query)
        End If

        tblSalesDateMin = Nothing
        ' The min/max query fills a throwaway DataSet; only its first row is used.
        If (RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDBREAK_MinMax_Query, "GNDBREAK", tblSalesDateMin, ErrMsg) = False) Then
            LogEvent(EventLogEntryType.Warning, "Get Grind Data (GNDBREAK - Min/Max Dates) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDBREAK_MinMax_Query)

        Else
            If tblSalesDateMin IsNot Nothing Then
                If (tblSalesDateMin.Tables("GNDBREAK").Rows.Count > 0) Then
                    ' The bounds are kept as strings; GetMxTA skips the breaks query when either
                    ' one is empty.
                    BreakMinDate = EvalNull(tblSalesDateMin.Tables("GNDBREAK").Rows(0)("MINDATE"))
                    BreakMaxDate = EvalNull(tblSalesDateMin.Tables("GNDBREAK").Rows(0)("MAXDATE"))
                End If
            End If
        End If
    End Sub


    ''' <summary>
    '''     Gets employee time and attendance data.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetTimeAndAttendanceData()
        ' Breaks are only loaded when time and attendance is enabled, while time rows are always
        ' loaded.
        If TimeAttendanceEnabled Then GetTimeBreaksData()
        GetTimeData()
    End Sub


    ''' <summary>
    '''     Gets time data.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetTimeData()
        Dim ErrMsg As String = String.Empty
        Dim tblSalesDateMin As DataSet

        ' Only the exact value QUICKSERVICE reads the adjusted time table; every other service
        ' type reads GNDTIME. Both branches fill TIME and set the same TAMinDate/TAMaxDate pair.
        Select Case _serviceType
            Case "QUICKSERVICE"
                If (RENVATECGeneric_OleDB_ListAll(DBFConnection, ADJTIME_Query, "TIME", TIME, ErrMsg) = False) Then
                    LogEvent(EventLogEntryType.Warning, "Get Grind Data (ADJTIME) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, ADJTIME_Query)
                End If

                tblSalesDateMin = Nothing
                ' If this query fails, TAMinDate and TAMaxDate keep their previous values, which
                ' GetMxTA may then use.
                If (RENVATECGeneric_OleDB_ListAll(DBFConnection, ADJTIME_MinMax_Query, "ADJTIME", tblSalesDateMin, ErrMsg) = False) Then
                    LogEvent(EventLogEntryType.Warning, "Get Grind Data (ADJTIME - Min/Max Dates) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, ADJTIME_MinMax_Query)

                Else
                    If tblSalesDateMin IsNot Nothing Then
                        If (tblSalesDateMin.Tables("ADJTIME").Rows.Count > 0) Then
                            TAMinDate = EvalNull(tblSalesDateMin.Tables("ADJTIME").Rows(0)("MINDATE"))
                            TAMaxDate = EvalNull(tblSalesDateMin.Tables("ADJTIME").Rows(0)("MAXDATE"))
                        End If
                    End If
                End If
            Case Else
                ' This branch mirrors the QUICKSERVICE branch, differing only in the source
                ' queries and the result table names.
                If (RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDTIME_Query, "TIME", TIME, ErrMsg) = False) Then
                    LogEvent(EventLogEntryType.Warning, "Get Grind Data (GNDTIME) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDTIME_Query)
                End If
                tblSalesDateMin = Nothing
                If (RENVATECGeneric_OleDB_ListAll(DBFConnection, GNDTIME_MinMax_Query, "GNDTIME", tblSalesDateMin, ErrMsg) = False) Then
                    LogEvent(EventLogEntryType.Warning, "Get Grind Data (GNDTIME - Min/Max Dates) Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, GNDTIME_MinMax_Query)

                Else
                    If tblSalesDateMin IsNot Nothing Then
                        If (tblSalesDateMin.Tables("GNDTIME").Rows.Count > 0) Then
                            TAMinDate = EvalNull(tblSalesDateMin.Tables("GNDTIME").Rows(0)("MINDATE"))
                            TAMaxDate = EvalNull(tblSalesDateMin.Tables("GNDTIME").Rows(0)("MAXDATE"))
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    '''     Returns the ObleTia transactions for the day
    ''' </summary>
    Private Function GetMxTransactions() As Boolean
        Dim ErrMsg As String
        Dim Query As String

        ' Only an exception sets False. A query that reports failure is logged, but the method
        ' still returns True.
        GetMxTransactions = True

        Try
            ' The window runs from CurrentDOB to the next day, so CurrentDOB must already be set,
            ' normally by GetGrindDataDBF. CDate throws on an unset or invalid value, and that
            ' exception lands in the Catch below.
            Query = String.Format(MxQuery_Format, CDate(CurrentDOB), DateAdd(DateInterval.Day, 1, CDate(CurrentDOB)))
            ErrMsg = String.Empty
            ' This overload takes no connection argument, unlike the grind and delivery loads
            ' above.
            If RENVATECGeneric_ListAll(Query, "tbSalesMain", MxTransactions, ErrMsg) = False Then
                LogEvent(EventLogEntryType.Error, "Get ObleTia Transactions Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, Query)
            End If
        Catch ex As Exception
            GetMxTransactions = False
            LogEvent(EventLogEntryType.Error, "Get ObleTia Transactions Exception: {0}", ex.ToString())
        End Try
    End Function


    ''' <summary>
    '''     Returns the ObleTia time and attendance for the day.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetMxTA() As Boolean
        Dim ErrMsg As String
        Dim Query As String

        ' As in GetMxTransactions, a query that reports failure only logs, and only an exception
        ' returns False.
        GetMxTA = True

        Try
            ErrMsg = String.Empty

            ' Get TA Data
            If TAMinDate <> String.Empty AndAlso TAMaxDate <> String.Empty Then
                ' The upper bound is one day past TAMaxDate. When the minimum and maximum fall on
                ' the same day, the window spans that day up to the next.
                Query = String.Format(MxQuery_TA_Format, CDate(TAMinDate), DateAdd(DateInterval.Day, 1, CDate(TAMaxDate)))
                If RENVATECGeneric_ListAll(Query, "tbSalesMain", MxTA, ErrMsg) = False Then
                    LogEvent(EventLogEntryType.Error, "Get ObleTia TA Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, Query)
                End If
            End If

            ' Get Breaks TA Data
            If BreakMinDate <> String.Empty AndAlso BreakMaxDate <> String.Empty Then
                ' Breaks use the same format string as time rows but their own bounds, and their
                ' results go to MxBreaksTA.
                Query = String.Format(MxQuery_TA_Format, CDate(BreakMinDate), DateAdd(DateInterval.Day, 1, CDate(BreakMaxDate)))
                If RENVATECGeneric_ListAll(Query, "tbSalesMain", MxBreaksTA, ErrMsg) = False Then
                    LogEvent(EventLogEntryType.Error, "Get ObleTia Breaks TA Error: {0}{1}Query: {2}", ErrMsg, ControlChars.NewLine + ControlChars.NewLine, Query)
                End If
            End If
        Catch ex As Exception
            GetMxTA = False
            LogEvent(EventLogEntryType.Error, "Get ObleTia TA Exception: {0}", ex.ToString())
        End Try
    End Function


    ''' <summary>
    ''' Single quotes are doubled so the text can sit inside a quoted SQL literal; for example it's
    ''' becomes it''s. A Nothing argument throws here.
    ''' </summary>
    Private Function SQLEncode(StringToFix As String) As String
        SQLEncode = StringToFix.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Looks up a name in the EMP DataSet loaded by GetGrindDataDBF. It returns an empty string
    ''' when there is no match or when the lookup throws, for example if the EMP table is missing.
    ''' </summary>
    Private Function GetEmployeeName(employeeId As Integer) As String
        Dim employeeName As String = String.Empty

        Try
            ' The integer is formatted straight into the filter, giving for example ID = 42. Only
            ' the first matching row is used.
            Dim response As DataRow() = EMP.Tables("EMP").Select(String.Format("ID = {0}", employeeId))
            If response.Length > 0 Then
                ' Trim removes the separating space when one part is blank, so a first name with
                ' no last name comes back with no trailing space.
                employeeName = String.Format("{0} {1}", EvalNull(response(0)("FIRSTNAME")), EvalNull(response(0)("LASTNAME"))).Trim
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Get Cashier Name Exception: {0}", ex.ToString())
        End Try

        Return employeeName
    End Function

    Private Function GetTransactionIDFromTime(time As DateTime) As Long
        ' The ID is the number of 100-nanosecond ticks since a fixed base date. For example, a
        ' time one second after the base gives 10,000,000. Times earlier than the base give
        ' negative IDs, and two times in the same tick give the same ID.
        Return (time.Ticks - New DateTime(2011, 1, 1).Ticks)
    End Function

#End Region

End Class
