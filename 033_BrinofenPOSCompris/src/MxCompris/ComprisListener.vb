' Turns file-system notifications for XML files in the configured folder into a single FileCreated
' event. The constructor sets up the watcher but leaves it idle. Start must be called before any
' event is raised, and Stop pauses it again. Both the Created and Changed notifications pass
' through FileCreated, gated by the listening flag.
Imports System.ComponentModel
Imports System.IO
Imports Brinofen.POS.Common
Namespace MxCompris
    Public Class ComprisListener
        Private WithEvents _fileWatcher As FileSystemWatcher
        Private _listening As Boolean = False

        Event FileCreated(ByVal sender As Object, ByVal args As FileSystemEventArgs)

        Public ReadOnly Property Listening() As Boolean
            Get
                Return _listening
            End Get
        End Property

        ''' <summary>
        ''' A rewrite of an existing file is also reported as FileCreated, and one write can raise
        ''' both notifications, so subscribers may see the same file more than once.
        ''' </summary>
        Private Sub FileWatcher_Changed(ByVal sender As Object, ByVal e As FileSystemEventArgs) Handles _fileWatcher.Changed
            If _listening Then
                RaiseEvent FileCreated(sender, e)
            End If
        End Sub

        Private Sub FileWatcher_Created(ByVal sender As Object, ByVal e As FileSystemEventArgs) Handles _fileWatcher.Created
            If _listening Then
                RaiseEvent FileCreated(sender, e)
            End If
        End Sub

        Public Sub New()
            _fileWatcher = New FileSystemWatcher

            ' we should watch xml folder by default. easy to config via C:\MicrosNet\aeconfig.ini
            _fileWatcher.Path = LiveLinkConfiguration.ComprisXMLFilePath
            _fileWatcher.NotifyFilter = NotifyFilters.CreationTime Or NotifyFilters.LastWrite
            _fileWatcher.Filter = "*.xml"
        End Sub

        Public Sub Start()
            _fileWatcher.EnableRaisingEvents = True
            _listening = True
        End Sub

        Public Sub [Stop]()
            _fileWatcher.EnableRaisingEvents = False
            _listening = False
        End Sub

    End Class
End Namespace
