' Builds the bytes the server sends back to the device, either a bare heartbeat or a response with
' a request ID, status, message and display time. Each constructor builds the bytes at once, so
' Data and Length are ready straight away and do not change afterwards. The framing is a 4-byte
' big-endian body length followed by ASCII "key=value" lines that end in CRLF. NextResponse
' returns no follow-up message.
Imports System.Net
Imports System.Text

Namespace zkCommunications
''' <summary>
''' This class represents a response, which must be sent from the server to the ZK device via TCP
''' </summary>
Public Class zkResponse
    Implements IResponse

    Private Enum Setting
        requestid
        status
        statusmsg
        displaytime
    End Enum

    ''' <summary>
    ''' Goes out as its integer value, since the status is stored as an Integer.
    ''' </summary>
    Public Enum Status
        Valid = 1
        Invalid = 2
        UseLocalRules = 3
        ManagerOverrideRequired = 4
    End Enum

    Private _requestID As Integer
    Private _status As Integer
    Private _statusMsg As String
    Private _displayTime As Integer

    Private Const _headerLength As Integer = 4
    Private _sent As Boolean

    Public ReadOnly Property Data() As Byte() Implements IResponse.Data
        Get
            Return _data
        End Get
    End Property
    Private _data As Byte()

    Public ReadOnly Property Length() As Integer Implements IResponse.Length
        Get
            Return _data.Length
        End Get
    End Property

    Public Property Sent() As Boolean Implements IResponse.Sent
        Get
            Return _sent
        End Get
        Set(ByVal value As Boolean)
            _sent = value
        End Set
    End Property

    Public Sub New()
        _requestID = 0
        _status = -1
        _statusMsg = String.Empty

        _sent = False

        ' A heartbeat is only the header with length zero, so Data is four zero bytes.
        CreateHeartBeat()
    End Sub

    Public Sub New(ByVal requestID As Integer, ByVal responseStatus As Status, ByVal statusMsg As String, ByVal displayTime As Integer)
        _requestID = requestID
        _status = responseStatus
        _statusMsg = statusMsg
        _displayTime = displayTime
        _sent = False

        CreateResponse()
    End Sub

    Private Sub CreateHeartBeat()
        Dim headerLength As Integer = IPAddress.HostToNetworkOrder(0)
        ' Array.Resize on the still-Nothing _data creates a new 4-byte array.
        Array.Resize(_data, _headerLength)
        Array.Copy(BitConverter.GetBytes(headerLength), _data, _headerLength)
    End Sub

    Private Sub CreateResponse()
        Dim sb As New StringBuilder(256)
        sb.AppendFormat("{0}={1}{2}", Setting.requestid, _requestID, vbNewLine)
        sb.AppendFormat("{0}={1}{2}", Setting.status, _status, vbNewLine)
        sb.AppendFormat("{0}={1}{2}", Setting.statusmsg, _statusMsg, vbNewLine)
        sb.AppendFormat("{0}={1}{2}", Setting.displaytime, _displayTime, vbNewLine)

        ' For example, New(5, Status.Valid, "OK", 3) gives lines of 13, 10, 14 and 15 characters,
        ' so the header holds 52 (00 00 00 34) and Data is 56 bytes. ASCII encodes each character
        ' as one byte, with non-ASCII characters becoming "?", so this character count equals the
        ' byte count.
        Dim responseLength As Integer = sb.Length
        Dim headerLength As Integer = IPAddress.HostToNetworkOrder(responseLength)

        _data = Nothing
        Array.Resize(_data, _headerLength + responseLength)
        Array.Clear(_data, 0, _data.Length)
        Array.Copy(BitConverter.GetBytes(headerLength), _data, _headerLength)
        Array.Copy(Encoding.ASCII.GetBytes(sb.ToString), 0, _data, _headerLength, responseLength)
    End Sub

    Public Function NextResponse() As IResponse Implements IResponse.NextResponse
        Return Nothing
    End Function

End Class
End Namespace
