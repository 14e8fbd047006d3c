' Runs a command queue kept in the tbCommands table and pushes firmware files to a ZK fingerprint
' device. RunCommands reads the first unexecuted LiveLink command and executes it. It then marks
' that row executed and queues a response command for EasyClock. UpdateZKFirmware sends a file
' through the ZK auth server, polls until the server reports completion, then refreshes and
' optionally restarts the device. LiveLinkCoreSync is a simple busy flag that any thread can claim
' or release under a monitor.
Imports System.ComponentModel
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Web
Imports System.Web.UI.WebControls.WebParts
Imports Microsoft.AspNet.SignalR.Client
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.BusinessObjects.DORLEZA
Imports Brinofen.LiveLink.Core.Configuration.Settings
Imports Brinofen.LiveLink.Core.Data.Query
Imports Brinofen.LiveLink.Core.SignalR.Client
Imports Brinofen.LiveLink.Core.SignalR.Providers
Imports Brinofen.LiveLink.Data
Imports Brinofen.LiveLink.Interface
Imports MxClient.BusinessObjects
Imports Newtonsoft.Json
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common
Imports Brinofen.POS.EasyClock
Imports Brinofen.POS.EasyClock.EasyClock
Imports Brinofen.POS.ZKSoftware
Imports Brinofen.POS.ZKSoftware.zkCommunications

Imports iRestStaffMember = MxClient.Services.LiveLink.StaffMember
Imports Labour_Category_Type = Brinofen.LiveLink.Interface.Labour_Category_Type
Imports StaffList = Brinofen.LiveLink.Interface.StaffList

