' Packages a local file as a two-part update message for a ZK device. The constructor builds a
' request header first and then loads the file body, and both steps read the same file path.
' RequestData holds a four-byte big-endian length followed by ASCII key=value lines describing the
' file. Data holds the file's raw bytes. Sent starts False and is left for the caller to set once
' the message has gone out.
Imports Brinofen.POS.Common

Namespace zkCommunications
    Public Class zkUpdate
        Implements IResponse

#Region "Private Members"

        Private _filename As String
        Private _sent As Boolean

        ''' <summary>
        ''' Each member's name, not its number, becomes the key text, because AppendFormat formats
        ''' an Enum value by its name.
        ''' </summary>
        Private Enum Setting
            requestid
            status
            filename
            filesize
        End Enum

        Private Const _updateRequestID As Integer = 0   'Command 0 for an update is always 0
        Private Const _updateStatus As Integer = 25
        Private Const _headerLength As Integer = 4

        Private _updateData As Byte()
        Private _requestData As Byte()

#End Region

#Region "Public Members"

        Public Enum Status
            Success = 1
            [Error] = 2
        End Enum

#End Region

#Region "Properties"

        Public ReadOnly Property RequestData As Byte()
            Get
                Return _requestData
            End Get
        End Property

        Public ReadOnly Property RequestLength As Integer
            Get
                Return _requestData.Length
            End Get
        End Property

        Public ReadOnly Property Data As Byte() Implements IResponse.Data
            Get
                Return _updateData
            End Get
        End Property

        Public ReadOnly Property Length As Integer Implements IResponse.Length
            Get
                Return _updateData.Length
            End Get
        End Property

        Public Property Sent As Boolean Implements IResponse.Sent
            Get
                Return _sent
            End Get
            Set(value As Boolean)
                _sent = value
            End Set
        End Property

#End Region

#Region "Constructor"

        ''' <summary>
        ''' The file must exist and stay readable for both steps, since each opens it separately; a
        ''' missing file makes the constructor throw.
        ''' </summary>
        Public Sub New(ByVal fileName As String)
            _filename = fileName
            _sent = False
            Call CreateRequest()
            Call CreateResponse()
        End Sub

#End Region

#Region "Private Methods"

        Private Sub CreateRequest()
            Dim file As New System.IO.FileInfo(_filename)
            Dim pload As New Text.StringBuilder(256)
            ' Every line takes the form name=value followed by CRLF, so the first line reads
            ' requestid=0.
            pload.AppendFormat("{0}={1}{2}", Setting.requestid, _updateRequestID, vbCrLf)
            pload.AppendFormat("{0}={1}{2}", Setting.status, _updateStatus, vbCrLf)
            pload.AppendFormat("{0}={1}{2}", Setting.filename, IO.Path.GetFileName(_filename), vbCrLf)
            pload.AppendFormat("{0}={1}{2}", Setting.filesize, file.Length, vbCrLf)

            ' This counts characters, which equals the ASCII byte count because ASCII encoding
            ' writes one byte per character. For a 40-character payload, the header becomes 00 00
            ' 00 28 and the request is 44 bytes.
            Dim size As Integer = pload.Length
            Dim networkorder As Integer
            ' The value is converted to big-endian so the length prefix has the same byte order on
            ' any host.
            networkorder = Net.IPAddress.HostToNetworkOrder(size)
            Dim nsize As Byte() = BitConverter.GetBytes(networkorder)

            _requestData = Nothing
            'Redim the array to fit both the header and the payload
            Array.Resize(_requestData, _headerLength + size)
            Array.Clear(_requestData, 0, _requestData.Length)

            'Copy the header data to the request
            Array.Copy(nsize, _requestData, _headerLength)

            'Copy the payload data
            Array.Copy(Text.Encoding.ASCII.GetBytes(pload.ToString), 0, _requestData, _headerLength, size)
        End Sub

        ''' <summary>
        ''' Files larger than Integer.MaxValue bytes make CInt throw OverflowException.
        ''' </summary>
        Private Sub CreateResponse()
            Dim file As New System.IO.FileInfo(_filename)
            _updateData = Nothing
            Using fs As IO.FileStream = file.OpenRead
                Array.Resize(_updateData, CInt(file.Length))
                Dim offset As Integer = 0
                ' A single Read may return fewer bytes than requested, so the loop repeats until
                ' the buffer is full. If the file shrinks during the read, a zero count raises
                ' EndOfStreamException instead of looping forever.
                Do While offset < _updateData.Length
                    Dim count As Integer = fs.Read(_updateData, offset, _updateData.Length - offset)
                    If count = 0 Then Throw New IO.EndOfStreamException()
                    offset += count
                Loop
            End Using
        End Sub

        ''' <summary>
        ''' Logs the file name and returns Nothing instead of another response object.
        ''' </summary>
        Public Function NextResponse() As IResponse Implements IResponse.NextResponse
            LogEvent(EventLogEntryType.Information, "ZK Communications: Update command receieved successfully (file:{0})", _filename)
            Return Nothing
        End Function

#End Region

    End Class
End Namespace
