''' <summary>
''' Carries a process date, and optionally its import type, to process date event handlers, with
''' both fixed at construction. ImportConfigurationBase.SetProcessDate uses the two-argument form.
''' The date-only form leaves ImportType at 0, which reads as Aloha.
''' </summary>
Public Class ProcessDateEventArgs
    Inherits EventArgs

    Public Sub New(processDate As Date)
        _processDate = processDate
    End Sub

    Public Sub New(importType As LiveLinkImportType, processDate As Date)
        _importType = importType
        _processDate = processDate
    End Sub

    Private _processDate As Date
    Private _importType As LiveLinkImportType

    Public ReadOnly Property ProcessDate As Date
        Get
            Return _processDate
        End Get
    End Property
    Public ReadOnly Property ImportType As LiveLinkImportType
        Get
            Return _importType
        End Get
    End Property
End Class
