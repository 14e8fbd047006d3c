' Builds a fixed reboot message once, at construction, and exposes it through IResponse for
' sending. The bytes are a 4-byte big-endian length header followed by ASCII "key=value" lines,
' the same layout zkResponse uses. NextResponse only logs that the reboot was received and returns
' no follow-up message.
Imports System.Net
Imports System.Text
Imports Brinofen.POS.Common

Namespace zkCommunications
''' <summary>
''' This class represents the REBOOT command, which must be sent from the server to the ZK device via TCP
''' </summary>
Public Class zkReboot
    Implements IResponse

    Private Enum Setting
        requestid
        status
    End Enum


    Private _requestID As Integer
    Private _status As Integer
    Private _sent As Boolean

    Private Const _rebootRequestID As Integer = 0
    Private Const _rebootStatus As Integer = &H1A
    Private Const _headerLength As Integer = 4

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
        _sent = False
        CreateResponse()
    End Sub

    Private Sub CreateResponse()
        Dim sb As New StringBuilder(256)
        ' Enum members format as their names, so the body is "requestid=0" CRLF then "status=26"
        ' CRLF, because the hex constant prints in decimal.
        sb.AppendFormat("{0}={1}{2}", Setting.requestid, _rebootRequestID, vbNewLine)
        sb.AppendFormat("{0}={1}{2}", Setting.status, _rebootStatus, vbNewLine)

        ' The body is 13 + 11 = 24 characters, and ASCII gives one byte per character, so the
        ' header holds 00 00 00 18 and Data is 28 bytes.
        Dim responseLength As Integer = sb.Length
        ' HostToNetworkOrder followed by BitConverter.GetBytes writes the length most-significant
        ' byte first on any host.
        Dim headerLength As Integer = IPAddress.HostToNetworkOrder(responseLength)

        _data = Nothing
        Array.Resize(_data, _headerLength + responseLength)
        Array.Clear(_data, 0, _data.Length)
        Array.Copy(BitConverter.GetBytes(headerLength), _data, _headerLength)
        Array.Copy(Encoding.ASCII.GetBytes(sb.ToString), 0, _data, _headerLength, responseLength)
    End Sub

    Public Function NextResponse() As IResponse Implements IResponse.NextResponse
        LogEvent(EventLogEntryType.Information, "ZK Communications: Reboot command received successfully")
        Return Nothing
    End Function
End Class
End Namespace
