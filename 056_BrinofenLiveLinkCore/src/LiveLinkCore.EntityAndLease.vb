' Persists the store (entity) id for the configured POS type, reads back a register id, and
' manages the session lease negotiated with the LiveLink web service. GetLease builds a challenge
' with CreateChallenge, sends it with RequestLease, and accepts the reply only when the key it
' carries matches a ChallengeResponse computed over that same challenge. On success it stores the
' session keys, applies any flow settings the server sends and starts _timerSessionLease. When
' that timer elapses, SessionLease calls ExpireLease, which clears the keys and sets
' _leaseExpired, so the next GetLease call negotiates again. sqlSelectTopNonSyncedHeaders builds
' the POS-specific query that picks the next unsynced header rows to send.
#Region " Imports "
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common.LiveLinkConfiguration
Imports Brinofen.POS.Common
Imports MxClient.Services
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Runtime.Remoting.Messaging
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports Microsoft
Imports Brinofen.POS.Common.eRetailer
Imports Brinofen.Services.BaseSystem.Polling
Imports MxClient.BusinessObjects

#End Region

Partial Public Class LiveLinkCore
    Implements ILiveLinkCore

#Region " Member Variables "

#End Region

#Region " Class Properties "

#End Region

#Region " Get Methods "

    ''' <summary>
    ''' Returns -1 when the POS type builds no query, when the query fails or does not return
    ''' exactly one row, or when any exception is thrown. Only QUICKEN builds a query here, so every
    ''' other type gets -1.
    ''' </summary>
    Public Shared Function GetRegisterId() As Long
        Dim ds As DataSet
        Dim ValueOK As Boolean


        Dim bUseODBCDBConnection As Boolean = Brinofen.POS.Common.LiveLinkConfiguration.Use_ODBC_DB_Connect
        Dim sODBCDBConnStr As String = Brinofen.POS.Common.LiveLinkConfiguration.ODBC_DB_Connect

        Dim pos As String = Brinofen.POS.Common.LiveLinkConfiguration.POSType
        Dim sSQL As String = String.Empty
        Dim sError As String = String.Empty
        Dim registerId As Long = -1
        Try
            ' The POS type is upper-cased and trimmed before matching, so " quicken " still
            ' selects the QUICKEN query.
            Select Case pos.ToUpper.Trim
                Case "ALOHA",
                    "CRATOS",
                    "PARINFUSION",
                    "PARJOURNAL",
                    "PAN7700", "ICG", "MICROSOFTRMS", "SIGNATURE", "PAREXALT4", "PCAMERICA", "PIXELPOINT", "COMPRIS", "SILVERWARE", "NEWPOS",
                    "IPOS",
                "UNIWELL", "MICROS",
                "PROTOUCH"
                    'Nothing to do
                    ' They don't use register information Or It's obtained from the POS ini file.
                Case "QUICKEN"
                    ' Takes Serial_Number from the newest sales row, meaning the one with the
                    ' highest SalesMainId.
                    sSQL = "SELECT Top 1 Serial_Number As RegisterId From tbSalesMain Order by SalesMainId DESC"
            End Select

            ' The ODBC flag picks which generic helper runs the query; both fill ds and report
            ' failure through their return value and sError.
            If sSQL <> String.Empty Then
                If bUseODBCDBConnection Then
                    ValueOK = RENVATECLocalGeneric_ListAll(sODBCDBConnStr, sSQL, "tbStoreInfo", ds, sError)
                Else
                    ValueOK = RENVATECGeneric_ListAll(sSQL, "tbStoreInfo", ds, sError)
                End If
                If ValueOK AndAlso ds.Tables("tbStoreinfo").Rows.Count = 1 Then
                    ' The value is converted to UInt64, written as hex, then parsed back as a hex
                    ' Long, so 255 becomes "FF" and then 255 again. Sixteen hex digits with the
                    ' top bit set parse as a negative Long. A negative source value makes
                    ' Convert.ToUInt64 throw, and the Catch turns that into -1.
                    registerId = Long.Parse(Convert.ToUInt64(ds.Tables("tbStoreInfo").Rows(0).Item("RegisterId")).ToString("X"), System.Globalization.NumberStyles.HexNumber)
                End If
            End If
        Catch ex As Exception
            registerId = -1
        End Try
        Return registerId
    End Function

#End Region

#Region " Set Methods "

    ''' <summary>
    ''' Stores EntityId in the place that suits the POS type: a one-row tbStoreInfo table,
    ''' custom.tbStoreInfo, the application settings, or a ProTouch ini file. Returns True only when
    ''' the chosen write succeeds.
    ''' </summary>
    Public Shared Function SaveEntityId(ByVal EntityId As Integer) As Boolean

        Dim ValueOK As Boolean

        Dim bUseODBCDBConnection As Boolean = Brinofen.POS.Common.LiveLinkConfiguration.Use_ODBC_DB_Connect
        Dim sODBCDBConnStr As String = Brinofen.POS.Common.LiveLinkConfiguration.ODBC_DB_Connect

        Dim pos As String = Brinofen.POS.Common.LiveLinkConfiguration.POSType
        Dim sSQL As String = String.Empty
        Dim sError As String = String.Empty
        ' Starts as False, so any path that neither returns True nor runs SQL successfully reports
        ' failure.
        SaveEntityId = False
        Try
            ' Unlike GetRegisterId, the type is upper-cased but not trimmed, so a padded value
            ' matches no named case and falls to Case Else.
            Select Case pos.ToUpper
                Case "PARJOURNAL",
                    "PAN7700",
                    "CRATOS",
                    "ALOHA",
                    "SIGNATURE",
                    "PARINFUSION",
                    "MICROS9700",
                    "PCAMERICA",
                    "PIXELPOINT",
                    "COMPRIS",
                    "INTOUCH",
                    "PAREXALT4",
                    "SILVERWARE",
                    "OCTANE",
                    "ICG",
                    "MICROSOFTRMS",
                    "NEWPOS",
                    "IPOS",
                "UNIWELL"
                    'Doesn't need to do anything with the register_id
                    sSQL = "IF NOT EXISTS (SELECT * FROM tbStoreInfo) "
                    ' This upsert keeps tbStoreInfo to a single row. An empty table gets one row
                    ' with RegisterId 0; otherwise StoreId is overwritten on every existing row
                    ' and RegisterId is left as it is.
                    sSQL += "INSERT INTO tbStoreInfo (StoreId, RegisterId) VALUES (" + CStr(EntityId) + ", 0) "
                    sSQL += "ELSE "
                    sSQL += "UPDATE tbStoreinfo SET StoreId = " + CStr(EntityId) + " "
                Case "MICROS"
                    'The MICROS adaptor is very generic as the store ID can be part of a single field composed of multiple fields in multiple ways, up to 100 chars length!
                    'Note: the custom database has only one store Id field
                    sSQL = "IF NOT EXISTS (SELECT * FROM custom.tbStoreInfo) "
                    ' The custom table has only a StoreId column, so no RegisterId is written
                    ' here.
                    sSQL += "INSERT INTO custom.tbStoreInfo (StoreId) VALUES (" + CStr(EntityId) + ") "
                    sSQL += "ELSE "
                    sSQL += "UPDATE custom.tbStoreinfo SET StoreId = " + CStr(EntityId) + " "
                Case "QUICKEN"
                    ' QUICKEN keeps the id in the application settings rather than the database,
                    ' and Save persists it at once.
                    Brinofen.POS.Common.LiveLinkConfiguration.StoreID = EntityId
                    Brinofen.Configuration.MxAppSettingsBase.Save()
                    Return True
                Case "PROTOUCH"
                    Dim IniFileName As String = Brinofen.POS.Common.LiveLinkConfiguration.ProTouchIniFile

                    If IniFileName = "" Then
                        ' Used only when no ProTouch ini path is configured.
                        IniFileName = "C:\touchtec\bin\TMacroX.ini"
                    End If

                    Dim i As New IniFile(IniFileName)
                    i.WriteInteger("ObleTia", "EntityId", EntityId)

                    ' The value is read back after writing. If it does not match, sSQL is still
                    ' empty, the SQL step is skipped, and the method returns False.
                    If i.GetInteger("ObleTia", "EntityId", CStr("-1")) = EntityId Then
                        Return True
                    End If

                Case Else
                    ' With an ODBC connection, unlisted POS types store the id in settings the
                    ' same way QUICKEN does; otherwise they use the tbStoreInfo upsert.
                    If bUseODBCDBConnection Then
                        Brinofen.POS.Common.LiveLinkConfiguration.StoreID = EntityId
                        Brinofen.Configuration.MxAppSettingsBase.Save()
                        Return True
                    Else
                        sSQL = "IF NOT EXISTS (SELECT * FROM tbStoreInfo) "
                        sSQL += "INSERT INTO tbStoreInfo (StoreId, RegisterId) VALUES (" + CStr(EntityId) + ", 0) "
                        sSQL += "ELSE "
                        sSQL += "UPDATE tbStoreinfo SET StoreId = " + CStr(EntityId) + " "
                    End If
            End Select
            ' Only branches that built SQL reach this step; the settings and ini branches have
            ' already returned.
            If sSQL <> String.Empty Then
                If bUseODBCDBConnection Then
                    ValueOK = RENVATECLocalGeneric_Execute(sODBCDBConnStr, sSQL, sError)
                Else
                    ValueOK = RENVATECGeneric_Execute(sSQL, sError)
                End If
                If ValueOK Then
                    SaveEntityId = True
                Else
                    ' The failed SQL text is logged together with the error so the failing
                    ' statement can be seen.
                    LogEvent("Unable to save store number" & vbCrLf & "Error: " & sError & vbCrLf & "SQL: " & sSQL, EventLogEntryType.Error)
                End If
            End If
        Catch ex As Exception
            ' Exceptions give False without writing to the event log.
            SaveEntityId = False
        End Try
    End Function

