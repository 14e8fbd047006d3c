' OWIN startup that maps SignalR hubs at the default route.
Imports Microsoft.Owin
Imports Owin

Namespace SignalR

  Public Class Startup

    Public Sub Configuration(app As Owin.IAppBuilder)
      app.MapSignalR()
    End Sub

  End Class

End Namespace
