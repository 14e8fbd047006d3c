Namespace Interfaces

    ''' <summary>
    ''' A POS import that the core polls (PosCommonBase and its subclasses). The core reaches its
    ''' imports through Composite.CompositePOS, which holds one of each.
    ''' </summary>
    Public Interface IPosCommon
        ReadOnly Property PosName As String
        ReadOnly Property GatewayEnabled As Boolean
        ReadOnly Property PollInterval As Integer
        Property LastPollDate As DateTime
        Sub SetupDatabase()
        Sub ProcessData(ByVal entityId As Integer)
        Sub PurgeOldData(ByVal daysBeforeObsolete As Integer)
        Event StatusChangedEvent As EventHandler(Of Progress)
        Event ResetTimerPollElapsedEvent As EventHandler
    End Interface

End Namespace
