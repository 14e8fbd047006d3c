' Builds and supports the bookkeeping around sending point-of-sale data from the local tbSalesMain
' table. isDataToSend checks for unsynced sales, attendance and extended data, and repairs the
' table's schema for the configured POS type along the way. sqlUpdateSyncedFlag builds the UPDATE
' that marks a sent transaction as synced. CreateTableName derives a per-transaction name for
' shredded files, and both of these branch on the same POS type names. isDataToSend sets the
' shared _noMSA_Flag from the POS type before querying; that flag is passed to every listing call
' and gates the extended data check.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.AspNet.SignalR.Client
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Imports System.ServiceProcess
Imports Brinofen.POS.Common.Interface
Imports Brinofen.LiveLink.Core.Log
Imports Brinofen.Services.LiveLink

Imports RENVATEC.Utilities.MxDataUtility

Imports MxClient.Services.Cache.Services

Partial Public Class LiveLinkCore
    Implements ILiveLinkCore

#Region "SetLogStatus"

#End Region

#Region "Data State Processing"


    ''' <summary>
    ''' Creates SQL statement for updating synced flag after data has been successfully
    ''' sent to MSA.
    ''' </summary>
    ''' <param name="sPosType">Type of POS in use</param>
    ''' <param name="ResultRow">Data row with transaction identifiers and success condiditions</param>
    ''' <param name="DataType">The DataType to process</param>
    ''' <returns>SQL statement as string</returns>
    ''' <remarks>
    ''' This uses transaction id/version, syncToken,
    ''' and businessday which are unique enough to identify transactions.</remarks>
    Shared Function sqlUpdateSyncedFlag(sPosType As String,
                                        ResultRow As DataRow,
                                        Optional DataType As LiveLinkCore.DataType = LiveLinkCore.DataType.SalesData) As Object
        ' Stays empty when DataType matches neither case, and is reset to empty on any exception,
        ' so callers never get a partial statement.
        Dim sqlRet As String = String.Empty

        Try
            Select Case DataType
                Case LiveLinkCore.DataType.SalesData
                    ' Synced takes the row's Result value, and the Synced=0 guard means a repeated
                    ' run updates nothing for rows already marked.
                    sqlRet =
                        "Update tbSalesMain set Synced = " _
                        & ResultRow("Result") & " where TransactionId =" _
                        & ResultRow("TransactionID").ToString() _
                        & " AND Synced=0"
                    ' The POS type is trimmed and upper-cased, so surrounding spaces or lower case
                    ' still select the right branch.
                    Select Case sPosType.Trim().ToUpper()
                        Case "QUICKEN"
                            ' The timestamp is wrapped in # delimiters and formatted as two-digit
                            ' day, three-letter month, four-digit year and 24-hour time.
                            sqlRet = sqlRet & " AND  (Date_Time=#" _
                                         & Format(ResultRow("Date_Time"), "dd-MMM-yyyy HH:mm:ss") _
                                         & "#) "

                        Case "ALOHA"
                            ' PollDate is converted to DATETIME on the database side and compared
                            ' with the row value reformatted the same way, so differences in how
                            ' it is stored as text do not break the match.
                            sqlRet = sqlRet & " AND (CONVERT(DATETIME, PollDate)='" & Format(CDate(ResultRow("PollDate")), "dd-MMM-yyyy HH:mm:ss") & "') "
                            sqlRet = sqlRet & " AND (TransactionVersion = " & ResultRow("TransactionVersion").ToString() & ")"

                            ' check for businessday only if syncToken has no value
                            If (TryGetValueFromRow(Of String)(ResultRow, "SyncToken", "") <> "") Then
                                sqlRet &= String.Format(" AND (SyncToken = '{0}')", ResultRow("Synctoken"))
                            ElseIf (TryGetValueFromRow(Of DateTime)(ResultRow, "BusinessDay", Nothing) <> Nothing) Then
                                ' Only the date part of BusinessDay is compared, formatted as
                                ' yyyy-MM-dd.
                                sqlRet &= String.Format(" AND (BusinessDay = '{0:yyyy-MM-dd}')", ResultRow("BusinessDay"))
                            End If

                        ' RegisterID is added to the key, so equal transaction ids from different
                        ' registers are updated separately.
                        Case "NEWPOS", "IPOS"
                            'Changed for old data loss on reinstall

                            sqlRet = sqlRet _
                                     & String.Format(" AND (PollDate = '{0}')",
                                                     ResultRow("PollDate"))
                            sqlRet = sqlRet _
                                     & String.Format(" AND (RegisterID = {0})",
                                                     ResultRow("RegisterID"))
                            sqlRet = sqlRet _
                                     & String.Format(" AND (TransactionVersion = {0})",
                                                     ResultRow("TransactionVersion"))

                        Case "MICROSOFTRMS"
                            sqlRet = sqlRet _
                                     & String.Format(" AND (PollDate = '{0}')",
                                                     ResultRow("PollDate"))
                            sqlRet = sqlRet _
                                         & String.Format(" AND (TransactionVersion = {0})",
                                                     ResultRow("TransactionVersion"))

                        ' These types match on TransactionId plus TransactionVersion only, so each
                        ' version of a transaction is flagged on its own.
                        Case "MICROS", "PIXELPOINT", "PCAMERICA", "SIGNATURE", "COMPRIS", "INTOUCH", "PAREXALT4", "SILVERWARE", "OCTANE"
                            sqlRet = sqlRet & " AND (TransactionVersion = " & ResultRow("TransactionVersion").ToString() & ")"
                        Case "ICG"
                            ' The SubTypeDescription column is compared with the row's
                            ' PosRegisterID value, together with version and PollDate.
                            sqlRet = sqlRet _
                                     & String.Format(" AND TransactionVersion = {0} " _
                                                     & "AND PollDate = '{1}' " _
                                                     & "AND SubTypeDescription = '{2}'",
                                                     ResultRow("TransactionVersion"),
                                                     ResultRow("PollDate"),
                                                     ResultRow("PosRegisterID"))
                        ' No extra conditions are added here, so the match rests on TransactionId
                        ' and the RecordType filter alone.
                        Case "PARJOURNAL", "PAN7700"

                        Case "RADIANT", "RPOS"
                            sqlRet = sqlRet _
                                     & String.Format(" AND (PollDate = '{0}')",
                                                     ResultRow("PollDate"))
                            sqlRet = sqlRet _
                                     & String.Format(" AND (TransactionVersion = {0})",
                                                     ResultRow("TransactionVersion"))

                            ' BusinessDay is added only when the row holds a value; otherwise
                            ' matching uses PollDate and version.
                            If (TryGetValueFromRow(Of DateTime)(ResultRow, "BusinessDay", Nothing) <> Nothing) Then
                                sqlRet &= String.Format(" AND (BusinessDay = '{0:yyyy-MM-dd}')", ResultRow("BusinessDay"))
                            End If

                        ' Any POS type not listed matches on PollDate and TransactionVersion.
                        Case Else
                            sqlRet = sqlRet _
                                     & String.Format(" AND (PollDate = '{0}')",
                                                     ResultRow("PollDate"))
                            sqlRet = sqlRet _
                                     & String.Format(" AND (TransactionVersion = {0})",
                                                     ResultRow("TransactionVersion"))
                    End Select

                    ' The RecordType filter is applied for every sales POS type, so rows with any
                    ' other record type are never flagged by this statement.
                    sqlRet = sqlRet & " AND (RecordType IN ('H', 'I', 'F', 'C', 'X', 'S', 'V', 'M', 'IM', 'SI', 'TLD', 'FUEL', 'VALIDATION', 'P', 'IV', 'STOREDVALUE', 'DELIVERYGRID')) "

                ' Attendance rows are keyed by SalesMainId alone, with no POS-specific conditions
                ' and no RecordType filter.
                Case LiveLinkCore.DataType.AttendanceData
                    sqlRet =
                        "Update tbSalesMain set Synced = " _
                        & ResultRow("Result") & " where SalesMainId =" _
                        & ResultRow("SalesMainID").ToString() _
                        & " AND Synced=0"

            End Select

        Catch ex As Exception
            ' Failures such as a column missing from ResultRow end here; they are logged and the
            ' result is cleared.
            LogEvent(EventLogEntryType.Error,
                     "sqlUpdateSyncedFlag error.  Error: {1}",
                     sPosType,
                     ex)
            sqlRet = ""

        End Try

        Return sqlRet
    End Function


    ''' <summary>
    ''' Adds columns that tbSalesMain lacks, judged by the columns of the first table in
    ''' HeaderDataSet, so that table must come from a query on tbSalesMain. Each change runs only
    ''' while its column is still absent, so once the schema matches, repeat calls change nothing.
    ''' </summary>
    Private Sub FixSchema(POSType As String, Use_ODBC As Boolean, HeaderDataSet As DataSet)
        Dim strDB_Message As String = String.Empty

        Try
            ' Add SyncToken Column if it doesn't exist
            If HeaderDataSet.Tables(0).Columns.IndexOf("SyncToken") = -1 Then
                ' SyncToken is added for every POS type, sized for 36 characters.
                Dim SQL As String = "ALTER TABLE tbSalesMain ADD SyncToken VARCHAR(36) NULL"

                If modLiveLink.RENVATECGeneric_Execute(Use_ODBC, SQL, strDB_Message) Then
                    LogStatus("", "Schema adjusted: SyncToken column added")
                End If
            End If

            Select Case POSType.ToUpper()

                Case "MICROS"

                    If HeaderDataSet.Tables(0).Columns.IndexOf("PriceLevel") = -1 Then
                        ' These statements end with commit work so the change is committed
                        ' straight away, the same way for each column.
                        Dim SQL As String = "ALTER TABLE tbSalesMain ADD PriceLevel VARCHAR(255) NULL; commit work; "

                        If modLiveLink.RENVATECGeneric_Execute(Use_ODBC, SQL, strDB_Message) Then
                            LogStatus("", "Schema adjusted: PriceLevel column added")
                        End If
                    End If

                    If HeaderDataSet.Tables(0).Columns.IndexOf("MicrosId") = -1 Then
                        Dim SQL As String = "ALTER TABLE tbSalesMain ADD MicrosId INTEGER NULL; commit work; "

                        If modLiveLink.RENVATECGeneric_Execute(Use_ODBC, SQL, strDB_Message) Then
                            LogStatus("", "Schema adjusted: MicrosId column added")
                        End If
                    End If

                    ' Add TransactionVersion Column if it doesn't exist
                    ' Retro fix. V2.13.13 did not have this
                    If HeaderDataSet.Tables(0).Columns.IndexOf("TransactionVersion") = -1 Then
                        Dim SQL As String = "ALTER TABLE tbSalesMain ADD TransactionVersion int NULL DEFAULT 0; commit work; "

                        If modLiveLink.RENVATECGeneric_Execute(Use_ODBC, SQL, strDB_Message) Then
                            LogStatus("", "Schema adjusted: TransactionVersion column added")

                            'set null TransactionVersion to 0 to prevent them to use LL2 SalesDetail routine
                            SQL = "UPDATE tbSalesMain SET TransactionVersion = 0 WHERE TransactionVersion IS NULL; commit work; "
                            ' The backfill and the index creation below run only after the column
                            ' was added, and their results are not checked.
                            modLiveLink.RENVATECGeneric_Execute(Use_ODBC, SQL, strDB_Message)

                            'create an index for the column
                            SQL = "IF NOT EXISTS(SELECT I.* from systable T KEY JOIN sysindex I WHERE table_name = 'tbSalesMain' "
                            ' The IF NOT EXISTS guard on the system tables keeps this statement
                            ' from failing when the index already exists.
                            SQL &= "AND index_name = 'ixTransactionVersion') THEN "
                            SQL &= "  create index ixTransactionVersion on custom.tbSalesMain (TransactionVersion ASC) "
                            SQL &= "END IF ; commit work; "
                            modLiveLink.RENVATECGeneric_Execute(Use_ODBC, SQL, strDB_Message)
                        End If
                    End If


                Case "PARJOURNAL", "PAREXALT4"
                    ' The conversion runs only while PollDate is still typed as Date; afterwards
                    ' the column is text and this branch is skipped. If PollDate is missing, the
                    ' lookup throws and the Catch below logs it.
                    If (HeaderDataSet.Tables(0).Columns("PollDate").DataType Is GetType(Date)) Then

                        ' The index on PollDate is dropped first; a failure is only logged and the
                        ' steps continue.
                        Dim SQL As String = "DROP INDEX tbSalesMain.PollDate"
                        If Not modLiveLink.RENVATECGeneric_Execute(Use_ODBC, SQL, strDB_Message) Then
                            LogEvent(EventLogEntryType.Warning, "Failed to drop index 'tbSalesMain.PollDate'. SQL Error: {0}", strDB_Message)
                        End If

                        SQL = "ALTER TABLE tbSalesMain ADD PollDateConvert VARCHAR(20) NULL"
                        If Not modLiveLink.RENVATECGeneric_Execute(Use_ODBC, SQL, strDB_Message) Then
                            LogEvent(EventLogEntryType.Warning, "Failed to add converting column 'PollDateConvert'. SQL Error: {0}", strDB_Message)
                        End If

                        ' Styles 106 and 108 render the date as day, month name and year, then
                        ' hh:mi:ss. The value is copied into the helper column, the column type is
                        ' changed, the value is copied back and the helper is dropped, all inside
                        ' one transaction.
                        SQL = "BEGIN TRANSACTION " + vbCrLf +
                                    "UPDATE tbSalesMain SET PollDateConvert=CONVERT(VARCHAR(20),PollDate,106) + ' ' + CONVERT(VARCHAR(20),PollDate,108) " + vbCrLf +
                                    "ALTER TABLE tbSalesMain ALTER COLUMN PollDate VARCHAR(20) NULL " + vbCrLf +
                                    "UPDATE tbSalesMain SET PollDate=PollDateConvert " + vbCrLf +
                                    "ALTER TABLE tbSalesMain DROP COLUMN PollDateConvert " + vbCrLf +
                                    "COMMIT TRANSACTION"

                        If modLiveLink.RENVATECGeneric_Execute(Use_ODBC, SQL, strDB_Message) Then
                            LogStatus("", "Schema adjusted: PollDate column modified")
                            LogEvent(EventLogEntryType.Warning, "Schema adjusted. PollDate column modified")
                        Else
                            LogStatus("", "Schema adjust error: " & vbCrLf & strDB_Message)
                            LogEvent(EventLogEntryType.Warning, "Failed to alter column of PollDate to VARCHAR(). SQL Error: {0}", strDB_Message)
                        End If
                    End If

            End Select

        Catch ex As Exception
            ' Errors are logged and not rethrown, so isDataToSend carries on with its other
            ' checks.
            modLiveLink.LogEvent("Error adjusting schema (FixSchema)" _
                                 & vbCrLf & "Error: " & ex.Message,
                                 EventLogEntryType.Error)
        End Try

    End Sub
