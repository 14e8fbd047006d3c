Imports System.Data.SqlClient
Imports System.Text
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common

''' <summary>
''' The iPOS import: Process reads one day of orders and reconciliations from the iPOS database and
''' writes them to tbSalesMain. The iPOS database is read through the SQL Server connection when
''' iPOSSQLDataAccessEnabled is set, else through ODBC (ODBC_DB_Connect) when
''' iPOSDataAccessODBCEnabled is set, else through OLE DB (OleDB_DB_Connect). The rows are written
''' on one shared connection to the LiveLink database, each order or reconciliation in its own
''' transaction, so only one import runs at a time.
''' </summary>
Public Class iPOS

    ''' <summary>
    ''' Shared rather than per instance, so each new iPOS overwrites the entity and connection
    ''' string that every shared method below uses. The last instance created decides which store
    ''' all rows are written for.
    ''' </summary>
    Private Shared _entityId As Integer
    ''' <summary>
    ''' This connection string serves both the LiveLink connection and, when
    ''' iPOSSQLDataAccessEnabled is set, the reads of the iPOS database in ListAll and Execute.
    ''' </summary>
    Private Shared _connectionString As String
    ''' <summary>
    ''' Set only between OpenSqlConnection and CloseSqlConnection, which Process does around one
    ''' whole pass. Every command made by CreateCommand runs on it.
    ''' </summary>
    Private Shared _sqlConnection As SqlConnection
    ''' <summary>
    ''' Nothing outside a transaction. CreateCommand attaches whatever value it has at that moment,
    ''' so commands made between OpenSqlTransaction and CloseSqlTransaction join that transaction.
    ''' </summary>
    Private Shared _sqlTransaction As SqlTransaction

    ''' <summary>
    ''' Orders and reconciliations already written, so a later pass over the same day skips them
    ''' unless they changed.
    ''' </summary>
    Private ReadOnly _cachedOrders As New Dictionary(Of Long, IiPOSOrder)
    ''' <summary>
    ''' Grows by each reconciliation that was written successfully and shrinks only through
    ''' DeleteFromCache. Failed reconciliations are never added, so the next pass can pick them up
    ''' again.
    ''' </summary>
    Private ReadOnly _cachedRecs As New List(Of IiPOSRec)

    ''' <summary>
    ''' Assigns the shared fields, so constructing a second instance redirects the shared database
    ''' methods of the first as well.
    ''' </summary>
    Public Sub New(ByVal entityId As Integer, ByVal connectionString As String)
        _entityId = entityId
        _connectionString = connectionString
    End Sub

    Public Property EntityID() As Integer
        Get
            Return _entityId
        End Get
        Set(ByVal value As Integer)
            _entityId = value
        End Set
    End Property

