' Parses a text request from the device into typed fields and classifies it as a time punch, a
' command or a heartbeat. The string constructor sets most fields to -1, MinValue or empty.
' ParseKeys then walks the "key=value" lines and overwrites each field it recognises, and a parsed
' RequestID of 0 then marks the request as a Command. The parameterless constructor builds a
' heartbeat with the same defaults and parses nothing. PunchType translates the raw in/out mode
' into SimpleTimePunchType.
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.eRetailer
Imports RENVATEC.Utilities

Namespace zkCommunications
''' <summary>
''' This class represents an incoming request (TimePunch, Command, etc.). Requests must be sent
''' from the ZK device to the server via TCP
''' </summary>
Public Class zkRequest

    ''' <summary>
    ''' Keys are matched against these names ignoring case; a line whose key is not listed fails to
    ''' parse and is logged.
    ''' </summary>
    Private Enum Setting
        RequestID
        Timestamp
        UserID
        InOutMode
        JobCode
        ManagerID
        ManagerMethod
        Method
        PrevRequestID
        InOutPrev
        TimePrev
        Status
        StatusMsg
    End Enum

    ''' <summary>
    ''' A parsed RequestID equal to this value makes the request a Command instead of a TimePunch.
    ''' </summary>
    Private Const _commandRequestID As Integer = 0
    Private _requestID As Integer
    Private _timestamp As DateTime
    Private _userID As Integer
    Private _inOutMode As Integer
    Private _jobCode As Integer
    Private _managerID As Integer
    Private _managerMethod As Integer
    Private _method As Integer
    Private _status As Integer
    Private _statusMsg As String

    Private _prevRequestID As Integer
    Private _prevInOutMode As Integer
    Private _prevTimestamp As DateTime

    Private _type As RequestType
    Public ReadOnly Property Type() As RequestType
        Get
            Return _type
        End Get
    End Property

    ''' <summary>
    ''' Timestamp and TimePrev arrive as whole seconds after this point, with no time zone
    ''' conversion; for example Timestamp=1000 gives 1970-01-01 00:16:40.
    ''' </summary>
    Private _epoch As New DateTime(1970, 1, 1)

    Public ReadOnly Property RequestID() As Integer
        Get
            Return _requestID
        End Get
    End Property

    Public ReadOnly Property Timestamp() As DateTime
        Get
            Return _timestamp
        End Get
    End Property

    Public ReadOnly Property UserID() As Integer
        Get
            Return _userID
        End Get
    End Property

    Public ReadOnly Property InOutMode() As Integer
        Get
            Return _inOutMode
        End Get
    End Property

    Public ReadOnly Property Method() As Integer
        Get
            Return _method
        End Get
    End Property

    Public ReadOnly Property PunchType() As SimpleTimePunchType
        Get
            ' Modes map 0 to ClockIn, 1 to ClockOut, 2 to BreakOut and 3 to BreakIn. Any other
            ' value throws MxException, including the -1 left when no InOutMode arrived, as for a
            ' heartbeat, so this only yields a value for a request that carried a valid mode.
            Select Case _inOutMode
                Case 0
                    Return SimpleTimePunchType.ClockIn
                Case 1
                    Return SimpleTimePunchType.ClockOut
                Case 3
                    Return SimpleTimePunchType.BreakIn
                Case 2
                    Return SimpleTimePunchType.BreakOut
                Case Else
                    Throw New MxException(String.Format("Unknown time punch type ({0})", _inOutMode))
            End Select
        End Get
    End Property

    Public ReadOnly Property JobCode() As Integer
        Get
            Return _jobCode
        End Get
    End Property

    Public ReadOnly Property ManagerID() As Integer
        Get
            Return _managerID
        End Get
    End Property

    Public ReadOnly Property ManagerMethod() As Integer
        Get
            Return _managerMethod
        End Get
    End Property


    Public ReadOnly Property PreviousRequestID() As Integer
        Get
            Return _prevRequestID
        End Get
    End Property

    Public ReadOnly Property PreviousTimestamp() As DateTime
        Get
            Return _prevTimestamp
        End Get
    End Property

    Public ReadOnly Property PreviousInOutMode() As Integer
        Get
            Return _prevInOutMode
        End Get
    End Property

    Public ReadOnly Property Status() As Integer
        Get
            Return _status
        End Get
    End Property

    Public ReadOnly Property StatusMsg() As String
        Get
            Return _statusMsg
        End Get
    End Property

    Public Enum RequestType
        TimePunch
        HeartBeat
        Command
    End Enum

    Public Sub New(ByVal request As String)

        ' The defaults mark keys that never arrived: -1 for numbers, MinValue for dates.
        ' _managerMethod is not set here, so it reads 0 when its key is absent.
        _type = RequestType.TimePunch
        _requestID = -1
        _timestamp = DateTime.MinValue
        _userID = -1
        _inOutMode = -1
        _jobCode = -1
        _managerID = -1
        _method = -1
        _status = -1
        _statusMsg = String.Empty

        _prevRequestID = -1
        _prevInOutMode = -1
        _prevTimestamp = DateTime.MinValue

        ' Parsing has to come before the type check, since Command depends on the parsed
        ' RequestID; with no RequestID line the ID stays -1 and the request stays a TimePunch.
        ParseKeys(request)

        If _requestID = _commandRequestID Then
            _type = RequestType.Command
        End If

    End Sub

    Public Sub New()

        ' A heartbeat carries no payload, so it only gets the defaults and nothing is parsed.
        _type = RequestType.HeartBeat

        'Populate with -1 for now
        _requestID = -1
        _timestamp = DateTime.MinValue
        _userID = -1
        _inOutMode = -1
        _jobCode = -1
        _managerID = -1
        _method = -1
        _status = -1
        _statusMsg = String.Empty

        _prevRequestID = -1
        _prevInOutMode = -1
        _prevTimestamp = DateTime.MinValue

    End Sub

    Private Sub ParseKeys(ByVal request As String)
        Dim settings As String()
        ' CR and LF are separate split characters, so each CRLF leaves an empty entry, which the
        ' loop skips. A null request throws here, outside the per-line Try.
        settings = request.Split(vbNewLine.ToCharArray)
        For Each s As String In settings

            Try
                If String.IsNullOrEmpty(s) Then
                    Continue For
                End If

                Dim kvp As KeyValuePair(Of String, String)

                Dim ss As String() = s.Split(New Char() {"="})

                ' A line must split into exactly two parts, so a line without "=" or a value that
                ' contains "=" (for instance in StatusMsg) is logged and ignored.
                If ss Is Nothing OrElse ss.Length <> 2 Then
                    LogEvent(EventLogEntryType.Error, "Can not parse setting key: {0}", s)
                    Continue For
                End If

                kvp = New KeyValuePair(Of String, String)(ss(0), ss(1))

                ' Enum.Parse ignores case but throws for an unknown name, which the Catch below
                ' logs.
                Dim key As Setting = [Enum].Parse(GetType(Setting), kvp.Key, True)

                Select Case key
                    Case Setting.RequestID
                        ' CType throws on non-numeric text, which is caught for this line only; a
                        ' repeated key overwrites the earlier value.
                        _requestID = CType(kvp.Value, Integer)
                    Case Setting.Timestamp
                        _timestamp = _epoch.AddSeconds(CType(kvp.Value, Integer))
                    Case Setting.UserID
                        _userID = CType(kvp.Value, Integer)
                    Case Setting.JobCode
                        _jobCode = CType(kvp.Value, Integer)
                    Case Setting.InOutMode
                        _inOutMode = CType(kvp.Value, Integer)
                    Case Setting.Method
                        _method = CType(kvp.Value, Integer)
                    Case Setting.ManagerID
                        _managerID = CType(kvp.Value, Integer)
                    Case Setting.ManagerMethod
                        _managerMethod = CType(kvp.Value, Integer)
                    Case Setting.PrevRequestID
                        _prevRequestID = CType(kvp.Value, Integer)
                    Case Setting.TimePrev
                        _prevTimestamp = _epoch.AddSeconds(CType(kvp.Value, Integer))
                    Case Setting.InOutPrev
                        _prevInOutMode = CType(kvp.Value, Integer)
                    Case Setting.Status
                        _status = CType(kvp.Value, Integer)
                    Case Setting.StatusMsg
                        _statusMsg = kvp.Value
                End Select

            Catch ex As Exception
                ' A failure affects only the current line: fields set by earlier lines keep their
                ' values and later lines are still parsed.
                LogEvent(EventLogEntryType.Error, "Error occurred parsing setting key: {0}. Exception: {1}", s, ex.ToString)
            End Try

        Next
    End Sub

End Class
End Namespace
