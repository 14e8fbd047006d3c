' Import configuration for Compris. The constructor copies the enable, gateway and poll settings
' from LiveLinkConfiguration. When enabled, it registers the PddFiles DLL if that is configured
' and regenerates the interop assembly in the startup folder. It also exposes an event that relays
' POS errors to subscribers, plus a holder for the Compris import object.
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common

Public Class ComprisConfiguration
    Inherits ImportConfigurationBase

    Public Event POSErrorEvent(ByVal sender As Object, ByVal args As ComprisPOSErrorEventArgs)

    Public Sub New()
        _importType = LiveLinkImportType.Compris
        _enabled = LiveLinkConfiguration.ComprisEnabled
        _gatewayEnabled = LiveLinkConfiguration.ComprisGatewayEnabled
        _pollInterval = LiveLinkConfiguration.ComprisPollInterval
        _firstPollComplete = False
        _lastPoll = DateTime.MinValue

        If _enabled = True Then
            ' Registration or interop failures are logged as warnings only, so construction still
            ' succeeds and the remaining settings stay in place.
            Try
                If LiveLinkConfiguration.ComprisAutoRegisterPddFiles Then
                    ComprisInterop.RegisterPddFilesDLL(False)
                End If

                ' Verify the Compris interop file is present in the app folder
                ComprisInterop.GenerateComprisInteropFile(Application.StartupPath)
            Catch ex As Exception
                LogEvent("Unable to generate the Compris interop file" & vbCrLf & vbCrLf & "Error: " & ex.Message, EventLogEntryType.Warning)
            End Try
        End If

    End Sub

    Public Sub RaisePOSError(ByVal tooltip As String, ByVal messageType As ComprisActiveMessageType, _
        ByVal errorType As ComprisActiveErrorType, Optional ByVal terminalList As List(Of Short) = Nothing)
        ' Packs the arguments into ComprisPOSErrorEventArgs, with terminalList left as Nothing
        ' when omitted.
        RaiseEvent POSErrorEvent(Me, New ComprisPOSErrorEventArgs(tooltip, messageType, errorType, terminalList))
    End Sub

    Private _import As MxCompris.Compris
    Public Property Import() As MxCompris.Compris
        Get
            Return _import
        End Get
        Set(ByVal value As MxCompris.Compris)
            _import = value
        End Set
    End Property
End Class
