Imports System.IO
Imports Brinofen.POS.Aloha
Imports Brinofen.POS.Common
Imports Xunit

''' <summary>
''' The end-of-day listener as 056 starts it, on AlohaImportFilePath with [DataDir] for the live DATA
''' folder. Start reports the markers already on disk; Mono's file watcher raises no marker events
''' here (see README), so the events on later writes are not tested.
''' </summary>
Public Class AlohaListenerTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "aloha_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _events As New List(Of AlohaListenerEvent)

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_folder, "DATA"))
        LiveLinkConfiguration.AlohaImportFilePath = Path.Combine(_folder, "[DataDir]")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_folder, True)
    End Sub

    Private Sub Record(listenerEvent As AlohaListenerEvent)
        _events.Add(listenerEvent)
    End Sub

    <Fact>
    Public Sub Start_ReportsTheMarkersOnDisk_CompletionWinning()
        File.WriteAllText(Path.Combine(_folder, "DATA", "EOD"), "")
        Using listener As New AlohaListener()
            AddHandler listener.OnEvent, AddressOf Record
            listener.Start()
            listener.Stop()
        End Using
        File.WriteAllText(Path.Combine(_folder, "DATA", "GNDDBF30.XXX"), "")
        Using listener As New AlohaListener()
            AddHandler listener.OnEvent, AddressOf Record
            listener.Start()
            listener.Stop()
        End Using

        Assert.Equal({AlohaListenerEvent.EodStarted, AlohaListenerEvent.EodCompleted}, _events.ToArray())
    End Sub

    <Fact>
    Public Sub Start_WithNoMarker_RaisesNothing()
        Using listener As New AlohaListener()
            AddHandler listener.OnEvent, AddressOf Record
            listener.Start()
            Assert.True(listener.Listening)
        End Using

        Assert.Empty(_events)
        Assert.Equal(AlohaListenerEvent.None, AlohaListener.GetCurrentListenerEvent())
    End Sub

End Class
