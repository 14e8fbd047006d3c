''' <summary>Arguments passed with ping status events</summary>
Public Class PingEventArgs
    Inherits EventArgs

    Private _pingStatus As Boolean
    Private _message As String

    Public ReadOnly Property PingStatus As Boolean
        Get
            Return _pingStatus
        End Get
    End Property

    Public ReadOnly Property Message As String
        Get
            Return _message
        End Get
    End Property

    ''' <summary>
    ''' Without a message, Message is String.Empty, not Nothing, so handlers can read it directly.
    ''' </summary>
    Public Sub New(pingStatus As Boolean)
        _pingStatus = pingStatus
        _message = String.Empty
    End Sub

    ''' <summary>
    ''' The message is kept exactly as passed, Nothing included.
    ''' </summary>
    Public Sub New(pingStatus As Boolean, message As String)
        _pingStatus = pingStatus
        _message = message
    End Sub

End Class
