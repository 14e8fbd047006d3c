''' <summary>
''' A status change raised by a POS import: StatusMsg.Key is the status, Value the message.
''' </summary>
Public Class Progress
    Inherits EventArgs

    Private ReadOnly _statusMsg As KeyValuePair(Of String, String)

    Public Sub New(ByVal statusMsg As KeyValuePair(Of String, String))
        _statusMsg = statusMsg
    End Sub

    Public ReadOnly Property StatusMsg As KeyValuePair(Of String, String)
        Get
            Return _statusMsg
        End Get
    End Property
End Class
