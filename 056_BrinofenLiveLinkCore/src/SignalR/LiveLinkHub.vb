' Exposes a SignalR hub that forwards client connections and shift validation requests to shared
' events, passing along the caller's connection id.
Imports RENVATEC.Utilities

Namespace SignalR
  Public Class LiveLinkHub
    Inherits Microsoft.AspNet.SignalR.Hub


    ''' <summary>
    ''' Events are Shared because SignalR creates a hub instance per invocation, so handlers must
    ''' outlive any one instance.
    ''' </summary>
    Public Shared Event ClientConnected As ClientConnectionEventHandler
    Public Shared Event ValidateTimeBanditUser As ValidateTimeBanditEventHandler

    Public Overrides Function OnConnected() As Threading.Tasks.Task
      RaiseEvent ClientConnected(Context.ConnectionId)
      Return MyBase.OnConnected()
    End Function


    Public Sub ValidateTimeBandit(timeBanditShiftValidation As BusinessObjects.LiveLink.Custom.TimeBanditShiftValidation)
      MxLogger.LogInformation(MxLogger.LogCategory.LiveLink, "Validating User")
      ' The connection id lets the handler tell which client sent the request.
      RaiseEvent ValidateTimeBanditUser(Context.ConnectionId, timeBanditShiftValidation)
    End Sub

  End Class

End Namespace
