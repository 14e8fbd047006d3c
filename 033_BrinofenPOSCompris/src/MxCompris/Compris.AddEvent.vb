' Turns the current SaleEvent into queued Compris rows, choosing the row kind from its type code.
' Speed-of-service codes get a SOS transaction id, add an "S" row and mark the SOS file
' successful. Cash and business codes add a "C" row, some also send validation records, and then
' mark the batch ready to send. Time punches go straight to SalesMainService, and failed gift-card
' events are converted by a helper. After the dispatch, SOS details and times are updated when the
' type code matches the configured first or final SOS event. Any failed step or exception makes
' the result False.
Option Explicit On
Option Infer Off

Imports Brinofen.POS.Common
Imports Brinofen.Services.LiveLink

Namespace MxCompris

	Partial Public Class Compris

		''' <summary>
		''' Returns True when the event was handled or deliberately skipped, and False as soon as
		''' any step reports failure. Each failure uses Exit Try, which jumps past End Try to the
		''' Return, so later steps and the SOS post-processing are skipped.
		''' </summary>
		Private Function AddEvent() As Boolean
			' Used only by the time-punch branch; it stays Nothing unless InsertSalesMain gives it
			' a value, and Nothing is treated as a failed insert.
			Dim rowId As Long?
			' Starts True, so a type code that matches no Case, such as any code in the
			' undocumented list above, counts as success and goes on to the SOS post-processing.
			Dim bRC As Boolean = True

			'Send event to Compirs using Bulk Batch method

			' The following Compris events are undocumented from the main interface specification, and have been
			' documented as required below. For completeness sake, the entire undocumented event list is shown
			' so that when additional events are discovered at a later date, we are covered.

			' adj-record; app-start; app-mode; boh-login;
			' cash-drawer-count-type-update; charge-post; comp-redeemed
			' comp-voided; credit-reload-voided; cs-display
			' drawer-loan-voided; eos; extra-charge-voided;
			' function-run; health; menu-category
			' no-sale-voided; og-temperature; paid-in-voided;
			' paid-out-voided; pag-update; payment-type
			' pos-config; post-void; print-duplicate
			' record-counter-reset; settlement-& -post-void-start;
			' settlement-& -post-void-end; shift-loan; shift-loan-voided
			' sla-time-update; sold-out; suspend-start
			' suspend-end; toasted-item-update; train
			' updates-available; version; video-tv

			Try

				' With speed of service turned off, every "sos" category event returns True here,
				' and the SOS post-processing after the Select is skipped as well.
				If SaleEvent.Category = "sos" AndAlso LiveLinkConfiguration.ComprisSpeedOfServiceEnabled = False Then
					bRC = True
					Exit Try
				End If

				' Type codes are matched by exact string; a code not listed falls through with
				' nothing queued.
				Select Case SaleEvent.TypeCode
					Case ("first-key")
						' Called before AddRow for its side effect; its result is not used, and
						' the row below is built from SaleEvent.TransactionId.
						GetSOSTransactionId()
						' SOS row layout: record type "S", the raw type code, a label, the event
						' time formatted to milliseconds, 0 in the driver slot, the operator
						' fields and the order unique id.
						If Not AddRow("S", SaleEvent.TypeCode, "FirstItem", SaleEvent.TransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 1, SaleEvent.Time.ToString("yyyy-MM-dd HH:mm:ss.fff"), 0, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, SaleEvent.OrderUniqueId, -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						' A row is only reported as handled when the SOS file is also marked
						' successful.
						If Not MarkSOSFileSuccess() Then
							bRC = False
							Exit Try
						End If
					Case ("order-totaled")
						GetSOSTransactionId()
						If Not AddRow("S", SaleEvent.TypeCode, "OrderTotal", SaleEvent.TransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 1, SaleEvent.Time.ToString("yyyy-MM-dd HH:mm:ss.fff"), 0, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, SaleEvent.OrderUniqueId, -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkSOSFileSuccess() Then
							bRC = False
							Exit Try
						End If
					Case ("order-stored")
						If LiveLinkConfiguration.ComprisSpeedOfServiceEnabled = False Then
							bRC = True
							Exit Try
						End If
						GetSOSTransactionId()
						If Not AddRow("S", SaleEvent.TypeCode, "StoredOrder", SaleEvent.TransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 1, SaleEvent.Time.ToString("yyyy-MM-dd HH:mm:ss.fff"), 0, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, SaleEvent.OrderUniqueId, -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkSOSFileSuccess() Then
							bRC = False
							Exit Try
						End If
					Case ("order-recalled")
						GetSOSTransactionId()
						If Not AddRow("S", SaleEvent.TypeCode, "RecalledOrder", SaleEvent.TransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 1, SaleEvent.Time.ToString("yyyy-MM-dd HH:mm:ss.fff"), 0, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, SaleEvent.OrderUniqueId, -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkSOSFileSuccess() Then
							bRC = False
							Exit Try
						End If
					Case ("order-tendered")
						GetSOSTransactionId()
						If Not AddRow("S", SaleEvent.TypeCode, "AmountTender", SaleEvent.TransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 1, SaleEvent.Time.ToString("yyyy-MM-dd HH:mm:ss.fff"), 0, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, SaleEvent.OrderUniqueId, -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkSOSFileSuccess() Then
							bRC = False
							Exit Try
						End If
					Case ("drawer-closed")
						GetSOSTransactionId()
						If Not AddRow("S", SaleEvent.TypeCode, "DrawerClose", SaleEvent.TransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 1, SaleEvent.Time.ToString("yyyy-MM-dd HH:mm:ss.fff"), 0, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, SaleEvent.OrderUniqueId, -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkSOSFileSuccess() Then
							bRC = False
							Exit Try
						End If
					' The only order event that passes SaleEvent.DriverId where the other order
					' events pass 0.
					Case ("order-assigned")
						GetSOSTransactionId()
						If Not AddRow("S", SaleEvent.TypeCode, "OrderAssigned", SaleEvent.TransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 1, SaleEvent.Time.ToString("yyyy-MM-dd HH:mm:ss.fff"), SaleEvent.DriverId, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, SaleEvent.OrderUniqueId, -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkSOSFileSuccess() Then
							bRC = False
							Exit Try
						End If
					' Driver events are keyed on SOSTransactionId rather than
					' SaleEvent.TransactionId. It starts at 0 and is passed to
					' CheckDriverSOSExists together with the time, driver and type code.
					Case "driver-dispatched", "driver-returned"
						Dim SOSTransactionId As Long = 0
						' is this Dispatched event already close
						If CheckDriverSOSExists(SaleEvent.Time, SaleEvent.DriverId, SaleEvent.TypeCode, SOSTransactionId) Then
							' Exit Select leaves only the Select, not the Try, so a driver event
							' already on record adds no row but still reaches the SOS
							' post-processing below.
							Exit Select
						End If

						' add the dispatch row
						If Not AddRow("S", SaleEvent.TypeCode, SaleEvent.TypeCode, SOSTransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 1, SaleEvent.Time.ToString("yyyy-MM-dd HH:mm:ss.fff"), SaleEvent.DriverId, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, "", -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If

						' Mark this event as success, so we don't re-add it
						If Not MarkSOSFileSuccess() Then
							bRC = False
							Exit Try
						End If


						' Mark this SOS snapshot as ready to send to Compris
						If Not MarkSOSReadyToSend() Then
							bRC = False
							Exit Try
						End If

					' These four codes use the type code itself as the row label instead of a
					' fixed name.
					Case "order-arrived", "order-bumped", "order-received", "order-unassigned"

						GetSOSTransactionId()
						If Not AddRow("S", SaleEvent.TypeCode, SaleEvent.TypeCode, SaleEvent.TransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 1, SaleEvent.Time.ToString("yyyy-MM-dd HH:mm:ss.fff"), 0, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, SaleEvent.OrderUniqueId, -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkSOSFileSuccess() Then
							bRC = False
							Exit Try
						End If

					Case ("void-by-ticket-number")
						' When this handling is turned off, the void is skipped but still reported
						' as success.
						If LiveLinkConfiguration.ComprisHandleVoidByTicketNumberEvent = False Then
							bRC = True
							Exit Try
						End If
						' Add event
						If Not AddVoidTransaction(SaleEvent, "void-by-ticket-number") Then
							bRC = False
							Exit Try
						End If

						' Mark this event as success
						If Not MarkReadyToSend() Then
							bRC = False
							Exit Try
						End If

					' Site info is sent on its own; no row is added and nothing is marked ready,
					' so only SendSiteInfo decides the result.
					Case ("update-site-info")
						' Add/Update to site info
						If Not SendSiteInfo(SaleEvent) Then
							bRC = False
							Exit Try
						End If

					Case ("paid-out")
						' Cash rows fill the slots that SOS rows use for timestamp text and driver
						' with department name and id, and pass Account and Amount.
						If Not AddRow("C", "U", "PaidOut", SaleEvent.TransactionId, SaleEvent.TerminalId, SaleEvent.Account, SaleEvent.Time, SaleEvent.Amount, 1, SaleEvent.DeptName, SaleEvent.DeptId, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, "", -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkReadyToSend() Then
							bRC = False
							Exit Try
						End If
					Case ("paid-in")
						If Not AddRow("C", "PaidIn", "PaidIn", SaleEvent.TransactionId, SaleEvent.TerminalId, SaleEvent.Account, SaleEvent.Time, SaleEvent.Amount, 1, SaleEvent.DeptName, SaleEvent.DeptId, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, "", -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkReadyToSend() Then
							bRC = False
							Exit Try
						End If
					Case ("sod")
						' The business date is converted to text for the description slot, and
						' ShiftId fills both the slot used for DeptId and the operator's shift
						' slot.
						If Not AddRow("C", "SOD", "StartOfBusiness", SaleEvent.TransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 1, ConvertBusDateToDateString(SaleEvent.BusinessDate), SaleEvent.Operator.ShiftId, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, "", -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkReadyToSend() Then
							bRC = False
							Exit Try
						End If
					' End of day, period and week all produce the same EOD EndOfBusiness row.
					Case "eod", "eop", "eow"
						If Not AddRow("C", "EOD", "EndOfBusiness", SaleEvent.TransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 1, ConvertBusDateToDateString(SaleEvent.BusinessDate), SaleEvent.Operator.ShiftId, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, "", -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If

						' Start day validation
						If Not SendValidationRecords(ValidationType.DayValidation) Then
							bRC = False
							Exit Try
						End If

						If Not MarkReadyToSend() Then
							bRC = False
							Exit Try
						End If

					Case ("eos")
						If Not AddRow("C", "H", "ShiftClose", SaleEvent.TransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 1, SaleEvent.Description, SaleEvent.Operator.ShiftId, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, "", -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkReadyToSend() Then
							bRC = False
							Exit Try
						End If

					Case ("drawer-loan")
						' Drawer loans carry Amount but pass 0 in the slot where paid-in, paid-out
						' and the business-day rows pass 1.
						If Not AddRow("C", "DL", "DrawerLoan", SaleEvent.TransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, SaleEvent.Amount, 0, SaleEvent.Description, SaleEvent.Operator.ShiftId, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, "", -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkReadyToSend() Then
							bRC = False
							Exit Try
						End If
					Case ("till-balance")
						' Till balance, cashier-open and cashier-close key on
						' OperatorUniqueTransactionID, while cashier-on and cashier-off use
						' TransactionId.
						If Not AddRow("C", "TB", "TillBalance", SaleEvent.OperatorUniqueTransactionID, SaleEvent.TerminalId, 0, SaleEvent.Time, SaleEvent.Amount, 0, SaleEvent.Description, SaleEvent.Operator.ShiftId, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, "", -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If

						' Start Cashier validation
						If Not SendValidationRecords(ValidationType.CashierValidation) Then
							bRC = False
							Exit Try
						End If

						If Not MarkReadyToSend() Then
							bRC = False
							Exit Try
						End If

					Case ("cashier-open")
						If Not AddRow("C", "COP", "CashierOpen", SaleEvent.OperatorUniqueTransactionID, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 0, SaleEvent.Description, SaleEvent.Operator.ShiftId, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, "", -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkReadyToSend() Then
							bRC = False
							Exit Try
						End If
					Case ("cashier-close")
						If Not AddRow("C", "CCL", "CashierClose", SaleEvent.OperatorUniqueTransactionID, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 0, SaleEvent.Description, SaleEvent.Operator.ShiftId, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, "", -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkReadyToSend() Then
							bRC = False
							Exit Try
						End If
					Case ("cashier-on")
						If Not AddRow("C", "CON", "CashierOn", SaleEvent.TransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 0, SaleEvent.Description, SaleEvent.Operator.ShiftId, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, "", -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkReadyToSend() Then
							bRC = False
							Exit Try
						End If
					Case ("cashier-off")
						If Not AddRow("C", "COF", "CashierOff", SaleEvent.TransactionId, SaleEvent.TerminalId, 0, SaleEvent.Time, 0, 0, SaleEvent.Description, SaleEvent.Operator.ShiftId, SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, 0, False, "", -1, SaleEvent.BusinessDate, Nothing) Then
							bRC = False
							Exit Try
						End If
						If Not MarkReadyToSend() Then
							bRC = False
							Exit Try
						End If

					Case ("time-punch")
						' Time punches are skipped and reported as success when the feature is
						' turned off.
						If LiveLinkConfiguration.ComprisTimePunchEnabled = False Then
							bRC = True
							Exit Try
						End If

						' Duplicate check on entity, record type "T" and punch subtype. The time
						' is compared only to the second, so two punches of the same subtype
						' within one second count as one. A duplicate returns True. If EntityId is
						' out of Integer range, CInt throws, which ends in the Catch.
						If SalesMainService.CheckExists(CInt(EntityId), SaleEvent.Time.ToString("dd-MMM-yyyy HH:mm:ss"), 0, "T", SaleEvent.TimePunch.RecordSubType) = True Then
							bRC = True
							Exit Try
						End If

						' The punch builds its own SalesMain record and does not go through AddRow
						' or any ready-to-send marking.
						SalesMainService.InsertSalesMain(rowId, SaleEvent.TimePunch.CreateSalesMainRecord(EntityId, SaleEvent.TerminalId, SaleEvent.Time, SaleEvent.BusinessDate))
						If rowId Is Nothing Then
							AlertAndLogEvent(EventLogEntryType.Error, "Failed to add Time-Punch record:[{0}]", SaleEvent.TransactionId)
							bRC = False
							Exit Try
						End If

					Case "failed-activation", "failed-reload"
						' Failed activations or reloads outside the gift-card category, or with
						' the setting off, are ignored and count as success.
						If SaleEvent.Category = "gift-card" AndAlso LiveLinkConfiguration.ComprisReturnGiftCardFailedActivation Then

							' Convert Comrpis event to MX event
							If Not AddEventGiftCardFailedActivation(SaleEvent) Then
								bRC = False
								Exit Try
							End If
						End If
				End Select

				' process speed of service (SOS) details
				If LiveLinkConfiguration.ComprisUpdateSpeedOfServiceFromFirstEvent = True Then
					If SaleEvent.TypeCode = LiveLinkConfiguration.ComprisFirstSpeedOfServiceEventType Then
						If UpdateSOSDetails(SaleEvent.Operator.OperatorId, SaleEvent.Operator.OperatorName) = False Then
							bRC = False
							Exit Try
						End If
					End If
				End If
				' The SOS time is closed when the type code equals the configured final SOS event,
				' or for any transaction version of -2 or lower.
				If SaleEvent.TypeCode = LiveLinkConfiguration.ComprisFinalSpeedOfServiceEventType OrElse TransactionVersion < -1 Then
					' Nothing is marked ready to send when UpdateSOSTime fails; there is no Exit
					' Try here because nothing follows inside the Try.
					If UpdateSOSTime() = True Then
						' Mark that this event is ready to send to Comrpis
						If MarkSOSReadyToSend() = False Then
							bRC = False
						End If
					Else
						bRC = False
					End If
				End If

			Catch ex As Exception
				' Any exception thrown inside the Try, including one from a helper, becomes a
				' False result with its message logged and is not rethrown.
				bRC = False
				AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddEvent] - " & ex.Message)
			End Try
			Return bRC
		End Function

	End Class

End Namespace
