' Watches the Aloha data directory for end-of-day marker files and reports the end-of-day state as
' AlohaListenerEvent values. A file named EOD means end of day has started, and DONE30 or
' GNDDBF30.XXX means it has completed. Start first reads which markers already exist and then
' turns on the watcher. OnEvent fires only when the state differs from the last one reported, so
' repeated writes to the same marker give a single notification. Stop turns watching off, and
' Dispose releases the watcher.
Imports System.IO
Imports Brinofen.POS.Common

Public Class AlohaListener
    Implements IDisposable

    Private WithEvents fileWatcher As FileSystemWatcher
    Private isListening As Boolean
    Private isDisposed As Boolean
    ''' <summary>
    ''' Last reported state, compared against new states to suppress repeats.
    ''' </summary>
    Private lastEvent As AlohaListenerEvent
    Public Event OnEvent(listenerEvent As AlohaListenerEvent)

    Public ReadOnly Property Listening As Boolean
        Get
            Return Me.isListening
        End Get
    End Property

    ''' <summary>
    ''' Without a SynchronizingObject, FileSystemWatcher raises this on a thread-pool thread, so
    ''' OnEvent handlers run off the caller's thread.
    ''' </summary>
    Private Sub FileWatcher_Changed(sender As Object, e As FileSystemEventArgs) Handles fileWatcher.Created, fileWatcher.Changed
        If Me.isListening Then
            Dim alohaEvent As AlohaListenerEvent
            Select Case e.Name
                Case "EOD"
                    alohaEvent = AlohaListenerEvent.EodStarted
                Case "DONE30", "GNDDBF30.XXX"
                    alohaEvent = AlohaListenerEvent.EodCompleted
                Case Else
                    Exit Sub
            End Select

            ' For example, EOD written twice raises EodStarted once, and a later DONE30 then
            ' raises EodCompleted.
            If alohaEvent <> Me.lastEvent Then
                Me.lastEvent = alohaEvent
                RaiseEvent OnEvent(alohaEvent)
            End If
        End If
    End Sub

    Public Sub New()
        Me.isListening = False
        Me.isDisposed = False
        Me.lastEvent = AlohaListenerEvent.None

        Me.fileWatcher = New FileSystemWatcher()
        ' The directory is fixed here, so a changed import path needs a new listener.
        Me.fileWatcher.Path = LiveLinkConfiguration.AlohaImportFilePath.Replace("[DataDir]", "DATA")
        Me.fileWatcher.NotifyFilter = NotifyFilters.LastWrite Or NotifyFilters.CreationTime
        ' An empty filter matches every file; names are sorted out in the handler instead.
        Me.fileWatcher.Filter = ""
    End Sub

    Public Sub Start()
        Dim currentEvent = GetCurrentListenerEvent()
        If currentEvent <> Me.lastEvent Then
            RaiseEvent OnEvent(currentEvent)
        End If
        ' Recorded even when nothing was raised, so the first watcher event is compared against
        ' the state found on disk.
        Me.lastEvent = currentEvent
        Me.isListening = True
        Me.fileWatcher.EnableRaisingEvents = True
    End Sub

    Public Sub [Stop]()
        Me.isListening = False
        Me.fileWatcher.EnableRaisingEvents = False
    End Sub

    Public Shared Function GetCurrentListenerEvent() As AlohaListenerEvent
        Dim directory = LiveLinkConfiguration.AlohaImportFilePath.Replace("[DataDir]", "DATA")
        Dim alohaEvent = AlohaListenerEvent.None
        If File.Exists(Path.Combine(directory, "EOD")) Then
            alohaEvent = AlohaListenerEvent.EodStarted
        End If

        ' This check comes after the EOD check, so when both kinds of marker exist, the result is
        ' EodCompleted.
        If File.Exists(Path.Combine(directory, "DONE30")) OrElse File.Exists(Path.Combine(directory, "GNDDBF30.XXX")) Then
            alohaEvent = AlohaListenerEvent.EodCompleted
        End If

        Return alohaEvent
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private Sub Dispose(isDisposing As Boolean)
        ' The flag makes repeated Dispose calls do nothing after the first.
        If Not Me.isDisposed Then
            Me.fileWatcher.Dispose()
            Me.isDisposed = True
        End If
    End Sub
End Class
