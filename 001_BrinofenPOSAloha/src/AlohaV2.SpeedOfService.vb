' Turns the current check's Aloha data into LiveLink sales rows. Extra check attributes become
' comment rows, and order, tender, kitchen and delivery times become speed-of-service rows. Every
' method reads shared partial-class state (CurrentCheck, CurrentDOB, CurrentTransactionTime,
' CurrentEmployee, CurrentRegisterID, CurrentTransactionVersion and others) and the preloaded
' DataSets GCHKINFO, GNDTNDR, GNDTURN, DELIVERYRUNORDERASSIGNMENT, ORDERHEADER and DELIVERYRUN, so
' these must be set for the check before any method runs. GetATOOrderID links the check to the
' delivery tables that InsertDriverSOS reads. InsertExtraControlInfoData, InsertSOS and
' InsertDriverSOS each catch and log exceptions rather than rethrow them, so a failure ends only
' the rest of that method.
Imports System.Data.SqlClient
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.LiveLink.Sales
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.LiveLinkConfiguration
Imports Brinofen.Services.LiveLink

Partial Public Class AlohaV2
	' aloha transaction
	' aloha transaction tender
	' aloha transaction turn time information
	' aloha transaction extra check information

	Private Sub InsertExtraControlInfoData()
		' Copies a fixed set of named attributes of the current check from GCHKINFO into comment
		' rows, with one lookup per attribute name.
		Try
			Dim Records As DataRow()
			Dim Record As DataRow
			' The filter compares CHECKID as a number and DOB as a quoted string, so both values
			' are placed directly into the filter text.
			Records = GCHKINFO.Tables("GCHKINFO").Select(String.Format("CHECKID = {0} AND DOB = '{1}'", CurrentCheck, CurrentDOB))
			If Not Records Is Nothing Then
				' ATO order ID
				Record = GCHKINFO.Tables("GCHKINFO").Select(String.Format("CHECKID = {0} AND DOB = '{1}' AND ATTNAME = 'ATO_ORDER_ID'", CurrentCheck, CurrentDOB)).FirstOrDefault()
				If Not Record Is Nothing Then
					' The attribute name fills both name fields, and ATTTEXT goes in the slot
					' where InsertSOS passes its formatted time. A False result is only logged, so
					' one failed insert does not stop the later attributes.
					If Not InsertRow(Brinofen.BusinessObjects.LiveLink.Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.Comment), "ATO_ORDER_ID", "ATO_ORDER_ID", CurrentCheck, CurrentTransactionTime, 0, 0, CurrentEmployee, CurrentEmployeeName, Record.Item("ATTTEXT"), 0, CurrentRegisterID, 0, 0, CurrentDOB, 0, 0, CurrentTransactionVersion, "", Nothing) Then
						LogEvent(System.Diagnostics.EventLogEntryType.Error, "Insert ExtraControlInfoData - ATO_ORDER_ID - from GNDSALE: Failed to insert record for check=[{0}], transaction time=[{1}]", CurrentCheck, CurrentTransactionTime)
					End If
				End If
				' order source type
				Record = GCHKINFO.Tables("GCHKINFO").Select(String.Format("CHECKID = {0} AND DOB = '{1}' AND ATTNAME = 'SOURCE_TYPE'", CurrentCheck, CurrentDOB)).FirstOrDefault()
				If Not Record Is Nothing Then
					If Not InsertRow(Brinofen.BusinessObjects.LiveLink.Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.Comment), "SOURCE_TYPE", "SOURCE_TYPE", CurrentCheck, CurrentTransactionTime, 0, 0, CurrentEmployee, CurrentEmployeeName, Record.Item("ATTTEXT"), 0, CurrentRegisterID, 0, 0, CurrentDOB, 0, 0, CurrentTransactionVersion, "", Nothing) Then
						LogEvent(System.Diagnostics.EventLogEntryType.Error, "Insert ExtraControlInfoData - SOURCE_TYPE - from GNDSALE: Failed to insert record for check=[{0}], transaction time=[{1}]", CurrentCheck, CurrentTransactionTime)
					End If
				End If
				' order external id
				Record = GCHKINFO.Tables("GCHKINFO").Select(String.Format("CHECKID = {0} AND DOB = '{1}' AND ATTNAME = 'EXTERNAL_ORDER_ID'", CurrentCheck, CurrentDOB)).FirstOrDefault()
				If Not Record Is Nothing Then
					If Not InsertRow(Brinofen.BusinessObjects.LiveLink.Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.Comment), "EXTERNAL_ORDER_ID", "EXTERNAL_ORDER_ID", CurrentCheck, CurrentTransactionTime, 0, 0, CurrentEmployee, CurrentEmployeeName, Record.Item("ATTTEXT"), 0, CurrentRegisterID, 0, 0, CurrentDOB, 0, 0, CurrentTransactionVersion, "", Nothing) Then
						LogEvent(System.Diagnostics.EventLogEntryType.Error, "Insert ExtraControlInfoData - EXTERNAL_ORDER_ID - from GNDSALE: Failed to insert record for check=[{0}], transaction time=[{1}]", CurrentCheck, CurrentTransactionTime)
					End If
				End If
				' customer destination type
				Record = GCHKINFO.Tables("GCHKINFO").Select(String.Format("CHECKID = {0} AND DOB = '{1}' AND ATTNAME = 'DESTINATION_TYPE'", CurrentCheck, CurrentDOB)).FirstOrDefault()
				If Not Record Is Nothing Then
					If Not InsertRow(Brinofen.BusinessObjects.LiveLink.Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.Comment), "DESTINATION_TYPE", "DESTINATION_TYPE", CurrentCheck, CurrentTransactionTime, 0, 0, CurrentEmployee, CurrentEmployeeName, Record.Item("ATTTEXT"), 0, CurrentRegisterID, 0, 0, CurrentDOB, 0, 0, CurrentTransactionVersion, "", Nothing) Then
						LogEvent(System.Diagnostics.EventLogEntryType.Error, "Insert ExtraControlInfoData - DESTINATION_TYPE - from GNDSALE: Failed to insert record for check=[{0}], transaction time=[{1}]", CurrentCheck, CurrentTransactionTime)
					End If
				End If
				' customer order mode
				Record = GCHKINFO.Tables("GCHKINFO").Select(String.Format("CHECKID = {0} AND DOB = '{1}' AND ATTNAME = 'ORDER_MODE'", CurrentCheck, CurrentDOB)).FirstOrDefault()
				If Not Record Is Nothing Then
					If Not InsertRow(Brinofen.BusinessObjects.LiveLink.Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.Comment), "ORDER_MODE", "ORDER_MODE", CurrentCheck, CurrentTransactionTime, 0, 0, CurrentEmployee, CurrentEmployeeName, Record.Item("ATTTEXT"), 0, CurrentRegisterID, 0, 0, CurrentDOB, 0, 0, CurrentTransactionVersion, "", Nothing) Then
						LogEvent(System.Diagnostics.EventLogEntryType.Error, "Insert ExtraControlInfoData - ORDER_MODE - from GNDSALE: Failed to insert record for check=[{0}], transaction time=[{1}]", CurrentCheck, CurrentTransactionTime)
					End If
				End If
				' customer order reference
				Record = GCHKINFO.Tables("GCHKINFO").Select(String.Format("CHECKID = {0} AND DOB = '{1}' AND ATTNAME = 'ORDER_REFERENCE_ID'", CurrentCheck, CurrentDOB)).FirstOrDefault()
				If Not Record Is Nothing Then
					If Not InsertRow(Brinofen.BusinessObjects.LiveLink.Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.Comment), "ORDER_REFERENCE_ID", "ORDER_REFERENCE_ID", CurrentCheck, CurrentTransactionTime, 0, 0, CurrentEmployee, CurrentEmployeeName, Record.Item("ATTTEXT"), 0, CurrentRegisterID, 0, 0, CurrentDOB, 0, 0, CurrentTransactionVersion, "", Nothing) Then
						LogEvent(System.Diagnostics.EventLogEntryType.Error, "Insert ExtraControlInfoData - ORDER_REFERENCE_ID - from GNDSALE: Failed to insert record for check=[{0}], transaction time=[{1}]", CurrentCheck, CurrentTransactionTime)
					End If
				End If
				' customer name verbose
				Record = GCHKINFO.Tables("GCHKINFO").Select(String.Format("CHECKID = {0} AND DOB = '{1}' AND ATTNAME = 'CUSTOMER_NAME'", CurrentCheck, CurrentDOB)).FirstOrDefault()
				If Not Record Is Nothing Then
					If Not InsertRow(Brinofen.BusinessObjects.LiveLink.Sales.GetRecordType(BusinessObjects.LiveLink.SalesRecordType.Comment), "CUSTOMER_NAME", "CUSTOMER_NAME", CurrentCheck, CurrentTransactionTime, 0, 0, CurrentEmployee, CurrentEmployeeName, Record.Item("ATTTEXT"), 0, CurrentRegisterID, 0, 0, CurrentDOB, 0, 0, CurrentTransactionVersion, "", Nothing) Then
						LogEvent(System.Diagnostics.EventLogEntryType.Error, "Insert ExtraControlInfoData - CUSTOMER_NAME - from GNDSALE: Failed to insert record for check=[{0}], transaction time=[{1}]", CurrentCheck, CurrentTransactionTime)
					End If
				End If
			End If
		Catch ex As Exception
			' An exception, such as a missing ATTTEXT column, ends the method here, so attributes
			' after the failing one are not inserted.
			LogEvent(System.Diagnostics.EventLogEntryType.Error, "Insert Extra Control Info Data Exception: {0}", ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Hours and minutes for the first item and the order total come in as arguments, while tender
	''' and turn times are read from GNDTNDR and GNDTURN for the current check. Each time becomes an
	''' "S" row whose second code marks the event (F, T, A, B or U) and whose value is the time
	''' rendered as dd-MMM-yyyy HH:mm:ss.
	''' </summary>
	Private Sub InsertSOS(ByVal OrderHour As Integer, ByVal OrderMin As Integer, ByVal CloseHour As Integer, ByVal CloseMin As Integer)
		Try
			Dim TimeType As String = String.Empty
			Dim Timestamp As Date
			Dim EmpID As Integer
			Dim ManagerID As Object

			' Zero for both hour and minute is treated as not recorded, so an event at exactly
			' 00:00 is never written.
			If (OrderHour <> 0 OrElse OrderMin <> 0) Then
				' The string is implicitly converted to Date, which depends on CurrentDOB parsing
				' in the current culture. For example, hour 9 and minute 5 give "<DOB> 09:05",
				' which is written back as "dd-MMM-yyyy 09:05:00".
				Timestamp = String.Format("{0} {1:00}:{2:00}", CurrentDOB, OrderHour, OrderMin)
				InsertRow("S", "F", "FirstItem", CurrentCheck, CurrentTransactionTime, 0, 0, CurrentEmployee, CurrentEmployeeName, Format(Timestamp, "dd-MMM-yyyy HH:mm:ss"), 0, CurrentRegisterID, CurrentApplyTax, 0, CurrentDOB, 0, 0, CurrentTransactionVersion, "", Nothing)
			End If

			If (CloseHour <> 0 OrElse CloseMin <> 0) Then
				Timestamp = String.Format("{0} {1:00}:{2:00}", CurrentDOB, CloseHour, CloseMin)
				InsertRow("S", "T", "OrderTotal", CurrentCheck, CurrentTransactionTime, 0, 0, CurrentEmployee, CurrentEmployeeName, Format(Timestamp, "dd-MMM-yyyy HH:mm:ss"), 0, CurrentRegisterID, CurrentApplyTax, 0, CurrentDOB, 0, 0, CurrentTransactionVersion, "", Nothing)
			End If

			Dim Records As DataRow()
			Dim Record As DataRow
			' Only tenders with TYPE = 1 on this check and date are taken. Each matching tender
			' adds its own AmountTender row, so several tenders give several rows.
			Records = GNDTNDR.Tables("GNDTNDR").Select(String.Format("CHECK = {0} AND TYPE = 1 AND DATE = '{1}'", CurrentCheck, CurrentDOB))
			If Not Records Is Nothing Then
				For Each Record In Records
					EmpID = CInt(EvalNull(Record.Item("EMPLOYEE"), "0"))
					ManagerID = EvalNull(Record.Item("MANAGER"))
					' Tender times carry only an hour and a minute, so their seconds are always
					' :00. A null HOUR or MINUTE becomes 0.
					Timestamp = String.Format("{0} {1:00}:{2:00}", CurrentDOB, CInt(EvalNull(Record.Item("HOUR"), "0")), CInt(EvalNull(Record.Item("MINUTE"), "0")))
					InsertRow("S", "A", "AmountTender", CurrentCheck, CurrentTransactionTime, 0, 0, CurrentEmployee, CurrentEmployeeName, Format(Timestamp, "dd-MMM-yyyy HH:mm:ss"), 0, CurrentRegisterID, CurrentApplyTax, 0, CurrentDOB, 0, 0, CurrentTransactionVersion, "", Nothing)
				Next
			End If

			Dim Hour As Integer
			Dim Minute As Integer
			Dim Second As Integer
			' Each turn-time row can add up to two rows: an assembly bump from the READY fields
			' and a dispatch from the DrvOut fields.
			Records = GNDTURN.Tables("GNDTURN").Select(String.Format("CHECK = {0} AND DOB = '{1}'", CurrentCheck, CurrentDOB))
			If Not Records Is Nothing Then
				For Each Record In Records
					' record ready
					Hour = CInt(EvalNull(Record.Item("READYHOUR"), "0"))
					Minute = CInt(EvalNull(Record.Item("READYMIN"), "0"))
					Second = CInt(EvalNull(Record.Item("READYSEC"), "0"))
					' A time is skipped only when hour, minute and second are all zero, so
					' 00:00:30 is still written. Unlike the tender and argument times, these times
					' keep their seconds.
					If Not (Hour = 0 AndAlso Minute = 0 AndAlso Second = 0) Then
						Timestamp = String.Format("{0} {1:00}:{2:00}:{3:00}", CurrentDOB, Hour, Minute, Second)
						InsertRow("S", "B", "AssemblyBump", CurrentCheck, CurrentTransactionTime, 0, 0, CurrentEmployee, CurrentEmployeeName, Format(Timestamp, "dd-MMM-yyyy HH:mm:ss"), 0, CurrentRegisterID, CurrentApplyTax, 0, CurrentDOB, 0, 0, CurrentTransactionVersion, "", Nothing)
					End If
					' driver out on delivery
					Hour = CInt(EvalNull(Record.Item("DrvOutHour"), "0"))
					Minute = CInt(EvalNull(Record.Item("DrvOutMin"), "0"))
					Second = CInt(EvalNull(Record.Item("DrvOutSec"), "0"))
					If Not (Hour = 0 AndAlso Minute = 0 AndAlso Second = 0) Then
						Timestamp = String.Format("{0} {1:00}:{2:00}:{3:00}", CurrentDOB, Hour, Minute, Second)
						InsertRow("S", "U", "Dispatch", CurrentCheck, CurrentTransactionTime, 0, 0, CurrentEmployee, CurrentEmployeeName, Format(Timestamp, "dd-MMM-yyyy HH:mm:ss"), 0, CurrentRegisterID, CurrentApplyTax, 0, CurrentDOB, 0, 0, CurrentTransactionVersion, "", Nothing)
					End If
				Next
			End If
		Catch ex As Exception
			' Any conversion or insert exception ends the remaining events for this check.
			LogEvent(System.Diagnostics.EventLogEntryType.Error, "Insert SOS Exception: {0}", ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Returns the ATTText of the first ATO_ORDER_ID attribute for the current check. When there is
	''' none it returns "-1", and the caller treats a negative value as no ATO order.
	''' </summary>
	Private Function GetATOOrderID() As Object
		Dim Records As DataRow()
		Dim Result As String
		Records = GCHKINFO.Tables("GCHKINFO").Select(String.Format("CHECKID = {0} AND DOB = '{1}' AND ATTNAME = 'ATO_ORDER_ID'", CurrentCheck, CurrentDOB))
		If Not Records Is Nothing AndAlso Records.Length > 0 Then
			Result = Records(0).Item("ATTText")
		Else
			' Result is a String, so this stores the text "-1" rather than a number.
			Result = -1
		End If
		Return Result
	End Function

	''' <summary>
	''' Runs only when AlohaCaptureDeliveryInformation is on. It follows the ATO order id through
	''' the delivery run assignment, order header and delivery run tables, and writes one
	''' quick-service SOS row for each timestamp it can parse.
	''' </summary>
	Private Sub InsertDriverSOS()
		If AlohaCaptureDeliveryInformation Then
			' An empty ATO connection string is logged as a configuration error, and nothing is
			' written for the check.
			If AlohaATOConnectionString = "" Then
				LogEvent(System.Diagnostics.EventLogEntryType.Error, "AlohaATOConnectionString configuration was not specified", "")
				Return
			End If
			Dim DeliveryRunOrderAssignmentArray As DataRow()
			Dim OrderHeaderArray As DataRow()
			Dim DeliveryRunArray As DataRow()
			Dim DeliveryRunID As String = Nothing
			Try
				Dim OrderID As String = GetATOOrderID()

				' OrderID is a String compared with a number, so it is converted first. "-1" exits
				' here, and a non-numeric id throws and is logged by the Catch.
				If OrderID < 0 Then Exit Sub
				' OrderID is placed unquoted in the filter, so the match needs a numeric ATO order
				' id.
				DeliveryRunOrderAssignmentArray = DELIVERYRUNORDERASSIGNMENT.Tables("DELIVERYRUNORDERASSIGNMENT").Select(String.Format("OrderID = {0}", OrderID))

				If Not DeliveryRunOrderAssignmentArray Is Nothing AndAlso DeliveryRunOrderAssignmentArray.Length > 0 Then
					Dim OrderAssignedTimeStamp As DateTime
					' A null or unparseable LastModifiedTimeStamp is skipped without a log entry.
					' A parsed value produces both the arrival row and the assign row with the
					' same time, passing the hour as a number and the minute and second as
					' strings.
					If IsDBNull(DeliveryRunOrderAssignmentArray(0).Item("LastModifiedTimeStamp")) = False AndAlso DateTime.TryParse(DeliveryRunOrderAssignmentArray(0).Item("LastModifiedTimeStamp"), OrderAssignedTimeStamp) Then
						InsertRowQuickServiceSOS("Driver-arrival-time", "Driver-arrival-time", OrderAssignedTimeStamp.Hour, CStr(OrderAssignedTimeStamp.Minute), CStr(OrderAssignedTimeStamp.Second))
						InsertRowQuickServiceSOS("Check-assign-time", "Check-assign-time", OrderAssignedTimeStamp.Hour, CStr(OrderAssignedTimeStamp.Minute), CStr(OrderAssignedTimeStamp.Second))
					End If
					' The run id is taken from the first assignment even when its timestamp was
					' skipped, so the return time below can still be written.
					DeliveryRunID = DeliveryRunOrderAssignmentArray(0).Item("DeliveryRunID")
				End If

				' The order header lookup runs whether or not an assignment row was found.
				OrderHeaderArray = ORDERHEADER.Tables("ORDERHEADER").Select(String.Format("OrderID = {0}", OrderID))
				If Not OrderHeaderArray Is Nothing AndAlso OrderHeaderArray.Length > 0 Then
					Dim OrderHeaderDispatchTime As DateTime
					Dim OrderHeaderClosedTimeTime As DateTime
					' Dispatch and closed times are handled independently, so either one can be
					' written without the other.
					If IsDBNull(OrderHeaderArray(0).Item("DispatchTime")) = False AndAlso DateTime.TryParse(OrderHeaderArray(0).Item("DispatchTime"), OrderHeaderDispatchTime) Then
						InsertRowQuickServiceSOS("Driver-dispatch-time", "Driver-dispatch-time", OrderHeaderDispatchTime.Hour, CStr(OrderHeaderDispatchTime.Minute), CStr(OrderHeaderDispatchTime.Second))
					End If
					If IsDBNull(OrderHeaderArray(0).Item("ClosedTime")) = False AndAlso DateTime.TryParse(OrderHeaderArray(0).Item("ClosedTime"), OrderHeaderClosedTimeTime) Then
						InsertRowQuickServiceSOS("Check-closure-time", "Check-closure-time", OrderHeaderClosedTimeTime.Hour, CStr(OrderHeaderClosedTimeTime.Minute), CStr(OrderHeaderClosedTimeTime.Second))
					End If
				End If
				' Without an assignment row there is no run id, so no return time is written.
				If Not DeliveryRunID Is Nothing Then
					Dim DeliveryRunTimeStamp As DateTime
					DeliveryRunArray = DELIVERYRUN.Tables("DELIVERYRUN").Select(String.Format("DeliveryRunID = {0}", DeliveryRunID))
					If Not DeliveryRunArray Is Nothing AndAlso DeliveryRunArray.Length > 0 Then
						' The InTime of the first matching run gives the driver return time. A
						' null or unparseable value writes nothing.
						If IsDBNull(DeliveryRunArray(0).Item("InTime")) = False AndAlso DateTime.TryParse(DeliveryRunArray(0).Item("InTime"), DeliveryRunTimeStamp) Then
							InsertRowQuickServiceSOS("Driver-return-time", "Driver-return-time", DeliveryRunTimeStamp.Hour, CStr(DeliveryRunTimeStamp.Minute), CStr(DeliveryRunTimeStamp.Second))
						End If
					End If
				End If

			Catch ex As Exception
				' An exception here stops any later delivery timestamps for this check.
				LogEvent(System.Diagnostics.EventLogEntryType.Error, "Insert Driver SOS Exception: {0}", ex.ToString)
			End Try
		End If
	End Sub

End Class
