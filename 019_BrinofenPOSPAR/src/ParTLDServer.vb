' Bridges a TLDSERVLib capture server to an IPar importer: live data packets are passed straight
' to the importer, and recovery events replay the stored records of a whole day into it.
' StartCapture must run first; it starts the importer, creates the capture server, stores the
' settings and asks for recovery of recent days. An outside caller then calls CheckStatus from
' time to time, and each call either checks open days for recovery or, when the POS is closed,
' decides whether to clear the importer's cache. Each day's state is kept in a DayRecoveryStatus
' held in recoveryDetails. That state is read and written only while holding a named system mutex
' whose name is built from the day's key.
Imports System.Text
Imports Brinofen.LiveLink.Interface

Public Class ParTLDServer
	''' <summary>
	''' Raised again from the importer's own RecordImported event, so callers can count records
	''' without holding a reference to the importer.
	''' </summary>
	Public Event RecordImported()
	Public Event RecordSkipped()

	''' <summary>
	''' Created in StartCapture and set to Nothing in EndCapture, so any member that reads it is
	''' only valid between those two calls.
	''' </summary>
	Private WithEvents TLDServer As TLDSERVLib.PARTld
	''' <summary>
	''' Chosen in the constructor from the POS type; it takes live packets, recovered packets and
	''' cache-clear requests.
	''' </summary>
	Private WithEvents par As IPar

	''' <summary>
	''' Set True only after StartCapture has finished its setup, and False in EndCapture;
	''' RecoveryIndication checks it before each record so a stop halts a replay that is running.
	''' </summary>
	Private Started As Boolean = False

	''' <summary>
	''' Compared by calendar date only, through RoundDate; days before it are neither recovered nor
	''' imported.
	''' </summary>
	Private DontProcessBeforeDate As DateTime
	Private entityId As Integer
	Private connectionString As String

	''' <summary>
	''' These three flags decide whether error events, a sequence bit in a day's status, or failed
	''' packet imports may start a recovery.
	''' </summary>
	Private recoverOnEventError As Boolean
	Private recoverOnStatusError As Boolean
	Private recoverOnDataError As Boolean

	''' <summary>
	''' recoveryMinimumInterval and recoveryMaxRunTime are minutes, daysToRecover values are day
	''' counts, cacheClearFrequency is days and cacheClearDelayOnClose is minutes, going by how each
	''' is used.
	''' </summary>
	Private recoveryMinimumInterval As Integer
	Private daysToRecoverOnStartUp As Integer
	Private daysToRecoverOnError As Integer
	Private recoveryMaxRunTime As Integer
	Private cacheTransactions As Boolean
	Private clearTransactionCache As Boolean
	Private clearCacheWhileRecovering As Boolean
	Private cacheClearFrequency As Integer
	Private cacheClearDelayOnClose As Integer

	''' <summary>
	''' Stays at 0 until SetLogLevel accepts 1, 2 or 4; at 0 LogLevelEvent writes nothing.
	''' </summary>
	Private mxLogLevel As LogLevel

	''' <summary>
	''' Built from a number of minutes in StartCapture; it is the most time a lock call waits for a
	''' mutex that another holder already owns.
	''' </summary>
	Private lockTimeout As TimeSpan

	''' <summary>
	''' Set when StartCapture runs; CheckClearCache allows no clear until cacheClearFrequency days
	''' have passed since then.
	''' </summary>
	Private importStartTime As DateTime
	Private lastStatusCheck As DateTime
	''' <summary>
	''' Used only by RecoverPreviousDays as its throttle; it starts at DateTime.MinValue, so the
	''' first call always passes.
	''' </summary>
	Private lastRecovery As DateTime
	''' <summary>
	''' Set True after each open-day check and False when a closed check sees it True; this lets
	''' CheckClearCache find the moment of change from open to closed.
	''' </summary>
	Private posOpenOnLastStatus As Boolean = False
	''' <summary>
	''' Stamped at the first closed check after an open one; it is the base for the close delay.
	''' </summary>
	Private posClosingTime As DateTime
	''' <summary>
	''' Starts True in StartCapture, so no clear happens until a close has been seen; it is set
	''' False at that close and True again after ClearCache.
	''' </summary>
	Private cacheCleared As Boolean
	''' <summary>
	''' Hold the mutex most recently taken by the status and recovery lock calls, and the release
	''' calls act on them; because each lock call overwrites its field, only one lock of each kind
	''' can be held at a time.
	''' </summary>
	Private statusMutex As Threading.Mutex
	Private recoveryMutex As Threading.Mutex
	''' <summary>
	''' Maps the string from CreateDayKey to a DayRecoveryStatus; entries are added by SetDayStatus
	''' and are never removed.
	''' </summary>
	Private recoveryDetails As Hashtable

	''' <summary>
	''' Recovery bookkeeping for one day, identified by busDay, redDay and tldDay. A recovery moves
	''' through three states: triggered (a request was sent), recovering (records are being
	''' replayed) and then finished, which stamps recoveringEnd.
	''' </summary>
	Private Class DayRecoveryStatus
		Public busDay As DateTime
		Public redDay As Integer
		Public tldDay As Integer
		''' <summary>
		''' Set when a recovered packet fails to import; CheckDayRecovery reads it, and
		''' SetRecoveryTriggered clears it.
		''' </summary>
		Public dataError As Boolean
		Public recovering As Boolean
		Public recoveringStart As DateTime
		Public recoveringEnd As DateTime
		''' <summary>
		''' Set between sending a recovery request and the server reporting it; while True,
		''' RecoveryDue refuses another request.
		''' </summary>
		Public recoveryTriggered As Boolean
		Public recoveryTriggeredTime As DateTime

		Public Sub New(ByVal busDay As DateTime, ByVal redDay As Integer, ByVal tldDay As Integer)
			Me.busDay = busDay
			Me.redDay = redDay
			Me.tldDay = tldDay
			Me.dataError = False
			Me.recovering = False
			' Nothing for a DateTime is DateTime.MinValue, so a fresh status has an end time long
			' past and its first recovery is always due.
			Me.recoveringStart = Nothing
			Me.recoveringEnd = Nothing
		End Sub

		''' <summary>
		''' Decides whether a new recovery request may be sent. If a replay is running, the answer
		''' is True only once it has run longer than recoveryMaxRunTime minutes. If nothing was
		''' triggered, the answer is True once recoveryMinimumInterval minutes have passed since the
		''' last replay ended. For example, with an interval of 30 and a replay that ended at 10:00,
		''' a check at 10:20 gives False and a check at 10:31 gives True. If a request is already
		''' triggered, the answer is always False.
		''' </summary>
		Public Function RecoveryDue(ByVal recoveryMinimumInterval As Integer, ByVal recoveryMaxRunTime As Integer) As Boolean
			If Me.recovering Then
				Common.modLiveLink.LogEvent(EventLogEntryType.Information, "Currently recovering for BUSDay:[{0:yyyy-MMM-dd HH:mm:ss}] at:[{1:yyyy-MMM-dd HH:mm:ss}]. Not running another recovery", _
											 Me.busDay, Me.recoveryTriggeredTime)
				' A replay that has run too long counts as stuck, so a fresh request is allowed.
				If Me.recoveringStart.AddMinutes(recoveryMaxRunTime) < DateTime.Now Then
					Common.modLiveLink.LogEvent(EventLogEntryType.Information, "Recovery exceeds maximum run time of ({0}) minutes", recoveryMaxRunTime)
					Return True
				End If

			ElseIf Not Me.recoveryTriggered Then
				If Me.recoveringEnd.AddMinutes(recoveryMinimumInterval) < DateTime.Now Then
					Return True
				End If

				Common.modLiveLink.LogEvent(EventLogEntryType.Information, "Recovery for BUSDay:[{0:yyyy-MMM-dd HH:mm:ss}] was last finished at:[{1:yyyy-MMM-dd HH:mm:ss}]. Too soon to run again.", _
											 Me.busDay, Me.recoveringEnd)
			Else
				Common.modLiveLink.LogEvent(EventLogEntryType.Information, "Recovery has already been triggered for BUSDay:[{0:yyyy-MMM-dd HH:mm:ss}] at:[{1:yyyy-MMM-dd HH:mm:ss}]. Not running another recovery", _
											 Me.busDay, Me.recoveryTriggeredTime)
			End If

			' The running case also reaches this line while the replay is still inside its maximum
			' run time.
			Return False
		End Function

		''' <summary>
		''' Records that a request was sent. It clears dataError so the same failure does not
		''' trigger again after the replay.
		''' </summary>
		Public Sub SetRecoveryTriggered()
			Me.recoveryTriggered = True
			Me.recoveryTriggeredTime = DateTime.Now
			Me.dataError = False
		End Sub

		''' <summary>
		''' Called with True when a recovery indication arrives and with False when its replay ends.
		''' Either call ends the triggered state, and the False call stamps the end time that the
		''' minimum interval is measured from.
		''' </summary>
		Public Sub SetRecovering(ByVal recovering As Boolean)
			Me.recovering = recovering
			Me.recoveryTriggered = False

			If recovering Then
				Me.recoveringStart = DateTime.Now
			Else
				Me.recoveringEnd = DateTime.Now
			End If
		End Sub
	End Class

	''' <summary>
	''' Values are compared with &gt;= in LogLevelEvent, so each level also includes the lower ones;
	''' for example, a setting of 2 passes Errors and Warnings but not Info.
	''' </summary>
	Private Enum LogLevel
		Errors = 1
		Warnings = 2
		Info = 4
	End Enum

	''' <summary>
	''' Picks the importer from posType without regard to case, so "parexalt4" also gives ParExalt4
	''' and any other value gives ParImport. A Nothing date means no cut-off. Exceptions are logged
	''' and swallowed, so a failure can leave the object only partly set up.
	''' </summary>
	Public Sub New(ByVal posType As String, ByVal entityId As Integer, ByVal ConnectionString As String, Optional ByVal DontProcessBeforeDate As String = Nothing)
		Try
			Me.entityId = entityId
			Me.connectionString = ConnectionString

			Select Case posType.ToUpper
				Case "PAREXALT4"
					Me.par = New ParExalt4(entityId, ConnectionString)
				Case Else
					Me.par = New ParImport(ConnectionString)
			End Select

			If DontProcessBeforeDate Is Nothing Then
				Me.DontProcessBeforeDate = CDate(DateTime.MinValue.Date)
			Else
				' The string parameter is converted to DateTime by VB's implicit conversion, using
				' the current culture.
				Me.DontProcessBeforeDate = DontProcessBeforeDate
			End If
		Catch e As Exception
			Common.modLiveLink.LogEvent("ParTLDServer.New exception:[" & e.Message & "]", EventLogEntryType.Error, 0)
		End Try
	End Sub

	''' <summary>
	''' Assigns the value only when it is exactly 1, 2 or 4; any other value, such as 3, leaves the
	''' setting unchanged. Because the parameter is ByRef, VB writes the result back to the property
	''' or enum field passed by StartCapture.
	''' </summary>
	Private Sub SetLogLevel(ByRef logSetting As Integer, ByVal level As Integer)
		Select Case level
			Case LogLevel.Errors
				logSetting = level
			Case LogLevel.Warnings
				logSetting = level
			Case LogLevel.Info
				logSetting = level
		End Select
	End Sub

	''' <summary>
	''' Writes the message only when the configured level is at least the given level, so calls can
	''' be left in place and controlled by mxLoggingLevel.
	''' </summary>
	Private Function LogLevelEvent(ByVal level As LogLevel, ByVal LogType As EventLogEntryType, ByVal Format As String, ByVal ParamArray Args() As Object)
		If Me.mxLogLevel >= level Then
			Common.modLiveLink.LogEvent(LogType, Format, Args)
		End If
	End Function

	''' <summary>
	''' Writes the capture server's current settings to the event log as one entry, after
	''' StartCapture has applied them.
	''' </summary>
	Private Sub LogTLDServerDetails()
		Dim sb As New StringBuilder(2048)

		sb.AppendFormat("---- TLD Server ----{0}{0}", vbNewLine)
		sb.AppendFormat(" Version:[{0}] {1}", Me.TLDServer.Version, vbNewLine)
		sb.AppendFormat(" UpTime:[{0}] {1}", Me.TLDServer.UpTime, vbNewLine)
		sb.AppendFormat(" TimeToLive:[{0}] {1}", Me.TLDServer.TimeToLive, vbNewLine)
		sb.AppendFormat(" Status:[{0}] {1}", Me.TLDServer.Status.ToString, vbNewLine)
		sb.AppendFormat(" POSOpened:[{0}] {1}", Me.TLDServer.POSOpened, vbNewLine)
		sb.AppendFormat(" LogLevel:[{0}] {1}", Me.TLDServer.LogLevel, vbNewLine)
		sb.AppendFormat(" AutoRecoveryAtClose:[{0}] {1}", Me.TLDServer.AutoRecoverAtClose, vbNewLine)
		sb.AppendFormat(" AutoRecoveryDelay:[{0}] {1}", Me.TLDServer.AutoRecoveryDelay, vbNewLine)

		Common.modLiveLink.LogEvent(sb.ToString, EventLogEntryType.Information, 1)
	End Sub


	''' <summary>
	''' Writes the stored configuration as one log entry so a run's settings can be read back from
	''' the event log.
	''' </summary>
	Private Sub LogMxDetails()
		Dim sb As New StringBuilder(2048)

		sb.AppendFormat("---- Brinofen PAR Configuration ----{0}{0}", vbNewLine)
		sb.AppendFormat(" Recover On Event Error:[{0}] {1}", Me.recoverOnEventError, vbNewLine)
		sb.AppendFormat(" Recover On Status Error:[{0}] {1}", Me.recoverOnStatusError, vbNewLine)
		sb.AppendFormat(" Recover On Data Error:[{0}] {1}", Me.recoverOnDataError, vbNewLine)

		sb.AppendFormat(" Recovery Minimum Interval:[{0}] {1}", Me.recoveryMinimumInterval, vbNewLine)
		sb.AppendFormat(" Days To Recover On Start:[{0}] {1}", Me.daysToRecoverOnStartUp, vbNewLine)
		sb.AppendFormat(" Days To Recover On Error:[{0}] {1}", Me.daysToRecoverOnError, vbNewLine)
		sb.AppendFormat(" Recovery Max Run Time:[{0}] {1}", Me.recoveryMaxRunTime, vbNewLine)
		sb.AppendFormat(" Lock Timeout:[{0}] {1}", Me.lockTimeout.TotalMinutes, vbNewLine)
		sb.AppendFormat(" Cache Transactions:[{0}] {1}", Me.cacheTransactions, vbNewLine)
		sb.AppendFormat(" Clear Transaction Cache:[{0}] {1}", Me.clearTransactionCache, vbNewLine)
		sb.AppendFormat(" Clear Cache While Recovering:[{0}] {1}", Me.clearCacheWhileRecovering, vbNewLine)
		sb.AppendFormat(" Cache Clear Frequency:[{0}] {1}", Me.cacheClearFrequency, vbNewLine)
		sb.AppendFormat(" Cache Clear Delay On Close:[{0}] {1}", Me.cacheClearDelayOnClose, vbNewLine)
		sb.AppendFormat(" LogLevel:[{0}] {1}", Me.mxLogLevel, vbNewLine)

		Common.modLiveLink.LogEvent(sb.ToString, EventLogEntryType.Information, 1)
	End Sub

	''' <summary>
	''' Logs a warning for each state flag set in the server status. For the mask values, every bit
	''' of the mask must be set before a match is logged, not just any one bit. Status is read again
	''' for each test.
	''' </summary>
	Private Function DebugCheckHealth()
		Common.modLiveLink.LogEvent(EventLogEntryType.Information, "TLD Server health check")
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_ALL_MASK) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_ALL_MASK Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_ALL_MASK Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_ALL_MASK)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_BAD_DATA) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_BAD_DATA Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_BAD_DATA Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_BAD_DATA)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_EOD_MASK) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_EOD_MASK Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_EOD_MASK Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_EOD_MASK)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_NO_DATA) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_NO_DATA Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_NO_DATA Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_NO_DATA)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_PRM_SEQ) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_PRM_SEQ Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_PRM_SEQ Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_PRM_SEQ)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_PRM_SOD) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_PRM_SOD Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_PRM_SOD Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_PRM_SOD)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_RED_EOD) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_RED_EOD Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_RED_EOD Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_RED_EOD)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_RED_SEQ) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_RED_SEQ Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_RED_SEQ Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_RED_SEQ)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_RED_SOD) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_RED_SOD Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_RED_SOD Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_RED_SOD)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_SAL_EOD) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_SAL_EOD Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_SAL_EOD Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_SAL_EOD)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_SAL_SEQ) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_SAL_SEQ Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_SAL_SEQ Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_SAL_SEQ)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_SEQ_MASK) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_SEQ_MASK Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_SEQ_MASK Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_SEQ_MASK)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_SOD_MASK) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_SOD_MASK Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_SOD_MASK Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_SOD_MASK)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_TLD_EOD) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_TLD_EOD Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_TLD_EOD Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_TLD_EOD)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_TLD_SEQ) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_TLD_SEQ Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_TLD_SEQ Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_TLD_SEQ)
		End If
		If (Me.TLDServer.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_TLD_SOD) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_TLD_SOD Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Status=PAR_ST_TLD_SOD Value=[{0}] Mask=[{1}]", Me.TLDServer.Status, TLDSERVLib.PAR_TLD_STATE.PAR_ST_TLD_SOD)
		End If
	End Function

	''' <summary>
	''' Does nothing if already started. The order matters: the importer starts first, then the
	''' server is created and capture begins, then settings are stored, Started is set, and last a
	''' start-up recovery runs for up to daysToRecoverOnStartUp days. Any exception is logged and
	''' leaves Started False.
	''' </summary>
	Public Sub StartCapture(ByVal timeToLive As Integer, ByVal autoRecoverAtClose As Boolean, ByVal autoRecoverDelay As Integer, ByVal recoverOnEventError As Boolean, ByVal recoverOnStatusError As Boolean, ByVal recoverOnDataError As Boolean, ByVal recoveryMinimumInterval As Integer, ByVal daysToRecoverOnStartUp As Integer, ByVal daysToRecoverOnError As Integer, ByVal recoveryMaxRunTime As Integer, ByVal cacheTransactions As Boolean, ByVal clearTransactionCache As Boolean, ByVal clearCacheWhileRecovering As Boolean, ByVal cacheClearFrequency As Integer, ByVal cacheClearDelayOnClose As Integer, ByVal lockTimeout As Integer, ByVal parLoggingLevel As Integer, ByVal mxLoggingLevel As Integer)
		If Not Me.Started Then
			Try
				Me.importStartTime = DateTime.Now

				Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "Initialising PAR import")
				' The importer gets the caching flag and the start-up day count before any server
				' event can reach it.
				par.ImportStart(False, cacheTransactions, daysToRecoverOnStartUp)

				Me.TLDServer = New TLDSERVLib.PARTld

				Me.TLDServer.StartCapture(TLDSERVLib.PAR_CAP_TYPE.PAR_DATA)

				Me.TLDServer.TimeToLive = timeToLive

				Me.TLDServer.AutoRecoverAtClose = autoRecoverAtClose
				Me.TLDServer.AutoRecoveryDelay = autoRecoverDelay

				' TLDServer.LogLevel is a property passed ByRef, so the value that SetLogLevel
				' accepts is written back to the server.
				Me.SetLogLevel(Me.TLDServer.LogLevel, parLoggingLevel)
				Me.SetLogLevel(Me.mxLogLevel, mxLoggingLevel)

				Me.lastStatusCheck = DateTime.Now

				Me.recoverOnEventError = recoverOnEventError
				Me.recoverOnStatusError = recoverOnStatusError
				Me.recoveryMinimumInterval = recoveryMinimumInterval
				Me.recoverOnDataError = recoverOnDataError
				Me.cacheTransactions = cacheTransactions
				Me.clearTransactionCache = clearTransactionCache
				Me.clearCacheWhileRecovering = clearCacheWhileRecovering
				Me.cacheClearFrequency = cacheClearFrequency
				Me.cacheClearDelayOnClose = cacheClearDelayOnClose
				Me.daysToRecoverOnStartUp = daysToRecoverOnStartUp
				Me.daysToRecoverOnError = daysToRecoverOnError
				Me.recoveryMaxRunTime = recoveryMaxRunTime
				' lockTimeout arrives as minutes; for example, 2 becomes a two-minute wait in the
				' lock calls.
				Me.lockTimeout = New TimeSpan(0, lockTimeout, 0)

				Me.posOpenOnLastStatus = False
				' Marked as cleared so that no cache clear can happen before this session has seen
				' the POS go from open to closed.
				Me.cacheCleared = True
				Me.recoveryDetails = New Hashtable

				Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "Completed PAR Initialisation")

				' Set before the start-up recovery so that recovery events raised by it are not
				' read as cancelled.
				Me.Started = True

				Me.LogMxDetails()
				Me.LogTLDServerDetails()

				' recoverAll True sends every day in range to InitialiseRecoverAll, skipping the
				' error checks and cache handling.
				Me.RecoveryDays(daysToRecoverOnStartUp, True)

			Catch e As Exception
				Common.modLiveLink.LogEvent(EventLogEntryType.Error, "Data Capture Initialization - Exception: {0}{0}{1}", vbNewLine, e.ToString)
			End Try
		End If
	End Sub

	''' <summary>
	''' Periodic entry point: checks the last daysToRecoverOnError days, either for recovery or for
	''' cache clearing, depending on whether the POS is open.
	''' </summary>
	Public Sub CheckStatus()
		Me.RecoveryDays(Me.daysToRecoverOnError)
	End Sub

	''' <summary>
	''' Stops server capture before ending the import, so no new data events arrive once the
	''' importer is ended. If either call throws, Started stays True.
	''' </summary>
	Public Sub EndCapture()
		If Me.Started Then
			Try
				Me.TLDServer.EndCapture()
				Me.TLDServer = Nothing

				par.ImportEnd(False)

				Me.Started = False
			Catch e As Exception
				Common.modLiveLink.LogEvent(EventLogEntryType.Error, "Data Capture Termination - Exception: {0}{0}{1}", vbNewLine, e.ToString)
			End Try
		End If
	End Sub

	''' <summary>
	''' Walks the newest daysToRecover entries of the server's day list from the highest index down
	''' to 0, limited to the list size; for example, a request for 5 days with 3 listed visits
	''' indices 2, 1 and 0. Empty entries and days before the cut-off are skipped, and each
	''' remaining day has its filter set to data records before it is handed on.
	''' </summary>
	Private Sub RecoveryDays(ByVal daysToRecover As Integer, Optional ByVal recoverAll As Boolean = False)
		Dim tldDays As New TLDSERVLib.PARTldDays
		Dim tldDay As TLDSERVLib.PARTldDay

		Dim i As Integer

		Dim dayCount = daysToRecover
		If dayCount > tldDays.Count Then
			dayCount = tldDays.Count
		End If

		For i = dayCount - 1 To 0 Step -1
			tldDay = tldDays.Item(i)

			If Not tldDay Is Nothing Then
				If RoundDate(tldDay.BUSDay) >= RoundDate(Me.DontProcessBeforeDate) Then
					tldDay.FilterType = TLDSERVLib.PAR_CAP_TYPE.PAR_DATA

					Me.InitialiseRecovery(tldDay, recoverAll)
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Asks for recovery of the first non-empty entry in the day list, with the same due check as
	''' start-up, and logs an error if the list has none.
	''' </summary>
	Private Sub RecoverCurrentDay()
		Dim tldDays As New TLDSERVLib.PARTldDays
		Dim tldDay As TLDSERVLib.PARTldDay

		Dim i As Integer
		Dim success As Boolean = False

		For i = 0 To tldDays.Count - 1
			tldDay = tldDays.Item(i)

			If Not tldDay Is Nothing Then
				tldDay.FilterType = TLDSERVLib.PAR_CAP_TYPE.PAR_DATA

				Me.InitialiseRecoverAll(tldDay)

				success = True
				Exit For
			End If
		Next

		If Not success Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Error, "Failed to recover the current day!")
		End If
	End Sub

	''' <summary>
	''' On the recoverAll path only the due check applies. Otherwise the POS state picks the work: a
	''' closed POS goes to cache handling, and an open POS goes to the per-day error checks. With
	''' several days in range, a closed POS calls CheckClearCache once per day in the same pass.
	''' </summary>
	Private Sub InitialiseRecovery(ByVal day As TLDSERVLib.PARTldDay, ByVal recoverAll As Boolean)
		If recoverAll Then
			Me.InitialiseRecoverAll(day)
			Exit Sub
		End If

		If Me.TLDServer.POSOpened = 0 Then
			Me.CheckClearCache()
		Else
			Me.CheckDayRecovery(day)
		End If

		Me.lastStatusCheck = DateTime.Now
	End Sub

	''' <summary>
	''' Sends a recovery request for the day if RecoveryDue allows it, then marks the day triggered.
	''' The status is read, changed and stored again under the day's named mutex, and the Finally
	''' stores it even after an exception.
	''' </summary>
	Private Sub InitialiseRecoverAll(ByVal day As TLDSERVLib.PARTldDay)
		Dim dayStatus As ParTLDServer.DayRecoveryStatus

		Try
			' The status lock and the recovery lock both name their mutex with CreateDayKey, so
			' they are the same system mutex. Status checks and replay updates for one day
			' therefore wait on each other.
			Me.GetStatusLock(day.BUSDay, day.REDDay, day.TLDDay)
			dayStatus = Me.GetDayStatus(day.BUSDay, day.REDDay, day.TLDDay)

			If dayStatus.RecoveryDue(Me.recoveryMinimumInterval, Me.recoveryMaxRunTime) Then
				Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "Starting recovery for BUSDay:[{0:yyyy-MMM-dd HH:mm:ss}] REDDay:[{1}] TLDDay:[{2}]", _
											  day.BUSDay, day.REDDay, day.TLDDay)
				day.StartRecovery()

				dayStatus.SetRecoveryTriggered()
			Else
				Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "Can't start recovery for BUSDay:[{0:yyyy-MMM-dd HH:mm:ss}] REDDay:[{1}] TLDDay:[{2}]. Last recovery started at:[{3:yyyy-MMM-dd HH:mm:ss}", _
											 day.BUSDay, day.REDDay, day.TLDDay, dayStatus.recoveringStart)
			End If
		Catch e As Exception
			Common.modLiveLink.LogEvent(EventLogEntryType.Error, "Exception occured while initialising a recover all for BUSDay:[{0:yyyy-MMM-dd HH:mm:ss}] REDDay:[{1}] TLDDay:[{2}].{3}{3}Exception:{3}{3}{4}", day.BUSDay, day.REDDay, day.TLDDay, vbNewLine, e.ToString)
		Finally
			Me.SetDayStatus(dayStatus)
			Me.ReleaseStatusLock()
		End Try
	End Sub

	''' <summary>
	''' Decides in a fixed order whether to recover an open day: a stuck replay, then the server's
	''' sequence flag, then a recorded data error. Each later check overwrites the decision of an
	''' earlier one when its condition is present. For example, a data error with recoverOnDataError
	''' False cancels a trigger set by the sequence flag. Even a positive decision still needs
	''' RecoveryDue.
	''' </summary>
	Private Sub CheckDayRecovery(ByVal day As TLDSERVLib.PARTldDay)
		Dim dayStatus As ParTLDServer.DayRecoveryStatus

		Try
			Me.GetStatusLock(day.BUSDay, day.REDDay, day.TLDDay)
			dayStatus = Me.GetDayStatus(day.BUSDay, day.REDDay, day.TLDDay)

			Dim triggerRecovery As Boolean = False
			If dayStatus.recovering Then
				If dayStatus.recoveringStart.AddMinutes(Me.recoveryMaxRunTime) < DateTime.Now Then
					triggerRecovery = True
					Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "TLD Day:[{0:yyyy-MMM-dd HH:mm:ss}] is marked as recovering! recovery started at:[{1:yyyy-MMM-dd HH:mm:ss}]. Recovery time exceeds maximum recovery run time of ({2}) minutes", _
											  dayStatus.busDay, dayStatus.recoveringStart, Me.recoveryMaxRunTime)
				Else
					Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "TLD Day:[{0:yyyy-MMM-dd HH:mm:ss}] is currently recovering! recovery started at:[{1:yyyy-MMM-dd HH:mm:ss}]", _
											  dayStatus.busDay, dayStatus.recoveringStart)
				End If
			End If

			' Tests the single TLD sequence bit of this day's status, not the server-wide status.
			If (day.Status And TLDSERVLib.PAR_TLD_STATE.PAR_ST_TLD_SEQ) = TLDSERVLib.PAR_TLD_STATE.PAR_ST_TLD_SEQ Then
				If Me.recoverOnStatusError Then
					Me.LogLevelEvent(ParTLDServer.LogLevel.Errors, EventLogEntryType.Warning, "TLD day:[{0:yyyy-MMM-dd HH:mm:ss}] has a sequence error (PAR_ST_TLD_SEQ). Recovering current day", day.BUSDay)
					triggerRecovery = True
				Else
					Me.LogLevelEvent(ParTLDServer.LogLevel.Errors, EventLogEntryType.Warning, "TLD day:[{0:yyyy-MMM-dd HH:mm:ss}] has a sequence error (PAR_ST_TLD_SEQ). Not configured to recover on status error", day.BUSDay)
					triggerRecovery = False
				End If
			End If

			If dayStatus.dataError Then
				If Me.recoverOnDataError Then
					Me.LogLevelEvent(ParTLDServer.LogLevel.Errors, EventLogEntryType.Warning, "TLD day:[{0:yyyy-MMM-dd HH:mm:ss}] has a data error. Recovering current day", day.BUSDay)
					triggerRecovery = True
				Else
					Me.LogLevelEvent(ParTLDServer.LogLevel.Errors, EventLogEntryType.Warning, "TLD day:[{0:yyyy-MMM-dd HH:mm:ss}] has a data error. Not configured to recover on data error", day.BUSDay)
					triggerRecovery = False
				End If
			End If

			If triggerRecovery AndAlso dayStatus.RecoveryDue(Me.recoveryMinimumInterval, Me.recoveryMaxRunTime) Then
				Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "Starting recovery for BUSDay:[{0:yyyy-MMM-dd HH:mm:ss}] REDDay:[{1}] TLDDay:[{2}]", _
											 day.BUSDay, day.REDDay, day.TLDDay)
				day.StartRecovery()

				dayStatus.SetRecoveryTriggered()
			End If

		Catch e As Exception
			Common.modLiveLink.LogEvent(EventLogEntryType.Error, "Exception occured while initialising a recovery for BUSDay:[{0:yyyy-MMM-dd HH:mm:ss}] REDDay:[{1}] TLDDay:[{2}].{3}{3}Exception:{3}{3}{4}", day.BUSDay, day.REDDay, day.TLDDay, vbNewLine, e.ToString)
		Finally
			' Records that the POS was seen open, so the next closed check can stamp the closing
			' time.
			Me.posOpenOnLastStatus = True
			Me.SetDayStatus(dayStatus)
			Me.ReleaseStatusLock()
		End Try
	End Sub

	''' <summary>
	''' Runs when the POS is closed. The first closed check after an open one only records the
	''' closing time and returns. Later checks clear the importer cache once all of these hold:
	''' clearing is enabled, the cache has not been cleared since the close, at least
	''' cacheClearFrequency days have passed since start, and at least cacheClearDelayOnClose
	''' minutes have passed since the close. For example, with a delay of 30 and a close at 23:00,
	''' the first check after 23:30 clears the cache.
	''' </summary>
	Private Sub CheckClearCache()
		Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "POS is currently closed")

		If Me.posOpenOnLastStatus Then
			Me.posClosingTime = DateTime.Now
			Me.posOpenOnLastStatus = False
			Me.cacheCleared = False
			Exit Sub
		End If

		If Me.clearTransactionCache _
		AndAlso Not Me.cacheCleared _
		AndAlso Me.importStartTime.AddDays(Me.cacheClearFrequency) < DateTime.Now _
		AndAlso Me.posClosingTime.AddMinutes(Me.cacheClearDelayOnClose) < DateTime.Now Then
			Dim recoveriesUnderway As Boolean = False
			Dim recoveryUnderwayDetails As String = String.Empty
			Dim dayStatus As ParTLDServer.DayRecoveryStatus

			' Unless clearing during recovery is allowed, every stored day is checked under its
			' own lock. Any day that is recovering or triggered delays the clear; cacheCleared
			' stays False, so the next check tries again.
			If Not Me.clearCacheWhileRecovering Then
				Dim sb As New StringBuilder(2048)
				' The keys are copied to an array first, because SetDayStatus writes to the
				' Hashtable inside the loop. With no entries the array is empty and the loop does
				' nothing.
				Dim dictKeys(Me.recoveryDetails.Keys.Count - 1) As String
				Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "Checking if any recoveries are underway before clearing cache.")
				Try
					Me.recoveryDetails.Keys.CopyTo(dictKeys, 0)
				Catch e As Exception
					Common.modLiveLink.LogEvent(EventLogEntryType.Error, "Exception occured copying list of mutex keys.{0}{0}Exception:{0}{0}{1}", vbNewLine, e.ToString)
				End Try

				For Each key As String In dictKeys
					If Not key Is Nothing Then
						Try
							Me.GetStatusLock(key)

							dayStatus = CType(Me.recoveryDetails(key), ParTLDServer.DayRecoveryStatus)

							If dayStatus.recovering OrElse dayStatus.recoveryTriggered Then
								recoveriesUnderway = True
								sb.AppendFormat("BUS Day:[{1}]{0}Recovering:[{2}]{0}Recovery Start:[{3:yyyy-MMM-dd HH:mm:ss}]{0}Recovery Triggered:[{4}]{0}Triggered At:[{5:yyyy-MMM-dd HH:mm:ss}]{0}{0}", vbNewLine, key, dayStatus.recovering, dayStatus.recoveringStart, dayStatus.recoveryTriggered, dayStatus.recoveryTriggeredTime)
							End If

						Catch e As Exception
							Common.modLiveLink.LogEvent(EventLogEntryType.Error, "Exception occured while checking recovery status for Key:[{0}].{1}{1}Exception:{1}{1}{2}", key, vbNewLine, e.ToString)
						Finally
							Me.SetDayStatus(dayStatus)
							Me.ReleaseStatusLock()
						End Try
					End If
				Next
				recoveryUnderwayDetails = sb.ToString
			End If

			If recoveriesUnderway Then
				Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "POS is still recovering days. Not clearing cache till recoveries are complete.{0}{0}Details:{0}{0}", _
								 vbNewLine, recoveryUnderwayDetails)
			Else
				Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "POS closed at [{0:yyyy-MMM-dd HH:mm:ss}]. Set to clear data every ({1}) days, ({2}) minutes after close. Clearing the local transaction cache", _
											 Me.posClosingTime, Me.cacheClearFrequency, Me.cacheClearDelayOnClose)
				' Clears only once per close, because cacheCleared stays True until the next
				' open-to-closed change.
				Me.par.ClearCache()
				Me.cacheCleared = True
			End If
		End If
	End Sub

	''' <summary>
	''' Overload that builds the day key and locks on it.
	''' </summary>
	Private Function GetStatusLock(ByVal BUSDay As DateTime, ByVal REDDay As Integer, ByVal TLDDay As Integer)
		Dim Key As String

		Key = Me.CreateDayKey(BUSDay, REDDay, TLDDay)

		Me.GetStatusLock(Key)
	End Function

	''' <summary>
	''' Opens a system-wide named mutex and asks for it at creation; when the creator already owns
	''' it, no wait is needed. If the mutex already existed, it waits up to lockTimeout. On a
	''' timeout the handle is closed and the field set to Nothing; callers carry on, and the later
	''' release only logs.
	''' </summary>
	Private Function GetStatusLock(ByVal key As String)
		Dim createdNew As Boolean

		Me.statusMutex = New Threading.Mutex(True, key, createdNew)

		If Not createdNew AndAlso Not Me.statusMutex.WaitOne(Me.lockTimeout, False) Then
			Common.modLiveLink.LogEvent(EventLogEntryType.FailureAudit, "Error getting status mutex lock for Key:[{0}]", key)
			Me.statusMutex.Close()
			Me.statusMutex = Nothing
		Else
			Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.SuccessAudit, "Got status lock for:[{0}]", key)
		End If
	End Function

	''' <summary>
	''' Releases and closes whatever mutex the last status lock call left in statusMutex.
	''' </summary>
	Private Function ReleaseStatusLock()
		If Not Me.statusMutex Is Nothing Then
			Me.statusMutex.ReleaseMutex()
			Me.statusMutex.Close()
			Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.SuccessAudit, "Released status lock")
		Else
			Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.FailureAudit, "Tried to release status lock. Object is nothing!")
		End If
	End Function

	''' <summary>
	''' Same locking steps as GetStatusLock, but stored in recoveryMutex. The name is the same day
	''' key, so it shares the mutex with the status lock for that day.
	''' </summary>
	Private Function GetRecoveryLock(ByVal BUSDay As DateTime, ByVal REDDay As Integer, ByVal TLDDay As Integer)
		Dim Key As String
		Dim createdNew As Boolean

		Key = Me.CreateDayKey(BUSDay, REDDay, TLDDay)
		Me.recoveryMutex = New Threading.Mutex(True, key, createdNew)

		If Not createdNew AndAlso Not Me.recoveryMutex.WaitOne(Me.lockTimeout, False) Then
			Common.modLiveLink.LogEvent(EventLogEntryType.FailureAudit, "Error getting recovery mutex lock for Key:[{0}]", key)
			Me.recoveryMutex.Close()
			Me.recoveryMutex = Nothing
		Else
			Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.SuccessAudit, "Got recovery lock for:[{0}]", key)
		End If
	End Function

	''' <summary>
	''' Releases and closes the mutex left in recoveryMutex by the last GetRecoveryLock call.
	''' </summary>
	Private Function ReleaseRecoveryLock()
		If Not Me.recoveryMutex Is Nothing Then
			Me.recoveryMutex.ReleaseMutex()
			Me.recoveryMutex.Close()
			Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.SuccessAudit, "Released recovery lock")
		Else
			Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.FailureAudit, "Tried to release recovery lock. Object is nothing!")
		End If
	End Function

	''' <summary>
	''' Returns the stored status for the day, or a fresh one if none is stored. A fresh status is
	''' not added to the table until the caller passes it to SetDayStatus.
	''' </summary>
	Private Function GetDayStatus(ByVal BUSDay As DateTime, ByVal REDDay As Integer, ByVal TLDDay As Integer) As ParTLDServer.DayRecoveryStatus
		Dim key As String
		Dim dayStatus As ParTLDServer.DayRecoveryStatus

		key = Me.CreateDayKey(BUSDay, REDDay, TLDDay)

		dayStatus = CType(Me.recoveryDetails(key), ParTLDServer.DayRecoveryStatus)

		If dayStatus Is Nothing Then
			Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "No status history stored for BUSDay:[{0:yyyy-MMM-dd HH:mm:ss}] REDDay:[{1}] TLDDay:[{2}]", _
							 BUSDay, REDDay, TLDDay)

			dayStatus = New ParTLDServer.DayRecoveryStatus(BUSDay, REDDay, TLDDay)
		End If

		Return dayStatus
	End Function

	''' <summary>
	''' Stores the status under the key built from its own day fields, replacing any earlier entry.
	''' A Nothing status, as a Finally block can pass after an early failure, is logged and ignored.
	''' </summary>
	Private Sub SetDayStatus(ByVal dayStatus As ParTLDServer.DayRecoveryStatus)
		Dim key As String

		If dayStatus Is Nothing Then
			Common.modLiveLink.LogEvent(EventLogEntryType.Error, "Can't store days recovery status. Object is set to nothing")
			Exit Sub
		End If

		key = Me.CreateDayKey(dayStatus.busDay, dayStatus.redDay, dayStatus.tldDay)

		Me.recoveryDetails(key) = dayStatus
	End Sub

	''' <summary>
	''' Marks a day's replay as started or finished under the day lock. The False call stamps
	''' recoveringEnd, which RecoveryDue uses to space requests.
	''' </summary>
	Private Function UpdateDayRecovering(ByVal BUSDay As DateTime, ByVal REDDay As Integer, ByVal TLDDay As Integer, _
										 ByVal recovering As Boolean)
		Dim dayStatus As ParTLDServer.DayRecoveryStatus

		Try
			Me.GetRecoveryLock(BUSDay, REDDay, TLDDay)
			dayStatus = Me.GetDayStatus(BUSDay, REDDay, TLDDay)

			dayStatus.SetRecovering(recovering)

			Me.SetDayStatus(dayStatus)

		Catch e As Exception
			Common.modLiveLink.LogEvent(EventLogEntryType.Error, "Exception occured while setting recovering status to:[{0}] for BUSDay:[{1:yyyy-MMM-dd HH:mm:ss}] REDDay:[{2}] TLDDay:[{3}].{4}{4}Exception:{4}{4}{5}", _
										 recovering, BUSDay, REDDay, TLDDay, vbNewLine, e.ToString)

		Finally
			Me.ReleaseRecoveryLock()
		End Try

	End Function

	''' <summary>
	''' Records a failed packet import for the day; the next CheckDayRecovery may then request a
	''' recovery.
	''' </summary>
	Private Function UpdateDayDataError(ByVal BUSDay As DateTime, ByVal REDDay As Integer, ByVal TLDDay As Integer, _
										 ByVal dataError As Boolean)
		Dim dayStatus As ParTLDServer.DayRecoveryStatus

		Try
			Me.GetRecoveryLock(BUSDay, REDDay, TLDDay)
			dayStatus = Me.GetDayStatus(BUSDay, REDDay, TLDDay)

			dayStatus.dataError = dataError

			Me.SetDayStatus(dayStatus)

		Catch e As Exception
			Common.modLiveLink.LogEvent(EventLogEntryType.Error, "Exception occured while setting data error status to:[{0}] for BUSDay:[{1:yyyy-MMM-dd HH:mm:ss}] REDDay:[{2}] TLDDay:[{3}].{4}{4}Exception:{4}{4}{5}", _
										 dataError, BUSDay, REDDay, TLDDay, vbNewLine, e.ToString)

		Finally
			Me.ReleaseRecoveryLock()
		End Try
	End Function

	''' <summary>
	''' Gives "BUS" plus the 14-digit date and time, then "RED" and REDDay, then "TLD" and TLDDay.
	''' For example, REDDay 3 and TLDDay 7 give a key ending "RED3TLD7". It serves both as the
	''' Hashtable key and as the mutex name.
	''' </summary>
	Private Function CreateDayKey(ByVal BUSDay As DateTime, ByVal REDDay As Integer, ByVal TLDDay As Integer)
		Return String.Format("BUS{0:yyyyMMddHHmmss}RED{1}TLD{2}", BUSDay, REDDay, TLDDay)
	End Function

	''' <summary>
	''' Live capture: only data-type packets reach the importer, with an empty day key and caching
	''' off. A False result is logged, and exceptions are caught so they do not leave the event
	''' handler.
	''' </summary>
	Private Sub TLDServer_DataEvent(ByVal SeqNum As Integer, ByVal Unit As Integer, ByVal DataType As TLDSERVLib.PAR_CAP_TYPE, ByVal Data As String) Handles TLDServer.DataEvent
		Try
			If DataType = TLDSERVLib.PAR_CAP_TYPE.PAR_DATA Then
				If Not par.ProcessDataPacket(Data, "", False) Then
					Common.modLiveLink.LogEvent("Data event - error for Sequence=[" & SeqNum & "] Unit=[" & Unit & "]", EventLogEntryType.Error, 0)
				End If
			End If
		Catch e As Exception
			Common.modLiveLink.LogEvent("PData event - Exception: " & e.Message, EventLogEntryType.Error, 0)
		End Try
	End Sub

	''' <summary>
	''' Fragment, discard, network and lost-packet errors ask for recovery of the current day when
	''' recoverOnEventError is set. Connection and memory errors are only logged, and the INFO codes
	''' are logged as information.
	''' </summary>
	Private Sub TLDServer_ErrorEvent(ByVal ErrorCode As TLDSERVLib.PAR_ERR_CODE, ByVal ErrorData As Object, ByVal ErrorText As String) Handles TLDServer.ErrorEvent
		Try
			Select Case ErrorCode
				Case TLDSERVLib.PAR_ERR_CODE.PAR_ERR_FRAGMENT
					Common.modLiveLink.LogEvent(EventLogEntryType.Error, "PAR error event=[{0}] PAR_ERR_FRAGMENT - [{1}]", ErrorCode, ErrorText)
					If Me.recoverOnEventError Then
						Me.RecoverCurrentDay()
					Else
						Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "Error event occured. Not configured to recover on error.")
					End If
				Case TLDSERVLib.PAR_ERR_CODE.PAR_ERR_DISCARDS
					Common.modLiveLink.LogEvent(EventLogEntryType.Error, "PAR error event=[{0}] PAR_ERR_DISCARDS - [{1}]", ErrorCode, ErrorText)
					If Me.recoverOnEventError Then
						Me.RecoverCurrentDay()
					Else
						Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "Error event occured. Not configured to recover on error.")
					End If
				Case TLDSERVLib.PAR_ERR_CODE.PAR_ERR_NETWORK
					Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "PAR error event=[{0}] PAR_ERR_NETWORK - [{1}]", ErrorCode, ErrorText)
					If Me.recoverOnEventError Then
						Me.RecoverCurrentDay()
					Else
						Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "Error event occured. Not configured to recover on error.")
					End If
				Case TLDSERVLib.PAR_ERR_CODE.PAR_ERR_CONNECTION
					Common.modLiveLink.LogEvent(EventLogEntryType.Error, "PAR error event=[{0}] PAR_ERR_CONNECTION - [{1}]", ErrorCode, ErrorText)
				Case TLDSERVLib.PAR_ERR_CODE.PAR_ERR_LOST_PKTS
					Common.modLiveLink.LogEvent(EventLogEntryType.Error, "PAR error event=[{0}] PAR_ERR_LOST_PKTS - [{1}]", ErrorCode, ErrorText)
					If Me.recoverOnEventError Then
						Me.RecoverCurrentDay()
					Else
						Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "Error event occured. Not configured to recover on error.")
					End If
				Case TLDSERVLib.PAR_ERR_CODE.PAR_ERR_MEMORY
					Common.modLiveLink.LogEvent(EventLogEntryType.Error, "PAR Error event=[{0}] PAR_ERR_MEMORY - [{1}]", ErrorCode, ErrorText)
				Case TLDSERVLib.PAR_ERR_CODE.PAR_INFO_NEW_TLD_DAY
					Common.modLiveLink.LogEvent(EventLogEntryType.Information, "PAR event=[{0}] PAR_INFO_NEW_TLD_DAY - [{1}]", ErrorCode, ErrorText)
				Case TLDSERVLib.PAR_ERR_CODE.PAR_INFO_NEW_RED_DAY
					Common.modLiveLink.LogEvent(EventLogEntryType.Information, "PAR event=[{0}] PAR_INFO_NEW_RED_DAY - [{1}]", ErrorCode, ErrorText)
				Case TLDSERVLib.PAR_ERR_CODE.PAR_INFO_NEW_BUS_DAY
					Common.modLiveLink.LogEvent(EventLogEntryType.Information, "PAR event=[{0}] PAR_INFO_NEW_BUS_DAY - [{1}]", ErrorCode, ErrorText)
				Case TLDSERVLib.PAR_ERR_CODE.PAR_INFO_POS_CLOSED
					Common.modLiveLink.LogEvent(EventLogEntryType.Information, "PAR event=[{0}] PAR_INFO_POS_CLOSED - [{1}]", ErrorCode, ErrorText)
				Case Else
					Common.modLiveLink.LogEvent(EventLogEntryType.Error, "PAR error event=[{0}] Unknown - [{1}]", ErrorCode, ErrorText)
			End Select
		Catch e As Exception
			Common.modLiveLink.LogEvent(EventLogEntryType.Error, "PAR error event. Exception:[{0}]", e.ToString)
		End Try
	End Sub

	''' <summary>
	''' Replays one recovered day into the importer. The day is marked recovering first, and the
	''' Finally always clears that mark, even on the early exit for days before the cut-off. Records
	''' are read in ascending order from the day entry whose BUS, TLD and RED values match exactly.
	''' </summary>
	Private Sub TLDServer_RecoveryIndication(ByVal BUSDay As Date, ByVal TLDDay As Integer, ByVal REDDay As Integer, ByVal RecordsRecovered As Integer, ByVal RecoveryStatus As Integer) Handles TLDServer.RecoveryIndication
		Try
			Common.modLiveLink.LogEvent(EventLogEntryType.Information, "Recovery Event - BUSDay:[{0:yyyy-MMM-dd HH:mm:ss}] TLDDay:[{1}] REDDay:[{2}] RecordsRecovered:[{3}] Status:[{4}]", BUSDay, TLDDay, REDDay, RecordsRecovered, RecoveryStatus)

			' The event supplies TLDDay before REDDay, while the update methods take REDDay first;
			' the arguments are reordered to match.
			Me.UpdateDayRecovering(BUSDay, REDDay, TLDDay, True)

			If Me.RoundDate(BUSDay) < Me.RoundDate(Me.DontProcessBeforeDate) Then
				Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Recovery Event - BUSDay:[{0:yyyy-MMM-dd HH:mm:ss}] is prior to don't Process before date:[{1:yyyy-MMM-dd HH:mm:ss}]. Not processing recovered data.", BUSDay, Me.DontProcessBeforeDate)
				Exit Sub
			End If

			Dim updated As Boolean = False
			Dim tldDays As New TLDSERVLib.PARTldDays
			Dim recDay As TLDSERVLib.PARTldDay
			Dim tldDayDataItem As TLDSERVLib.PARTldDayDataItem
			Dim i As Integer
			Dim index As Integer = 0

			For i = 0 To tldDays.Count - 1
				recDay = tldDays.Item(i)
				If Not recDay Is Nothing Then
					If recDay.BUSDay = BUSDay AndAlso recDay.TLDDay = TLDDay AndAlso recDay.REDDay = REDDay Then
						recDay.FilterType = TLDSERVLib.PAR_CAP_TYPE.PAR_DATA
						recDay.DataOrder = TLDSERVLib.PAR_SORT_TYPE.PAR_SORT_UP
						For index = 0 To recDay.Count - 1
							' Checked before each record, so EndCapture stops a replay partway
							' through. Exit For leaves only this inner loop, and the day still
							' counts as found.
							If Not Started Then
								Common.modLiveLink.LogEvent(EventLogEntryType.Warning, "Recovery cancelled")
								Exit For
							Else
								tldDayDataItem = recDay.Item(index)

								' Recovered packets carry the day key and the cacheTransactions
								' setting, unlike live packets. Each failure marks the day's data
								' error, which may start another recovery later.
								If Not par.ProcessDataPacket(tldDayDataItem.Data, Me.CreateDayKey(BUSDay, REDDay, TLDDay), Me.cacheTransactions) Then
									Common.modLiveLink.LogEvent(EventLogEntryType.Error, "Recovery Event - error for day:[{0:yyyy-MMM-dd HH:mm:ss}] record sequence [{1}]", recDay.BUSDay, tldDayDataItem.SeqNum)
									Me.UpdateDayDataError(BUSDay, REDDay, TLDDay, True)
								End If
							End If
						Next

						updated = True
						Exit For
					End If
				End If
			Next

			' The final log tells apart three results: no matching day was found, the replay was
			' halted by a stop, or it completed.
			If Not updated Then
				Common.modLiveLink.LogEvent(EventLogEntryType.Error, "Recovery Event - Failed to load recovered data ({0} Records) for REDDay [{1}] TLDDay [{2}]", RecordsRecovered, REDDay, TLDDay)
			ElseIf Not Me.Started Then
				Me.LogLevelEvent(LogLevel.Warnings, EventLogEntryType.Warning, "Recovery Event - Recovery halted, listener has been stopped. BUSDay:[{0:yyyy-MMM-dd HH:mm:ss}]", BUSDay)
			Else
				Me.LogLevelEvent(LogLevel.Info, EventLogEntryType.Information, "Recovery Event - Recovery completed for BUSDay:[{0:yyyy-MMM-dd HH:mm:ss}].", BUSDay)
			End If
		Catch e As Exception
			Common.modLiveLink.LogEvent(EventLogEntryType.Error, "Recovery Event - Exception: {0}", e.ToString)
		Finally
			Me.UpdateDayRecovering(BUSDay, REDDay, TLDDay, False)
		End Try
	End Sub

	''' <summary>
	''' Removes the time of day by formatting as year, short month name and day, then parsing that
	''' text back with CDate. Both steps use the current culture, and any parse failure returns the
	''' input unchanged. For example, a value at 14:30 becomes the same day at midnight.
	''' </summary>
	Private Function RoundDate(ByVal BUSDay As DateTime) As DateTime
		Try
			Return CDate((BUSDay.ToString("yyyy-MMM-dd")))
		Catch e As Exception
		End Try

		Return BUSDay
	End Function

	''' <summary>
	''' Returns the first non-empty day whose BUSDay equals the argument exactly, time included, or
	''' Nothing if none matches or the scan throws.
	''' </summary>
	Private Function GetTLDDay(ByVal BUSDay As DateTime) As TLDSERVLib.PARTldDay
		Dim myDays As New TLDSERVLib.PARTldDays
		Dim i As Integer = 0
		Dim myDay As TLDSERVLib.PARTldDay

		Try
			For i = 0 To myDays.Count - 1
				myDay = myDays.Item(i)
				If Not myDay Is Nothing Then
					If myDay.BUSDay = BUSDay Then
						Return myDay
					End If
				End If
			Next

		Catch e As Exception
			Common.modLiveLink.LogEvent("TLD Day - Exception: " & e.Message, EventLogEntryType.Error, 0)
		End Try

		Return Nothing
	End Function

	''' <summary>
	''' Requests recovery for the day found by GetTLDDay, and returns False if no day matches.
	''' </summary>
	Private Function RecoverDay(ByVal BUSDay As DateTime) As Boolean
		Try
			Dim myDay As TLDSERVLib.PARTldDay = GetTLDDay(BUSDay)
			If myDay Is Nothing Then
				Return False
			End If
			myDay.StartRecovery()
		Catch e As Exception
			Common.modLiveLink.LogEvent("Recover Day (by BUS Day) - Exception: " & e.Message, EventLogEntryType.Error, 0)
		End Try
	End Function

	''' <summary>
	''' Requests recovery for the first listed day with the given TLDDay number, and returns True
	''' once a request is sent.
	''' </summary>
	Private Function RecoverDay(ByVal TLDDay As Integer) As Boolean
		Dim myDays As New TLDSERVLib.PARTldDays
		Dim myDay As TLDSERVLib.PARTldDay
		Dim i As Integer = 0

		Try
			For i = 0 To myDays.Count - 1
				myDay = myDays.Item(i)
				If Not myDay Is Nothing Then
					If myDay.TLDDay = TLDDay Then
						myDay.StartRecovery()
						Return True
					End If
				End If
			Next

		Catch e As Exception
			Common.modLiveLink.LogEvent("Recover Day (by TLD Day) - Exception: " & e.Message, EventLogEntryType.Error, 0)
		End Try
		Return False
	End Function

	''' <summary>
	''' Requests recovery for the first listed non-empty day whose calendar date differs from
	''' BUSDay, then stops.
	''' </summary>
	Private Function RecoverPreviousDay(ByVal BUSDay As DateTime) As Boolean
		Dim tldDays As New TLDSERVLib.PARTldDays
		Dim tldDay As TLDSERVLib.PARTldDay
		Dim i As Integer = 0

		Try
			For i = 0 To tldDays.Count - 1
				tldDay = tldDays.Item(i)

				If Not tldDay Is Nothing Then
					If Me.RoundDate(tldDay.BUSDay) <> Me.RoundDate(BUSDay) Then
						tldDay.StartRecovery()
						Return True
					End If
				End If
			Next

		Catch e As Exception
			Common.modLiveLink.LogEvent("Recover Previous Day - Exception: " & e.Message, EventLogEntryType.Error, 0)
		End Try
		Return False
	End Function

	''' <summary>
	''' Requests recovery for up to NumberOfBUSDays list entries, from the highest index down, and
	''' returns how many requests were sent. A call within recoveryMinimumInterval minutes of the
	''' last accepted call returns 0. For example, with an interval of 15 and a last call at 10:00,
	''' a call at 10:10 returns 0 and a call at 10:16 runs.
	''' </summary>
	Private Function RecoverPreviousDays(ByVal NumberOfBUSDays As Integer) As Integer
		Dim tldDays As New TLDSERVLib.PARTldDays
		Dim tldDay As TLDSERVLib.PARTldDay
		Dim i As Integer = 0
		Dim dayCounter As Integer = 0

		Try
			If Me.lastRecovery.AddMinutes(Me.recoveryMinimumInterval) >= DateTime.Now Then
				Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "Recover Previous Days --- Can't start a recovery. Last recovery:[{0:yyyy-MMM-dd HH:mm:ss}], minimum interval:[{1}]", _
													 Me.lastRecovery, Me.recoveryMinimumInterval)
				Exit Function
			End If

			' The time is stamped before the requests are sent, so a failure partway through still
			' starts the interval.
			Me.lastRecovery = DateTime.Now

			If tldDays.Count < NumberOfBUSDays Then
				NumberOfBUSDays = tldDays.Count
			End If

			For i = NumberOfBUSDays - 1 To 0 Step -1
				tldDay = tldDays.Item(i)

				If Not tldDay Is Nothing Then
					dayCounter += 1
					Me.LogLevelEvent(ParTLDServer.LogLevel.Info, EventLogEntryType.Information, "Recover Previous Days --- Starting recovery for BUSDay:[{0:yyyy-MMM-dd HH:mm:ss}]", tldDay.BUSDay)
					tldDay.StartRecovery()
				End If
			Next

		Catch e As Exception
			Common.modLiveLink.LogEvent("Recover Previous Days - Exception: " & e.Message, EventLogEntryType.Error, 0)
		End Try

		Return dayCounter
	End Function

	''' <summary>
	''' Raised again from the importer's own RecordSkipped event, as with RecordImported.
	''' </summary>
	Private Sub ParImport_RecordSkipped() Handles par.RecordSkipped
		RaiseEvent RecordSkipped()
	End Sub

	Private Sub ParImport_RecordImported() Handles par.RecordImported
		RaiseEvent RecordImported()
	End Sub
End Class
