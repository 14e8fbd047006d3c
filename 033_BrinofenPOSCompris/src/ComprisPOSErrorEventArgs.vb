' Read-only event data for Compris POS errors: tooltip text, message type, error type and an
' optional list of terminal numbers. All are set once in the constructor and exposed through
' getters.
Imports System.ComponentModel

Public Class ComprisPOSErrorEventArgs
    Inherits EventArgs

    Private _tooltip As String
    Public ReadOnly Property ToolTip() As String
        Get
            Return _tooltip
        End Get
    End Property

    Private _messageType As ComprisActiveMessageType
    Public ReadOnly Property MessageType() As ComprisActiveMessageType
        Get
            Return _messageType
        End Get
    End Property

    Private _errorType As ComprisActiveErrorType
    Public ReadOnly Property ErrorType() As ComprisActiveErrorType
        Get
            Return _errorType
        End Get
    End Property

    ''' <summary>
    ''' Nothing when the raiser passed no list; the property returns the same list object the
    ''' constructor received.
    ''' </summary>
    Private _terminalList As List(Of Short)
    Public ReadOnly Property TerminalList() As List(Of Short)
        Get
            Return _terminalList
        End Get
    End Property

    Public Sub New(ByVal tooltip As String, ByVal messageType As ComprisActiveMessageType, _
        ByVal errorType As ComprisActiveErrorType, Optional ByVal terminalList As List(Of Short) = Nothing)
        _tooltip = tooltip
        _messageType = messageType
        _errorType = errorType
        _terminalList = terminalList
    End Sub
End Class
