' Service layer for cash count records. Each public shared method wraps one or more
' TransactionCashCountData calls and either builds CashCount objects from readers or returns the
' first DataRow of a DataSet. Every caught exception goes to the "Service Policy" exception
' handling policy; if that policy asks for a rethrow the exception propagates, otherwise the
' method returns its default, usually -1, Long.MinValue or Nothing. Saving goes through SaveCount,
' which inserts the header and then one detail row per denomination inside a single
' SqlTransaction, either the caller's or one it opens and finishes itself. SaveCountAndFloat and
' UpdateCount open their own transaction so the header, its details and the related float count
' change together.
Imports RENVATEC.Utilities
Imports Brinofen.Data
Imports Brinofen.BusinessObjects
Imports System.Data.SqlClient
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

Public Class TransactionCashCountService

    ''' <summary>
    ''' Writes an offline cashup's changes to an existing count in the caller's transaction. Its
    ''' field list differs from Insert: it sends ClerkName, Used, UserID and ManagerID but not
    ''' ManagerAuthorisationOverride or VarianceReason. The arguments are positional, so their order
    ''' must match the data method's signature exactly.
    ''' </summary>
    Public Shared Function UpdateForOfflineCashup(ByVal transactionCashCount As Brinofen.BusinessObjects.CashCount, _
    ByVal transaction As SqlTransaction) As Integer
        ' Stays -1 when the data call throws and the policy swallows the exception, so callers can
        ' tell a failed write from the data method's own result.
        Dim returnValue As Integer = -1

        Try
            With transactionCashCount
                returnValue = Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_UpdateForOffline(.EntityID, .Total, .AmountToCompare, .Variance, .Registers, .Custom1, .Custom2, .TimeStamp, .ClerkName, .Used, .UserID, .ManagerID, .Custom3, .Custom4, .Custom5, .Custom6, .Custom7, .Custom8, .ExcludeTotalCustom1, .TransactionCashCountID, transaction)
            End With
        Catch ex As Exception
            ' HandleException returns True when the policy's configured handling recommends a
            ' rethrow, and Throw then rethrows the original exception with its stack trace intact.
            ' Every method below follows the same pattern.
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return returnValue

    End Function
    ''' <summary>
    ''' Gets the starting float count for the specified date, entity and clerk.
    ''' </summary>
    ''' <param name="entityId">The id of the entity</param>
    ''' <param name="storeDate">The store date</param>
    ''' <param name="clerkName">The name of the clerk</param>
    ''' <returns>Starting float count ID if found, long.MinValue if not found</returns>
    Public Shared Function GetStartingFloatID(ByVal entityId As Long, ByVal storeDate As Date, ByVal clerkName As String) As Long
        ' Delegates the lookup to GetStartingFloat, which yields Nothing both when no row matches
        ' and when a swallowed error left no DataSet, so both cases end as Long.MinValue.
        Dim startingFloat As DataRow = GetStartingFloat(entityId, storeDate, clerkName)
        If Not startingFloat Is Nothing Then
            ' Long.MinValue is also the fallback handed to LongValue, so callers compare against
            ' one sentinel whether the row is missing or its ID cannot be read.
            Return RENVATEC.Utilities.MxDataUtility.LongValue(startingFloat("TransactionCashCountID"), Long.MinValue)
        Else
            Return Long.MinValue
        End If
    End Function

    ''' <summary>
    ''' Get a transaction cash count complete with it's denominations.
    ''' </summary>
    ''' <param name="countId">The id of the count to retrieve</param>
    Public Shared Function GetCashCountWithDenominations(ByVal countId As Long) As Brinofen.BusinessObjects.CashCount
        ' Returns Nothing without looking up any currency when the count ID does not exist.
        Dim count As Brinofen.BusinessObjects.CashCount = GetCashCount(countId)
        If Not count Is Nothing Then
            ' The denomination set comes from the currency of the count's own entity, so the
            ' details are matched to that entity's denominations.
            Dim dset As DenominationSet = CurrencyService.GetByEntity(count.EntityID).GetDenominationSet()
            count.Details.SetDenominations(dset)
        End If
        Return count
    End Function

    Public Shared Function GetCashCount(ByVal countId As Long) As Brinofen.BusinessObjects.CashCount
        Dim returnValue As Brinofen.BusinessObjects.CashCount = Nothing
        Try
            ' Only the first row of the header reader is used; any further row for the same ID is
            ' ignored.
            Using rdr As IDataReader = Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_Select_Reader(countId, Nothing)
                If rdr.Read Then
                    returnValue = New Brinofen.BusinessObjects.CashCount(rdr)
                    If Not returnValue Is Nothing Then
                        'load details
                        Using rdrDetails As IDataReader = Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCountDetail_Select_Reader(countId, Nothing)
                            ' Details are read by the same countId rather than from the header
                            ' row, and only once a header was found, so a missing header yields
                            ' Nothing rather than an empty count.
                            returnValue.Details = New CashCountDetailList(rdrDetails, True)
                        End Using
                    End If
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Reader-based twin of GetLastStartingFloatForUser: it runs the same lookup but builds a
    ''' CashCount from the first row instead of returning a DataRow, and gives Nothing when there is
    ''' no row or when an error is swallowed.
    ''' </summary>
    Public Shared Function GetLastStartingFloatForUser_Reader(ByVal entityId As Long, ByVal storeDate As Date, ByVal userId As Long) As Brinofen.BusinessObjects.CashCount
        Dim returnValue As Brinofen.BusinessObjects.CashCount = Nothing
        Try
            Using rdr As IDataReader = Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_GetLastStartingFloatForUser_Reader(entityId, storeDate, userId, Nothing)
                If rdr.Read Then
                    returnValue = New Brinofen.BusinessObjects.CashCount(rdr)
                End If
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return returnValue
    End Function

    Public Shared Function GetLastStartingFloatForUser(ByVal entityId As Long, ByVal storeDate As Date, ByVal userId As Long) As System.Data.DataRow
        Dim ds As DataSet = Nothing

        Try
            ' The literal "table0" names the DataSet's table, but the rows below are read by index
            ' through Tables(0).
            ds = Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_GetLastStartingFloatForUser(entityId, storeDate, userId, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' ds can still be Nothing here after a swallowed error. Unlike GetStartingFloat, only the
        ' row check is made.
        If ServicesUtility.DataSetHasRows(ds) Then
            ' Only the first row is returned, so when several starting floats exist, the ordering
            ' of the query decides which one counts as the last.
            Return ds.Tables(0).Rows(0)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Gets the last starting float count id for the specified entity, store date & user
    ''' </summary>
    ''' <param name="entityId">The id of the entity</param>
    ''' <param name="storeDate">The store date</param>
    ''' <param name="userId">The id of the cash up user</param>
    ''' <returns>Starting float count ID if found, long.MinValue if not found</returns>
    Public Shared Function GetLastStartingFloatIDForUser(ByVal entityId As Long, ByVal storeDate As Date, ByVal userId As Long) As Long
        ' Uses the same sentinel scheme as GetStartingFloatID but is keyed by user ID instead of
        ' clerk name; for example, no float for that user on that store date gives Long.MinValue.
        Dim startingFloat As DataRow = GetLastStartingFloatForUser(entityId, storeDate, userId)
        If Not startingFloat Is Nothing Then
            Return RENVATEC.Utilities.MxDataUtility.LongValue(startingFloat("TransactionCashCountID"), Long.MinValue)
        Else
            Return Long.MinValue
        End If
    End Function

    Public Shared Function GetStartingFloat(ByVal entityId As Long, ByVal storeDate As Date, ByVal clerkName As String) As System.Data.DataRow
        Dim ds As DataSet = Nothing

        Try
            ds = Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_GetStartingFloat(entityId, storeDate, clerkName, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' DataSetValid is tested first, so a missing or invalid DataSet is rejected before its
        ' rows are examined.
        If ServicesUtility.DataSetValid(ds) AndAlso ServicesUtility.DataSetHasRows(ds) Then
            Return ds.Tables(0).Rows(0)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the whole DataSet of starting floats for the entity and date, or Nothing when the
    ''' result is not valid, including after a swallowed error.
    ''' </summary>
    Public Shared Function GetStartingFloats(ByVal entityId As Long, ByVal storeDate As Date) As System.Data.DataSet
        Dim ds As DataSet = Nothing

        Try
            ds = Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_GetStartingFloats(entityId, storeDate, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If ServicesUtility.DataSetValid(ds) Then
            Return ds
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Gets a list of starting float cash counts for the specified date and entity.
    ''' </summary>
    ''' <param name="entityId">The id of the entity</param>
    ''' <param name="storeDate">The store date</param>
    ''' <returns>A List of starting float cash counts for the specified entity and date</returns>
    Public Shared Function GetStartingFloatList(ByVal entityId As Long, ByVal storeDate As Date) As CashCountList
        Dim returnValue As CashCountList = Nothing
        Try
            ' Unlike GetStartingFloats, this returns a typed list; returnValue is Nothing only
            ' when the reader call fails and the policy swallows the error.
            Using rdr As IDataReader = Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_GetStartingFloats_Reader(entityId, storeDate, Nothing)
                returnValue = New CashCountList(rdr)
            End Using
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Marks the specified cash count as used
    ''' </summary>
    ''' <param name="transactionCashCountID">cash count to mark</param>
    ''' <returns>The result of the update, or -1 on error</returns>
    Public Shared Function MarkCashCountAsUsed(ByVal transactionCashCountID As Long) As Integer
        ' -1 signals a swallowed error; any other value is passed straight through from the data
        ' layer's update.
        Dim returnValue As Integer = -1
        Try
            returnValue = Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_MarkCountAsUsed(transactionCashCountID, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Marks a cash count as not used
    ''' </summary>
    Public Shared Function MarkCountAsNotUsed(ByVal transactionCashCountID As Long) As Integer
        ' Works as the inverse of MarkCashCountAsUsed, with the same -1 convention on a swallowed
        ' error.
        Dim returnValue As Integer = -1
        Try
            returnValue = Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_MarkCountAsNotUsed(transactionCashCountID, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Convenience overload that inserts outside any caller transaction by passing Nothing.
    ''' </summary>
    Public Shared Function Insert(ByVal cashCount As Brinofen.BusinessObjects.CashCount) As Integer
        Return Insert(cashCount, Nothing)
    End Function

    Public Shared Function Insert(ByVal cashCount As Brinofen.BusinessObjects.CashCount, ByVal transaction As SqlTransaction) As Integer
        Dim returnValue As Integer = -1
        Try
            With cashCount
                ' SaveCount reads the header's TransactionCashCountID right after this call to
                ' decide whether to commit, so a save is judged by that ID rather than by
                ' returnValue.
                returnValue = Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_Insert(.EntityID, .Total, .AmountToCompare, .Variance, .Registers, .Custom1, .Custom2, .Custom3, .Custom4, .Custom5, .Custom6, .Custom7, .TimeStamp, .ClerkName, .Used, .UserID, .ManagerID, .ManagerAuthorisationOverride, .VarianceReason, .Custom8, .ExcludeTotalCustom1, .TransactionCashCountID, transaction)
            End With
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Updates only the header's amounts, custom fields and timestamp. Clerk, user, manager and the
    ''' Used flag are not written here, so UpdateCount leaves them as stored.
    ''' </summary>
    Private Shared Function Update( _
        ByVal entityID As Long, _
        ByVal total As Double, _
        ByVal amountToCompare As Double, _
        ByVal variance As Double, _
        ByVal registers As Double, _
        ByVal custom1 As Double, _
        ByVal custom2 As Double, _
        ByVal custom3 As Decimal, _
        ByVal custom4 As Decimal, _
        ByVal custom5 As Decimal, _
        ByVal custom6 As Decimal, _
        ByVal custom7 As Decimal, _
        ByVal custom8 As Decimal, _
        ByVal excludeTotalCustom1 As Decimal, _
        ByVal timeStamp As Date, _
        ByVal transactionCashCountID As Long, _
        ByVal transaction As SqlTransaction) As Integer
        Dim returnValue As Integer = -1

        Try
            returnValue = Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_Update( _
                entityID, _
                total, _
                amountToCompare, _
                variance, _
                registers, _
                custom1, _
                custom2, _
                custom3, _
                custom4, _
                custom5, _
                custom6, _
                custom7, _
                custom8, _
                excludeTotalCustom1, _
                timeStamp, _
                transactionCashCountID, _
                transaction, _
                0, _
                False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Save the count and update the float count that was used for it (if any) within a transaction.
    ''' </summary>
    ''' <param name="count">The count to save</param>
    ''' <param name="floatCountId">The id of the starting float</param>
    ''' <returns>The cash count id</returns>
    Public Shared Function SaveCountAndFloat(ByVal count As Brinofen.BusinessObjects.CashCount, ByVal floatCountId As Long) As Long
        ' Example: if SaveCount yields 42, the float update runs in the same transaction and,
        ' since 42 > 0, both are committed. If SaveCount yields -1 after a swallowed error, the
        ' float update is still attempted but the whole transaction is rolled back.
        Dim returnValue As Long = -1
        ' One transaction spans the header, its details and the float count, so none of them is
        ' kept without the others.
        Dim trans As SqlTransaction = Brinofen.Data.DataUtility.BeginTransaction("", IsolationLevel.ReadCommitted)
        Try
            ' Because trans is not Nothing, SaveCount neither commits nor rolls back, and
            ' ownership of the transaction stays with this method.
            returnValue = SaveCount(count, count.Details, trans)

            'now update the float count if necessary
            BankingFloatCountService.UpdateFromCashCount(returnValue, count, floatCountId, trans)
            If returnValue > 0 Then
                Brinofen.Data.DataUtility.CommitTransaction(trans)
            Else
                Brinofen.Data.DataUtility.RollbackTransaction(trans)
            End If
        Catch ex As Exception
            ' Rolls back before consulting the policy, so the transaction is closed whether or not
            ' the exception is rethrown. If the failure came after SaveCount, returnValue still
            ' holds the ID it returned.
            Brinofen.Data.DataUtility.RollbackTransaction(trans)
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return returnValue

    End Function
    ''' <summary>
    ''' Saves the cash count header and list of details within a transaction
    ''' </summary>
    Public Shared Function SaveCount(ByVal countHeader As Brinofen.BusinessObjects.CashCount, ByVal countDetails As Brinofen.BusinessObjects.CashCountDetailList, ByVal transaction As SqlTransaction) As Long
        ' Records whether this method owns the transaction. Only an owned transaction is committed
        ' or rolled back here; a caller's transaction is left for the caller to finish.
        Dim doTransactionCommit As Boolean = False
        If transaction Is Nothing Then
            transaction = Brinofen.Data.DataUtility.BeginTransaction("", IsolationLevel.ReadCommitted)
            doTransactionCommit = True
        End If

        Try
            'save the header
            Insert(countHeader, transaction)

            'save the detail
            For Each detail As Brinofen.BusinessObjects.CashCountDetail In countDetails
                ' Every detail is written under the header's TransactionCashCountID, so the header
                ' insert must come first. An empty detail list stores only the header.
                TransactionCashCountDetailService.Insert(countHeader.TransactionCashCountID, detail.DenominationCode, detail.Loose, detail.Rolls, detail.Total, transaction)
            Next

            If doTransactionCommit Then
                ' A header ID of zero or less after Insert is treated as a failed insert, and the
                ' owned transaction is rolled back instead of committed.
                If countHeader.TransactionCashCountID > 0 Then
                    Brinofen.Data.DataUtility.CommitTransaction(transaction)
                Else
                    Brinofen.Data.DataUtility.RollbackTransaction(transaction)
                End If
            End If
        Catch ex As Exception
            ' A caller's transaction is not rolled back here; the caller sees -1 or the rethrown
            ' exception and must finish it.
            If doTransactionCommit Then
                Brinofen.Data.DataUtility.RollbackTransaction(transaction)
            End If
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
            ' When the exception is swallowed, the method returns -1 instead of the header ID,
            ' which is the value SaveCountAndFloat checks before committing.
            Return -1
        End Try
        ' Returns the header's ID as it stands, or -1 after a swallowed error.
        Return countHeader.TransactionCashCountID
    End Function

    ''' <summary>
    ''' Chooses insert or update by the header ID: 0 means a new count, and any other value updates
    ''' the existing one. It returns the header's ID after the save rather than the result of
    ''' SaveCount or UpdateCount.
    ''' </summary>
    Public Shared Function Save(ByVal count As CashCount) As Long

        If count.TransactionCashCountID = 0 Then
            'insert
            SaveCount(count, count.Details)
        Else
            UpdateCount(count, count.Details)
        End If
        Return count.TransactionCashCountID
    End Function


    ''' <summary>
    ''' Overload without a transaction, so SaveCount opens the transaction and commits or rolls it
    ''' back itself.
    ''' </summary>
    Public Shared Function SaveCount(ByVal countHeader As CashCount, ByVal countDetails As CashCountDetailList) As Long
        Return SaveCount(countHeader, countDetails, Nothing)
    End Function

    ''' <summary>
    ''' Updates the header and then each listed denomination detail in one owned transaction,
    ''' committing whenever no exception reaches the catch. Returns the header's ID, or -1 if an
    ''' exception occurs before the ID is captured.
    ''' </summary>
    Public Shared Function UpdateCount(ByVal countHeader As CashCount, ByVal countDetails As CashCountDetailList) As Long
        Dim trans As SqlTransaction = Brinofen.Data.DataUtility.BeginTransaction("", IsolationLevel.ReadCommitted)
        Dim countID As Long = -1
        Try
            'update the header and the denomination details
            With countHeader
                Update(.EntityID, .Total, .AmountToCompare, .Variance, .Registers, .Custom1, .Custom2, .Custom3, .Custom4, .Custom5, .Custom6, .Custom7, .Custom8, .ExcludeTotalCustom1, .TimeStamp, .TransactionCashCountID, trans)
                countID = .TransactionCashCountID
            End With
            ' Details are updated by count ID and denomination code, and this loop touches only
            ' the denominations present in the list.
            For Each detail As Brinofen.BusinessObjects.CashCountDetail In countDetails
                TransactionCashCountDetailService.Update(countID, detail.DenominationCode, detail.Loose, detail.Rolls, detail.Total, trans)
            Next
            Brinofen.Data.DataUtility.CommitTransaction(trans)
        Catch ex As Exception
            Brinofen.Data.DataUtility.RollbackTransaction(trans)
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return countID
    End Function

    ''' <summary>
    ''' Deletes the header row by ID outside any transaction; -1 signals a swallowed error.
    ''' </summary>
    Public Shared Function Delete(ByVal transactionCashCountID As Long) As Integer
        Dim returnValue As Integer = -1

        Try
            returnValue = Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_Delete(transactionCashCountID, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Returns the first row for the ID, or Nothing when no row exists or a swallowed error left ds
    ''' as Nothing.
    ''' </summary>
    Public Shared Function SelectByID(ByVal transactionCashCountID As Long) As DataRow
        Dim ds As DataSet = Nothing

        Try
            ds = Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_Select(transactionCashCountID, "table0", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If ServicesUtility.DataSetHasRows(ds) Then
            Return ds.Tables(0).Rows(0)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the scalar the data layer reports for the entity, date and clerk. If the policy
    ''' swallows an exception, the function ends without a Return and yields 0.
    ''' </summary>
    Public Shared Function GetExistingCashCount(ByVal entityId As Long, ByVal storeDate As Date, ByVal clerkName As String) As Long
        Try
            Return Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_CheckCashCountExists_Scalar(entityId, storeDate, clerkName, Nothing)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Function

    ''' <summary>
    ''' Has the same shape as GetExistingCashCount; if the exception is swallowed, the function
    ''' yields False, the Boolean default.
    ''' </summary>
    Public Shared Function CheckCashCountInUse(ByVal transactionCashCountId As Long) As Boolean
        Try
            Return Brinofen.Data.TransactionCashCountData.qryRENVATECTransactionCashCount_IsUsed_Scalar(transactionCashCountId, Nothing)

        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Function
End Class
