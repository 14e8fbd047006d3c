Imports Brinofen.BusinessObjects
Imports Brinofen.BusinessObjects.CashManagement
Imports Brinofen.Data

''' <summary>
''' Shared service methods over the float count data calls. Every data call that is wrapped goes
''' through the "Service Policy". When that policy does not rethrow, reads return Nothing and
''' writes return -1.
''' </summary>
Public Class BankingFloatCountService

	''' <summary>
	''' Select float count list.
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function SelectFloatCountList(ByVal entityID As Long, ByVal startDate As Date, ByVal endDate As Date, ByVal bankingTypeID As Integer) As FloatCountList
		Dim result As New FloatCountList
		' Both dates are inclusive and each day gets one entry, so 1st to 3rd gives three
		' entries. If startDate is after endDate, the list is empty.
		Do While startDate <= endDate
			' Days with no stored count add Nothing, so each item's position still matches its
			' day offset from startDate.
			result.Add(SelectFloatCount(entityID, startDate, bankingTypeID))
			startDate = startDate.AddDays(1)
		Loop
		Return result
	End Function

	''' <summary>
	''' Select float count.
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function SelectFloatCount(ByVal entityID As Long, ByVal selectedDate As Date, ByVal bankingTypeID As Integer) As FloatCount
		Dim dataRow As DataRow = SelectFloat(entityID, selectedDate, bankingTypeID)
		Dim floatCount As FloatCount = Nothing
		Try
			If dataRow IsNot Nothing Then
				floatCount = New FloatCount(dataRow)
			End If
		Catch ex As Exception
			' HandleException returns True when the policy wants the exception rethrown.
			' Otherwise the error is swallowed and the method returns Nothing, so callers
			' cannot tell a failure from "no row".
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
		End Try
		Return floatCount

	End Function

	''' <summary>
	''' Select float.
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function SelectFloat(ByVal entityID As Long, ByVal selectedDate As Date, ByVal bankingTypeID As Integer) As DataRow

		Dim result As DataSet = Nothing
		Try

			' Always passes True in the position where the reader overload passes its create
			' flag.
			result = BankingFloatCountData.qryRENVATECBankingFloatCount_Select(entityID, selectedDate, bankingTypeID, True, "table0", Nothing, Nothing, 0, False)
		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
		End Try

		' Only the first row of the first table is used, and any further rows are ignored. An
		' empty or missing result gives Nothing.
		If ServicesUtility.DataSetHasRows(result) Then
			Return result.Tables(0).Rows(0)
		Else
			Return Nothing
		End If

	End Function

	''' <summary>
	''' Selects the banking float count.
	''' </summary>
	''' <param name="entityID">The entity ID to select banking float count for.</param>
	''' <param name="selectedDate">The selected date.</param>
	''' <param name="bankingTypeID">The banking type ID.</param>
	''' <param name="create">if set to <c>true</c> create.</param>
	''' <returns></returns>
	Public Shared Function SelectFloatCount(ByVal entityID As Long, ByVal selectedDate As Date, ByVal bankingTypeID As Integer, ByVal create As Boolean) As FloatCount

		Dim floatCount As FloatCount = Nothing

		Try

			Using idr As IDataReader = BankingFloatCountData.qryRENVATECBankingFloatCount_Select_Reader(entityID, selectedDate, bankingTypeID, create, Nothing)
				If idr.Read Then
					' Only the first row is read, and no row gives Nothing.
					floatCount = New FloatCount(idr, True)
				End If
			End Using
		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
		End Try

		Return floatCount

	End Function

	''' <summary>
	''' Records both authoriser names and the comments against one float count. Returns the
	''' affected row count, or -1 on a swallowed failure.
	''' </summary>
	Public Shared Function Authorise(ByVal comments As String, ByVal authorisedBy1 As String, ByVal authorisedBy2 As String, ByVal floatcountID As Long) As Integer

		' Stays -1 when the call failed and the policy swallowed the exception, which sets it
		' apart from an update that affected 0 rows.
		Dim rowCount As Integer = -1
		Try
			rowCount = BankingFloatCountData.qryRENVATECBankingFloatCount_Authorise(comments, authorisedBy1, authorisedBy2, floatcountID, Nothing, 0, False)
		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
		End Try

		Return rowCount

	End Function

	''' <summary>
	''' Update the cash count information from the cashcount screen
	''' </summary>
	''' <param name="count">The cash count, only update the cash data</param>
	''' <param name="floatCountID">The float count row to update</param>
	''' <returns></returns>
	Public Shared Function UpdateFromCashCount(floatCountRefID As Long, count As CashCount, ByVal floatcountID As Long, ByVal transaction As SqlClient.SqlTransaction) As Integer

		Dim rowCount As Integer = -1
		Try
			' Only the amount to compare, total and variance come from the count. The safe,
			' count reference and petty cash arguments all get MinValue, matching the
			' summary's "only update the cash data".
			rowCount = BankingFloatCountData.qryRENVATECBankingFloatCount_Update(floatCountRefID, count.AmountToCompare, count.Total, count.Variance,
			 Double.MinValue, Double.MinValue, Long.MinValue, Long.MinValue, Double.MinValue, floatcountID, transaction, 0, False)
		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
		End Try

		Return rowCount

	End Function
	''' <summary>
	''' Overwrites every stored amount and count reference on the row with the values given,
	''' outside any transaction. Returns the affected row count, or -1.
	''' </summary>
	Public Shared Function Update(ByVal floatCountRefID As Long, ByVal float As Double, ByVal total As Double, ByVal variance As Double,
								ByVal topSafe As Double, ByVal bottomSafe As Double,
								ByVal topSafeCountRefID As Long, ByVal bottomSafeCountRefID As Long, ByVal pettyCash As Double, ByVal floatcountID As Long) As Integer

		Dim rowCount As Integer = -1
		Try
			rowCount = BankingFloatCountData.qryRENVATECBankingFloatCount_Update(floatCountRefID, float, total, variance,
			 topSafe, bottomSafe, topSafeCountRefID, bottomSafeCountRefID, pettyCash, floatcountID, Nothing, 0, False)
		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
		End Try

		Return rowCount

	End Function

	''' <summary>
	'''  Determines whether the float count has been authorised.
	''' </summary>
	''' <param name="floatCountID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function IsFloatCountAuthorised(ByVal floatCountID As Long) As Boolean
		Dim result As Boolean
		Dim count As Integer = 0
		' count is filled by the data call and status is not read. Only a count of exactly 1
		' means authorised, so 0 or anything above 1 gives False. This method has no Try
		' block, so database errors reach the caller without going through the exception
		' policy.
		Dim status As Integer = BankingFloatCountData.qryRENVATECBankingFloatCount_CheckIfFloatCountAuthorised(floatCountID, count, Nothing, 0, False)
		If count = 1 Then
			result = True
		Else
			result = False
		End If
		Return result

	End Function

	''' <summary>
	''' Determines whether [is float count authorised] [the specified entity ID].
	''' </summary>
	''' <param name="entityID">The entity ID.</param>
	''' <param name="selectedDate">The selected date.</param>
	''' <param name="bankingTypeID">The banking type ID.</param>
	''' <returns>
	'''   <c>true</c> if [is float count authorised] [the specified entity ID]; otherwise, <c>false</c>.
	''' </returns>
	Public Shared Function IsFloatCountAuthorised(ByVal entityID As Long, ByVal selectedDate As Date, ByVal bankingTypeID As Integer) As Boolean
		Dim result As Boolean
		' Passes False for create, so checking whether a count is authorised does not request
		' creation. A missing count gives False.
		Dim fc As FloatCount = SelectFloatCount(entityID, selectedDate, bankingTypeID, False)
		If fc IsNot Nothing AndAlso fc.Authorised = True Then
			result = True
		Else
			result = False
		End If
		Return result
	End Function

	''' <summary>
	''' Inserts every field of floatCount. When no transaction is passed, Nothing is forwarded
	''' to the data call.
	''' </summary>
	Public Shared Function InsertBankingFloatCount(ByVal floatCount As FloatCount, Optional ByVal transaction As SqlClient.SqlTransaction = Nothing) As Integer
		Dim rowCount As Integer = -1
		Try
			With floatCount
				rowCount = BankingFloatCountData.qryRENVATECBankingFloatCount_Insert(.EntityID, .FloatDate, .TimeStamp, .Float, .Total, .Variance,
				 .FloatCountRefID, .TopSafe, .TopSafeCountRefID, .BottomSafe, .BottomSafeCountRefID, .Skims, .FinalDrop,
				 .Comments, .PettyCash, .PettyCashAuthorisedBy, .AuthorisedBy1, .AuthorisedBy2, .Authorised,
				 .BankingTypeID, .FloatCountID, transaction, 0, False)
			End With

		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
		End Try

		Return rowCount
	End Function

	''' <summary>
	''' Gets the change fund balance. 
	''' </summary>
	''' <param name="entityID">The entity to get the change fund balance for.</param>
	''' <returns>The balance available or 0.</returns>
	Public Shared Function GetChangeFundBalance(ByVal entityID As Long) As Decimal
		' New Decimal is 0, so a site with no change fund row reports 0.
		Dim result As New Decimal
		' Only the latest float count holding a change fund is used, not a sum over counts.
		Dim flcnt As BankingFloatCount = GetLatestFloatCountWithChangeFund(entityID)
		If flcnt IsNot Nothing Then
			' Double.MinValue is treated as "no total" and gives 0. It must be checked before
			' CDec, because Double.MinValue is far outside the Decimal range and converting it
			' would throw an OverflowException.
			If flcnt.Total = Double.MinValue Then
				result = 0
			Else
				result = CDec(flcnt.Total)
			End If
		End If
		Return result
	End Function

	''' <summary>
	''' Gets the latest float count with change fund.
	''' </summary>
	''' <param name="entityID">The entity ID.</param>
	''' <returns></returns>
	Public Shared Function GetLatestFloatCountWithChangeFund(ByVal entityID As Long) As BankingFloatCount

		Dim bankingFloatCount As BankingFloatCount = Nothing
		Try
			Using idr As IDataReader = BankingFloatCountData.qryRENVATECBankingTransaction_GetChangeFundBalance_Reader(entityID, Nothing)
				If idr.Read Then
					bankingFloatCount = New BankingFloatCount(idr, True)
				End If
			End Using
		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
		End Try

		Return bankingFloatCount

	End Function
	''' <summary>
	''' Gets the latest float count with change fund for entity date.
	''' </summary>
	''' <param name="entityID">The entity ID.</param>
	''' <param name="floatDate">The float date.</param>
	''' <returns></returns>
	Public Shared Function GetLatestFloatCountWithChangeFundByEntityDate(ByVal entityID As Long, ByVal floatDate As DateTime) As BankingFloatCount

		Dim bankingFloatCount As BankingFloatCount = Nothing
		Try
			Using idr As IDataReader = BankingFloatCountData.qryRENVATECBankingTransaction_GetChangeFundBalanceByEntityDate_Reader(entityID, floatDate, Nothing)
				If idr.Read Then
					bankingFloatCount = New BankingFloatCount(idr, True)
				End If
			End Using
		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
		End Try

		Return bankingFloatCount

	End Function

	''' <summary>
	'''  Gets the change fund balance by entity date.
	''' </summary>
	''' <param name="entityID"></param>
	''' <param name="floatDate"></param>
	''' <returns></returns>
	Public Shared Function GetChangeFundBalanceByEntityDate(entityID As Long, floatDate As Date) As Decimal
		Dim result As Decimal
		Dim fltcnt As BankingFloatCount = GetLatestFloatCountWithChangeFundByEntityDate(entityID, floatDate)
		If fltcnt IsNot Nothing Then
			' Same rule as GetChangeFundBalance: the Double.MinValue marker gives 0 rather
			' than overflowing CDec.
			If fltcnt.Total = Double.MinValue Then
				result = 0
			Else
				result = CDec(fltcnt.Total)
			End If
		End If
		Return result
	End Function
	''' <summary>
	''' Gets the float count settings.
	''' </summary>
	''' <param name="floatCountSettingsID">The float count settings ID.</param>
	''' <returns></returns>
	Public Shared Function FloatCountSettings_GetByID(ByVal floatCountSettingsID As Integer) As FloatCountSettings
		Dim result As FloatCountSettings = Nothing
		Try
			Using idr As IDataReader = BankingFloatCountData.qryRENVATECFloatCountSettings_GetByID_Reader(floatCountSettingsID, Nothing)
				If idr.Read Then
					result = New FloatCountSettings(idr)
				End If
			End Using
		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
		End Try
		Return result
	End Function

	''' <summary>
	''' Gets the list of float count settings.
	''' </summary>
	''' <returns></returns>
	Public Shared Function FloatCountSettings_GetByEntityID(ByVal entityId As Long) As FloatCountSettings
		' Same lookup with no transaction.
		Return FloatCountSettings_GetByEntityID(entityId, Nothing)
	End Function

	''' <summary>
	''' Gets the list of float count settings.
	''' </summary>
	''' <returns></returns>
	Public Shared Function FloatCountSettings_GetByEntityID(ByVal entityId As Long, ByVal transaction As SqlClient.SqlTransaction) As FloatCountSettings
		Dim result As FloatCountSettings = Nothing
		Try

			Using idr As IDataReader = BankingFloatCountData.qryRENVATECFloatCountSettings_ListByEntityID_Reader(entityId, transaction)
				' Despite the summary saying "list", only the first settings row for the
				' entity is returned. No row gives Nothing.
				If idr.Read Then
					result = New FloatCountSettings(idr)
				End If
			End Using
		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
		End Try
		Return result
	End Function

	''' <summary>
	''' Gets the Float Count Settings by description.
	''' </summary>
	''' <param name="floatCountDescription">Tha float count settings description.</param>
	''' <returns>The float count settings.</returns>
	Public Shared Function GetByDescription(ByVal floatCountDescription As String) As FloatCountSettings
		Dim result As FloatCountSettings = Nothing
		Try
			Using idr As IDataReader = BankingFloatCountData.qryRENVATECFloatCountSettings_GetByDescription_Reader(floatCountDescription, Nothing)
				If idr.Read Then
					result = New FloatCountSettings(idr)
				End If
			End Using
		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
		End Try
		Return result
	End Function

	''' <summary>
	''' Deletes the entity float count setting.
	''' </summary>
	''' <param name="floatCountSettingsID">The float count settings ID.</param>
	''' <param name="entityID">The entity ID.</param>
	''' <param name="transaction">The transaction.</param>
	''' <returns></returns>
	Public Shared Function DeleteEntityFloatCountSetting(floatCountSettingsID As Integer, entityID As Long, Optional transaction As SqlClient.SqlTransaction = Nothing) As Integer
		Dim rowCount As Integer = -1
		Try
			rowCount = BankingFloatCountData.qryRENVATECEntityFloatCountSettings_DeleteEntityFloatCountSetting(floatCountSettingsID, entityID, transaction, 0, False)
		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
		End Try
		Return rowCount
	End Function

	''' <summary>
	''' Inserts the entity float count setting.
	''' </summary>
	''' <param name="floatCountSettingsID">The float count settings ID.</param>
	''' <param name="entityID">The entity ID.</param>
	''' <param name="transaction">The transaction.</param>
	''' <returns></returns>
	Public Shared Function InsertEntityFloatCountSetting(floatCountSettingsID As Integer, entityID As Long, Optional transaction As SqlClient.SqlTransaction = Nothing) As Integer
		Dim rowCount As Integer = -1
		Try
			rowCount = BankingFloatCountData.qryRENVATECEntityFloatCountSettings_InsertEntityFloatCountSetting(floatCountSettingsID, entityID, transaction, 0, False)
		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then Throw
		End Try
		Return rowCount
	End Function

	Public Shared Function FloatMovementAdd(entityID As Long, storeTime As DateTime, tradingDay As DateTime, floatMovementTypeID As Integer, adjustmentAmount As Decimal, expectedAmount As Decimal, runningTotal As Decimal, managerID As Long, teamMemberID As Long, witnessName As String, variance As Decimal, referenceID As Long) As Integer
		' Same as the full overload, with no transaction.
		Return FloatMovementAdd(entityID, storeTime, tradingDay, floatMovementTypeID, adjustmentAmount, expectedAmount, runningTotal, managerID, teamMemberID, witnessName, variance, referenceID, Nothing)
	End Function

	Public Shared Function FloatMovementAdd(entityID As Long, storeTime As DateTime, tradingDay As DateTime, floatMovementTypeID As Integer, adjustmentAmount As Decimal, expectedAmount As Decimal, runningTotal As Decimal, managerID As Long, teamMemberID As Long, witnessName As String, variance As Decimal, referenceID As Long, transaction As SqlClient.SqlTransaction) As Integer
		Dim rowCount As Integer = -1
		Dim active As Boolean = True
		Try
			' Every movement added here is marked active, and tradingDay is passed twice.
			rowCount = FloatMovementData.qryRENVATECFloatMovement_Add(entityID, storeTime, tradingDay, floatMovementTypeID, adjustmentAmount, expectedAmount,
			 runningTotal, managerID, teamMemberID, witnessName, variance, referenceID, active, tradingDay, transaction, 0, False)
			' Clears the entity from the cache only after the add returns, so the next read of
			' this entity reloads it. If the add throws and the policy swallows the exception,
			' the cache is left as it was.
			EntityService.RemoveEntityFromCache(entityID)
		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
				Throw
			End If
		End Try

		Return rowCount
	End Function

	''' <summary>
	''' Returns the list of floatmovement.
	''' </summary>		
	''' <remarks></remarks>
	Public Shared Function ListFloatMovement(entityID As Long, calendarDay As DateTime, floatMovementTypeID As Int16) As FloatMovementList
		Dim result As FloatMovementList = Nothing
		Try
			Using idr As IDataReader = FloatMovementData.qryRENVATECFloatMovement_ListByEntityDateType_Reader(entityID, calendarDay, floatMovementTypeID, Nothing)
				' The list is built from whatever rows the reader holds. The result stays
				' Nothing only when a swallowed error occurred.
				result = New FloatMovementList(idr)
			End Using

		Catch ex As Exception
			If Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
				Throw
			End If
		End Try

		Return result

	End Function

End Class