#End Region


    ''' <summary>
    ''' Expiring first makes _leaseExpired true, so the next GetLease call requests a fresh lease
    ''' rather than keeping the current keys.
    ''' </summary>
    Public Sub SendSystemInfo() Implements ILiveLinkCore.SendSystemInfo
        ExpireLease()
        ProcessAwake(True)
    End Sub


#Region " Run App methods "

    Public Function RecreateLiveLinkID() As Boolean Implements ILiveLinkCore.RecreateLiveLinkID
        ' The current _liveLinkID field is passed to RecreateUniqueMachineId, and its Boolean
        ' result is returned as is.
        Return RecreateUniqueMachineId(_liveLinkID)
    End Function

    Public Sub RefreshEntityID() Implements ILiveLinkCore.RefreshEntityID
        ' The cached name is cleared along with the new id, so a name that belonged to the
        ' previous entity is not kept.
        _entityID = GetEntityId()
        _entityName = String.Empty
    End Sub

    Public Sub RefreshConfiguration() Implements ILiveLinkCore.RefreshConfiguration
        Brinofen.Configuration.MxAppSettingsBase.Refresh()
    End Sub

    ''' <summary>
    ''' Builds the challenge as ChallengeResponse over a fresh GUID, then the UTC time as 14 digits
    ''' (yyyyMMddHHmmss, 24-hour), then the flow index as three digits. The index is always 0, so
    ''' the suffix is always "000". Because of the GUID, two calls never return the same challenge.
    ''' </summary>
    Public Function CreateChallenge() As String
        Dim clientCode As String = LiveLinkConfiguration.ClientCode
        Dim securityCode As String = LiveLinkConfiguration.SecurityCode
        Dim iFlowIndex As Int32 = 0
        Dim utcTime As String = Strings.Format(DateTime.UtcNow, "yyyyMMddHHmmss")

        CreateChallenge = Polling.ChallengeResponse(Guid.NewGuid().ToString(), clientCode, securityCode) & utcTime & Strings.Format(iFlowIndex, "000")

    End Function

    ''' <summary>
    ''' Clears both keys together with setting the flag, so HasConditionalLease is False and no
    ''' stale key survives until the next negotiation.
    ''' </summary>
    Public Sub ExpireLease() Implements ILiveLinkCore.ExpireLease
        _leaseExpired = True
        _sessionKey = String.Empty
        _conditionalSessionKey = String.Empty
    End Sub

    ''' <summary>
    ''' True only in the state GetLease leaves after a NotRegistered reply: a lease that is not
    ''' expired, no full session key, but a conditional key. Non-short-circuit And evaluates all
    ''' three tests, which has no side effects here.
    ''' </summary>
    Private Function HasConditionalLease() As Boolean
        If _leaseExpired = False And _
            _sessionKey = String.Empty And _
            Not _conditionalSessionKey = String.Empty Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Elapsed handlers run on a pool thread, so the culture is set on that thread before the lease
    ''' is expired.
    ''' </summary>
    Private Sub SessionLease(sender As Object, e As Timers.ElapsedEventArgs) Handles _timerSessionLease.Elapsed
        Threading.Thread.CurrentThread.CurrentCulture = RENVATEC.Utilities.General.CreateCulture("en-AU")
        Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-AU", False)
        ExpireLease()
    End Sub


    ''' <summary>
    ''' Negotiates a new lease only when the current one is expired; a valid lease is left alone.
    ''' Either way, the current id and key are broadcast at the end. Without a LiveLink id, no
    ''' request is made.
    ''' </summary>
    Public Sub GetLease(Optional siteNotConfiguredBackOff As Boolean = True) Implements ILiveLinkCore.GetLease
        Dim webservice As New LiveLinkWebService

        Dim liveLinkResponse As LiveLinkResponse
        Dim sessionService As Services.BaseSystem.Polling.SessionServiceType
        Dim parsedSessionKey As String
        Dim expectedFormerSessionKey As String
        Dim leaseObtained As Boolean = False

        If _liveLinkID <> String.Empty Then
            webservice.Url = LiveLinkConfiguration.WebService_URL
            LoadProxy(webservice)

            If _leaseExpired = True Then
                Try
                    ' The challenge is kept so the server's reply can be checked against a
                    ' ChallengeResponse computed over it.
                    expectedFormerSessionKey = CreateChallenge()

                    LogStatus("", "Acquiring lease")
                    liveLinkResponse = webservice.RequestLease(_liveLinkID, expectedFormerSessionKey, Application.ProductVersion)
                    ' Both OK and NotRegistered carry a key to check. Any other code expires the
                    ' lease and passes the reply to ProcessResponse.
                    If liveLinkResponse.ResponseCode = POS.Common.eRetailer.LiveLinkResponseCode.OK Or liveLinkResponse.ResponseCode = POS.Common.eRetailer.LiveLinkResponseCode.NotRegistered Then
                        Dim clientcode As String = LiveLinkConfiguration.ClientCode
                        Dim securitycode As String = LiveLinkConfiguration.SecurityCode
                        ' A result of 0 is treated as success; any other value is logged as an
                        ' invalid response code.
                        Dim res As Int32 = Polling.ParseKey(liveLinkResponse.ResponseString, True, parsedSessionKey, sessionService)

                        If res = 0 Then
                            Dim challengeResp As String = Polling.ChallengeResponse(expectedFormerSessionKey, clientcode, securitycode)

                            ' The reply is accepted only if it is for the LiveLink service and its
                            ' key equals ChallengeResponse(challenge). This proves the server used
                            ' the same client and security codes.
                            If sessionService = Services.BaseSystem.Polling.SessionServiceType.LiveLink And _
                                parsedSessionKey = challengeResp Then
                                Dim flowIndex As Int32 = 0

                                ' The conditional key is ChallengeResponse over the server's
                                ' response string plus "000". A NotRegistered reply stops at this
                                ' key, which is the state HasConditionalLease detects.
                                _conditionalSessionKey = Polling.ChallengeResponse(liveLinkResponse.ResponseString, clientcode, securitycode) & Format(flowIndex, "000")
                                ' Only OK promotes the conditional key to the full session key and
                                ' enables pinging. NotRegistered may back off instead, depending
                                ' on siteNotConfiguredBackOff.
                                If liveLinkResponse.ResponseCode = POS.Common.eRetailer.LiveLinkResponseCode.OK Then
                                    _sessionKey = _conditionalSessionKey
                                    PingEnabled = True
                                    With liveLinkResponse
                                        Dim flowChanged As Boolean = False
                                        Dim awakeChanged As Boolean = False

                                        ' ResponseFlow slots 0 to 5 hold, in order: transactions
                                        ' per batch, iterations, max records, send interval, awake
                                        ' interval and awake verbose count. A value of zero or
                                        ' less keeps the current setting; only a positive,
                                        ' different value replaces it.
                                        If .ResponseFlow(0) > 0 And .ResponseFlow(0) <> _flowTxInBatch Then
                                            _flowTxInBatch = .ResponseFlow(0)
                                            flowChanged = True
                                        End If
                                        If .ResponseFlow(1) > 0 And .ResponseFlow(1) <> _flowIterations Then
                                            _flowIterations = .ResponseFlow(1)
                                            flowChanged = True
                                        End If
                                        If .ResponseFlow(2) > 0 And .ResponseFlow(2) <> _flowMaxRecords Then
                                            _flowMaxRecords = .ResponseFlow(2)
                                            flowChanged = True
                                        End If
                                        If .ResponseFlow(3) > 0 And .ResponseFlow(3) <> _flowInterval Then
                                            _flowInterval = .ResponseFlow(3)
                                            flowChanged = True
                                        End If
                                        If flowChanged = True Then
                                            LogStatus("", "Flow adjusted: " & _flowIterations.ToString & " batches of " & _flowTxInBatch.ToString & " (Max records: " & _flowMaxRecords & ")")
                                            LogStatus("", "Flow adjusted: Send interval - " & _flowInterval.ToString & " minute(s)")
                                        End If
                                        If .ResponseFlow(4) > 0 And .ResponseFlow(4) <> _awakeInterval Then
                                            _awakeInterval = .ResponseFlow(4)
                                            awakeChanged = True
                                        End If
                                        If .ResponseFlow(5) > 0 And .ResponseFlow(5) <> _awakeCounterVerbose Then
                                            _awakeCounterVerbose = .ResponseFlow(5)
                                            awakeChanged = True
                                        End If

                                        ' Only changes to the awake settings raise
                                        ' FlowChangedEvent; send-flow changes are just logged.
                                        If awakeChanged = True Then
                                            LogStatus("", "Awake Flow adjusted: Send interval - " & _awakeInterval.ToString & " minute(s)")
                                            LogStatus("", "Awake Flow adjusted: Verbose iterations - " & _awakeCounterVerbose.ToString)
                                            RaiseEvent FlowChangedEvent(Me, New EventArgs())
                                        End If
                                    End With
                                Else
                                    If siteNotConfiguredBackOff Then BackOffCommunications(True)
                                End If

                                ' ResponseNumber is clamped to 1..60 (0 becomes 1, 90 becomes 60)
                                ' and multiplied by _timerPollInterval, then 30 seconds are taken
                                ' off. The timer is stopped before the new interval is set.
                                Me._timerSessionLease.Stop()
                                ' Set the lease timer for the new lease.  Contract defines that intervals
                                ' are in multiples of 1 minute.  A cap is applied that controls at 60 minutes
                                ' or less.
                                Me._timerSessionLease.Interval = Math.Max(1, Math.Min(60, liveLinkResponse.ResponseNumber)) * Me._timerPollInterval - 30000 ' milliseconds.
                                '30000 milliseconds less than LiveLink lease requirements to allow for local processing time and also to fall within billing range of LiveLink server.
                                Me._leaseExpired = False
                                ' This is set for NotRegistered too, so the generic back-off after
                                ' the If is skipped; that case backs off only through
                                ' siteNotConfiguredBackOff.
                                leaseObtained = True
                                ' Records whether the server reported a message waiting for this
                                ' client.
                                _messageWaiting = liveLinkResponse.ResponseMessageWaiting
                                _timerSessionLease.Start()
                                ' The SignalR side gets the proxy and current SessionKey each time
                                ' a lease is accepted.
                                SetSignalRProxy(Proxy)
                                SetSignalRLease(SessionKey)
                                LogStatus("", "Lease acquired")
                            Else
                                ExpireLease()
                                PingEnabled = False
                                LogStatus("", "Lease acquisition failed - negotiation failed")
                            End If
                        Else
                            ExpireLease()
                            PingEnabled = False
                            LogStatus("", "Lease acquisition failed - invalid response (code " & res & ")")
                        End If
                    Else
                        ExpireLease()
                        PingEnabled = False
                        ProcessResponse(liveLinkResponse, False)
                    End If
                    ' Covers every failed outcome that did not throw: a bad code, an unparsable
                    ' key, or a failed challenge check.
                    If Not leaseObtained Then
                        LogStatus("", "Lease not obtained")
                        BackOffCommunications(False)
                    End If
                Catch exw As WebException
                    LogStatus("Error", exw.Message)
                    ' Network errors back off like a refused lease. Other exceptions are only
                    ' logged, with no back-off.
                    BackOffCommunications(False)
                Catch ex As Exception
                    LogEvent(String.Format("Error occurred while obtaining lease{0}Error: {1}", vbCrLf, ex))
                    LogStatus("", "Error occurred while obtaining lease.")
                End Try
            End If
            ' Runs even when no negotiation happened because the lease was still valid, so
            ' listeners receive the current key on every call.
            BroadcastLease(LiveLinkID, SessionKey)

        Else
            ExpireLease()
            LogStatus("Error", "Unable to determine LiveLink's unique id.")
        End If

    End Sub

#End Region

#Region " Send handling methods "

    ''' <summary>
    ''' Returns a query for the next unsynced header rows: RecordType 'H' for sales and 'T' for
    ''' attendance in the general case, and Sequence_Number 1 for QUICKEN sales. TxInBatch limits
    ''' the row count through Top, except for PIXELPOINT.
    ''' </summary>
    Public Shared Function sqlSelectTopNonSyncedHeaders(ByVal sPosType As String, ByVal TxInBatch As Integer, Optional ByVal DataType As DataType = DataType.SalesData) As String
        Dim sqlSelectRecords As String
        Dim sSelectFields As String = GettbSalesMainFields(sPosType)
        Select Case DataType
            Case DataType.SalesData
                Select Case sPosType.ToUpper
                    Case "QUICKEN"
                        sqlSelectRecords = "Select Top " & TxInBatch.ToString & " " & sSelectFields & " from tbSalesMain Where (Sequence_Number=1) and (Synced=0) Order By Date_Time, SalesMainID "
                    Case "PARJOURNAL", "PAREXALT4", "ICG", "MICROSOFTRMS", "IPOS"
                        ' These types order by PollDate converted to DATETIME, then
                        ' TransactionVersion, so earlier polls and earlier versions of a
                        ' transaction are sent first.
                        sqlSelectRecords = "Select Top " & TxInBatch.ToString & " " & sSelectFields & " from tbSalesMain Where (RecordType ='H') and (Synced=0) Order By CONVERT(DATETIME,PollDate), TransactionVersion, SalesMainID "
                    Case "PIXELPOINT"
                        ' PIXELPOINT uses "Select First" for a single row. For any other batch
                        ' size it has no row limit and returns every unsynced header.
                        If TxInBatch = 1 Then
                            sqlSelectRecords = "Select First " & sSelectFields & " from tbSalesMain Where (RecordType ='H') and (Synced=0) Order By SalesMainID "
                        Else
                            sqlSelectRecords = "Select " & sSelectFields & " from tbSalesMain Where (RecordType ='H') and (Synced=0) Order By SalesMainID "
                        End If
                    Case Else
                        sqlSelectRecords = "Select Top " & TxInBatch.ToString & " " & sSelectFields & " from tbSalesMain Where (RecordType ='H') and (Synced=0) Order By SalesMainID "
                End Select
            Case DataType.AttendanceData
                Select Case sPosType.ToUpper
                    Case "QUICKEN"
                        sqlSelectRecords = "Select Top " & TxInBatch.ToString & " " & sSelectFields & " from tbSalesMain Where (Sequence_Number=1) and (Sequence_Number=0) "
                    Case "PIXELPOINT"
                        If TxInBatch = 1 Then
                            sqlSelectRecords = "Select First " & sSelectFields & " from tbSalesMain Where (RecordType ='T') and (Synced=0) Order By SalesMainID "
                        Else
                            sqlSelectRecords = "Select " & sSelectFields & " from tbSalesMain Where (RecordType ='T') and (Synced=0) Order By SalesMainID "
                        End If
                    Case Else
                        sqlSelectRecords = "Select Top " & TxInBatch.ToString & " " & sSelectFields & " from tbSalesMain Where (RecordType ='T') and (Synced=0) Order By SalesMainID "
                End Select
        End Select

        Return sqlSelectRecords
    End Function

#End Region

End Class
