' Drives a networked ZK fingerprint time clock through the zkemkeeper COM SDK and turns its
' attendance punches into 'T' records in tbSalesMain. ProcessCommand parses a text command into a
' RequestType and its parameters. ExecuteRequest then takes a machine-wide named mutex, connects
' to the device, runs the one requested operation, and on every exit after that disconnects and
' releases the mutex. Retrieval reads each log entry, passes it through CheckUnique (age and
' duplicate checks) and inserts it with AddEntry. It clears the device log only when
' CheckOpenShifts finds no recent unfinished shift. Shared query helpers look up clerk names, user
' ids and last shift times from the local database.
Imports System.Text
Imports zkemkeeper
Imports RENVATEC.Utilities
Imports System.IO
Imports System.Threading
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Imports Brinofen.BusinessObjects

Public Class zkFingerPrint
    ''' <summary>
    ''' Named system mutex, so it serializes device access across every process on the machine, not
    ''' only across instances of this class.
    ''' </summary>
    Private Const _mutexName As String = "ZKFINGERPRINT_OBLETIA"
    ''' <summary>
    ''' Handle obtained by GetMutex for the request in progress; ReleaseMutex closes it and sets it
    ''' back to Nothing.
    ''' </summary>
    Private _zkMutex As Mutex
    Private _hasMutexOwner As Boolean

#Region " Private Members"
    ''' <summary>
    ''' WithEvents is needed for the Handles clause on Connected; this one SDK object is reused for
    ''' every request on the instance, so each Connect_Net must be matched by a Disconnect.
    ''' </summary>
    Private WithEvents zk As New zkemkeeper.CZKEM

    Private _requestType As RequestType
    ''' <summary>
    ''' Filled by ProcessCommand from the third and later ';' parts; stays Nothing if ExecuteRequest
    ''' is called directly first, so a DeleteUser then throws on Count inside the Try and returns
    ''' False.
    ''' </summary>
    Private _requestParameters As List(Of String)

    ''' <summary>
    ''' Written to and matched on EntityID in every tbSalesMain row this instance inserts or checks
    ''' for duplicates.
    ''' </summary>
    Private ReadOnly _entityID As Long
    Private ReadOnly _ip As String
    Private ReadOnly _port As Integer
    ''' <summary>
    ''' Days a non-End punch keeps a shift open in CheckOpenShifts.
    ''' </summary>
    Private ReadOnly _expireDays As Integer

    ''' <summary>
    ''' Exposed so other code can open the same named mutex.
    ''' </summary>
    Public Shared ReadOnly Property MutexName() As String
        Get
            Return _mutexName
        End Get
    End Property

    ''' <summary>
    ''' The Mutex constructor reports through becameMutexOwner whether this call created the named
    ''' mutex; only then does the calling thread hold it, because an existing mutex is not acquired
    ''' by this constructor. The handle is returned ByRef either way, so a caller that gets False
    ''' must close it itself, as ExecuteRequest does.
    ''' </summary>
    Friend Shared Function GetMutex(ByRef zkMutex As Mutex, ByRef becameMutexOwner As Boolean) As Boolean
        zkMutex = New Mutex(True, zkFingerPrint.MutexName, becameMutexOwner)
        Return becameMutexOwner
    End Function

    ''' <summary>
    ''' Releases ownership and closes the handle; any exception, such as releasing a mutex this
    ''' thread does not own, turns the result to False, but the ByRef handle is still cleared so it
    ''' is not reused.
    ''' </summary>
    Friend Shared Function ReleaseMutex(ByRef zkMutex As Mutex) As Boolean
        Dim mutexReleased As Boolean = True

        If (zkMutex IsNot Nothing) Then
            Try
                zkMutex.ReleaseMutex()
                zkMutex.Close()
            Catch ex As Exception
                mutexReleased = False
            End Try

            ' Clear out mutex
            zkMutex = Nothing
        End If

        Return mutexReleased
    End Function

    Public ReadOnly Property EntityID() As Long
        Get
            Return _entityID
        End Get
    End Property

    Public ReadOnly Property Ip() As String
        Get
            Return _ip
        End Get
    End Property

    Public ReadOnly Property Port() As Integer
        Get
            Return _port
        End Get
    End Property

    Private ReadOnly Property ExpireDays() As Integer
        Get
            Return _expireDays
        End Get
    End Property


