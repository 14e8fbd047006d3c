' Turns Aloha quick-service turn rows from the GNDTURN dataset into speed-of-service sales records
' and tracks the store's business date. InsertQuickServiceSOS walks each turn and fills the shared
' Current* fields: date, check, employee and transaction time. It writes a header through
' InsertHeader, then one timing row per milestone through InsertRowQuickServiceSOS, which reads
' those same fields, so they must be set before each call. GetStoreInfo seeds CurrentDOB from
' tbStoreInfo, and UpdateStoreInfo announces that date through ProcessDateEventChanged.
Imports System.Data.SqlClient


Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common.modLiveLink
Imports Brinofen.BusinessObjects
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.Common
Imports System.Security.Cryptography
Imports RENVATEC.Utilities


Partial Public Class AlohaV2


    Private Sub InsertQuickServiceSOS()
        Try
            If Not GNDTURN Is Nothing Then
                For Each row As DataRow In GNDTURN.Tables("GNDTURN").Rows
                    ' Each turn has its own handler, so a bad row is logged and the loop moves on
                    ' to the next turn.
                    Try
                        Dim iEmployeeId As Integer
                        Dim OpenHour As Integer = CInt(EvalNull(row("OPENHOUR"), "0"))
                        Dim OpenMin As Integer = CInt(EvalNull(row("OPENMIN"), "0"))
                        Dim OpenSec As Integer = CInt(EvalNull(row("OPENSEC"), "0"))

                        ' Turns with no last bump time are dropped before anything else is
                        ' checked.
                        If row("LastBmpHr") = 0 AndAlso row("LastBmpMn") = 0 AndAlso row("LastBmpSc") = 0 Then Continue For
                        ' An all-zero open time means no open was recorded, and the turn is
                        ' skipped without logging.
                        If OpenHour <> 0 OrElse OpenMin <> 0 OrElse OpenSec <> 0 Then
                            If EvalNull(row("DOB")) = String.Empty Then Continue For

                            CurrentDOB = Format(CDate(row("DOB")), "dd-MMM-yyyy")

                            ' For example, OpenHour 7, OpenMin 5 and OpenSec 0 give "<DOB>
                            ' 07:05:00". This is the reference time stamped on every row of this
                            ' turn.
                            CurrentTransactionTime = String.Format("{0} {1:00}:{2:00}:{3:00}", CurrentDOB, OpenHour, OpenMin, OpenSec)

                            CurrentCheck = EvalNull(row("TABLEID"))

                            iEmployeeId = CInt(EvalNull(row("EMPLOYEE"), "0"))

                            CurrentEmployee = iEmployeeId
                            ' Resetting these shared fields keeps values from the previous turn
                            ' out of this turn's header and rows.
                            CurrentType = 0
                            CurrentApplyTax = 0
                            CurrentRegisterID = 0
                            CurrentTransactionVersion = 0

                            ' Only checks not already in tbSalesMain are written, so reading the
                            ' same turn again adds no duplicates.
                            If MxTransactions.Tables("tbSalesMain").Select(String.Format("TransactionId = {0}", CurrentCheck)).Length = 0 Then

                                ' If the header insert fails, the turn is abandoned so no timing
                                ' rows exist without a header.
                                If Not InsertHeader(EnumUtils(Of HeaderRecordSubType).GetClassName(HeaderRecordSubType.Open)) Then Continue For

                                InsertRowQuickServiceSOS("Open", "Open", CInt(row("OpenHour")), CStr(row("OpenMin")), CStr(row("OpenSec")))
                                InsertRowQuickServiceSOS("FirstOrder", "FirstOrder", CInt(row("FirstOrdHr")), CStr(row("FirstOrdMn")), CStr(row("FirstOrdSc")))

                                InsertRowQuickServiceSOS("LastOrder", "LastOrder", CInt(row("LastOrdHr")), CStr(row("LastOrdMn")), CStr(row("LastOrdSc")))
                                InsertRowQuickServiceSOS("FirstPay", "FirstPay", CInt(row("FirstPayHr")), CStr(row("FirstPayMn")), CStr(row("FirstPaySc")))
                                InsertRowQuickServiceSOS("LastPay", "LastPay", CInt(row("LastPayHr")), CStr(row("LastPayMn")), CStr(row("LastPaySc")))
                                InsertRowQuickServiceSOS("FirstBump", "FirstBump", CInt(row("FirstBmpHr")), CStr(row("FirstBmpMn")), CStr(row("FirstBmpSc")))
                                InsertRowQuickServiceSOS("LastBump", "LastBump", CInt(row("LastBmpHr")), CStr(row("LastBmpMn")), CStr(row("LastBmpSc")))
                                InsertRowQuickServiceSOS("Ready", "Ready", CInt(row("ReadyHour")), CStr(row("ReadyMin")), CStr(row("ReadySec")))


                                InsertRowQuickServiceSOS("Close", "Close", CInt(row("CloseHour")), CStr(row("CloseMin")), CStr(row("CloseSec")))
                                ' The driver replaces the employee only for the DriverOut row,
                                ' which is why it is inserted after Close.
                                CurrentEmployee = CInt(EvalNull(row("Driver"), "0"))

                                InsertRowQuickServiceSOS("DriverOut", "DriverOut", CInt(row("DrvOutHour")), CStr(row("DrvOutMin")), CStr(row("DrvOutSec")))
                                ' This runs after each new turn and releases every staged row, not
                                ' only this turn's rows.
                                MarkReadytoSend()

                            End If

                        End If
                    Catch ex As Exception
                        LogEvent(EventLogEntryType.Error, "Insert QuickService SOS Exception: {0}", ex.ToString)
                    End Try
                Next
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert QuickService SOS Exception: {0}", ex.ToString)
        End Try
    End Sub
    Private Sub InsertRowQuickServiceSOS(ByVal RecordSubType As String, ByVal SubTypeDescription As String, ByVal HourSOS As Integer, ByVal MinuteSOS As String, ByVal SecondSOS As String)
        Try
            ' A zero time means the milestone was never reached, so no row is written. A
            ' non-numeric minute or second throws and is logged below.
            If HourSOS = 0 And CDbl(MinuteSOS) = 0 And CDbl(SecondSOS) = 0 Then
                Exit Sub
            End If

            Dim SREF As String = String.Empty
            ' The milestone time is joined to the turn's business date, not to the date of the
            ' open time.
            Dim dtSOS As Date = CDate(String.Format("{0} {1:00}:{2:00}:{3:00}", CurrentDOB, HourSOS, MinuteSOS, SecondSOS))
            ' Writes an "S" record keyed by the check number as a Long, with the open time as
            ' transaction time and the milestone as its formatted timestamp.
            InsertRow("S", RecordSubType, SubTypeDescription, CLng(CurrentCheck), CurrentTransactionTime, 0, 0, CurrentEmployee, CurrentEmployeeName, Format(dtSOS, "dd-MMM-yyyy HH:mm:ss"), 0, 0, 0, 0, CDate(CurrentDOB), 0, 0, CurrentTransactionVersion, "", Nothing)
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert QuickService SOS ({0}) Exception: {1}", SubTypeDescription, ex.ToString)
        End Try
    End Sub
    Private Sub GetStoreInfo()
        Dim dsStoreInfo As DataSet = Nothing
        Dim sMsg As String = String.Empty

        ' ISNULL turns a null LastDate into a sentinel date so CONVERT always succeeds.
        Dim SQL As String = "SELECT CONVERT(DATETIME, ISNULL(LastDate, '01-Jan-1900 00:00')) AS LastDate, LastTransaction FROM tbStoreInfo"
        ' When the query fails, CurrentDOB keeps whatever value it already had.
        If Not RENVATECGeneric_ListAll(SQL, "tbStoreInfo", dsStoreInfo, sMsg) Then
            LogEvent(EventLogEntryType.Error, "GetStoreInfo Error - {0}{1}Query :{2}", sMsg, vbNewLine & vbNewLine, SQL)
            Exit Sub
        End If
        If dsStoreInfo.Tables("tbStoreInfo").Rows.Count > 0 Then
            CurrentDOB = Format(dsStoreInfo.Tables("tbStoreInfo").Rows(0).Item("LastDate"), "dd-MMM-yyyy")
        Else
            ' An empty tbStoreInfo falls back to the same sentinel date the query uses for a null
            ' LastDate.
            CurrentDOB = "01-Jan-1900"
        End If
    End Sub
    Private Sub MarkReadytoSend()
        Dim sMsg As String = String.Empty

        ' Rows staged with Synced=100 are switched to 0, which makes them eligible to send. A
        ' failure is only logged.
        Dim SQL As String = "UPDATE tbSalesMain SET Synced=0 WHERE Synced=100"
        If Not RENVATECGeneric_Execute(SQL, sMsg) Then
            LogEvent(EventLogEntryType.Error, "MarkReadyToSend Error - {0}{1}Query :{2}", sMsg, vbNewLine & vbNewLine, SQL)
        End If
    End Sub
    Private Sub UpdateStoreInfo()
        ' CurrentDOB must hold a parseable date, set by GetStoreInfo or by turn processing, or
        ' CDate throws.
        RaiseEvent ProcessDateEventChanged(Me, New ProcessDateEventArgs(LiveLinkImportType.Aloha, CDate(CurrentDOB)))
    End Sub
End Class