Partial Public Class LiveLinkCore
    Implements ILiveLinkCore


    ''' <summary>
    ''' Does nothing unless the auth server is enabled. Progress goes to the configuration's status
    ''' message, and any exception is logged as a warning rather than rethrown.
    ''' </summary>
    Private Sub UpdateZKFirmware(importConfiguration As ZKFingerprintConfiguration, Optional fileName As String = "main.gz", Optional rebootDevice As Boolean = True)
        If LiveLinkConfiguration.ZKFingerprintAuthServerEnabled Then
            Try
                If importConfiguration.Server Is Nothing Then
                    importConfiguration.SetStatusMessage("Not initialised")
                    Return
                End If

                ' Only Started and ActiveConnection reach the update, along with any state not
                ' named in a Case. Waiting, stopping and stopped states report themselves and
                ' return.
                Select Case importConfiguration.Server.GetState()
                    Case zkServer.ServerState.Started, zkServer.ServerState.ActiveConnection
                        'Continue to below
                    Case zkServer.ServerState.WaitingForConnection
                        importConfiguration.SetStatusMessage("Waiting for device...")
                        Return
                    Case zkServer.ServerState.Stopping, zkServer.ServerState.Stopped
                        importConfiguration.SetStatusMessage(importConfiguration.Server.GetState().ToString())
                        Return
                End Select

                importConfiguration.SetStatusMessage("Connected...")

                If importConfiguration.Server IsNot Nothing Then
                    importConfiguration.Server.UpdateFile(fileName)

                    If importConfiguration.Fingerprint Is Nothing Then
                        ' The fingerprint client is created on first use from the configured IP
                        ' and port, then kept on the configuration for later calls.
                        importConfiguration.Fingerprint = New zkFingerPrint(EntityID, LiveLinkConfiguration.ZKFingerprintIP, LiveLinkConfiguration.ZKFingerprintPort, 1)
                    End If

                    Dim updateCompleted As Boolean = False
                    Dim currentAttempt = 0
                    Const MAX_ATTEMPTS As Integer = 300  ' Try for 60 seconds
                    ' Each UpdateCompleted call waits up to 200 ms, so 300 attempts give roughly
                    ' 60 seconds. The loop ends right after the pass that sees completion, so the
                    ' refresh and restart run once.
                    While Not updateCompleted And currentAttempt < MAX_ATTEMPTS
                        updateCompleted = importConfiguration.Server.UpdateCompleted(200)
                        If updateCompleted Then
                            importConfiguration.SetStatusMessage("Refreshing device data...")
                            importConfiguration.Fingerprint.ExecuteRequest(zkFingerPrint.RequestType.RefreshData)

                            If rebootDevice Then
                                'Wait for file system to sync
                                For i as Integer = 0 to 100 Step 1
                                    Threading.Thread.Sleep(100)
                                Next i

                                importConfiguration.SetStatusMessage("Rebooting device...")
                                importConfiguration.Fingerprint.ExecuteRequest(zkFingerPrint.RequestType.RestartDevice)
                            End If
                        End If

                        ' Lets pending Windows Forms messages run between polls so a UI thread
                        ' calling this does not freeze.
                        System.Windows.Forms.Application.DoEvents()
                        currentAttempt += 1
                    End While

                    ' On timeout the device data is still refreshed, but the restart is skipped
                    ' because completion was never confirmed.
                    If Not updateCompleted Then
                        LogEvent(EventLogEntryType.Error, "Error getting ZK update completion response. Forcing filesystem sync, but no reboot")

                        importConfiguration.SetStatusMessage("Refreshing...")
                        importConfiguration.Fingerprint.ExecuteRequest(zkFingerPrint.RequestType.RefreshData)
                    End If

                    importConfiguration.SetStatusMessage("Waiting for device...")
                End If
            Catch ex As Exception
                LogEvent(EventLogEntryType.Warning, "Error updating file through ZK auth server (File:{0}). Exception: {1}", fileName, ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' This will get the command from DB, will execute it, update it and send the response back to the DB 
    ''' </summary>
    Public Function RunCommands() As Boolean
        Dim commandId As Long
        Dim rCommand As UserClock.Commands

        ' commandId is filled by reference only when a row is found.
        rCommand = RetreiveCommands(UserClock.Applications.LiveLink, commandId)

        ' The row is marked executed whatever ExecuteCommand returns. InsertCommand ignores a None
        ' response, so only commands with a mapped response queue anything for EasyClock.
        If Not rCommand = UserClock.Commands.None Then
            ExecuteCommand(rCommand)
            UpdateCommand(commandId)
            InsertCommand(GetResponsCommand((rCommand)), UserClock.Applications.EasyClock)
        End If
    End Function


    ''' <summary>
    ''' Only UpdateUsers is handled. The LiveLink ID is set first if it is still empty, then local
    ''' users are synced. Every other command returns False.
    ''' </summary>
    Private Function ExecuteCommand(ByVal command As UserClock.Commands) As Boolean
        Dim success As Boolean = False

        Select Case command
            Case UserClock.Commands.UpdateUsers
                'get liveLinkID from settings

                If _liveLinkID = String.Empty Then
                    SetLiveLinkID()
                End If

                SyncLocalUsers()
                success = True
        End Select
        Return success
    End Function

    ''' <summary>
    ''' Maps a request to the command EasyClock should receive back. For example, UpdateUsers
    ''' becomes RefreshComboBox, and anything else becomes None.
    ''' </summary>
    Private Function GetResponsCommand(ByVal requestcommand As UserClock.Commands) As UserClock.Commands

        Select Case requestcommand
            Case UserClock.Commands.UpdateUsers
                GetResponsCommand = UserClock.Commands.RefreshComboBox

            Case Else
                GetResponsCommand = UserClock.Commands.None
        End Select

    End Function

    ''' <summary>
    ''' The return variable is assigned only when a row exists. With no rows or an error, the enum's
    ''' zero value is returned.
    ''' </summary>
    Private Function RetreiveCommands(ByVal application As UserClock.Applications, ByRef commandId As Long) As UserClock.Commands
        Dim sqlSELECT As String
        sqlSELECT = "SELECT CommandID, Command, CommandDate, Executed FROM tbCommands"
        ' Application and Executed are numeric values taken from enums or literals, so they are
        ' concatenated without quoting.
        sqlSELECT &= " WHERE [Application] = " & CInt(application).ToString
        sqlSELECT &= " AND [Executed] = " & 0

        Dim ODBC_WAS_CONNECTED As Boolean = LiveLinkConfiguration.Use_ODBC_DB_Connect
        Dim DATASET_CASH_BALANCE As DataSet
        Dim DATALIST_CASH_BALANCE As String = String.Empty

        Try
            ' The rows are read by the table name tbCommands passed to this call. Only the first
            ' returned row is used, so one command runs per call.
            RENVATECGeneric_ListAll(ODBC_WAS_CONNECTED, sqlSELECT, "tbCommands", DATASET_CASH_BALANCE, DATALIST_CASH_BALANCE, True)
            Dim table As DataTable = DATASET_CASH_BALANCE.Tables("tbCommands")

            If table.Rows.Count > 0 Then
                RetreiveCommands = CType(table.Rows(0)("Command"), UserClock.Commands)
                commandId = CType(table.Rows(0)("CommandID"), Long)
            End If
            table = Nothing

        Catch ex As Exception
            LogEvent(EventLogEntryType.Warning, "Error retreiving commands with Exception: {0}", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Returns False without touching the database for None. Otherwise it returns the result of the
    ''' execute call.
    ''' </summary>
    Private Function InsertCommand(ByVal command As UserClock.Commands, ByVal application As UserClock.Applications) As Boolean
        Dim result As Boolean

        If command = UserClock.Commands.None Then
            Return False
        End If

        Dim sqlQuery As String
        ' The insert names the Obletia database explicitly. The select and update use the
        ' unqualified tbCommands of the current connection.
        sqlQuery = "INSERT INTO [Obletia].[dbo].[tbCommands] "
        sqlQuery &= "([Application] ,[Command],[CommandDate],[Executed])"
        sqlQuery &= "VALUES("
        ' For example, application 2 and command 5 produce VALUES(2 , 5 , GETDATE() , 0 ). The new
        ' row starts unexecuted, so the receiving side's select will find it.
        sqlQuery &= CInt(application).ToString & " , "
        sqlQuery &= CInt(command).ToString & " , "
        sqlQuery &= "GETDATE() , 0 )"

        Dim ODBC_WAS_CONNECTED As Boolean = LiveLinkConfiguration.Use_ODBC_DB_Connect
        Dim SQL_RESULT As String = String.Empty
        result = RENVATECGeneric_Execute(ODBC_WAS_CONNECTED, sqlQuery, SQL_RESULT)
        Return result
    End Function

    ''' <summary>
    ''' Setting Executed to 1 removes the row from RetreiveCommands' filter, so it is not run again.
    ''' </summary>
    Private Function UpdateCommand(ByVal commandId As Long) As Boolean
        Dim SqlUpdate As String
        SqlUpdate = "UPDATE  tbCommands SET Executed = 1"
        SqlUpdate &= " WHERE [CommandID] = " & commandId.ToString

        Dim ODBC_WAS_CONNECTED As Boolean = LiveLinkConfiguration.Use_ODBC_DB_Connect
        Dim SQL_DELETE_RESULT As String = String.Empty

        Return RENVATECGeneric_Execute(ODBC_WAS_CONNECTED, SqlUpdate, SQL_DELETE_RESULT)
    End Function

    Public Enum DataType
        SalesData
        AttendanceData
        SpeedOfServiceData
    End Enum

    Public Delegate Sub RefreshLeaseEventHandler()
    Public Delegate Sub SetStatusDelegate(T1 As String, T3 As String)

    ''' <summary>
    ''' Gives an ascending sort of FileInfo objects by name, last write time or length, chosen when
    ''' the comparer is built.
    ''' </summary>
    Private Class CompareFileInfoEntries
        Implements IComparer

        Private compareBy As CompareByOptions = CompareByOptions.FileName

        Public Sub New(ByVal cBy As CompareByOptions)
            compareBy = cBy
        End Sub

        Public Overridable Function Compare(ByVal file1 As Object, ByVal file2 As Object) As Integer _
                        Implements IComparer.Compare
            Dim result As Integer

            ' Both arguments must be FileInfo, or the casts throw.
            Dim f1 As System.IO.FileInfo = CType(file1, System.IO.FileInfo)
            Dim f2 As System.IO.FileInfo = CType(file2, System.IO.FileInfo)

            Select Case compareBy
                Case CompareByOptions.FileName
                    ' If need descending sort, return the negative of the comparison.
                    result = String.Compare(f1.Name, f2.Name)
                Case CompareByOptions.LastWriteTime
                    ' If need descending sort, return the negative of the comparison.
                    result = Date.Compare(f1.LastWriteTime, f2.LastWriteTime)
                Case CompareByOptions.Length
                    ' A positive result means file1 is longer. For example, 300 and 120 bytes give
                    ' 180.
                    result = f1.Length - f2.Length
            End Select

            Return result
        End Function
    End Class

    Private Enum PollReasonType
        OneMinuteTimer
        NewDataAvailable
    End Enum

    Private Enum CompareByOptions
        FileName
        LastWriteTime
        Length
    End Enum

    Private Enum DataPurgeMethodType
        [Default]
        BusinessDay
    End Enum

    Private Enum CommandLineArguments
        ''' <summary>
        ''' The /s switch text is attached to StoreNumber through EnumClassName.
        ''' </summary>
        <EnumClassName("/s")> StoreNumber
    End Enum
End Class

''' <summary>
''' A non-reentrant busy flag. It is not tied to the thread that set it, so any caller can Unlock
''' it.
''' </summary>
Public Class LiveLinkCoreSync
    Private _locked As Boolean
    Private _lockObject As New Object()

    ''' <summary>
    ''' Read without the monitor, so the value can change as soon as it is returned. Use TryLock to
    ''' claim the flag.
    ''' </summary>
    Public ReadOnly Property Locked As Boolean
        Get
            Return _locked
        End Get
    End Property

    Public Sub New()
        ' Set lock indicator to false
        _locked = False
    End Sub

    ''' <summary>
    ''' Throws when the flag is already held, whereas TryLock reports the same case by returning
    ''' False.
    ''' </summary>
    Public Sub Lock()
        SyncLock _lockObject
            If _locked Then
                Throw New Exception("Unable to obtain lock")
            End If
            _locked = True
        End SyncLock
    End Sub

    ''' <summary>
    ''' The check and the set happen inside one SyncLock, so only one of several simultaneous
    ''' callers gets True.
    ''' </summary>
    Public Function TryLock() As Boolean
        SyncLock _lockObject
            If _locked Then
                Return False
            End If
            _locked = True
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' Calling Unlock when the flag is not held does nothing.
    ''' </summary>
    Public Sub Unlock()
        SyncLock _lockObject
            If _locked Then
                _locked = False
            End If
        End SyncLock
    End Sub
End Class
