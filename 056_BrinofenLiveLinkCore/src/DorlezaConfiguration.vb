' Runs the DORLEZA import's consumers through the Start, Stop and KeepAlive overrides of
' ImportConfigurationBase. Each method reads LiveLinkConfiguration.DorlezaEnabled on every call
' and returns True at once when it is off. Each consumer call sits in its own Try block, so an
' exception is logged and the remaining consumers are still handled. Only the two
' POSControlResponse consumers decide Start's result and the ConsumersEnabled flag. Stop and
' KeepAlive return True whatever the consumers do.
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Imports Brinofen.DORLEZA.Consumer
Imports Brinofen.DORLEZA.Consumer.DMC
Imports System.Threading

''' <summary>
''' Manages four DORLEZA consumers. Each consumer is created on the first Start and reused after that,
''' so repeated Start and Stop cycles act on the same instances.
''' </summary>
Public Class DorlezaConfiguration
    Inherits ImportConfigurationBase

    Private _consumerPOSControl As POSControlResponse
    Private _consumerRDSDisplay As POSControlResponse
    Private _consumerHMETimer As SOSTimer
    Private _consumerQSRTimer As SOSTimer
    ''' <summary>
    ''' Set to True only by a Start in which both POSControlResponse consumers started without an
    ''' exception. Cleared at the beginning of every Start and by every Stop.
    ''' </summary>
    Private _consumersEnabled As Boolean

    Public ReadOnly Property ConsumerPOSControl As POSControlResponse
        Get
            Return _consumerPOSControl
        End Get
    End Property

    Public ReadOnly Property ConsumerRDSDisplay As POSControlResponse
        Get
            Return _consumerRDSDisplay
        End Get
    End Property

    Public ReadOnly Property ConsumerHMETimer As SOSTimer
        Get
            Return _consumerHMETimer
        End Get
    End Property

    Public ReadOnly Property ConsumerQSRTimer As SOSTimer
        Get
            Return _consumerQSRTimer
        End Get
    End Property

    Public ReadOnly Property ConsumersEnabled As Boolean
        Get
            Return _consumersEnabled
        End Get
    End Property

    Public Sub New()
        _importType = LiveLinkImportType.DORLEZA
        ' This snapshot is taken once, at construction. Start, Stop and KeepAlive read
        ' LiveLinkConfiguration.DorlezaEnabled fresh on each call, so they follow a later change
        ' that _enabled does not.
        _enabled = LiveLinkConfiguration.DorlezaEnabled

        ' -- Set gateway value to false. This param is used for the config panel in the server.
        ' -- Processor should always be treated as disabled. This disables it in server.
        _gatewayEnabled = False
    End Sub

    ''' <summary>
    ''' Starts the two POSControlResponse consumers, then the two SOSTimer consumers, in that order.
    ''' The return value is False if either POSControlResponse block threw, and True otherwise.
    ''' </summary>
    Public Overrides Function Start(entityID As Integer, sessionKey As String, identity As String) As Boolean
        ' When DORLEZA import is off, nothing is started and the call still reports success.
        If Not LiveLinkConfiguration.DorlezaEnabled Then
            Return True
        End If

        Dim consumerSuccess As Boolean = True

        ' Cleared first, so a failed restart leaves the flag False even when an earlier Start had
        ' set it.
        _consumersEnabled = False

        Try
            ' The ports and message class are read only when the instance is built. If the
            ' configured ports change after the first Start, the existing instance keeps its
            ' original ports.
            If _consumerPOSControl Is Nothing Then
                _consumerPOSControl = New Brinofen.DORLEZA.Consumer.POSControlResponse(LiveLinkConfiguration.DorlezaDMCServerPort, LiveLinkConfiguration.DorlezaConsumerPOSControlPort, DorlezaConsumerMessageClass.POSControlResponseMessage)
            End If
            _consumerPOSControl.Start()
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred starting the POS Control DORLEZA consumer. Exception: {0}", ex.ToString)
            consumerSuccess = False
        End Try

        Try
            If _consumerRDSDisplay Is Nothing Then
                ' This is the same class as the POS Control consumer. It differs only in its
                ' consumer port and its message class.
                _consumerRDSDisplay = New Brinofen.DORLEZA.Consumer.POSControlResponse(LiveLinkConfiguration.DorlezaDMCServerPort, LiveLinkConfiguration.DorlezaConsumerRDSDisplayPort, DorlezaConsumerMessageClass.RDSDisplayResponseMessage)
            End If
            _consumerRDSDisplay.Start()
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred starting the RDS Display DORLEZA consumer. Exception: {0}", ex.ToString)
            consumerSuccess = False
        End Try

        ' Unlike the two blocks above, a failure here is only logged and consumerSuccess is left
        ' alone. For example, if POS Control and RDS Display start but the HME Timer throws, Start
        ' still returns True and sets ConsumersEnabled.
        Try
            If _consumerHMETimer Is Nothing Then
                _consumerHMETimer = New Brinofen.DORLEZA.Consumer.SOSTimer(LiveLinkConfiguration.DorlezaDMCServerPort, LiveLinkConfiguration.DorlezaConsumerHMETimerPort, DorlezaConsumerMessageClass.HMESOS)
            End If
            _consumerHMETimer.Start()
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred starting the HME Timer DORLEZA consumer. Exception: {0}", ex.ToString)
        End Try

        Try
            If _consumerQSRTimer Is Nothing Then
                _consumerQSRTimer = New Brinofen.DORLEZA.Consumer.SOSTimer(LiveLinkConfiguration.DorlezaDMCServerPort, LiveLinkConfiguration.DorlezaConsumerQSRTimerPort, DorlezaConsumerMessageClass.QSRSOS)
            End If
            _consumerQSRTimer.Start()
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred starting the QSR Timer DORLEZA consumer. Exception: {0}", ex.ToString)
        End Try

        ' For example, if the RDS Display Start throws, consumerSuccess is False, the flag stays
        ' False from the reset above, and Start returns False.
        If consumerSuccess Then
            _consumersEnabled = True
        End If

        Return consumerSuccess
    End Function

    ''' <summary>
    ''' Stops every consumer that has been created, each in its own Try block, and returns True even
    ''' if every Stop threw. The fields are never set back to Nothing, so the next Start calls Start
    ''' again on these same instances.
    ''' </summary>
    Public Overrides Function [Stop](entityID As Integer) As Boolean
        ' With DORLEZA disabled, the consumers are not stopped; only the flag is cleared.
        If Not LiveLinkConfiguration.DorlezaEnabled Then
            ' The flag is cleared here just as on the enabled path, so ConsumersEnabled reads
            ' False after any Stop.
            _consumersEnabled = False
            Return True
        End If

        Try
            If _consumerPOSControl IsNot Nothing Then
                _consumerPOSControl.Stop()
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred stopping POS Control DORLEZA consumer. Exception: {0}", ex.ToString)
        End Try

        Try
            If _consumerRDSDisplay IsNot Nothing Then
                _consumerRDSDisplay.Stop()
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred stopping RDS Display DORLEZA consumer. Exception: {0}", ex.ToString)
        End Try

        Try
            If _consumerHMETimer IsNot Nothing Then
                _consumerHMETimer.Stop()
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred stopping HME Timer DORLEZA consumer. Exception: {0}", ex.ToString)
        End Try

        Try
            If _consumerQSRTimer IsNot Nothing Then
                _consumerQSRTimer.Stop()
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred stopping QSR Timer DORLEZA consumer. Exception: {0}", ex.ToString)
        End Try

        ' Cleared whether or not the individual Stop calls succeeded.
        _consumersEnabled = False

        Return True
    End Function

    ''' <summary>
    ''' Forwards KeepAlive to each consumer that exists. Before the first enabled Start all four
    ''' fields are Nothing, so the call does nothing and returns True.
    ''' </summary>
    Public Overrides Function KeepAlive(entityID As Integer) As Boolean
        If Not LiveLinkConfiguration.DorlezaEnabled Then
            Return True
        End If

        Try
            If _consumerPOSControl IsNot Nothing Then
                _consumerPOSControl.KeepAlive()
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred keeping alive the POS Control DORLEZA consumer. Exception: {0}", ex.ToString)
        End Try

        Try
            If _consumerRDSDisplay IsNot Nothing Then
                _consumerRDSDisplay.KeepAlive()
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred keeping alive the RDS Display DORLEZA consumer. Exception: {0}", ex.ToString)
        End Try

        Try
            If _consumerHMETimer IsNot Nothing Then
                _consumerHMETimer.KeepAlive()
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred keeping alive the HME Timer DORLEZA consumer. Exception: {0}", ex.ToString)
        End Try

        Try
            If _consumerQSRTimer IsNot Nothing Then
                _consumerQSRTimer.KeepAlive()
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred keeping alive the QST Timer DORLEZA consumer. Exception: {0}", ex.ToString)
        End Try

        ' Always True, even when consumer calls threw; such failures appear only in the event log.
        Return True
    End Function
End Class
