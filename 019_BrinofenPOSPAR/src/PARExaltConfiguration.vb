Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common

''' <summary>
''' Import configuration for the PAR point-of-sale type. It switches the live transaction
''' listener on and off and keeps imported and skipped counts for status messages.
''' </summary>
Public Class PARExaltConfiguration
    Inherits ImportConfigurationBase


#Region "Declarations"
    Public Event TLDServerStarted(sender As Object, args As EventArgs)
    Public Event TLDServerStopped(sender As Object, args As EventArgs)
    ''' <summary>
    ''' WithEvents means assigning these fields hooks the record handlers at the bottom to the
    ''' new object and unhooks them from the old one.
    ''' </summary>
    Private WithEvents _tldServer As ParTLDServer
    Private WithEvents _tldDayServer As ParTLDDayServer
    Private WithEvents _importFile As ParFile

    Private _tldListen As Boolean
    Private _importDateStart As Date
    ''' <summary>
    ''' Only the per-run imported count is reset when a listener starts. The totals and skipped
    ''' counts change only through the handlers or the property setters.
    ''' </summary>
    Private _importedCount As Integer
    Private _importedTotalCount As Integer
    Private _skippedCount As Integer
    Private _skippedTotalCount As Integer
    ' house keeping for daily servers
    Private _currentDay As Date


#End Region

#Region "Property Assignments"

    Public Shadows Property TLDServer() As ParTLDServer
        Get
            Return _tldServer
        End Get
        Set(value As ParTLDServer)
            _tldServer = value
        End Set
    End Property

    Public Shadows Property TLDDayServer() As ParTLDDayServer
        Get
            Return _tldDayServer
        End Get
        Set(value As ParTLDDayServer)
            _tldDayServer = value
        End Set
    End Property

    Public Shadows Property ImportFile() As ParFile
        Get
            Return _importFile
        End Get
        Set(value As ParFile)
            _importFile = value
        End Set
    End Property

    Public Shadows Property TLDListen() As Boolean
        Get
            Return _tldListen
        End Get
        Set(value As Boolean)
            _tldListen = value
        End Set
    End Property

    Public ReadOnly Property UseTLDServer() As Boolean
        Get
            Return LiveLinkConfiguration.PARTLDUseServer
        End Get
    End Property

    Public Shadows Property ImportDateStart() As Date
        Get
            Return _importDateStart
        End Get
        Set(value As Date)
            _importDateStart = value
        End Set
    End Property

    Public Shadows Property ImportedCount() As Integer
        Get
            Return _importedCount
        End Get
        Set(value As Integer)
            _importedCount = value
        End Set
    End Property

    Public Shadows Property ImportedTotalCount() As Integer
        Get
            Return _importedTotalCount
        End Get
        Set(value As Integer)
            _importedTotalCount = value
        End Set
    End Property

    Public Shadows Property SkippedCount() As Integer
        Get
            Return _skippedCount
        End Get
        Set(value As Integer)
            _skippedCount = value
        End Set
    End Property

    Public Shadows Property SkippedTotalCount() As Integer
        Get
            Return _skippedTotalCount
        End Get
        Set(value As Integer)
            _skippedTotalCount = value
        End Set
    End Property

    Public Shadows Property CurrentDay() As Date
        Get
            Return _currentDay
        End Get
        Set(value As Date)
            ' Only the date part is stored, so a value at 14:30 is kept as midnight of that
            ' day.
            _currentDay = value.Date

        End Set
    End Property