#End Region

    Public Enum ScannerModel
        U260
        U260C
    End Enum

    ''' <summary>
    ''' Reads the product code from the connected device; only the exact string "U260-C/ID" selects
    ''' U260C, and anything else, including an empty reply, falls back to U260. It must be read
    ''' while connected, as RetrieveTA does.
    ''' </summary>
    Private ReadOnly Property GetScannerModel As ScannerModel
        Get
            Dim result As ScannerModel
            Dim model As String = ""
            zk.GetProductCode(zk.MachineNumber, model)
            If model = "U260-C/ID" Then
                result = ScannerModel.U260C
            Else
                result = ScannerModel.U260
            End If
            Return result
        End Get
    End Property


#Region " Constructors "
    ''' <summary>
    ''' startShiftDaysTilExpires defaults to 1 and becomes ExpireDays, the window CheckOpenShifts
    ''' uses to decide whether a punch still holds a shift open.
    ''' </summary>
    Public Sub New(entityID As Long, ip As String, port As Integer, Optional startShiftDaysTilExpires As Integer = 1)
        ' Create the class with the ID, IP and Port of the time clock'
        _entityID = entityID
        _ip = ip
        _port = port
        _expireDays = startShiftDaysTilExpires
    End Sub
#End Region
    'Time & Attendance Methods and Enumerations
#Region " Verify Modes and Inout Modes "
    ''' <summary>
    ''' Names are matched case-sensitively by Enum.Parse against the second ';' part of a command,
    ''' so the spelling here is part of the command format.
    ''' </summary>
    Public Enum RequestType
        DeviceReachable
        RetrieveTA
        ClearTA
        DumpTA
        BackupData
        ClearAllData
        ClearAdministrators
        RestartDevice
        GetUserList
        DeleteUser
        RefreshData
    End Enum

    ''' <summary>
    ''' Raw verify-method integers from the device are cast to this type without a range check, so
    ''' values outside these members pass through unchanged.
    ''' </summary>
    Private Enum VerifyMode
        'LiveLink Passwords
        LiveLinkPassword = 0
        LiveLinkFingerprint = 1

        'No LiveLink Passwords
        NoLiveLinkPassword = 10
        NoLiveLinkFingerprint = 11

        'Not Validated LiveLink Passwords
        LiveLinkNotValidatedPassword = 20
        LiveLinkNotValidatedFingerprint = 22
    End Enum

    ''' <summary>
    ''' S, E, K and B take 0 to 3 implicitly, giving an unbroken 0 to 5 range with the overtime
    ''' members; the member name, not the number, is what gets stored as RecordSubType.
    ''' </summary>
    Enum InOutMode
        S                   'Start Shift
        E                   'End Shift
        K                   'Clerk Sign In
        B                   'Break Period
        OvertimeLogOn = 4
        OvertimeLogOff = 5
    End Enum
#End Region

    ''' <summary>
    ''' Expects "ZKFINGERPRINT;&lt;RequestType&gt;;&lt;param&gt;;..." with the prefix matched
    ''' case-insensitively. For "zkfingerprint;DeleteUser;42;3" the request is DeleteUser with
    ''' parameters "42" and "3". A command with fewer than two parts or another prefix is not run
    ''' and the method returns True. An unknown request name throws in Enum.Parse, which is logged
    ''' and gives False.
    ''' </summary>
    Public Function ProcessCommand(command As String) As Boolean
        Dim handledCommand As Boolean = True
        Try
            Dim commandParts() As String = command.Split(";")
            If commandParts.Length >= 2 Then
                If commandParts(0).ToUpper = "ZKFINGERPRINT" Then
                    ' Get the request type out of the command
                    Dim commandType As RequestType = [Enum].Parse(GetType(RequestType), commandParts(1))
                    ' Parse out any request parameters and set off a request
                    If commandParts.Length > 2 Then
                        ' Everything after the request name becomes positional parameters; a new
                        ' list is built each time so values from an earlier command never carry
                        ' into this one.
                        _requestParameters = New List(Of String)(commandParts.Skip(2))
                    Else
                        _requestParameters = New List(Of String)()
                    End If
                    handledCommand = Me.ExecuteRequest(commandType)
                End If
            End If
        Catch ex As Exception
            modLiveLink.LogEvent(EventLogEntryType.Error, "ZK Fingerprint: Exception occurred attempting to process command:[{0}]{1}{1}Exception: {2}", command, vbCrLf, ex.ToString)
            handledCommand = False
        End Try

        Return handledCommand
    End Function

    ''' <summary>
    ''' Only BackupData reads this before writing; DumpTA always overwrites it with its own
    ''' date-based name.
    ''' </summary>
    Public Property DumpFileName() As String
        Get
            Return _dumpFileName
        End Get
        Set(ByVal value As String)
            _dumpFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False when the mutex is already held, the connection fails, or a step fails or
    ''' throws; True otherwise. A Return inside the inner Try still runs Disconnect, and a Return
    ''' inside the outer Try still releases the mutex, so both cleanups happen on any exit after the
    ''' mutex is taken.
    ''' </summary>
    Public Function ExecuteRequest(requestType As RequestType) As Boolean
        If zkFingerPrint.GetMutex(_zkMutex, _hasMutexOwner) = False Then
            modLiveLink.LogEvent(EventLogEntryType.Warning, "ZK Fingerprint: Call to execute request:[{0}] was not run, because a request is already processing on the device", requestType.ToString)
            ' GetMutex hands back a handle even when another holder exists; it is closed here
            ' because the Finally below is not reached on this path.
            If _zkMutex IsNot Nothing Then
                _zkMutex.Close()
                _zkMutex = Nothing
            End If
            Return False
        End If
        Try
            ' RetrieveTA is the only request not logged at Information level on entry.
            If requestType <> Brinofen.POS.ZKSoftware.zkFingerPrint.RequestType.RetrieveTA Then
                modLiveLink.LogEvent(EventLogEntryType.Information, "ZK Fingerprint: Call to execute request:[{0}] on fingerprint device", requestType.ToString)
            End If

            Try
                If zk.Connect_Net(Ip, Port) = False Then
                    modLiveLink.LogEvent(EventLogEntryType.Warning, "ZK Fingerprint: Failed to connect to fingerprint device")
                    Return False
                End If

                ' Stored only after connecting, so a failed connect leaves the previous value in
                ' place.
                _requestType = requestType

                Select Case _requestType
                    Case zkFingerPrint.RequestType.DeviceReachable
                        ' Connecting and then disconnecting in the Finally block is the whole
                        ' reachability test.
                        Return True

                    Case Brinofen.POS.ZKSoftware.zkFingerPrint.RequestType.RefreshData
                        modLiveLink.LogEvent(EventLogEntryType.Information, "ZK Fingerprint: Refreshing device data. Syncing filesystem.")
                        If zk.RefreshData(zk.MachineNumber) = False Then
                            modLiveLink.LogEvent(EventLogEntryType.Information, "ZK Fingerprint: Failed to refresh device data.")
                            Return False
                        End If

                    Case zkFingerPrint.RequestType.ClearTA
                        modLiveLink.LogEvent(EventLogEntryType.Information, "ZK Fingerprint: Clearing all T&A data for ZK fingerprint device. Machine # {0}", zk.MachineNumber)
                        If zk.ClearGLog(zk.MachineNumber) = False Then
                            modLiveLink.LogEvent(EventLogEntryType.Error, "ZK Fingerprint: Failed to clear all T&A data from the ZK fingerprint device")
                            Return False
                        End If

                    Case Brinofen.POS.ZKSoftware.zkFingerPrint.RequestType.ClearAllData
                        modLiveLink.LogEvent(EventLogEntryType.Information, "ZK Fingerprint: Clearing all keeper data for ZK fingerprint device. Machine # {0}", zk.MachineNumber)
                        If zk.ClearKeeperData(zk.MachineNumber) = False Then
                            modLiveLink.LogEvent(EventLogEntryType.Error, "ZK Fingerprint: Failed to clear all keeper data from the ZK fingerprint device")
                            Return False
                        End If

                    Case zkFingerPrint.RequestType.ClearAdministrators
                        modLiveLink.LogEvent(EventLogEntryType.Information, "ZK Fingerprint: Clearing all administrator users on the ZK fingerprint device. Machine # {0}", zk.MachineNumber)
                        If zk.ClearAdministrators(zk.MachineNumber) = False Then
                            modLiveLink.LogEvent(EventLogEntryType.Error, "ZK Fingerprint: Failed to clear all administrator users from the ZK fingerprint device")
                            Return False
                        End If

                    Case zkFingerPrint.RequestType.DumpTA
                        ' The name is today's date as yyyyMMdd plus .csv, relative to the current
                        ' working directory; FileMode.Create replaces a file of that name, so a
                        ' second dump on the same day overwrites the first.
                        _dumpFileName = String.Format("{0}.csv", DateTime.Now.ToString("yyyyMMdd"))
                        modLiveLink.LogEvent(EventLogEntryType.Information, "ZK Fingerprint: Dumping all the T&A data on the ZK fingerprint device to file:[{0}]. Machine # {1}", _dumpFileName, zk.MachineNumber)
                        Try
                            ' ReadAllGLogData loads the device log into the SDK buffer;
                            ' GetGeneralExtLogData then yields one record per call until it
                            ' returns False.
                            If zk.ReadAllGLogData(zk.MachineNumber) Then
                                Using zkDataFile As New FileStream(_dumpFileName, FileMode.Create, FileAccess.Write)
                                    Dim dataWriter As New StreamWriter(zkDataFile)
                                    ' The {0} placeholder is filled with vbCr, so the header ends
                                    ' with a trailing comma and an extra carriage return before
                                    ' the line break; data rows also end with a comma.
                                    dataWriter.WriteLine("MachineNumber,UserId,Method,Action,LogYear,LogMonth,LogDay,LogHour,LogMinute,LogSecond,Workcode,Reserved,{0}", vbCr)
                                    Dim userId As Integer
                                    Dim verifyMethod As Integer
                                    Dim action As Integer
                                    Dim year As Integer
                                    Dim month As Integer
                                    Dim day As Integer
                                    Dim hour As Integer
                                    Dim minute As Integer
                                    Dim second As Integer
                                    Dim work As Integer
                                    Dim reserved As Integer

                                    While zk.GetGeneralExtLogData(zk.MachineNumber, userId, verifyMethod, action, year, month, day, hour, minute, second, work, reserved)
                                        dataWriter.WriteLine("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11},", zk.MachineNumber, userId, verifyMethod, action, year, month, day, hour, minute, second, work, reserved)
                                    End While

                                    dataWriter.Close()
                                End Using
                            Else
                                modLiveLink.LogEvent(EventLogEntryType.Warning, "ZK Fingerprint: No data on the ZK fingerprint device to dump")
                            End If
                        Catch ex As Exception
                            modLiveLink.LogEvent(EventLogEntryType.Error, "ZK Fingerprint: Exception occurred dumping all T&A data to file:[{0}]", _dumpFileName)
                            Return False
                        End Try

                    Case zkFingerPrint.RequestType.BackupData
                        ' A default .bak name is set only when none exists, so a name left by an
                        ' earlier DumpTA or assigned through DumpFileName is reused and that file
                        ' is written by BackupData.
                        If String.IsNullOrEmpty(_dumpFileName) Then
                            _dumpFileName = String.Format("{0}.bak", DateTime.Now.ToString("yyyyMMdd"))
                        End If
                        modLiveLink.LogEvent(EventLogEntryType.Information, "ZK Fingerprint: Backing up all the data on the ZK fingerprint device to file:[{0}]. Machine # {1}", _dumpFileName, zk.MachineNumber)
                        If zk.BackupData(_dumpFileName) = False Then
                            modLiveLink.LogEvent(EventLogEntryType.Error, "ZK Fingerprint: Failed to back up all the data on the ZK fingerprint device")
                            Return False
                        End If

                    Case zkFingerPrint.RequestType.RestartDevice
                        modLiveLink.LogEvent(EventLogEntryType.Information, "ZK Fingerprint: Restarting the fingerprint device! Machine # {0}", zk.MachineNumber)
                        ' The result of RestartDevice is not checked, so this case always falls
                        ' through to True.
                        zk.RestartDevice(zk.MachineNumber)

                    Case zkFingerPrint.RequestType.GetUserList
                        modLiveLink.LogEvent(EventLogEntryType.Information, "ZK Fingerprint: Getting a list of all users from the device. Machine # {0}", zk.MachineNumber)
                        ' Same date pattern as DumpTA with a UserList_ prefix, replacing an
                        ' existing file of that name.
                        _userFileName = String.Format("UserList_{0}.csv", DateTime.Now.ToString("yyyyMMdd"))
                        If zk.ReadAllUserID(zk.MachineNumber) = True Then
                            Using zkDataFile As New FileStream(_userFileName, FileMode.Create, FileAccess.Write)
                                Dim dataWriter As New StreamWriter(zkDataFile)
                                dataWriter.WriteLine("MachineNumber,UserID,EnrollNumber,Name,Password,BackupNumber,Privilege,Enabled,UserEnabled")
                                Dim enrollNumber As Integer
                                Dim machineNumber As Integer
                                Dim backupNumber As Integer
                                Dim privilege As Integer
                                Dim enabled As Integer
                                ' Walks the user buffer loaded by ReadAllUserID, one call per
                                ' entry, until GetAllUserID returns False.
                                While zk.GetAllUserID(zk.MachineNumber, enrollNumber, machineNumber, backupNumber, privilege, enabled)
                                    Dim name As String = String.Empty
                                    Dim password As String = String.Empty
                                    Dim userEnabled As Boolean
                                    ' When details are found, the UserID column holds PIN2, or 0
                                    ' if GetPIN2 fails. When GetUserInfo fails, name and password
                                    ' are written as NOTSET and UserEnabled as False, so the row
                                    ' still has nine columns.
                                    If zk.GetUserInfo(machineNumber, enrollNumber, name, password, privilege, userEnabled) Then
                                        Dim pin2 As Integer
                                        If zk.GetPIN2(enrollNumber, pin2) Then
                                            dataWriter.WriteLine("{0},{1},{2},{3},{4},{5},{6},{7},{8},", _
                                                                 machineNumber, pin2, enrollNumber, name, password, _
                                                                 backupNumber, privilege, enabled, userEnabled)
                                        Else
                                            dataWriter.WriteLine("{0},{1},{2},{3},{4},{5},{6},{7},{8},", _
                                                                 machineNumber, 0, enrollNumber, name, password, _
                                                                 backupNumber, privilege, enabled, userEnabled)
                                        End If
                                    Else
                                        dataWriter.WriteLine("{0},{1},{2},{3},{4},{5},{6},{7},{8},", _
                                                             machineNumber, 0, enrollNumber, "NOTSET", "NOTSET", _
                                                             backupNumber, privilege, enabled, False)
                                    End If
                                End While
                                dataWriter.Close()
                            End Using
                        Else
                            modLiveLink.LogEvent(EventLogEntryType.Error, "ZK Fingerprint: Failed to get all the user information. There appears to be no users on the device.")
                        End If

                    Case zkFingerPrint.RequestType.DeleteUser
                        modLiveLink.LogEvent(EventLogEntryType.Information, "ZK Fingerprint: Attempt to delete user from device")
                        ' Parameter 0 is the enroll number and is required; parameter 1 is an
                        ' optional backup number used only when numeric, otherwise 0.
                        If _requestParameters.Count <= 0 Then
                            modLiveLink.LogEvent(EventLogEntryType.Information, "ZK Fingerprint: Unable to delete user from device, not user ID supplied. Machine # {0}", zk.MachineNumber)
                            Return False
                        End If
                        Dim backupNumber As Integer = 0
                        If _requestParameters.Count > 1 AndAlso IsNumeric(_requestParameters(1)) Then
                            backupNumber = CInt(_requestParameters(1))
                            modLiveLink.LogEvent(EventLogEntryType.Information, "ZK Fingerprint: Deleting user ({0}) from device (Backup Number {1}). Machine # {2}", _requestParameters(0), backupNumber, zk.MachineNumber)
                        Else
                            modLiveLink.LogEvent(EventLogEntryType.Information, "ZK Fingerprint: Deleting user ({0}) from device. Machine # {1}", _requestParameters(0), zk.MachineNumber)
                        End If
                        ' CInt throws on a non-numeric id such as "abc"; the inner Catch logs it
                        ' and returns False, and the device is still disconnected.
                        If zk.DeleteEnrollData(zk.MachineNumber, CInt(_requestParameters(0)), zk.MachineNumber, backupNumber) = False Then
                            modLiveLink.LogEvent(EventLogEntryType.Error, "ZK Fingerprint: Failed to delete user ({0})", _requestParameters(0))
                            Return False
                        End If

                    Case zkFingerPrint.RequestType.RetrieveTA
                        Dim scannerType As ScannerModel = GetScannerModel
                        ' U260-C devices are read through the SSR_ calls with string enroll
                        ' numbers, while other models use the integer extended log; both feed
                        ' ProcessTARecord.
                        If scannerType = ScannerModel.U260C Then

                            If zk.ReadGeneralLogData(zk.MachineNumber) Then
                                Dim enrollNumber As String
                                Dim verifMode As Integer
                                Dim ioMode As Integer
                                Dim year As Integer
                                Dim month As Integer
                                Dim day As Integer
                                Dim hour As Integer
                                Dim minute As Integer
                                Dim second As Integer
                                Dim workcode As Integer
                                Dim reserved As Integer
                                While zk.SSR_GetGeneralLogData(zk.MachineNumber, enrollNumber, verifMode, ioMode, year, month, day, hour, minute, second, workcode)
                                    ' On this model the device codes for K (2) and B (3) are
                                    ' swapped relative to InOutMode, so a raw 2 is stored as B and
                                    ' a raw 3 as K; other codes pass through unchanged.
                                    If ioMode = InOutMode.K Then
                                        ioMode = InOutMode.B
                                    ElseIf ioMode = InOutMode.B Then
                                        ioMode = InOutMode.K
                                    End If
                                    ' reserved is never filled on this path and stays 0. CInt on a
                                    ' non-numeric enroll number throws, which ends the whole
                                    ' request with False before the log could be cleared.
                                    ProcessTARecord(verifMode, ioMode, year, month, day, hour, minute, second, workcode, reserved, CInt(enrollNumber))
                                End While
                            End If
                        Else
                            Dim userId As Integer
                            Dim verifyMethod As Integer
                            Dim action As Integer
                            Dim year As Integer
                            Dim month As Integer
                            Dim day As Integer
                            Dim hour As Integer
                            Dim minute As Integer
                            Dim second As Integer
                            Dim work As Integer
                            Dim reserved As Integer

                            If zk.ReadAllGLogData(zk.MachineNumber) Then
                                While zk.GetGeneralExtLogData(zk.MachineNumber, userId, verifyMethod, action, year, month, day, hour, minute, second, work, reserved)
                                    ProcessTARecord(verifyMethod, action, year, month, day, hour, minute, second, work, reserved, userId)
                                End While
                            End If
                        End If

                        ' The device log is cleared only when the open-shift query succeeds and
                        ' finds no clerk with an open recent shift. Otherwise the punches stay on
                        ' the device and are read again next time, when CheckUnique drops the ones
                        ' already stored.
                        If Not CheckOpenShifts() Then
                            If Not zk.ClearGLog(zk.MachineNumber) Then
                                modLiveLink.LogEvent(EventLogEntryType.Warning, "ZK Fingerprint: Failed to clear attendance data from device")
                            End If
                        End If


                    ' Only reachable for a RequestType value outside the declared members, since
                    ' each member has its own case.
                    Case Else
                        modLiveLink.LogEvent(EventLogEntryType.Error, "ZK Fingerprint: Unhandled request type [{0}]", _requestType.ToString())
                        Return False
                End Select
            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Error, "ZK Fingerprint: Exception occurred processing T&A data from ZK hardware.{0}{0}Exception:{0}{0}{1}", vbCrLf, ex.ToString)
                Return False
            Finally
                zk.Disconnect()
            End Try

        Catch ex As Exception
            modLiveLink.LogEvent(EventLogEntryType.Error, "ZK Fingerprint: Exception occurred processing request on ZK hardware.{0}{0}Exception:{0}{0}{1}", vbCrLf, ex.ToString)
            Return False
        Finally
            zkFingerPrint.ReleaseMutex(_zkMutex)
        End Try

        ' Reached when the selected case did not return early.
        Return True
    End Function

    ''' <summary>
    ''' Exists only as the handler for the WithEvents field's connect event; it does nothing.
    ''' </summary>
    Private Sub Connected() Handles zk.OnConnected
        'Do nothing for now, we really don't care what it's doing or how it's doing it.
    End Sub

#Region " SDK Functions "
    ''' <summary>
    ''' Converts one raw log entry into typed values and stores it when CheckUnique allows. An
    ''' impossible timestamp such as month 0 makes the DateTime constructor throw. The entry is then
    ''' logged with all its raw fields and skipped, and the caller's loop goes on to the next entry.
    ''' AddEntry's result is not checked.
    ''' </summary>
    Private Sub ProcessTARecord(method As Integer, action As Integer, logYear As Integer, logMonth As Integer, logDay As Integer, logHour As Integer, logMinute As Integer, logSecond As Integer, workcode As Integer, reserved As Integer, userId As Integer)
        Try
            Dim verifyType As VerifyMode = method
            Dim actionType As InOutMode = action
            Dim time As New DateTime(logYear, logMonth, logDay, logHour, logMinute, logSecond)
            If CheckUnique(userId, verifyType, actionType, time) Then AddEntry(userId, verifyType, actionType, time)
        Catch ex As Exception
            Dim log As String = "ZK Fingerprint: GetGeneralExtLogData exception."
            log &= String.Format(" UserID: {0}, Method: {1}, Action: {2},", userId, method, action)
            log &= String.Format(" LogYear: {0}, LogMonth: {1}, LogDay: {2}, LogHour: {3}, LogMinute: {4}, LogSecond: {5},", logYear, logMonth, logDay, logHour, logMinute, logSecond)
            log &= String.Format(" WorkCode: {0}, Reserved: {1}, Ex: {2}", workcode, reserved, ex.ToString())
            modLiveLink.LogEvent(EventLogEntryType.Error, log)
        End Try
    End Sub
#End Region

#Region " UserClock and ZK Communication MSG "
    ''' <summary>
    ''' Finds the clerk's most recent 'T' record not later than now, optionally of one sub type.
    ''' Returns DateTime.MinValue on a query error, when no row exists, or when the punch is too
    ''' old. For example, with an authorisation limit of 12 hours, a punch 13 hours back gives 13
    ''' &gt;= 12 and MinValue is returned.
    ''' </summary>
    Public Shared Function GetLastShiftTime(employeeId As Long, Optional recordSubType As String = Nothing) As DateTime
        Dim sqlError As String = String.Empty
        Dim ds As DataSet = Nothing
        Dim sql As New StringBuilder(256)
        Dim clockInTime As DateTime = DateTime.MinValue
        sql.AppendLine("SELECT TOP 1 CONVERT(DATETIME, PollDate) AS PollDate ")
        sql.AppendLine("FROM tbSalesMain WHERE RecordType='T' ")
        sql.AppendFormat("AND ClerkID= {0} {1}", employeeId, vbCrLf)
        ' In VB, comparing a String to Nothing treats Nothing as empty, so both Nothing and ""
        ' skip the sub-type filter.
        If (recordSubType <> Nothing) Then
            sql.AppendFormat("AND RecordSubType= '{0}' {1}", Replace(recordSubType, "'", "''"), vbCrLf)
        End If
        sql.AppendLine("AND CONVERT(DATETIME, PollDate)<=GetDate() ")
        sql.AppendLine("ORDER BY CONVERT(DATETIME, PollDate) DESC ")


        If (Not RENVATECGeneric_ListAll(sql.ToString, "tbSalesMain", ds, sqlError)) Then
            LogEvent(EventLogEntryType.Error, "UserClock/ZK: Error occurred trying to check last clock in for EmployeeID:{0}. Sql Error: {1}", employeeId, sqlError)
            Return clockInTime
        End If

        If (ds Is Nothing) OrElse (ds.Tables.Count <= 0) OrElse (ds.Tables(0).Rows.Count <= 0) Then Return clockInTime

        clockInTime = MxDataUtility.TryGetValueFromRow(ds.Tables(0).Rows(0), "PollDate", DateTime.MinValue)

        If DateDiff(DateInterval.Hour, clockInTime, DateTime.Now) >= LiveLinkConfiguration.ZKFingerprintAuthorisationTimelapsHours Then
            Return DateTime.MinValue
        Else
            Return clockInTime
        End If
    End Function

    ''' <summary>
    ''' Loads the first tbLocalUsers row whose POSIDName matches the clerk id, compared as a quoted
    ''' string, into a BusinessUser. Returns Nothing on a query error, on no match, or on an
    ''' exception.
    ''' </summary>
    Public Shared Function GetUserDetails(clerkID As Long) As BusinessUser
        Dim mgr As BusinessUser = Nothing
        Try
            Dim sqlError As String = String.Empty
            Dim ds As DataSet = Nothing
            Dim sql As New StringBuilder(256)
            sql.AppendLine("SELECT UserID, UserName, FirstName, LastName, EmployeeID ")
            sql.AppendLine("FROM tbLocalUsers")
            sql.AppendFormat("WHERE POSIDName ='{0}' {1}", clerkID, vbCrLf)
            If (Not RENVATECGeneric_ListAll(sql.ToString, "tbLocalUsers", ds, sqlError)) Then
                LogEvent(EventLogEntryType.Error, "UserClock/ZK: Error occurred trying to get Manager for scanner clerkId:{0}. Sql Error: {1}", clerkID, sqlError)
                Return Nothing
            End If
            If (ds Is Nothing) OrElse (ds.Tables.Count <= 0) OrElse (ds.Tables(0).Rows.Count <= 0) Then Return Nothing
            mgr = New BusinessUser(ds.Tables(0).Rows(0))
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "ZK Communications: Error occurred trying to get Manager for scanner clerkId:{0}. Sql Error: {1}", clerkID, ex.ToString)
        End Try

        Return mgr
    End Function


    ''' <summary>
    ''' Returns -1 both on a query error and when no row matches, logging each case; here the
    ''' POSIDName comparison is unquoted, unlike in GetUserDetails.
    ''' </summary>
    Public Shared Function GetMxUserId(ByVal clerkID As Long) As Long
        Dim sqlError As String = String.Empty
        Dim ds As DataSet = Nothing
        Dim sql As New StringBuilder(256)
        sql.AppendLine("SELECT TOP 1 UserId ")
        sql.AppendFormat("FROM tbLocalUsers WHERE POSIDName = {0} {1}", clerkID, vbCrLf)

        If (Not RENVATECGeneric_ListAll(sql.ToString, "tbLocalUsers", ds, sqlError)) Then
            LogEvent(EventLogEntryType.Error, "ZK Communications: Error occurred trying to get UserId for scanner clerkId:{0}. Sql Error: {1}", clerkID, sqlError)
            Return -1
        End If
        If ((ds Is Nothing) OrElse (ds.Tables.Count <= 0) OrElse (ds.Tables(0).Rows.Count <= 0)) Then
            LogEvent(EventLogEntryType.Error, "ZK Communications: Error occurred trying to get UserId for scanner clerkId:{0}. Sql Error: {1}", clerkID, sqlError)
            Return -1
        End If
        Return MxDataUtility.TryGetValueFromRow(ds.Tables(0).Rows(0), "UserId", -1L)
    End Function

    ''' <summary>
    ''' Builds FirstName + ' ' + LastName in SQL and returns an empty string on error or when no row
    ''' matches. AddEntry calls it for each inserted punch, so every insert costs an extra lookup.
    ''' </summary>
    Public Shared Function GetMxClerkName(ByVal clerkID As Long) As String
        Dim sqlError As String = String.Empty
        Dim ds As DataSet = Nothing
        Dim sql As New StringBuilder(256)
        sql.AppendLine("SELECT TOP 1 FirstName + ' ' + LastName AS ClerkName ")
        sql.AppendFormat("FROM tbLocalUsers WHERE POSIDName = {0} {1}", clerkID, vbCrLf)

        If (Not RENVATECGeneric_ListAll(sql.ToString, "tbLocalUsers", ds, sqlError)) Then
            LogEvent(EventLogEntryType.Error, "ZK Communications: Error occurred trying to get Clerk Name for scanner clerkId:{0}. Sql Error: {1}", clerkID, sqlError)
            Return String.Empty
        End If
        If ((ds Is Nothing) OrElse (ds.Tables.Count <= 0) OrElse (ds.Tables(0).Rows.Count <= 0)) Then Return String.Empty
        Return MxDataUtility.TryGetValueFromRow(ds.Tables(0).Rows(0), "ClerkName", String.Empty)

    End Function