#Region "Import"

    ''' <summary>
    ''' Writes the orders, day closes, driver floats and drops, register closes and safe drops of
    ''' queryDate. Returns False when any of them failed; those are read again on the next pass.
    ''' </summary>
    Public Function Process(ByVal queryDate As Date) As Boolean
        ' Starts True and is only ever turned False: one failed order or reconciliation makes the
        ' whole pass report failure, while the rest are still written.
        Dim success As Boolean = True

        Try
            ' The connection must be open before the getters run and before any Add, because every
            ' CreateCommand call uses it. It stays open for the entire pass.
            OpenSqlConnection()

            Dim orders As List(Of IiPOSOrder)
            If LiveLinkConfiguration.iPOSStandardMode Then
                orders = iPOSStandardOrder.GetOrders(queryDate, _cachedOrders)
            Else
                ' Both getters receive the cache so they can leave out orders already written; the
                ' mode flag picks which order format is read.
                orders = iPOSOrder.GetOrders(queryDate, _cachedOrders)
            End If

            If orders IsNot Nothing Then
                For Each order As IiPOSOrder In orders
                    ' A successful Add replaces any earlier cache entry for the same OrderKey, so
                    ' a changed order is compared against its latest written state next time. A
                    ' failed Add is left out of the cache so the order is tried again.
                    If order.Add() Then
                        _cachedOrders(order.OrderKey) = order
                    Else
                        success = False
                    End If
                Next
            End If

            ' The four getters append to one list, so reconciliations are written in this order:
            ' day recs, driver recs, register recs, safe drops.
            Dim reconciliations As New List(Of IiPOSRec)
            iPOSDayRec.GetDayRecs(queryDate, reconciliations, _cachedRecs)
            iPOSDriverRec.GetDriverRecs(queryDate, reconciliations, _cachedRecs)
            iPOSRegisterRec.GetRegisterRecs(queryDate, reconciliations, _cachedRecs)
            iPOSSafeDrop.GetSafeDrops(queryDate, reconciliations, _cachedRecs)

            For Each rec As IiPOSRec In reconciliations
                If rec.Add() Then
                    _cachedRecs.Add(rec)
                Else
                    success = False
                End If
            Next

        Catch ex As Exception
            ' Any exception ends the pass early: orders and reconciliations not yet reached are
            ' neither written nor cached, so a later pass still sees them.
            LogEvent(EventLogEntryType.Error, "iPOS: Exception occurred processing data for {0}. Exception: {1}", queryDate.ToString("dd-MMM-yyyy"), ex.ToString())
            success = False
        Finally
            ' Runs on success and on failure. Closing the connection also rolls back a transaction
            ' an Add may have left open, and clears the shared transaction reference.
            CloseSqlConnection()
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Uses its own short-lived connection instead of the shared one, so it can be called whether
    ''' or not Process is running. Errors are only logged, never thrown.
    ''' </summary>
    Public Sub SetLastQueryDate(ByVal queryDate As Date)
        Try
            Using connection As New SqlConnection(_connectionString)
                connection.Open()
                Dim command As New SqlCommand("UPDATE tbStoreInfo SET LastDate=@LastDate WHERE StoreID=@EntityID", connection)
                ' The date is stored as text, for example 2 March 2024 becomes "2024-03-02", so
                ' any time part of queryDate is dropped.
                command.Parameters.AddWithValue("@LastDate", queryDate.ToString("yyyy-MM-dd"))
                command.Parameters.AddWithValue("@EntityID", _entityId)
                command.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "iPOS: Exception occurred updating the last query date in tbStoreInfo. Exception: {0}", ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Forgets the orders and reconciliations dated before oldestDate.
    ''' </summary>
    Public Sub DeleteFromCache(ByVal oldestDate As Date)
        ' ToList takes a copy of the keys, because removing from a Dictionary while enumerating
        ' its live Keys collection throws.
        For Each key As Long In _cachedOrders.Keys.ToList()
            ' CompareTo below 0 means the cached entry is dated before oldestDate. Entries on
            ' oldestDate itself are kept.
            If _cachedOrders(key).CompareTo(oldestDate) < 0 Then
                _cachedOrders.Remove(key)
            End If
        Next
        _cachedRecs.RemoveAll(Function(rec) rec.CompareTo(oldestDate) < 0)
    End Sub

#End Region

#Region "iPOS database"

    Public Shared Function ListAll(ByVal sql As String, ByVal tableName As String, ByRef data As DataSet, ByRef sqlError As String) As Boolean
        ' The three access paths are tried in fixed priority: SQL Server first, then ODBC, then
        ' OLE DB. The SQL Server path reads through the same connection string as the LiveLink
        ' writes, while the other two take no connection string here.
        If LiveLinkConfiguration.iPOSSQLDataAccessEnabled Then
            Return RENVATECGeneric_ListAll(_connectionString, sql, tableName, data, sqlError)
        ElseIf LiveLinkConfiguration.iPOSDataAccessODBCEnabled Then
            Return RENVATECGeneric_ListAll(True, sql, tableName, data, sqlError, True)
        Else
            Return RENVATECGeneric_OleDB_ListAll(sql, tableName, data, sqlError)
        End If
    End Function

    ''' <summary>
    ''' Picks the access path with the same priority as ListAll, so reads and writes to the iPOS
    ''' database always use the same provider.
    ''' </summary>
    Public Shared Function Execute(ByVal sql As String, ByRef sqlError As String) As Boolean
        If LiveLinkConfiguration.iPOSSQLDataAccessEnabled Then
            Return RENVATECGeneric_Execute(_connectionString, sql, sqlError)
        ElseIf LiveLinkConfiguration.iPOSDataAccessODBCEnabled Then
            Return RENVATECGeneric_Execute(True, sql, sqlError)
        Else
            Return RENVATECGeneric_OleDB_Execute(sql, sqlError)
        End If
    End Function

#End Region

#Region "LiveLink database"

    Friend Shared Sub OpenSqlConnection()
        ' Replaces the shared reference without looking at a previous value, so it must be paired
        ' with CloseSqlConnection, as Process does.
        _sqlConnection = New SqlConnection(_connectionString)
        _sqlConnection.Open()
    End Sub

    Friend Shared Sub CloseSqlConnection()
        If _sqlConnection IsNot Nothing Then
            _sqlConnection.Close()
            _sqlConnection = Nothing
            ' Cleared together with the connection because a transaction cannot outlive its
            ' connection. Closing a SqlConnection rolls back any uncommitted transaction.
            _sqlTransaction = Nothing
        End If
    End Sub

    Public Shared Sub OpenSqlTransaction()
        ' Without an open connection this does nothing, and later commands run with no transaction
        ' at all.
        If _sqlConnection IsNot Nothing Then
            _sqlTransaction = _sqlConnection.BeginTransaction()
        End If
    End Sub

    Public Shared Sub CloseSqlTransaction(ByVal commit As Boolean)
        ' A second call, or a call with no open transaction, is a no-op. After it, new commands
        ' again run outside any transaction.
        If _sqlTransaction IsNot Nothing Then
            If commit Then
                _sqlTransaction.Commit()
            Else
                _sqlTransaction.Rollback()
            End If
            _sqlTransaction = Nothing
        End If
    End Sub

    Private Shared Function CreateCommand(ByVal sql As String) As SqlCommand
        ' The transaction must be passed explicitly: SqlClient refuses to run a command on a
        ' connection with a pending local transaction unless the command carries it. Every command
        ' is also scoped to the current entity through @EntityID.
        Dim command As New SqlCommand(sql, _sqlConnection, _sqlTransaction)
        command.Parameters.AddWithValue("@EntityID", _entityId)
        Return command
    End Function

    ''' <summary>
    ''' True when no control row of this subtype, key and date (and clerk, when given) is stored.
    ''' </summary>
    Public Shared Function CheckUnique(ByVal recordSubType As String, ByVal transactionId As Long, ByVal pollDate As Date) As Boolean
        ' A clerk of -1 makes the overload below leave out the ClerkID filter.
        Return CheckUnique(recordSubType, transactionId, -1, pollDate)
    End Function

    Public Shared Function CheckUnique(ByVal recordSubType As String, ByVal transactionId As Long, ByVal clerkId As Integer, ByVal pollDate As Date) As Boolean
        Dim sql As New StringBuilder(256)
        sql.Append("SELECT COUNT(*) FROM tbSalesMain WHERE EntityID=@EntityID AND RecordType='C' ")
        sql.Append("AND RecordSubType=@RecordSubType AND TransactionID=@TransactionID AND PollDate=@PollDate")
        ' Only a clerk of 0 or more narrows the match. @ClerkID is bound in every case, but the
        ' query only refers to it when this clause is added.
        If clerkId >= 0 Then
            sql.Append(" AND ClerkID=@ClerkID")
        End If

        Dim command As SqlCommand = CreateCommand(sql.ToString())
        command.Parameters.AddWithValue("@RecordSubType", recordSubType)
        command.Parameters.AddWithValue("@TransactionID", transactionId)
        ' PollDate is matched as text in the same "yyyy-MM-dd HH:mm:ss" form CreateInsert writes,
        ' so a stored control row is found only when the date matches to the second.
        command.Parameters.AddWithValue("@PollDate", pollDate.ToString("yyyy-MM-dd HH:mm:ss"))
        command.Parameters.AddWithValue("@ClerkID", clerkId)
        ' COUNT(*) is never NULL, so the result is True exactly when no matching control row
        ' exists.
        Return Convert.ToInt32(command.ExecuteScalar()) = 0
    End Function

    ''' <summary>
    ''' Finds the highest stored version of the transaction's rows of recordType; False when none
    ''' is stored.
    ''' </summary>
    Public Shared Function GetTransactionVersion(ByVal recordType As String, ByVal transactionId As Long, ByRef transactionVersion As Integer) As Boolean
        Dim command As SqlCommand = CreateCommand("SELECT MAX(TransactionVersion) FROM tbSalesMain WHERE EntityID=@EntityID AND RecordType=@RecordType AND TransactionID=@TransactionID")
        command.Parameters.AddWithValue("@RecordType", recordType)
        command.Parameters.AddWithValue("@TransactionID", transactionId)
        Dim version As Object = command.ExecuteScalar()
        ' MAX over no rows yields NULL, which arrives as DBNull. In that case transactionVersion
        ' is left unchanged and the caller must treat the transaction as new.
        If version Is Nothing OrElse IsDBNull(version) Then
            Return False
        End If
        transactionVersion = Convert.ToInt32(version)
        Return True
    End Function

    ''' <summary>
    ''' Reads the stored rows of one version of the transaction, header first.
    ''' </summary>
    Public Shared Function GetTransaction(ByVal transactionId As Long, ByRef data As DataSet, ByVal transactionVersion As Integer) As Boolean
        ' Ordering by SalesMainID returns the rows in the order they were inserted, which puts the
        ' header first since it is written first.
        Dim command As SqlCommand = CreateCommand("SELECT * FROM tbSalesMain WHERE EntityID=@EntityID AND TransactionID=@TransactionID AND TransactionVersion=@TransactionVersion ORDER BY SalesMainID")
        command.Parameters.AddWithValue("@TransactionID", transactionId)
        command.Parameters.AddWithValue("@TransactionVersion", transactionVersion)
        ' A fresh DataSet always replaces the caller's. The single table filled is "tbSalesMain",
        ' so Tables(0) below is that table.
        data = New DataSet()
        Using adapter As New SqlDataAdapter(command)
            adapter.Fill(data, "tbSalesMain")
        End Using
        Return data.Tables(0).Rows.Count > 0
    End Function

    ''' <summary>
    ''' Reverses a stored version: its rows are copied as the next version with the counts and
    ''' amounts negated, and transactionVersion moves on to the version the new rows take.
    ''' Example: version 0 is reversed as version 1 and the order is written again as version 2.
    ''' </summary>
    Public Shared Function RollbackTransaction(ByVal transactionId As Long, ByRef transactionVersion As Integer) As Boolean
        ' Copies every row of the version as it stands, including ParentId, so reversed item rows
        ' keep the parent ids of the rows they reverse. For example, an item with PollCount 2,
        ' PollAmount 12.50 and ItemTax 1.25 is copied with -2, -12.50 and -1.25, Synced reset to 0
        ' and DateAdded set to the server time.
        Dim command As SqlCommand = CreateCommand(
            "INSERT INTO tbSalesMain (RecordType, RecordSubType, EntityID, TransactionID, RegisterID, PollDate, PollCount, PollAmount, " &
            "ClerkID, ClerkName, CustomerID, Synced, PLUCode, PLUCodeID, SequenceNo, Flag, PriceLevel, SubTypeDescription, POSTransactionID, " &
            "ParentId, ItemTax, AdditionalInfo, TransactionVersion, DateAdded) " &
            "SELECT RecordType, RecordSubType, EntityID, TransactionID, RegisterID, PollDate, PollCount * -1, PollAmount * -1, " &
            "ClerkID, ClerkName, CustomerID, 0, PLUCode, PLUCodeID, SequenceNo, Flag, PriceLevel, SubTypeDescription, POSTransactionID, " &
            "ParentId, ItemTax * -1, AdditionalInfo, TransactionVersion + 1, GetDate() " &
            "FROM tbSalesMain WHERE EntityID=@EntityID AND TransactionID=@TransactionID AND TransactionVersion=@TransactionVersion")
        command.Parameters.AddWithValue("@TransactionID", transactionId)
        command.Parameters.AddWithValue("@TransactionVersion", transactionVersion)
        ' Nothing to copy means the version does not exist for this entity; transactionVersion is
        ' then left as it was.
        If command.ExecuteNonQuery() <= 0 Then
            LogEvent(EventLogEntryType.Warning, "iPOS: No rows to reverse for transaction {0} version {1}", transactionId, transactionVersion)
            Return False
        End If
        ' Skips the reversal's own version: from version 0 the reversal takes 1, and the caller's
        ' next write uses 2.
        transactionVersion += 2
        Return True
    End Function

    Public Shared Sub UpdateParentIdDB(ByVal salesMainId As Long, ByVal parentId As Long)
        ' Also filtered by EntityID, so a SalesMainID belonging to another entity is left
        ' untouched.
        Dim command As SqlCommand = CreateCommand("UPDATE tbSalesMain SET ParentId=@ParentId WHERE SalesMainID=@SalesMainID AND EntityID=@EntityID")
        command.Parameters.AddWithValue("@ParentId", parentId)
        command.Parameters.AddWithValue("@SalesMainID", salesMainId)
        command.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Writes an item ("I") row and returns its SalesMainID. A parent key of 0 or less is stored
    ''' as no parent; with useParentKey set that means the line's parent was not found.
    ''' </summary>
    Public Shared Function AddItemDB(ByVal useParentKey As Boolean, ByVal transactionId As Long, ByVal registerId As Integer, ByVal pollDate As Date,
                                     ByVal clerkId As Integer, ByVal clerkName As String, ByVal driverId As Integer, ByVal pollAmount As Decimal,
                                     ByVal pollCount As Decimal, ByVal pluCode As String, ByVal pluCodeId As Long, ByVal customerId As Integer,
                                     ByVal sequenceNo As Integer, ByVal parentId As Long, ByVal itemTax As Decimal, ByVal transactionVersion As Integer) As Long
        ' Only a warning: the row is still written, and CreateInsert stores a parent of 0 or less
        ' as NULL.
        If useParentKey AndAlso parentId <= 0 Then
            MxLogger.LogWarning(MxLogger.LogCategory.AppErrorOrWarning, MxLogger.EventId.GeneralDataWarning, 0, "iPOS", Nothing, "Missing parent item for item ({0}) of OrderKey ({1})", pluCode, transactionId)
        End If
        Dim command As SqlCommand = CreateInsert("I", "Item", transactionId, registerId, pollDate, clerkId, clerkName, driverId, pollAmount, pollCount,
                                                 pluCode, pluCodeId, customerId, sequenceNo, parentId, itemTax, transactionVersion, String.Empty, Nothing, Nothing)
        ' Appended to the same batch so SCOPE_IDENTITY returns the id created by this insert, not
        ' one from another session or a trigger. It arrives as a decimal, hence Convert.ToInt64.
        command.CommandText &= "; SELECT SCOPE_IDENTITY()"
        Return Convert.ToInt64(command.ExecuteScalar())
    End Function

    ''' <summary>
    ''' Writes one row of an order or reconciliation: H header, F financial, S service time, C
    ''' control. The service type is stored as the Flag and the revenue centre as the PriceLevel of
    ''' the row; a driver above 0 is kept in AdditionalInfo.
    ''' </summary>
    Public Shared Sub AddRowDB(ByVal recordType As String, ByVal recordSubType As String, ByVal transactionId As Long, ByVal registerId As Integer,
                               ByVal pollDate As Date, ByVal clerkId As Integer, ByVal clerkName As String, ByVal driverId As Integer,
                               ByVal pollAmount As Decimal, ByVal pollCount As Decimal, ByVal pluCode As String, ByVal pluCodeId As Long,
                               ByVal customerId As Integer, ByVal sequenceNo As Integer, ByVal parentId As Long, ByVal itemTax As Decimal,
                               ByVal transactionVersion As Integer, ByVal subTypeDescription As String,
                               Optional ByVal revenueCentre As Integer? = Nothing, Optional ByVal serviceType As Integer? = Nothing)
        ' Optional arguments left out arrive as Nothing and become NULL in Flag and PriceLevel.
        CreateInsert(recordType, recordSubType, transactionId, registerId, pollDate, clerkId, clerkName, driverId, pollAmount, pollCount,
                     pluCode, pluCodeId, customerId, sequenceNo, parentId, itemTax, transactionVersion, subTypeDescription, revenueCentre, serviceType).ExecuteNonQuery()
    End Sub

    Private Shared Function CreateInsert(ByVal recordType As String, ByVal recordSubType As String, ByVal transactionId As Long, ByVal registerId As Integer,
                                         ByVal pollDate As Date, ByVal clerkId As Integer, ByVal clerkName As String, ByVal driverId As Integer,
                                         ByVal pollAmount As Decimal, ByVal pollCount As Decimal, ByVal pluCode As String, ByVal pluCodeId As Long,
                                         ByVal customerId As Integer, ByVal sequenceNo As Integer, ByVal parentId As Long, ByVal itemTax As Decimal,
                                         ByVal transactionVersion As Integer, ByVal subTypeDescription As String,
                                         ByVal revenueCentre As Integer?, ByVal serviceType As Integer?) As SqlCommand
        Dim command As SqlCommand = CreateCommand(
            "INSERT INTO tbSalesMain (RecordType, RecordSubType, EntityID, TransactionID, RegisterID, PollDate, PollCount, PollAmount, " &
            "ClerkID, ClerkName, CustomerID, Synced, PLUCode, PLUCodeID, SequenceNo, Flag, PriceLevel, SubTypeDescription, POSTransactionID, " &
            "ParentId, ItemTax, AdditionalInfo, TransactionVersion, DateAdded) VALUES " &
            "(@RecordType, @RecordSubType, @EntityID, @TransactionID, @RegisterID, @PollDate, @PollCount, @PollAmount, " &
            "@ClerkID, @ClerkName, @CustomerID, 0, @PLUCode, @PLUCodeID, @SequenceNo, @Flag, @PriceLevel, @SubTypeDescription, @TransactionID, " &
            "@ParentId, @ItemTax, @AdditionalInfo, @TransactionVersion, GetDate())")
        command.Parameters.AddWithValue("@RecordType", recordType)
        ' Null strings in the type, clerk name and PLU code columns are stored as empty strings,
        ' while SubTypeDescription below turns both null and empty into NULL.
        command.Parameters.AddWithValue("@RecordSubType", If(recordSubType, String.Empty))
        command.Parameters.AddWithValue("@TransactionID", transactionId)
        command.Parameters.AddWithValue("@RegisterID", registerId)
        command.Parameters.AddWithValue("@PollDate", pollDate.ToString("yyyy-MM-dd HH:mm:ss"))
        command.Parameters.AddWithValue("@PollCount", pollCount)
        command.Parameters.AddWithValue("@PollAmount", pollAmount)
        command.Parameters.AddWithValue("@ClerkID", clerkId)
        command.Parameters.AddWithValue("@ClerkName", If(clerkName, String.Empty))
        ' CustomerID is bound as text, for example 42 becomes "42"; the revenue centre in
        ' PriceLevel is stored as text the same way.
        command.Parameters.AddWithValue("@CustomerID", customerId.ToString())
        command.Parameters.AddWithValue("@PLUCode", If(pluCode, String.Empty))
        command.Parameters.AddWithValue("@PLUCodeID", pluCodeId)
        command.Parameters.AddWithValue("@SequenceNo", sequenceNo)
        command.Parameters.AddWithValue("@Flag", If(serviceType.HasValue, CObj(serviceType.Value), DBNull.Value))
        command.Parameters.AddWithValue("@PriceLevel", If(revenueCentre.HasValue, CObj(revenueCentre.Value.ToString()), DBNull.Value))
        command.Parameters.AddWithValue("@SubTypeDescription", If(String.IsNullOrEmpty(subTypeDescription), CObj(DBNull.Value), subTypeDescription))
        ' Only ids above 0 count as parents. An id of 0 or below, including the -1 a missing
        ' parent might carry, is stored as NULL.
        command.Parameters.AddWithValue("@ParentId", If(parentId > 0, CObj(parentId), DBNull.Value))
        command.Parameters.AddWithValue("@ItemTax", itemTax)
        ' Stored as a small XML element, for example driver 17 gives <iPOS DriverKey="17" />.
        ' Drivers of 0 or below leave AdditionalInfo NULL.
        command.Parameters.AddWithValue("@AdditionalInfo", If(driverId > 0, CObj(String.Format("<iPOS DriverKey=""{0}"" />", driverId)), DBNull.Value))
        command.Parameters.AddWithValue("@TransactionVersion", transactionVersion)
        Return command
    End Function

#End Region

End Class