#End Region

#Region "WCF Routines"
    ''' <summary>
    ''' Reports through the ByRef flags which kinds of unsynced data exist and returns True when any
    ''' does. Each flag is reset first, so a failed query leaves it False.
    ''' </summary>
    Private Function isDataToSend(ByRef SalesData As Boolean, ByRef AttendanceData As Boolean, ByRef extendedPOSData As Boolean) As Boolean


        Dim Use_ODBC As Boolean = LiveLinkConfiguration.Use_ODBC_DB_Connect
        Dim POSType As String = LiveLinkConfiguration.POSType.Trim()
        Dim ds As New DataSet
        Dim strDB_Message As String = String.Empty

        SalesData = False
        AttendanceData = False
        extendedPOSData = False

        Dim bReturn As Boolean = False

        ' The flag is a shared field: it is passed to both listing calls and, when True, skips the
        ' extended data check.
        Select Case POSType.ToUpper()
            Case "MICROS", "PIXELPOINT"
                _noMSA_Flag = True
            Case Else
                _noMSA_Flag = False
        End Select

        Try
            ' Check SalesData
            Dim SQL As String = sqlSelectTopNonSyncedHeaders(POSType, 1)

            ' Only the top one unsynced header is requested, since only existence matters here.
            If modLiveLink.RENVATECGeneric_ListAll(Use_ODBC,
                                              SQL,
                                              "SalesData",
                                              ds,
                                              strDB_Message,
                                              _noMSA_Flag) Then

                If ds.Tables("SalesData").Rows.Count > 0 Then
                    SalesData = True

                End If

                ' The schema fix runs after every successful sales check, whether or not rows were
                ' found, because it needs the column list of the returned table.
                FixSchema(POSType, Use_ODBC, ds)

            Else
                modLiveLink.LogEvent("Error checking for unsynced sales data " &
                                     vbCrLf & "Error: " & strDB_Message &
                                     vbCrLf & "SQL: " & SQL,
                                     EventLogEntryType.Error)
            End If

            ' Check AttendanceData
            SQL = sqlSelectTopNonSyncedHeaders(POSType, 1, DataType.AttendanceData)

            ' The same DataSet is reused; each check fills its own named table.
            If modLiveLink.RENVATECGeneric_ListAll(Use_ODBC,
                                              SQL,
                                              "AttendanceData",
                                              ds,
                                              strDB_Message,
                                              _noMSA_Flag) Then

                If ds.Tables("AttendanceData").Rows.Count > 0 Then
                    AttendanceData = True

                End If

            Else
                modLiveLink.LogEvent("Error checking for unsynced attendance data " _
                                     & vbCrLf & "Error: " & strDB_Message _
                                     & vbCrLf & "SQL: " & SQL,
                                     EventLogEntryType.Error)
            End If

            ' Check for extended POS data
            If Not _noMSA_Flag Then
                ' Extended data is checked only for POS types that leave _noMSA_Flag False.
                If ExtendedPOSDataService.CheckUnsyncedExists Then
                    extendedPOSData = True
                End If
            End If

            ' If an exception occurs after a flag was set, that flag keeps its value but the
            ' function still returns False.
            bReturn = SalesData Or AttendanceData Or extendedPOSData

        Catch ex As Exception
            modLiveLink.LogEvent("Error checking for unsynced data (isDataToSend)" _
                                 & vbCrLf & "Error: " & ex.Message,
                                 EventLogEntryType.Error)
        End Try

        Return bReturn

    End Function

