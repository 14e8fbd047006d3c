' Stand-in for the zkemkeeper COM SDK of the ZKTeco fingerprint clock (a device; Windows-only, not served).
' A plain device: it holds the users and attendance logs of one clock in a text file that the run supplies
' (the path in the environment variable ZKEMKEEPER_DEVICE, else zkdevice.txt beside the program), one entry
' a line, fields split by "|":
'   product|<code>                                          e.g. product|U260
'   user|<enroll>|<name>|<password>|<privilege>|<enabled 0/1>|<pin2>
'   log|<enroll>|<verify>|<inout>|<yyyy-MM-dd HH:mm:ss>|<workcode>
' Connect_Net succeeds while that file exists. Only the members the project calls are here.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO

Namespace zkemkeeper

    Public Class CZKEM

        Public Event OnConnected()

        Private _lines As New List(Of String())
        Private _users As New Queue(Of String())
        Private _logs As New Queue(Of String())

        Public Property MachineNumber As Integer = 1

        Private Shared ReadOnly Property DeviceFile As String
            Get
                Dim path As String = Environment.GetEnvironmentVariable("ZKEMKEEPER_DEVICE")
                If String.IsNullOrEmpty(path) Then path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "zkdevice.txt")
                Return path
            End Get
        End Property

        ''' <summary>
        ''' The ipAddress and port arguments are ignored, and success depends only on the device
        ''' file existing, whereas the real SDK opens a network connection to the clock at that
        ''' address and port.
        ''' </summary>
        Public Function Connect_Net(ipAddress As String, port As Integer) As Boolean
            If Not File.Exists(DeviceFile) Then Return False
            _lines.Clear()
            For Each line As String In File.ReadAllLines(DeviceFile)
                If line.Trim().Length > 0 Then _lines.Add(line.Split("|"c))
            Next
            RaiseEvent OnConnected()
            Return True
        End Function

        Public Sub Disconnect()
            _lines.Clear()
        End Sub

        Private Function Entries(kind As String) As List(Of String())
            Return _lines.FindAll(Function(e) e(0) = kind)
        End Function

        Private Function Save() As Boolean
            Dim text As New List(Of String)
            For Each e As String() In _lines
                text.Add(String.Join("|", e))
            Next
            File.WriteAllLines(DeviceFile, text.ToArray())
            Return True
        End Function

        Private Function FindUser(enrollNumber As Integer) As String()
            Return _lines.Find(Function(e) e(0) = "user" AndAlso CInt(e(1)) = enrollNumber)
        End Function

        Public Function GetProductCode(machineNumber As Integer, ByRef productCode As String) As Boolean
            Dim product As List(Of String()) = Entries("product")
            productCode = If(product.Count > 0, product(0)(1), String.Empty)
            Return product.Count > 0
        End Function

        Public Function RefreshData(machineNumber As Integer) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Always reports success and does nothing, not even dropping the loaded lines, whereas the
        ''' real call reboots the clock.
        ''' </summary>
        Public Function RestartDevice(machineNumber As Integer) As Boolean
            Return True
        End Function

        Public Function ReadGeneralLogData(machineNumber As Integer) As Boolean
            Return ReadAllGLogData(machineNumber)
        End Function

        Public Function ReadAllGLogData(machineNumber As Integer) As Boolean
            _logs = New Queue(Of String())(Entries("log"))
            Return _logs.Count > 0
        End Function

        Private Function NextLog(ByRef verifyMode As Integer, ByRef inOutMode As Integer, ByRef year As Integer, ByRef month As Integer, ByRef day As Integer,
                                 ByRef hour As Integer, ByRef minute As Integer, ByRef second As Integer, ByRef workCode As Integer) As String
            Dim e As String() = _logs.Dequeue()
            Dim time As DateTime = DateTime.ParseExact(e(4), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            verifyMode = CInt(e(2)) : inOutMode = CInt(e(3)) : workCode = CInt(e(5))
            year = time.Year : month = time.Month : day = time.Day : hour = time.Hour : minute = time.Minute : second = time.Second
            Return e(1)
        End Function

        Public Function SSR_GetGeneralLogData(machineNumber As Integer, ByRef enrollNumber As String, ByRef verifyMode As Integer, ByRef inOutMode As Integer,
                                              ByRef year As Integer, ByRef month As Integer, ByRef day As Integer, ByRef hour As Integer, ByRef minute As Integer,
                                              ByRef second As Integer, ByRef workCode As Integer) As Boolean
            If _logs.Count = 0 Then Return False
            enrollNumber = NextLog(verifyMode, inOutMode, year, month, day, hour, minute, second, workCode)
            Return True
        End Function

        Public Function GetGeneralExtLogData(machineNumber As Integer, ByRef enrollNumber As Integer, ByRef verifyMode As Integer, ByRef inOutMode As Integer,
                                             ByRef year As Integer, ByRef month As Integer, ByRef day As Integer, ByRef hour As Integer, ByRef minute As Integer,
                                             ByRef second As Integer, ByRef workCode As Integer, ByRef reserved As Integer) As Boolean
            If _logs.Count = 0 Then Return False
            enrollNumber = CInt(NextLog(verifyMode, inOutMode, year, month, day, hour, minute, second, workCode))
            reserved = 0
            Return True
        End Function

        Public Function ClearGLog(machineNumber As Integer) As Boolean
            _lines.RemoveAll(Function(e) e(0) = "log")
            Return Save()
        End Function

        Public Function ClearKeeperData(machineNumber As Integer) As Boolean
            _lines.RemoveAll(Function(e) e(0) = "log" OrElse e(0) = "user")
            Return Save()
        End Function

        Public Function ClearAdministrators(machineNumber As Integer) As Boolean
            For Each e As String() In Entries("user")
                e(4) = "0"
            Next
            Return Save()
        End Function

        Public Function BackupData(fileName As String) As Boolean
            File.Copy(DeviceFile, fileName, True)
            Return True
        End Function

        Public Function ReadAllUserID(machineNumber As Integer) As Boolean
            _users = New Queue(Of String())(Entries("user"))
            Return _users.Count > 0
        End Function

        Public Function GetAllUserID(machineNumber As Integer, ByRef enrollNumber As Integer, ByRef enrollMachineNumber As Integer, ByRef backupNumber As Integer,
                                     ByRef privilege As Integer, ByRef enabled As Integer) As Boolean
            If _users.Count = 0 Then Return False
            Dim e As String() = _users.Dequeue()
            enrollNumber = CInt(e(1)) : enrollMachineNumber = Me.MachineNumber : backupNumber = 0
            privilege = CInt(e(4)) : enabled = CInt(e(5))
            Return True
        End Function

        Public Function GetUserInfo(machineNumber As Integer, enrollNumber As Integer, ByRef name As String, ByRef password As String,
                                    ByRef privilege As Integer, ByRef enabled As Boolean) As Boolean
            Dim e As String() = FindUser(enrollNumber)
            If e Is Nothing Then Return False
            name = e(2) : password = e(3) : privilege = CInt(e(4)) : enabled = (e(5) = "1")
            Return True
        End Function

        Public Function SetUserInfo(machineNumber As Integer, enrollNumber As Integer, name As String, password As String,
                                    privilege As Integer, enabled As Boolean) As Boolean
            Dim e As String() = FindUser(enrollNumber)
            If e Is Nothing Then
                e = New String() {"user", enrollNumber.ToString(), "", "", "0", "1", "0"}
                _lines.Add(e)
            End If
            e(2) = name : e(3) = password : e(4) = privilege.ToString() : e(5) = If(enabled, "1", "0")
            Return Save()
        End Function

        Public Function GetPIN2(enrollNumber As Integer, ByRef pin2 As Integer) As Boolean
            Dim e As String() = FindUser(enrollNumber)
            If e Is Nothing Then Return False
            pin2 = CInt(e(6))
            Return True
        End Function

        Public Function DeleteEnrollData(machineNumber As Integer, enrollNumber As Integer, enrollMachineNumber As Integer, backupNumber As Integer) As Boolean
            If _lines.RemoveAll(Function(e) e(0) = "user" AndAlso CInt(e(1)) = enrollNumber) = 0 Then Return False
            Return Save()
        End Function

        ''' <summary>Status 1: administrators, 2: users, 6: attendance records; the others are not kept (0).</summary>
        Public Function GetDeviceStatus(machineNumber As Integer, status As Integer, ByRef value As Integer) As Boolean
            Select Case status
                Case 1 : value = Entries("user").FindAll(Function(e) CInt(e(4)) > 0).Count
                Case 2 : value = Entries("user").Count
                Case 6 : value = Entries("log").Count
                Case Else : value = 0
            End Select
            Return True
        End Function

        ''' <summary>The clock's time is this machine's time.</summary>
        Public Function GetDeviceTime(machineNumber As Integer, ByRef year As Integer, ByRef month As Integer, ByRef day As Integer,
                                      ByRef hour As Integer, ByRef minute As Integer, ByRef second As Integer) As Boolean
            Dim now As DateTime = DateTime.Now
            year = now.Year : month = now.Month : day = now.Day : hour = now.Hour : minute = now.Minute : second = now.Second
            Return True
        End Function

        ''' <summary>
        ''' Always reports success without changing anything, whereas the real SDK call sets the
        ''' clock's time to this machine's time.
        ''' </summary>
        Public Function SetDeviceTime(machineNumber As Integer) As Boolean
            Return True
        End Function

        Public Function GetTZInfo(machineNumber As Integer, index As Integer, ByRef timeZone As String) As Boolean
            timeZone = TimeZoneInfo.Local.StandardName
            Return True
        End Function

    End Class

    ''' <summary>The creatable class of the SDK; the same device.</summary>
    Public Class CZKEMClass
        Inherits CZKEM
    End Class

End Namespace
