''' <summary>Arguments passed with import events</summary>
Public Class ImportEventArgs
    Inherits EventArgs

    Private _importType As LiveLinkImportType
    Private _message As String

    Public ReadOnly Property ImportType As LiveLinkImportType
        Get
            Return _importType
        End Get
    End Property

    Public ReadOnly Property Message As String
        Get
            Return _message
        End Get
    End Property

    ''' <summary>
    ''' Without a message, Message holds String.Empty rather than Nothing, so handlers can read it
    ''' without a null check.
    ''' </summary>
    Public Sub New(importType As LiveLinkImportType)
        _importType = importType
        _message = String.Empty
    End Sub

    ''' <summary>
    ''' ImportConfigurationBase.SetStatusMessage uses this overload; the message is stored as given,
    ''' so a Nothing passed in reaches handlers as Nothing.
    ''' </summary>
    Public Sub New(importType As LiveLinkImportType, message As String)
        _importType = importType
        _message = message
    End Sub

End Class
