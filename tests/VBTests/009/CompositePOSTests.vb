Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.Composite
Imports Brinofen.POS.Common.Interfaces
Imports Xunit

''' <summary>
''' The core's POS_Common imports: CompositePOS finds the POS imports beside the program (here the
''' two below, in this test assembly) and runs those whose gateway is enabled.
''' </summary>
Public Class CompositePOSTests

    ''' <summary>
    ''' Runs is Shared, so the test can count calls across whatever instances CompositePOS creates.
    ''' </summary>
    Public Class EnabledPos
        Inherits PosCommonBase
        Public Shared Runs As Integer
        Public Overrides ReadOnly Property PosName As String = "Enabled"
        Public Overrides ReadOnly Property GatewayEnabled As Boolean = True
        Public Overrides ReadOnly Property PollInterval As Integer = 60
        Public Overrides Sub SetupDatabase()
        End Sub
        Public Overrides Sub ProcessData(entityId As Integer)
            Runs += 1
            RaiseStatusChanged("Info", "imported for " & entityId)
        End Sub
        Public Overrides Sub PurgeOldData(daysBeforeObsolete As Integer)
        End Sub
    End Class

    ''' <summary>
    ''' DisabledPos inherits ProcessData and the same counter. If it ran, Runs would go past 1.
    ''' </summary>
    Public Class DisabledPos
        Inherits EnabledPos
        Public Overrides ReadOnly Property GatewayEnabled As Boolean = False
    End Class

    <Fact>
    Public Sub ProcessData_RunsEachEnabledImportOncePerPollInterval_AndForwardsItsStatus()
        Dim pos As New CompositePOS()
        Dim messages As New List(Of String)
        AddHandler CType(pos, IPosCommon).StatusChangedEvent, Sub(sender, e) messages.Add(e.StatusMsg.Key & ":" & e.StatusMsg.Value)
        ' The Shared counter keeps its value between tests, so it is reset first.
        EnabledPos.Runs = 0

        pos.ProcessData(5)
        ' The second call comes straight after the first, well within the 60-second poll interval,
        ' so it runs nothing.
        pos.ProcessData(5)

        ' One run proves both things: the interval held, and the disabled import, which shares the
        ' counter, was skipped.
        Assert.Equal(1, EnabledPos.Runs)
        ' Only the first call's status message reaches the handler, with "Key:Value" built from
        ' the forwarded status message.
        Assert.Equal({"Info:imported for 5"}, messages)
    End Sub

End Class
