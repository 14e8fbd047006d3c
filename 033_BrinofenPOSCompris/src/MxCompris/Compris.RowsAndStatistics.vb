' Writes point-of-sale rows into tbSalesMain through the connection and transaction held on the
' class, so every statement joins the caller's open transaction. Item rows are inserted with their
' identity returned, the header row of a transaction version is rewritten, and rows of a negative
' transaction version are patched with header and clerk data. Sale statistics are turned into
' reduction, opening/closing reading and drawer-pull rows, and a send step runs only after at
' least one of those rows is added. Each method catches its own exceptions, logs them through
' AlertAndLogEvent and reports failure by return value (-1 or False) instead of throwing.
Imports System.Diagnostics
Imports System.ComponentModel

Imports System.Xml

Imports Brinofen.Services.LiveLink
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.Common
Imports Brinofen.Common.Data
Imports Brinofen.POS.Common

Namespace MxCompris
Partial Public Class Compris


	''' <summary>
	''' Inserts one row and returns the identity the database assigned to it, or -1 if anything in
	''' building or executing the insert throws; callers must check for -1 because no exception
	''' escapes.
	''' </summary>
	Private Function AddItemRowDB(Type As String, SubType As String, SubTypeDescription As String,
	POSTransactionId As Long, TerminalId As Integer, CustomerId As Integer, Time As Date,
	Amount As Double, Quantity As Double, Description As String, Id As Integer,
	OperatorId As Integer, OperatorName As String, TaxExempt As Boolean,
	ItemTax As System.Nullable(Of Decimal), RecordSequenceNo As Integer, TransactionVersion As Integer,
	posServiceType As SalesServiceType, ActivateTrigger As Boolean, Optional ByVal ParentId As Long = 0,
	Optional ByVal businessDay As DateTime = Nothing,
	Optional ByVal AdditionalInfo As XmlDocument = Nothing) As Long

		Dim RowId As Long = -1

		Try

			' DateAdded takes the database's own current-date function and ItemTax is wrapped by
			' DBFactory.ConvertToCurrency, so the SQL text depends on the dialect DBFactory
			' targets rather than on a client value.
			Using InsertRowCommand As IDbCommand = DBFactory.CreateCommand("INSERT INTO [tbSalesMain] " +
			"(RecordType, TransactionID, RecordSubType, EntityID, RegisterID, " +
			"PollDate, PollCount, PollAmount, ClerkID, ClerkName, CustomerID, Synced, " +
			"PluCodeID, PluCode, SequenceNO, Flag, PriceLevel, ApplyTax, DateAdded, SubTypeDescription, " +
			"POSTransactionID, TransactionVersion, ParentId, ItemTax,BusinessDay, AdditionalInfo) " +
			"VALUES (@RecordType, @TransactionID, @RecordSubType, @EntityID, @RegisterID, " +
			"@PollDate, @PollCount, @PollAmount, @ClerkID, @ClerkName, @CustomerID, @Synced, " +
			 "@PluCodeID, @PluCode, @SequenceNo, @Flag, @PriceLevel, @ApplyTax, " + DBFactory.DateFunctionName + ", @SubTypeDescription, @POSTransactionID, " +
			"@TransactionVersion, @ParentId, " + DBFactory.ConvertToCurrency("@ItemTax") + ", @BusinessDay, @AdditionalInfo)", Me.DBConnection, Me.DBTransaction)

			CreateParameter(InsertRowCommand, "@RecordType", Type)
			' TransactionID and EntityID come from the class's current fields, not from the
			' arguments, so the caller must have set the current transaction before inserting rows
			' for it.
			CreateParameter(InsertRowCommand, "@TransactionID", TransactionId)
			' In VB a string compared with Nothing is also equal when it is empty, so both a null
			' and an empty SubType are stored as an empty string.
			CreateParameter(InsertRowCommand, "@RecordSubType", IIf(SubType = Nothing, String.Empty, SubType))
			CreateParameter(InsertRowCommand, "@EntityID", EntityId)
			CreateParameter(InsertRowCommand, "@RegisterID", TerminalId)
			' PollDate is sent as text in 24-hour form with a month abbreviation taken from the
			' current culture, so the database must accept that text as a date.
			CreateParameter(InsertRowCommand, "@PollDate", Time.ToString("dd-MMM-yyyy HH:mm:ss"))
			CreateParameter(InsertRowCommand, "@PollCount", Quantity)
			CreateParameter(InsertRowCommand, "@PollAmount", Amount)
			CreateParameter(InsertRowCommand, "@ClerkID", OperatorId)
			CreateParameter(InsertRowCommand, "@ClerkName", IIf(OperatorName Is Nothing, String.Empty, OperatorName))
			CreateParameter(InsertRowCommand, "@CustomerID", CustomerId)
			CreateParameter(InsertRowCommand, "@Synced", Synced_Temporary)
			CreateParameter(InsertRowCommand, "@PluCodeID", Id)
			CreateParameter(InsertRowCommand, "@PluCode", IIf(Description Is Nothing, String.Empty, Description))
			CreateParameter(InsertRowCommand, "@SequenceNo", RecordSequenceNo)
			CreateParameter(InsertRowCommand, "@Flag", posServiceType)
			' The PriceLevel column carries the ActivateTrigger flag.
			CreateParameter(InsertRowCommand, "@PriceLevel", ActivateTrigger)
			' The column stores the inverse of TaxExempt: an exempt row gets 0 and a taxable row
			' gets 1.
			CreateParameter(InsertRowCommand, "@ApplyTax", IIf(TaxExempt, 0, 1))
			CreateParameter(InsertRowCommand, "@SubTypeDescription", IIf(SubTypeDescription Is Nothing, String.Empty, SubTypeDescription))
			CreateParameter(InsertRowCommand, "@POSTransactionID", POSTransactionId)
			CreateParameter(InsertRowCommand, "@TransactionVersion", TransactionVersion)
			' A ParentId of zero or below, including the default, becomes NULL, so only a positive
			' id links the row to a parent row.
			CreateParameter(InsertRowCommand, "@ParentId", IIf(ParentId <= 0, DBNull.Value, ParentId))
			CreateParameter(InsertRowCommand, "@ItemTax", IIf(ItemTax.HasValue, ItemTax, DBNull.Value))
			' BusinessDay is stored only when the configuration enables it and a value was
			' supplied; an omitted DateTime argument equals Nothing (DateTime.MinValue), which is
			' written as NULL.
			CreateParameter(InsertRowCommand, "@BusinessDay", IIf(LiveLinkConfiguration.ComprisBusinessDayEnabled, IIf(businessDay = Nothing, DBNull.Value, businessDay), DBNull.Value))

			' The XML is stored as its InnerXml text; without a document the column gets NULL.
			CreateParameter(InsertRowCommand, "@AdditionalInfo", If(AdditionalInfo IsNot Nothing, AdditionalInfo.InnerXml, DBNull.Value))
			InsertRowCommand.ExecuteNonQuery()

			' The identity is read from the same command right after the insert and before the
			' Using block disposes it.
			RowId = DBFactory.GetLastInsertedIdentityValue(InsertRowCommand)
			End Using
		Catch ex As Exception
			Me.AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddComboRowDB] - " & ex.Message)
		End Try

		Return RowId
	End Function

	''' <summary>
	''' Rewrites the header row ('H') of the current TransactionId for the given version; SET also
	''' overwrites RecordType, so passing a Type other than "H" changes what the row is. Returns
	''' False only when an exception occurs.
	''' </summary>
	Private Function UpdateRow(Type As String, SubType As String, SubTypeDescription As String,
	POSTransactionId As Integer, TerminalId As Integer, CustomerId As Integer, Time As Date,
	Amount As Double, Quantity As Double, Description As String, Id As Integer,
	OperatorId As Integer, OperatorName As String, TaxExempt As Boolean, RecordSequenceNo As Integer,
	TransactionVersion As Integer, Service As SalesServiceType) As Boolean

		Dim Result As Boolean = True
		Try
			Using UpdateRowCommand As IDbCommand = DBFactory.CreateCommand("UPDATE [tbSalesMain] " +
			"SET RecordType=@RecordType, RecordSubType=@RecordSubType, " +
			"EntityID=@EntityID, RegisterID=@RegisterID, PollDate=@PollDate, " +
			"PollCount=@PollCount, PollAmount=@PollAmount, ClerkID=@ClerkID, " +
			"ClerkName=@ClerkName, CustomerID=@CustomerID, Synced=@Synced, " +
			"PluCodeID=@PluCodeID, PluCode=@PluCode, SequenceNO=@SequenceNO, " +
			"Flag=@Flag, ApplyTax=@ApplyTax, " +
			"SubTypeDescription=@SubTypeDescription, " +
			"POSTransactionID=@POSTransactionID, " +
			"TransactionVersion=@TransactionVersion " +
			"WHERE RecordType='H' AND TransactionID=@TransactionID " +
			"AND TransactionVersion=@TransactionVersion", Me.DBConnection, Me.DBTransaction)

			' A sequence number of -1 asks for the next value from the class counter. For example,
			' with SequenceNo at 7 the row gets 7 and the counter moves to 8.
			If RecordSequenceNo = -1 Then
				RecordSequenceNo = Me.SequenceNo
				Me.SequenceNo += 1
			End If

			CreateParameter(UpdateRowCommand, "@RecordType", Type)
			CreateParameter(UpdateRowCommand, "@TransactionID", TransactionId)
			CreateParameter(UpdateRowCommand, "@RecordSubType", IIf(SubType = Nothing, String.Empty, SubType))
			CreateParameter(UpdateRowCommand, "@EntityID", EntityId)
			CreateParameter(UpdateRowCommand, "@RegisterID", TerminalId)
			CreateParameter(UpdateRowCommand, "@PollDate", Time.ToString("dd-MMM-yyyy HH:mm:ss"))
			CreateParameter(UpdateRowCommand, "@PollCount", Quantity)
			CreateParameter(UpdateRowCommand, "@PollAmount", Amount)
			CreateParameter(UpdateRowCommand, "@ClerkID", OperatorId)
			CreateParameter(UpdateRowCommand, "@ClerkName", IIf(OperatorName Is Nothing, String.Empty, OperatorName))
			CreateParameter(UpdateRowCommand, "@CustomerID", CustomerId)
			CreateParameter(UpdateRowCommand, "@Synced", Synced_Temporary)
			CreateParameter(UpdateRowCommand, "@PluCodeID", Id)
			CreateParameter(UpdateRowCommand, "@PluCode", IIf(Description Is Nothing, String.Empty, Description))
			CreateParameter(UpdateRowCommand, "@SequenceNo", RecordSequenceNo)
			CreateParameter(UpdateRowCommand, "@Flag", Service)
			CreateParameter(UpdateRowCommand, "@ApplyTax", IIf(TaxExempt, 0, 1))
			CreateParameter(UpdateRowCommand, "@SubTypeDescription", IIf(SubTypeDescription Is Nothing, String.Empty, SubTypeDescription))
			CreateParameter(UpdateRowCommand, "@POSTransactionID", POSTransactionId)
			CreateParameter(UpdateRowCommand, "@TransactionVersion", TransactionVersion)
			' The affected row count is not checked, so the method still returns True when no
			' header row matched.
			UpdateRowCommand.ExecuteNonQuery()
			End Using
		Catch ex As Exception
			Result = False
			Me.AlertAndLogEvent(EventLogEntryType.Error, "Exception: [UpdateRow] - " & ex.Message)
		End Try

		Return Result
	End Function

	''' <summary>
	''' For a negative TransactionVersion, copies PollDate, RegisterID, POSTransactionID and Flag
	''' from the version-0 header row of the same transaction onto every row of the current version
	''' through a self-join update. For version 0 or above nothing runs and True is returned.
	''' </summary>
	Private Function UpdateSOSTime() As Boolean
		Dim Result As Boolean = True
		Try
			If Me.TransactionVersion < 0 Then
				Using UpdateRowCommand As IDbCommand = DBFactory.CreateCommand("UPDATE tbSalesMain SET tbSalesMain.PollDate = Sale.PollDate, tbSalesMain.RegisterID = Sale.RegisterID, tbSalesMain.POSTransactionID = Sale.POSTransactionID, tbSalesMain.Flag = Sale.Flag FROM tbSalesMain JOIN tbSalesMain Sale ON tbSalesMain.TransactionId = Sale.TransactionId WHERE tbSalesMain.TransactionVersion = @TransactionVersion AND Sale.RecordType = 'H' AND Sale.TransactionId = @TransactionId AND Sale.TransactionVersion = 0 ", Me.DBConnection, Me.DBTransaction)
				CreateParameter(UpdateRowCommand, "@TransactionID", TransactionId)
				CreateParameter(UpdateRowCommand, "@TransactionVersion", TransactionVersion)
				UpdateRowCommand.ExecuteNonQuery()
				End Using
			End If
		Catch ex As Exception
			Result = False
			Me.AlertAndLogEvent(EventLogEntryType.Error, "Exception: [UpdateSOSTime] - " & ex.Message)
		End Try

		Return Result
	End Function

	''' <summary>
	''' Sets the clerk id and name on every row of the current transaction whose version equals the
	''' class's negative TransactionVersion. As with UpdateSOSTime, a non-negative version skips the
	''' update and still returns True.
	''' </summary>
	Private Function UpdateSOSDetails(clerkID As Integer, clerkName As String) As Boolean
		Dim result As Boolean = True
		Try
			If Me.TransactionVersion < 0 Then
				Using updateRowCommand As IDbCommand = DBFactory.CreateCommand("UPDATE tbSalesMain SET ClerkID = @ClerkID, ClerkName = @ClerkName WHERE TransactionVersion = @TransactionVersion AND TransactionId = @TransactionId ", Me.DBConnection, Me.DBTransaction)
				CreateParameter(updateRowCommand, "@TransactionID", TransactionId)
				CreateParameter(updateRowCommand, "@TransactionVersion", Me.TransactionVersion)
				CreateParameter(updateRowCommand, "@ClerkID", clerkID)
				CreateParameter(updateRowCommand, "@ClerkName", clerkName)
				updateRowCommand.ExecuteNonQuery()
				End Using
			End If
		Catch ex As Exception
			result = False
			Me.AlertAndLogEvent(EventLogEntryType.Error, "Exception: [UpdateSOSDetails] - " & ex.Message)
		End Try

		Return result
	End Function

	''' <summary>
	''' Walks the collected sale statistics and matches them by exact name, ignoring any other name.
	''' Pickups are summed into one drawer-pull row written after the loop, while the other cases
	''' add their rows immediately and return False on the first failed AddRow.
	''' </summary>
	Private Function AddStatistics() As Boolean
		Dim Result As Boolean = True
		Try
			Dim statistic As SaleStatistic
			Dim personalPullCount As Integer = 0
			Dim personalPull As Double = 0
			Dim globalPullInserted As Boolean = False
			Dim addendumInserted As Boolean = False
			For Each statistic In Me.SaleStats.Statistics

				Select Case statistic.Name

					Case "pickups"

						' Pickup counts and amounts are only accumulated here; a single DrawerPull
						' row is built from the totals after the loop.
						personalPullCount += statistic.Quantity
						personalPull += statistic.Amount
						globalPullInserted = True

					Case "total-reductions"

						If statistic.Amount <> 0 Then
							' Statistic amounts arrive in hundredths, so 1250 becomes 12.5 before
							' it is stored.
							statistic.Amount /= 100
						End If
						' The reduction row's transaction id is the business date text followed by
						' the POS transaction id text.
						Dim cashOutTransactionId As String = String.Format("{0}{1}", Me.SaleStats.BusinessDate, Me.SaleStats.TransactionId)
						If Not AddRow("C", "RED", "Reduction", cashOutTransactionId, Me.SaleStats.TerminalId, 0, Me.SaleStats.Time, statistic.Amount, statistic.Quantity, String.Empty, 0, Me.SaleStats.Operator.OperatorId, Me.SaleStats.Operator.OperatorName, Me.SaleStats.Operator.ShiftId, False, Nothing, Nothing, False, String.Empty, -1, SaleStats.BusinessDate) Then
							Result = False
							Return Result
						End If
						addendumInserted = True

					Case "nonreset-opening", "forever-opening"

						' Opening readings are recorded only for the shift id -1 case, for
						' "actual" statistics with the Day flag set.
						If Me.SaleStats.Operator.ShiftId = -1 _
						AndAlso statistic.Type = "actual" _
						AndAlso statistic.Day Then

							' Builds a negative id from the business date, "00" and the terminal
							' id. For example, a business date of 1234 and terminal 3 give
							' "1234003", which becomes -1234003. CLng throws on non-numeric text,
							' and the outer Catch turns that into False.
							Dim historicalTransactionId As Long = (CLng(String.Format("{0}00{1}", SaleStats.BusinessDate, Me.SaleStats.TerminalId)) * -1)
							Dim comName As String = String.Empty
							If statistic.Name = "forever-opening" Then
								comName = "ForeverOpeningReading"
							Else
								comName = "OpeningReading"
							End If
							If Not AddRow("C", comName, comName, historicalTransactionId, Me.SaleStats.TerminalId, 0, Me.SaleStats.Time, (statistic.Amount / 100.0), statistic.Quantity, String.Empty, 0, Me.SaleStats.Operator.OperatorId, Me.SaleStats.Operator.OperatorName, Me.SaleStats.Operator.ShiftId, False, Nothing, Nothing, False, String.Empty, -1, SaleStats.BusinessDate) Then
								Result = False
								Return Result
							End If

							addendumInserted = True

						End If

					Case "forever-total", "non-reset-total"

						' Closing readings follow the opening rule and are also skipped when the
						' statistics are flagged as opening statistics.
						If Not Me.SaleStats.OpeningStatistic _
						AndAlso Me.SaleStats.Operator.ShiftId = -1 _
						AndAlso statistic.Type = "actual" _
						AndAlso statistic.Day Then

							' The "01" infix keeps closing ids apart from opening ids. With the
							' same date 1234 and terminal 3 this gives -1234013 instead of
							' -1234003.
							Dim historicalTransactionId As Long = (CLng(String.Format("{0}01{1}", SaleStats.BusinessDate, Me.SaleStats.TerminalId)) * -1)
							Dim comName As String = String.Empty
							If statistic.Name = "forever-total" Then
								comName = "ForeverClosingReading"
							Else
								comName = "ClosingReading"
							End If
							If Not AddRow("C", comName, comName, historicalTransactionId, Me.SaleStats.TerminalId, 0, Me.SaleStats.Time, (statistic.Amount / 100.0), statistic.Quantity, String.Empty, 0, Me.SaleStats.Operator.OperatorId, Me.SaleStats.Operator.OperatorName, Me.SaleStats.Operator.ShiftId, False, Nothing, Nothing, False, String.Empty, -1, SaleStats.BusinessDate) Then
								Result = False
								Return Result
							End If

							addendumInserted = True

						End If

				End Select


			Next

			If globalPullInserted Then

				' After this lookup a nonzero Me.TransactionId is treated as an existing
				' transaction for the same POS id, time and register, and only a warning is
				' logged, so the drawer pull is not written twice.
				Me.GetTransactionId(SaleStats.TransactionId, SaleStats.Time, Me.SaleStats.TerminalId)
				If Me.TransactionId <> 0 Then
					Me.AlertAndLogEvent(System.Diagnostics.EventLogEntryType.Warning, "Info: [AddStatistics] - Transaction already exists (POSTransactionId=" & SaleStats.TransactionId & ", PollDate=" & SaleStats.Time.ToString("dd-MMM-yyyy HH:mm:ss") & ", RegisterID=" & Me.SaleStats.TerminalId & ")")
				Else

					If personalPull <> 0 Then
						personalPull /= 100
					End If

					' The description packs the security operator as "id, name", and the POS
					' transaction id is also passed in the Id slot.
					If Not AddRow("C", "5", "DrawerPull", Me.SaleStats.TransactionId, Me.SaleStats.TerminalId, 0, Me.SaleStats.Time, personalPull, personalPullCount, Me.SaleStats.SecurityOperator.OperatorId & ", " & Me.SaleStats.SecurityOperator.OperatorName, Me.SaleStats.TransactionId, Me.SaleStats.Operator.OperatorId, Me.SaleStats.Operator.OperatorName, Me.SaleStats.Operator.ShiftId, False, Nothing, Nothing, False, String.Empty, -1, Me.SaleStats.BusinessDate) Then
						Result = False
						Return Result
					Else
						addendumInserted = True
					End If
				End If
			End If

			' The ready-to-send step runs only if some row was added; if it fails the result
			' becomes False, but the rows already added stay.
			If addendumInserted Then
				If Not MarkReadyToSend() Then
					Result = False
				End If
			End If

		Catch ex As Exception
			' Any exception, including a failed numeric conversion of a built id, ends the method
			' with False after logging.
			Result = False
			Me.AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddStatistics] - " & ex.Message)
		End Try

		Return Result
	End Function

End Class
End Namespace