#End Region

#Region "File IO (Shredded) Routines"
    ''' <summary>
    ''' Builds a file name from "SalesData", dates formatted from the row and its ids, joined by
    ''' hyphens. For example, a MICROS row with TransactionID 1234 and TransactionVersion 2 gives
    ''' SalesData-, its PollDate as yyyyMMdd, then -1234.2. Missing or non-date columns throw to the
    ''' caller.
    ''' </summary>
    Public Shared Function CreateTableName(sPosType As String, HeaderRow As DataRow) As String
        Select Case sPosType.Trim().ToUpper()
            Case "QUICKEN" '' Adjusted table name to add the sale date into the file name
                ' The full sale timestamp goes into the name and no version is included.
                Return "SalesData" & "-" & Format(CDate(HeaderRow("Date_Time")), "yyyyMMddHHmmss") & "-" & HeaderRow("TransactionID").ToString()
            Case "MICROS", "PIXELPOINT", "PCAMERICA", "SIGNATURE", "COMPRIS", "INTOUCH", "PAREXALT4", "SILVERWARE", "OCTANE"
                ' The version follows the transaction id after a dot, so each version gets its own
                ' name.
                Return "SalesData" & "-" & Format(CDate(HeaderRow("PollDate")), "yyyyMMdd") & "-" & HeaderRow("TransactionID").ToString() & "." & HeaderRow("TransactionVersion").ToString()
            Case "ALOHA"
                ' Both BusinessDay and PollDate are included, each as yyyyMMdd.
                Return "SalesData" & "-" & Format(CDate(HeaderRow("BusinessDay")), "yyyyMMdd") & "-" & Format(CDate(HeaderRow("PollDate")), "yyyyMMdd") & "-" & HeaderRow("TransactionID").ToString() & "." & HeaderRow("TransactionVersion").ToString()
            Case "NEWPOS", "IPOS"
                'Changed for old data loss on reinstall
                Return $"SalesData-{CDate(HeaderRow("PollDate")):yyyyMMddHHmmss}-{HeaderRow("RegisterID")}-{HeaderRow("TransactionID")}-{HeaderRow("TransactionVersion")}"

            Case "MICROSOFTRMS"

                Return $"SalesData-{CDate(HeaderRow("PollDate")):yyyyMMddHHmmss}-{HeaderRow("TransactionID")}-{HeaderRow("TransactionVersion")}"

            Case "ICG"

                ' SubTypeDescription sits between the PollDate timestamp and the transaction id.
                Return $"SalesData-{CDate(HeaderRow("PollDate")):yyyyMMddHHmmss}-{HeaderRow("SubTypeDescription")}-{HeaderRow("TransactionID")}-{HeaderRow("TransactionVersion")}"

            Case "PARJOURNAL", "PAN7700"
                ' No version is included, so two versions of one transaction on the same PollDate
                ' date produce the same name.
                Return "SalesData" & "-" & Format(CDate(HeaderRow("PollDate")), "yyyyMMdd") & "-" & HeaderRow("TransactionID").ToString()

                'Unify filename formatting for Radiant/RPOS
            Case "RADIANT", "RPOS"
                ' BusinessDay as yyyyMMdd comes first, followed by the full PollDate timestamp,
                ' the id and the version.
                Return $"SalesData-{Format(CDate(HeaderRow("BusinessDay")), "yyyyMMdd")}-{CDate(HeaderRow("PollDate")):yyyyMMddHHmmss}-{HeaderRow("TransactionID")}-{HeaderRow("TransactionVersion")}"
            Case Else
                ' Any other POS type uses the full PollDate timestamp, the id and the version.
                Return $"SalesData-{CDate(HeaderRow("PollDate")):yyyyMMddHHmmss}-{HeaderRow("TransactionID")}-{HeaderRow("TransactionVersion")}"
        End Select
    End Function

    Private Sub PreSendProcess(ByRef ds As DataSet)
        ' Only "PLUMAP" is recognised, in any letter case; any other value leaves ds unchanged.
        Select Case _preSendProcess.ToUpper()
            Case "PLUMAP"
                PLUMap(ds)
        End Select

    End Sub

#End Region

End Class