#End Region

    ''' <summary>
    ''' These flags and the poll interval are read from configuration once, here. UseTLDServer
    ''' and the checks in Start and Stop read configuration on every call.
    ''' </summary>
    Public Sub New()
        _importType = LiveLinkImportType.PARExalt4

        _enabled = LiveLinkConfiguration.PAREnabled
        _gatewayEnabled = LiveLinkConfiguration.PARGatewayEnabled
        _pollInterval = LiveLinkConfiguration.PARPollInterval
        _currentDay = Date.Now.Date
        _tldListen = LiveLinkConfiguration.PARTLDListen

    End Sub


    ''' <summary>
    ''' Returns True only when the listener toggle was called. It still returns True when
    ''' entityID is not positive and no server was created.
    ''' </summary>
    Public Overrides Function Start(entityID As Integer, sessionKey As String, identity As String) As Boolean

        If _enabled Then
            If LiveLinkConfiguration.PARTLDUseServer Then
                If _tldListen Then
                    ' This check keeps a second Start from creating another server while one
                    ' is already capturing.
                    If _tldServer Is Nothing Then
                        ToggleTLDListener(_tldListen, entityID)
                        Return True
                    End If
                End If
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Always returns True. Clearing _tldListen sends the toggle down the shutdown path. Start
    ''' then does nothing until TLDListen is set again.
    ''' </summary>
    Public Overrides Function [Stop](entityID As Integer) As Boolean

        If _enabled Then
            If LiveLinkConfiguration.PARTLDUseServer Then
                If _tldServer IsNot Nothing Then
                    _tldListen = False
                    ToggleTLDListener(_tldListen, entityID)

                End If
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Shuts off listeners and stops server if running
    ''' </summary>
    Public Sub ToggleTLDListener(ByVal entityID As Integer)
        If _enabled Then
            ' This overload applies the current TLDListen value, so set TLDListen before
            ' calling it.
            If LiveLinkConfiguration.PARTLDUseServer Then ToggleTLDListener(_tldListen, entityID)
        End If
    End Sub

    ''' <summary>
    ''' Init the replace tld event listener object
    ''' </summary>
    Private Sub ToggleTLDListener(ByVal Listen As Boolean, ByVal entityID As Integer)
        If Listen Then
            ' With entityID zero or less nothing happens and no event is raised.
            If entityID > 0 Then
                Me._importedCount = 0

                ' The field is assigned before StartCapture so that records imported during
                ' capture already reach the counting handlers.
                _tldServer = New ParTLDServer(LiveLinkConfiguration.POSType, entityID, LiveLinkConfiguration.ConnectionString, LiveLinkConfiguration.DontProcessBefore)
                _tldServer.StartCapture(
                                        LiveLinkConfiguration.PARTimeToLive,
                                        LiveLinkConfiguration.PARAutoRecoverAtClose,
                                        LiveLinkConfiguration.PARAutoRecoverDelay,
                                        LiveLinkConfiguration.PARRecoverOnEventError,
                                        LiveLinkConfiguration.PARRecoverOnStatusError,
                                        LiveLinkConfiguration.PARRecoverOnDataError,
                                        LiveLinkConfiguration.PARRecoveryMinimumInterval,
                                        LiveLinkConfiguration.PARDaysToRecoverOnStartUp,
                                        LiveLinkConfiguration.PARDaysToRecoverOnError,
                                        LiveLinkConfiguration.PARRecoveryMaxRunTime,
                                        LiveLinkConfiguration.PARCacheTransactions,
                                        LiveLinkConfiguration.PARClearTransactionCache,
                                        LiveLinkConfiguration.PARClearCacheWhileRecovering,
                                        LiveLinkConfiguration.PARCacheClearFrequency,
                                        LiveLinkConfiguration.PARCacheClearDelayOnClose,
                                        LiveLinkConfiguration.PARLockTimeout,
                                        LiveLinkConfiguration.PARTLDServerLogLevel,
                                        LiveLinkConfiguration.PARLogLevel)

                RaiseEvent TLDServerStarted(Me, New EventArgs)
            End If
        Else
            If _tldServer IsNot Nothing Then
                ' End the capture before clearing the field. Setting the field to Nothing also
                ' detaches its record handlers.
                _tldServer.EndCapture()
                _tldServer = Nothing
            End If

            ' Stopped is raised even when no server was running.
            RaiseEvent TLDServerStopped(Me, New EventArgs)

        End If

    End Sub

    ''' <summary>
    ''' One handler serves the live, daily and file sources, so their counts are added together.
    ''' </summary>
    Private Sub TLDImport_Imported() Handles _tldServer.RecordImported, _tldDayServer.RecordImported, _importFile.RecordImported
        _importedCount += 1
        _importedTotalCount += 1

        SetStatusMessage($"Importing record {_importedTotalCount}")

    End Sub

    Private Sub TLDImport_RecordSkipped() Handles _tldServer.RecordSkipped, _tldDayServer.RecordSkipped, _importFile.RecordSkipped
        _skippedCount += 1
        _skippedTotalCount += 1

        ' The status text shows the skipped total, using the same wording as for imports.
        SetStatusMessage($"Importing record {_skippedTotalCount}")

    End Sub

End Class