#End Region

#Region " Database Utilities "
    ''' <summary>
    ''' Starts as True and returns False only when the punch is too old or an identical record
    ''' already exists; a failed duplicate query is logged and the punch is treated as new. Any
    ''' nonzero DaysBeforeObsolete sets a cut-off at midnight of today minus (DaysBeforeObsolete -
    ''' 1) days. With 3, punches at or before midnight two days ago are dropped, so today and the
    ''' two previous calendar days are kept.
    ''' </summary>
    Private Function CheckUnique(ByVal userId As Integer, ByVal verifyType As VerifyMode, ByVal actionType As InOutMode, ByVal time As DateTime) As Boolean
        Dim sql As New StringBuilder(1024)
        Dim ds As DataSet = Nothing
        Dim sqlError As String = String.Empty
        CheckUnique = True

        'Only upload transactions that are within required days
        If LiveLinkConfiguration.DaysBeforeObsolete Then
            'Compare the date returned from the scanner with today minus the number of days that are allowable
            If Date.Compare(CDate(time), DateAdd(DateInterval.Day, (LiveLinkConfiguration.DaysBeforeObsolete - 1) * -1, Now()).Date) <= 0 Then Return False
        End If

        'Check to see if the transaction has already been uploaded to the current database.
        sql.Append("SELECT SalesMainID FROM tbSalesMain WHERE ")
        ' A duplicate has the same sub type, clerk, entity and second, with Synced 0 or 1. The
        ' timestamp uses the current culture's abbreviated month name, in the same format AddEntry
        ' writes.
        sql.AppendFormat("RecordType='T' AND RecordSubType='{0}' AND ", actionType.ToString)
        sql.AppendFormat("ClerkId={0} AND PollDate='{1:yyyy-MMM-dd HH:mm:ss}' AND ", userId, time)
        sql.AppendFormat("EntityID={0} AND Synced IN (0,1) ", EntityID)

        If Not RENVATECGeneric_ListAll(sql.ToString, "tbSalesMain", ds, sqlError) Then
            LogEvent(EventLogEntryType.Warning, "ZK Fingerprint: Failed while checking for unique T&A record. SQL Error: {0}", sqlError)
        ElseIf ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            Return False
        End If
    End Function

    ''' <summary>
    ''' Inserts one 'T' row with Synced 0, zero ids and amounts, and the clerk name looked up by id.
    ''' RecordSubType is the InOutMode name, such as S or OvertimeLogOn, or the plain number for a
    ''' code outside the enum. Returns False when the insert fails.
    ''' </summary>
    Private Function AddEntry(ByVal userId As Integer, ByVal verifyType As VerifyMode, ByVal actionType As InOutMode, ByVal time As DateTime) As Boolean
        Dim sqlError As String = String.Empty
        Dim sql As New StringBuilder(1024)
        AddEntry = True

        sql.Append("INSERT INTO tbSalesMain (")
        sql.Append("RecordType, TransactionId, RecordSubType, EntityId, RegisterId, ")
        sql.Append("PollDate, PollCount, PollAmount, ClerkId, ClerkName, Synced, ApplyTax, DateAdded ")
        sql.Append(") VALUES (")
        sql.AppendFormat("'T', 0, {0}, {1}, 0, '{2:yyyy-MMM-dd HH:mm:ss}', 0, 0, {3}, {4}, 0, 0, GetDate())", SQLEncode(actionType.ToString()), EntityID, time, userId, SQLEncode(zkFingerPrint.GetMxClerkName(userId)))

        If Not RENVATECGeneric_Execute(sql.ToString, sqlError) Then
            LogEvent(EventLogEntryType.Warning, "ZK Fingerprint: Failed to add time entry. SQL Error: {0}", sqlError)
            AddEntry = False
        End If
    End Function


    ''' <summary>
    ''' Both file names persist on the instance between requests; _userFileName is only set, by
    ''' GetUserList.
    ''' </summary>
    Private _dumpFileName As String
    Private _userFileName As String

    ''' <summary>
    ''' Takes the latest PollDate per clerk and sub type across all entities, newest first, so the
    ''' first row met for each clerk is that clerk's latest punch. With ExpireDays 1, a latest punch
    ''' of S from 20 hours ago keeps a shift open; an S from 30 hours ago or any E does not. A
    ''' failed query or any failing row also counts as open, so the device log is kept.
    ''' </summary>
    Private Function CheckOpenShifts() As Boolean
        'Returns true if there are open shifts in the database
        Dim sqlError As String = String.Empty
        Dim sql As New StringBuilder(1024)
        Dim lastInout As New Dictionary(Of Integer, DateTime)
        Dim ds As DataSet = Nothing

        CheckOpenShifts = False

        sql.AppendFormat("SELECT ClerkID, RecordSubType, MAX(CONVERT(DATETIME,PollDate)) PollDate {0}", vbCrLf)
        sql.AppendFormat("FROM tbSalesMain WITH (NOLOCK) {0}", vbCrLf)
        sql.AppendFormat("WHERE RecordType='T' {0}", vbCrLf)
        sql.AppendFormat("GROUP BY ClerkID, RecordSubType {0}", vbCrLf)
        sql.Append("ORDER BY MAX(CONVERT(DATETIME,PollDate)) DESC, ClerkID")
        If Not RENVATECGeneric_ListAll(sql.ToString, "tbSalesMain", ds, sqlError) Then
            LogEvent(EventLogEntryType.Warning, "ZK Fingerprint: Failed to check database for open shifts. SQL Error: {0}", sqlError)
            CheckOpenShifts = True
        ElseIf ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            For Each r As DataRow In ds.Tables(0).Rows
                Try
                    Dim clerkId As Integer = CInt(r("ClerkID"))
                    Dim subType As String = r("RecordSubType").ToString
                    Dim time As DateTime = CDate(r("PollDate"))


                    'We only care about one record per clerk
                    If Not lastInout.ContainsKey(clerkId) Then
                        ' Later rows for a clerk already in the dictionary are that clerk's older
                        ' sub types and are ignored.
                        lastInout.Add(clerkId, time)
                        'A clerk whose last clock in or out is not an End in time should not be signed out.
                        Dim inout As InOutMode = CInt([Enum].Parse(GetType(InOutMode), subType))
                        'This the last punch for this clerk, do we care about this shift?
                        If inout <> InOutMode.E AndAlso time.AddDays(ExpireDays) >= DateTime.Now() Then
                            CheckOpenShifts = True
                        End If
                    End If
                Catch ex As Exception
                    ' A row whose values cannot be converted, such as a sub type that is not a
                    ' name in InOutMode and fails Enum.Parse, counts as an open shift so the
                    ' device log is kept.
                    CheckOpenShifts = True
                    LogEvent(EventLogEntryType.Warning, "ZK fingerprint: Exception occurred whilst checking to see if fingerprint data should be cleared.{0}{0}Exception:{0}{0}{1}", vbCrLf, ex.ToString)
                End Try
            Next r
        End If
    End Function

    ''' <summary>
    ''' Wraps the value in single quotes and doubles embedded quotes, adding a trailing space: it's
    ''' becomes 'it''s' . Callers place the result directly into SQL without adding their own
    ''' quotes.
    ''' </summary>
    Private Function SQLEncode(ByVal sql As String) As String

        'Fix Single Quotes
        sql = "'" & Replace(sql, "'", "''") & "' "

        Return sql
    End Function

#End Region

End Class
