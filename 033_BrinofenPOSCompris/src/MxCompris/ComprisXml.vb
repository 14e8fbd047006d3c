' Records sale events as rows of tbSalesMain. All these helpers share the class fields
' TransactionId, TransactionVersion and SequenceNo, so the order of calls on one instance decides
' where each row lands. AddRow decides whether a header row must be written first and advances
' SequenceNo. AddRowDB then inserts the row at Synced_Temporary and, when asked, takes the new
' identity as TransactionId. GetSOSTransactionId opens or reuses a negative-version header keyed
' by the order id, and ClearTransaction copies a version with its amounts negated. MarkReadyToSend
' moves rows of version 0 or above straight from Synced_Temporary to 0, while negative-version
' rows first go to Synced_Temporary_Success and are later moved to 0 by MarkSOSReadyToSend or,
' after a wait, by MarkSOSTimedSuccessReadyToSend.
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.Common.Data
Imports Brinofen.POS.Common
Imports System.IO
Imports System.Xml
Imports Brinofen.Services.LiveLink

Namespace MxCompris
Partial Public Class Compris

#Region " Global Fields "

#End Region

#Region " Helper Methods "

    ''' <summary>
    ''' Finds the negative-version header for the current order and sets TransactionId,
    ''' TransactionVersion and SequenceNo so that later AddRow calls append to it. The header is
    ''' matched by OrderUniqueId, which is stored in PLUCode. Returns False when there is no order
    ''' id, the query fails or no header exists, leaving TransactionId at 0; otherwise returns True
    ''' after whichever branch below runs.
    ''' </summary>
    Private Function GetSOSTransactionId() As Boolean

        ' Get current transactionid and version
        Dim SQL As String
        Dim Ds As DataSet
        Dim cmdTransaction As IDbCommand

        ' Without an order id there is nothing to match in PLUCode, so the fields are left as they
        ' were.
        If String.IsNullOrEmpty(Me.SaleEvent.OrderUniqueId) Then
            Return False
        End If

        ' Ascending version order puts the most negative version in row 0 when any exists, or the
        ' lowest non-negative one otherwise; rows still at Synced_Temporary are never considered.
        cmdTransaction = DBFactory.CreateCommand("SELECT TransactionId, TransactionVersion, Synced " &
                  "FROM tbSalesMain " &
                  "WHERE RecordType='H' " &
                  "AND PLUCode=@OrderUniqueId " &
                  "AND Synced<>@TemporarySynced " &
                  "ORDER BY TransactionVersion ASC", DBConnection, DBTransaction)

        CreateParameter(cmdTransaction, "@OrderUniqueId", Me.SaleEvent.OrderUniqueId)
        CreateParameter(cmdTransaction, "@TemporarySynced", Synced_Temporary)

        GetSOSTransactionId = True

        ' Reset before the query so that every False return below leaves no transaction selected.
        TransactionId = 0
        TransactionVersion = -1

        Try

            If Not DbCommand_List(DBFactory, cmdTransaction, "tbSalesMain", SQL, Ds) Then
                Return False
            End If

            If Ds.Tables("tbSalesMain").Rows.Count <= 0 Then
                Return False
            End If

            ' Id and version come from the first row, which holds the lowest version found.
            TransactionId = CLng(Ds.Tables("tbSalesMain").Rows(0).Item("TransactionId"))
            TransactionVersion = CInt(Ds.Tables("tbSalesMain").Rows(0).Item("TransactionVersion"))

            ' A non-negative lowest version means this transaction has no negative version yet, so
            ' version -1 is opened. Example: only versions 0 and 1 exist, so the new header is
            ' written at -1.
            If TransactionVersion >= 0 Then
                TransactionVersion = -1

                SequenceNo = 0

                ' TransactionId is already above 0, so AddRow writes this header at sequence 0 and
                ' sets SequenceNo to 1. The order id is passed as the description, so it lands in
                ' PLUCode, the column this method's query matches.
                AddRow("H", String.Empty, String.Empty, Me.SaleEvent.TransactionId, Me.SaleEvent.TerminalId, 0, Me.SaleEvent.Time, 0, 0, Me.SaleEvent.OrderUniqueId, Me.SaleEvent.Operator.ShiftId, Me.SaleEvent.Operator.OperatorId, Me.SaleEvent.Operator.OperatorName, Me.SaleEvent.Operator.ShiftId, False, Nothing, Nothing, False, String.Empty, -1, Me.SaleEvent.BusinessDate)
            Else
                ' The Synced state of the latest negative version decides whether rows can still
                ' be appended to it.
                Dim synced As Object = Ds.Tables("tbSalesMain").Rows(0).Item("Synced")

                ' At Synced_Temporary_Success the version is reused and numbering continues after
                ' its highest SequenceNo. Example: versions -2, -1 and 0 exist and -2 is at that
                ' state, so new rows keep going into -2.
                If synced = Synced_Temporary_Success Then
                    GetLastSequenceNo()
                ElseIf synced = 0 OrElse synced = 1 Then
                    TransactionVersion -= 1

                    SequenceNo = 0
                    AddRow("H", String.Empty, String.Empty, Me.SaleEvent.TransactionId, Me.SaleEvent.TerminalId, 0, Me.SaleEvent.Time, 0, 0, Me.SaleEvent.OrderUniqueId, Me.SaleEvent.Operator.ShiftId, Me.SaleEvent.Operator.OperatorId, Me.SaleEvent.Operator.OperatorName, Me.SaleEvent.Operator.ShiftId, False, Nothing, Nothing, False, String.Empty, -1, Me.SaleEvent.BusinessDate)
                End If
            End If

        Catch ex As System.Exception
            ' On any error the fields go back to "no transaction" and the message is logged.
            TransactionId = 0
            TransactionVersion = -1
            GetSOSTransactionId = False

            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetSOSTransactionId] - " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Checks whether a driver event row already exists for this business date. The key is
    ''' posTransactionId, built from the driver id followed by the time as HHmmss; for example,
    ''' driver 12 at 14:05:09 gives 12140509. The key is set before the query, so the caller
    ''' receives it even when the result is False. Returns True without querying for a driver id of
    ''' 0 or below, True when a matching SalesMainId above 0 exists, and False when nothing matches
    ''' or on error.
    ''' </summary>
    Private Function CheckDriverSOSExists(ByVal time As DateTime, driverId As Integer, ByVal driverEventType As String, ByRef posTransactionId As Long) As Boolean

        ' Get current transactionid and version
        Dim SQL As String
        Dim Ds As DataSet
        Dim cmdTransaction As IDbCommand

        CheckDriverSOSExists = False
        ' Every call clears the current transaction, so a caller in the middle of a sale loses its
        ' TransactionId here.
        TransactionId = 0
        TransactionVersion = -1

        If driverId <= 0 Then
            Return True
        End If

        ' The formatted digits convert implicitly to the Long argument.
        posTransactionId = String.Format("{0}{1:HHmmss}", driverId, time)
        ' For driver rows, PLUCode holds the business date. MAX without GROUP BY returns one row
        ' even when nothing matches, so the empty case is decided by the value check below rather
        ' than by the row count.
        cmdTransaction = DBFactory.CreateCommand("SELECT MAX(SalesMainId) SalesMainId " &
                                                "FROM tbSalesMain " &
                                                "WHERE RecordSubType=@RecordSubType " &
                                                "AND PLUCode=@BusinessDate " &
                                                "AND PosTransactionID=@PosTransactionID", DBConnection, DBTransaction)
        CreateParameter(cmdTransaction, "@RecordSubType", driverEventType)
        CreateParameter(cmdTransaction, "@BusinessDate", Me.SaleEvent.BusinessDate)
        CreateParameter(cmdTransaction, "@PosTransactionID", posTransactionId)

        Try

            If Not DbCommand_List(DBFactory, cmdTransaction, "tbSalesMain", SQL, Ds) Then
                Return False
            End If

            If Ds.Tables("tbSalesMain").Rows.Count <= 0 Then
                Return False
            End If

            ' A NULL maximum falls back to -1 and yields False.
            If MxDataUtility.LongValue(Ds.Tables("tbSalesMain").Rows(0).Item("SalesMainId"), -1) > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As System.Exception
            CheckDriverSOSExists = False

            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [CheckDriverSOSExists] - " & ex.Message)
        End Try

    End Function

    ' DATABASE METHODS
    Private Function GetLastSequenceNo() As Boolean

        ' Determine Last SequenceNumber
        Dim cmdTransaction As IDbCommand

        ' Descending order makes ExecuteScalar return the highest SequenceNo for the current id
        ' and version; AddRow increments it before the next insert. For a version with no rows,
        ' ExecuteScalar gives Nothing, which CLng turns into 0. A failure also sets 0 and returns
        ' False.
        cmdTransaction = DBFactory.CreateCommand("SELECT SequenceNo " &
                  "FROM tbSalesMain " &
                  "WHERE TransactionId=@TransactionId " &
                  " AND TransactionVersion=@TransactionVersion " &
                  "ORDER BY SequenceNo DESC", DBConnection, DBTransaction)

        CreateParameter(cmdTransaction, "@TransactionId", TransactionId)
        CreateParameter(cmdTransaction, "@TransactionVersion", TransactionVersion)

        GetLastSequenceNo = True

        Try
            SequenceNo = CInt(CLng(cmdTransaction.ExecuteScalar))
        Catch ex As System.Exception
            SequenceNo = 0
            GetLastSequenceNo = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetLastSequenceNo] - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes a reversing copy of the current version. Every row of TransactionId at version v is
    ''' copied at v+1 with PollAmount, PollCount and ItemTax negated, and the field is then left at
    ''' v+2 for new content. ParentId links are remapped from old to new SalesMainIds. Returns False
    ''' if the version has no rows or a copy returns a negative id; in that case the field stays at
    ''' v+1 and the rows copied so far remain.
    ''' </summary>
    Private Function ClearTransaction() As Boolean

        ' Return values reversed for transactions
        Dim Ds As DataSet
        Dim dr As DataRow
        ' Maps each source SalesMainId to the SalesMainId of its copy.
        Dim dictionary As New Dictionary(Of Long, Long)
        Dim NewParentId As Long = 0

        ' Rows arrive ordered by ParentId and then SalesMainId, which is the order in which they
        ' are copied.
        GetTransactionBySystemId(TransactionId, TransactionVersion, Ds)

        If Ds.Tables("tbSalesMain").Rows.Count <= 0 Then
            Return False
        End If

        ' This equals the field plus one, because the query matched that version.
        TransactionVersion = Ds.Tables("tbSalesMain").Rows(0).Item("TransactionVersion") + 1

        For Each dr In Ds.Tables("tbSalesMain").Rows

            NewParentId = 0

            ' A parent is remapped only when it was copied earlier in this loop; otherwise
            ' NewParentId stays 0 for the copy.
            If Not TypeOf dr.Item("ParentID") Is DBNull Then
                If dictionary.ContainsKey(MxDataUtility.TryGetValueFromRow(Of Long?)(dr, "ParentId", Nothing).Value) Then
                    NewParentId = dictionary.Item(MxDataUtility.TryGetValueFromRow(Of Long)(dr, "ParentId", 0))
                End If
            End If

            ' Example: ApplyTax 1 is passed as False and ApplyTax 0 as True. A NULL ItemTax stays
            ' Nothing rather than being negated, and a NULL BusinessDay becomes Date's default
            ' through CDate. SequenceNo, Flag and the text columns are carried over unchanged, and
            ' the version written is the new v+1.
            Dim salesMainId As Long = AddItemRowDB(CStr(dr.Item("RecordType")), CStr(dr.Item("RecordSubType")), _
             CStr(dr.Item("SubTypeDescription")), CLng(dr.Item("POSTransactionId")), _
             CInt(dr.Item("RegisterId")), CInt(dr.Item("CustomerId")), CDate(dr.Item("PollDate")), _
             CDbl((-1) * dr.Item("PollAmount")), CDbl((-1) * dr.Item("PollCount")), _
             CStr(dr.Item("PLUCode")), CInt(dr.Item("PLUCodeId")), CInt(dr.Item("ClerkId")), _
             CStr(dr.Item("ClerkName")), If(dr.Item("ApplyTax") = 0, True, False), _
             CType(If(dr.Item("ItemTax") Is DBNull.Value, Nothing, (-1) * dr.Item("ItemTax")), Decimal?), _
             CInt(dr.Item("SequenceNo")), TransactionVersion, _
             CType(CShort(dr.Item("Flag")), SalesServiceType), False, NewParentId, CDate(If(dr.Item("BusinessDay") Is DBNull.Value, Nothing, dr.Item("BusinessDay"))), Nothing)

            If salesMainId < 0 Then
                Return False
            End If

            If Not dictionary.ContainsKey(MxDataUtility.TryGetValueFromRow(Of Long)(dr, "SalesMainId", 0)) Then
                dictionary.Add(MxDataUtility.TryGetValueFromRow(Of Long)(dr, "SalesMainId", 0), salesMainId)
            End If

        Next

        ' Moves past the reversal version. Example: v=0 gives copies at 1 and leaves the field at
        ' 2, so later AddRow calls write to 2.
        TransactionVersion += 1

        Return True
    End Function

    ''' <summary>
    ''' Finds the highest-version header for POSTransactionId, sets the TransactionVersion field to
    ''' that version, then reloads Ds with every row of that transaction version. The TransactionId
    ''' field is not changed; the id only travels in the local TransID. Each False result is logged
    ''' together with the POS id.
    ''' </summary>
    Private Function GetTransactionByPOSId(ByVal POSTransactionId As Long, ByRef Ds As DataSet) As Boolean
        ' Special case for tracking down open shift transactions by POSTransactionId only
        Dim SQL As String
        Dim TransID As Long
        Dim cmdTransaction As IDbCommand

        ' DESC puts the newest version in row 0.
        cmdTransaction = DBFactory.CreateCommand("SELECT TransactionId, TransactionVersion " &
                                              "FROM tbSalesMain " &
                                              "WHERE RecordType='H' " &
                                              "AND POSTransactionId=@POSTransactionId " &
                                              "ORDER BY TransactionVersion DESC", DBConnection, DBTransaction)
        CreateParameter(cmdTransaction, "@POSTransactionId", POSTransactionId)

        If Not DbCommand_List(DBFactory, cmdTransaction, "tbSalesMain", SQL, Ds) Then
            AlertAndLogEvent(EventLogEntryType.Error, "Error: [GetTransactionByPOSId] - Failed to get transaction. POSTransactionId=[" & CStr(POSTransactionId) & "] - SQL Error=[" & SQL & "]")
            Return False
        End If

        Try
            If Ds.Tables("tbSalesMain").Rows.Count <= 0 Then
                AlertAndLogEvent(EventLogEntryType.Error, "Error: [GetTransactionByPOSId] - No rows retrieved for POSTransactionId=[" & CStr(POSTransactionId) & "]")
                Return False
            End If

            TransID = CLng(Ds.Tables("tbSalesMain").Rows(0).Item("TransactionId"))
            TransactionVersion = CInt(Ds.Tables("tbSalesMain").Rows(0).Item("TransactionVersion"))

        Catch ex As System.Exception
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetTransactionByPOSId] - " & ex.Message)
            Return False
        End Try

        ' Ds is replaced by the full row set, and the header-only result is discarded.
        Return GetTransactionBySystemId(TransID, TransactionVersion, Ds)
    End Function

    ''' <summary>
    ''' Loads all rows of one transaction version into the Ds table "tbSalesMain", ordered by
    ''' ParentId then SalesMainId. The version bound is the class field TransactionVersion, so
    ''' callers set that field first. An empty result still returns True, so callers check the row
    ''' count themselves.
    ''' </summary>
    Private Function GetTransactionBySystemId(ByVal TransactionId As Long, ByVal TransactionVerion As Integer, ByRef Ds As DataSet) As Boolean

        Dim SQL As String
        Dim cmdTransaction As IDbCommand

        cmdTransaction = DBFactory.CreateCommand("SELECT * " &
                                              "FROM tbSalesMain " &
                                              "WHERE TransactionId=@TransactionId " &
                                                "AND TransactionVersion=@TransactionVersion " &
                                                "ORDER BY ParentId,SalesMainId ASC", DBConnection, DBTransaction)
        CreateParameter(cmdTransaction, "@TransactionId", TransactionId)
        CreateParameter(cmdTransaction, "@TransactionVersion", TransactionVersion)

        If Not DbCommand_List(DBFactory, cmdTransaction, "tbSalesMain", SQL, Ds) Then
            AlertAndLogEvent(EventLogEntryType.Error, "Error: [GetTransactionBySystemId] - Failed to get transaction. TransactionId=[" & CStr(TransactionId) & "] TransactionVersion=[" & CStr(TransactionVersion) & "] - SQL Error=[" & SQL & "]")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Moves every row of the current TransactionId, across all versions, from Synced_Temporary to
    ''' Synced_Temporary_Success. Returns False without touching the database when TransactionId is
    ''' 0 or below, and also on error.
    ''' </summary>
    Private Function MarkSOSFileSuccess() As Boolean
        Dim cmdTransaction As IDbCommand

        cmdTransaction = DBFactory.CreateCommand("UPDATE tbSalesMain " &
                                              "SET Synced=@TemporarySuccessSynced " &
                                              "WHERE " &
                                              "TransactionId=@TransactionId AND " &
                                              "Synced=@TemporarySynced", DBConnection, DBTransaction)

        MarkSOSFileSuccess = True

        Try
            If TransactionId > 0 Then
                CreateParameter(cmdTransaction, "@TransactionId", TransactionId)
                CreateParameter(cmdTransaction, "@TemporarySuccessSynced", Synced_Temporary_Success)
                CreateParameter(cmdTransaction, "@TemporarySynced", Synced_Temporary)
                cmdTransaction.ExecuteNonQuery()
            Else
                AlertAndLogEvent(EventLogEntryType.Error, "Error: [MarkSOSFileSuccess] - Failed to mark file as success because TransactionId = 0")
                Return False
            End If
        Catch ex As System.Exception
            MarkSOSFileSuccess = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [MarkSOSFileSuccess] - " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Moves negative-version rows of the current TransactionId from Synced_Temporary_Success to 0.
    ''' Rows still at Synced_Temporary and rows of version 0 or above are left alone. Returns False
    ''' when TransactionId is 0 or below, or on error.
    ''' </summary>
    Private Function MarkSOSReadyToSend() As Boolean
        Dim cmdTransaction As IDbCommand

        cmdTransaction = DBFactory.CreateCommand("UPDATE tbSalesMain " &
                                              "SET Synced=@ReadySynced " &
                                              "WHERE " &
                                              "TransactionId=@TransactionId AND " &
                                              "Synced=@TemporarySuccessSynced AND " &
                                              "TransactionVersion < 0", DBConnection, DBTransaction)

        MarkSOSReadyToSend = True

        Try
            If TransactionId > 0 Then
                CreateParameter(cmdTransaction, "@TransactionId", TransactionId)
                CreateParameter(cmdTransaction, "@ReadySynced", 0)
                CreateParameter(cmdTransaction, "@TemporarySuccessSynced", Synced_Temporary_Success)
                cmdTransaction.ExecuteNonQuery()
            Else
                AlertAndLogEvent(EventLogEntryType.Error, "Error: [MarkSOSReadyToSend] - Failed to mark SOS transaction as ready to send because TransactionId = 0")
                Return False
            End If
        Catch ex As System.Exception
            MarkSOSReadyToSend = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [MarkSOSReadyToSend] - " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Moves negative-version rows of every transaction, not only the current one, from
    ''' Synced_Temporary_Success to 0 once their header is older than the configured sync wait. Each
    ''' such row also takes PollDate, RegisterID, POSTransactionID and Flag from the version-0
    ''' header of the same transaction. Rows whose transaction has no version-0 header drop out of
    ''' the inner join and stay at Synced_Temporary_Success.
    ''' </summary>
    Private Function MarkSOSTimedSuccessReadyToSend() As Boolean
        MarkSOSTimedSuccessReadyToSend = True

        ' Runs on the shared DBConnection outside DBTransaction. It opens the connection here and
        ' closes it in Finally whatever happens, so any work that expects the connection to stay
        ' open loses it after this call.
        Try
            'don't use transaction

            DBConnection.Open()

            Dim cmdTransaction As IDbCommand

            cmdTransaction = DBFactory.CreateCommand("UPDATE tbSalesMain SET " &
                                                                  "tbSalesMain.PollDate = Sale.PollDate, " &
                                                                  "tbSalesMain.RegisterID = Sale.RegisterID, " &
                                                                  "tbSalesMain.POSTransactionID = Sale.POSTransactionID, " &
                                                                  "tbSalesMain.Flag = Sale.Flag, " &
                                                                  "tbSalesMain.Synced = @ReadySynced " &
                                                    "FROM tbSalesMain " &
                                                    "JOIN tbSalesMain Sale ON tbSalesMain.TransactionId = Sale.TransactionId " &
                                                    "JOIN tbSalesMain Header ON tbSalesMain.TransactionId = Header.Transactionid AND tbSalesMain.TransactionVersion = Header.TransactionVersion " &
                                                   "WHERE " &
                                                    "tbSalesMain.TransactionVersion < 0 AND " &
                                                    "tbSalesMain.Synced = @TemporarySuccessSynced AND " &
                                                    "Header.RecordType = 'H' AND " &
                                                    "Header.DateAdded <= @SyncTime AND " &
                                                    "Sale.TransactionVersion = 0 AND " &
                                                    "Sale.RecordType = 'H' ", DBConnection, Nothing)
            CreateParameter(cmdTransaction, "@ReadySynced", 0)
            CreateParameter(cmdTransaction, "@TemporarySuccessSynced", Synced_Temporary_Success)
            ' Subtracting the wait from now gives the cutoff. Example: with a 5-minute wait at
            ' 12:00, headers added at or before 11:55 qualify.
            CreateParameter(cmdTransaction, "@SyncTime", DateTime.Now.AddMinutes(-LiveLinkConfiguration.ComprisSpeedOfServiceSyncWait))
            cmdTransaction.ExecuteNonQuery()
        Catch ex As System.Exception
            MarkSOSTimedSuccessReadyToSend = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [MarkSOSTimedSuccessReadyToSend] - " & ex.Message)
        Finally
            DBConnection.Close()
        End Try

    End Function

    ''' <summary>
    ''' Moves rows of version 0 or above for the current TransactionId straight from
    ''' Synced_Temporary to 0; negative-version rows are left for the SOS path. Returns False when
    ''' TransactionId is 0 or below, or on error.
    ''' </summary>
    Private Function MarkReadyToSend() As Boolean
        Dim cmdTransaction As IDbCommand

        cmdTransaction = DBFactory.CreateCommand("UPDATE tbSalesMain " &
                                              "SET Synced=@ReadySynced " &
                                              "WHERE " &
                                              "TransactionId=@TransactionId AND " &
                                              "Synced=@TemporarySynced AND " &
                                              "TransactionVersion >= 0", DBConnection, DBTransaction)

        MarkReadyToSend = True

        Try
            If TransactionId > 0 Then
                CreateParameter(cmdTransaction, "@TransactionId", TransactionId)
                CreateParameter(cmdTransaction, "@ReadySynced", 0)
                CreateParameter(cmdTransaction, "@TemporarySynced", Synced_Temporary)
                cmdTransaction.ExecuteNonQuery()
            Else
                AlertAndLogEvent(EventLogEntryType.Error, "Error: [MarkReadyToSend] - Failed to mark transaction as ready to send because TransactionId = 0")
                Return False
            End If
        Catch ex As System.Exception
            MarkReadyToSend = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [MarkReadyToSend] - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds one row to the current transaction, creating the transaction first when TransactionId
    ''' is 0 or below, and keeps SequenceNo in step. Returns False as soon as a required insert
    ''' fails.
    ''' </summary>
    Private Function AddRow(ByVal Type As String, ByVal SubType As String, ByVal SubTypeDescription As String, ByVal POSTransactionId As Long, ByVal TerminalId As Integer, ByVal CustomerId As Integer, ByVal Time As DateTime, ByVal Amount As Double, ByVal Quantity As Double, ByVal Description As String, ByVal pluCodeId As Integer, ByVal OperatorId As Integer, ByVal OperatorName As String, ByVal shiftId As Integer, ByVal TaxExempt As Boolean, Optional ByVal ItemTax As Decimal? = Nothing, Optional ByVal posServiceType As SalesServiceType = SalesServiceType.Unspecified, Optional ByVal ActivateTrigger As Boolean = False,
                            Optional ByVal OrderUniqueId As String = "", Optional ByVal ParentId As Long = -1, Optional ByVal businessDay As String = Nothing, Optional ByVal AdditionalInfo As XmlDocument = Nothing) As Boolean

        ' An empty business day becomes Date.MinValue, which AddRowDB writes as NULL.
        Dim businessDay_DateTime As Date = If(String.IsNullOrEmpty(businessDay), Date.MinValue, ParseDateTimeWithTimeZone(businessDay))

        ' With no transaction yet, a non-header row is preceded by a header inserted with
        ' ActivateTrigger True, so AddRowDB stores the new identity in TransactionId before the
        ' requested row goes in. A header row passed in here is inserted as given, at the current
        ' SequenceNo, and gets an id only if the caller passes ActivateTrigger True.
        If TransactionId <= 0 Then
            ' We want to insert an H record first...then insert the new row record with it's parent Id.
            If Type <> "H" Then
                ' THIS IS NOT A H ROW
                ' Reset Sequence and re-add for base header first if we need to
                If Not AddRowDB("H", String.Empty, String.Empty, POSTransactionId, TerminalId, CustomerId, Time, 0, 0, OrderUniqueId, 0, OperatorId, OperatorName, False, ItemTax, 0, TransactionVersion, posServiceType, True, ParentId, businessDay_DateTime, AdditionalInfo) Then
                    Return False
                End If
                ' Add in open shift for overall transaction for drawer reconciliation
                ' This is a major exception to the overall need to add new sales essentially subtypes only and give each a lot of information
                ' However, the drawer reconciliation process required this due to the fact that all DI/GK/PG do not have a TransactionId which is
                ' TICKETNO in the database so there is no easy way to query for sales to an open shift unless you read the xml
                If shiftId >= 0 Then
                    ' A negative shiftId skips this row. Its amount, count and pluCodeId all carry
                    ' shiftId, and its insert result does not affect the return value.
                    AddRowDB("C", "OperatorShift", "OperatorShift", POSTransactionId, TerminalId, CustomerId, Time, CDbl(shiftId), CDbl(shiftId), OrderUniqueId, shiftId, OperatorId, OperatorName, False, ItemTax, 0, TransactionVersion, posServiceType, False, ParentId, businessDay_DateTime, Nothing)
                End If

                ' The header sits at sequence 0, so the requested row follows at 1.
                SequenceNo = 1
            End If
            ' The caller's ActivateTrigger is passed on, so this row can also replace
            ' TransactionId.
            If Not AddRowDB(Type, SubType, SubTypeDescription, POSTransactionId, TerminalId, CustomerId, Time, Amount, Quantity, Description, pluCodeId, OperatorId, OperatorName, TaxExempt, ItemTax, SequenceNo, TransactionVersion, posServiceType, ActivateTrigger, ParentId, businessDay_DateTime, AdditionalInfo) Then
                Return False
            End If
        Else
            ' In an existing transaction a header always goes in at sequence 0 without taking a
            ' new id. Numbering then restarts at 1, so the next row gets 2.
            If Type = "H" Then
                If Not AddRowDB(Type, SubType, SubTypeDescription, POSTransactionId, TerminalId, CustomerId, Time, Amount, Quantity, Description, pluCodeId, OperatorId, OperatorName, TaxExempt, ItemTax, 0, TransactionVersion, posServiceType, False, ParentId, businessDay_DateTime, AdditionalInfo) Then
                    Return False
                End If

                SequenceNo = 1
            Else
                ' The increment comes before the insert. Example: after GetLastSequenceNo returns
                ' 5, this row is written at 6.
                SequenceNo += 1
                If Not AddRowDB(Type, SubType, SubTypeDescription, POSTransactionId, TerminalId, CustomerId, Time, Amount, Quantity, Description, pluCodeId, OperatorId, OperatorName, TaxExempt, ItemTax, SequenceNo, TransactionVersion, posServiceType, ActivateTrigger, ParentId, businessDay_DateTime, AdditionalInfo) Then
                    Return False
                End If
            End If

        End If
        Return True
    End Function

    ''' <summary>
    ''' Inserts one tbSalesMain row from the arguments plus the class fields TransactionId and
    ''' EntityId. The TransactionVersion written is the argument, which shadows the field. Every row
    ''' starts at Synced_Temporary, DateAdded comes from the database date function, and ItemTax
    ''' passes through the currency conversion. Any error is logged and returns False with
    ''' TransactionId unchanged.
    ''' </summary>
    Private Function AddRowDB(ByVal Type As String, ByVal SubType As String, ByVal SubTypeDescription As String, ByVal POSTransactionId As Long, ByVal TerminalId As Integer, ByVal CustomerId As Integer, ByVal Time As DateTime, ByVal Amount As Double, ByVal Quantity As Double, ByVal Description As String, ByVal pluCodeId As Integer, ByVal OperatorId As Integer, ByVal OperatorName As String, ByVal TaxExempt As Boolean, ByVal ItemTax As Decimal?, ByVal RecordSequenceNo As Integer, ByVal TransactionVersion As Integer, ByVal posServiceType As SalesServiceType, ByVal ActivateTrigger As Boolean, Optional ByVal ParentId As Long = 0, Optional ByVal businessDay As Date = Nothing, Optional ByVal AdditionalInfo As XmlDocument = Nothing) As Boolean

        Dim cmdTransaction As IDbCommand

        AddRowDB = True

        Try

            cmdTransaction = DBFactory.CreateCommand("INSERT INTO [tbSalesMain] " &
                                                     "(RecordType, TransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount, PollAmount, ClerkID, ClerkName, CustomerID, Synced, PluCodeID, PluCode, SequenceNO, Flag, PriceLevel, ApplyTax, DateAdded, SubTypeDescription, POSTransactionID, TransactionVersion, ParentId, ItemTax, BusinessDay, AdditionalInfo) " &
                                                     "VALUES " &
                                                     "(@RecordType, @TransactionID, @RecordSubType, @EntityID, @RegisterID, @PollDate, @PollCount, @PollAmount, @ClerkID, @ClerkName, @CustomerID, @Synced, @PluCodeID, @PluCode, @SequenceNo, @Flag, @PriceLevel, @ApplyTax, " & DBFactory.DateFunctionName & ", @SubTypeDescription, @POSTransactionID, @TransactionVersion, @ParentId, " & DBFactory.ConvertToCurrency("@ItemTax") & ", @BusinessDay, @AdditionalInfo)", DBConnection, DBTransaction)

            CreateParameter(cmdTransaction, "@RecordType", Type)
            CreateParameter(cmdTransaction, "@TransactionID", TransactionId)
            ' Comparing a String with Nothing is also true for "", so both cases become
            ' String.Empty.
            CreateParameter(cmdTransaction, "@RecordSubType", IIf(SubType = Nothing, String.Empty, SubType))
            CreateParameter(cmdTransaction, "@EntityID", EntityId)
            CreateParameter(cmdTransaction, "@RegisterID", TerminalId)
            ' PollDate is sent as text; the month abbreviation follows the current culture.
            CreateParameter(cmdTransaction, "@PollDate", Time.ToString("dd-MMM-yyyy HH:mm:ss"))
            CreateParameter(cmdTransaction, "@PollCount", Quantity)
            CreateParameter(cmdTransaction, "@PollAmount", Amount)
            CreateParameter(cmdTransaction, "@ClerkID", OperatorId)
            CreateParameter(cmdTransaction, "@ClerkName", IIf(OperatorName Is Nothing, String.Empty, OperatorName))
            CreateParameter(cmdTransaction, "@CustomerID", CustomerId)
            CreateParameter(cmdTransaction, "@Synced", Synced_Temporary)
            CreateParameter(cmdTransaction, "@PluCodeID", pluCodeId)
            CreateParameter(cmdTransaction, "@PluCode", IIf(Description Is Nothing, String.Empty, Description))
            CreateParameter(cmdTransaction, "@SequenceNo", RecordSequenceNo)
            CreateParameter(cmdTransaction, "@Flag", CInt(posServiceType))
            ' The ActivateTrigger flag is stored in the PriceLevel column.
            CreateParameter(cmdTransaction, "@PriceLevel", ActivateTrigger)
            ' The value is inverted: exempt rows store 0 and all others store 1. ClearTransaction
            ' reads this column back to build its exemption argument.
            CreateParameter(cmdTransaction, "@ApplyTax", IIf(TaxExempt, 0, 1))
            CreateParameter(cmdTransaction, "@SubTypeDescription", IIf(SubTypeDescription Is Nothing, String.Empty, SubTypeDescription))
            CreateParameter(cmdTransaction, "@POSTransactionID", POSTransactionId)
            CreateParameter(cmdTransaction, "@TransactionVersion", TransactionVersion)
            ' AddRow's default of -1 and this method's default of 0 are both stored as NULL.
            CreateParameter(cmdTransaction, "@ParentId", IIf(ParentId <= 0, DBNull.Value, ParentId))
            CreateParameter(cmdTransaction, "@ItemTax", IIf(ItemTax.HasValue, ItemTax, DBNull.Value))
            ' BusinessDay is written only when the configuration flag is on and a real date was
            ' given; Date.MinValue means no date.
            CreateParameter(cmdTransaction, "@BusinessDay", IIf(LiveLinkConfiguration.ComprisBusinessDayEnabled, IIf(businessDay = Date.MinValue, DBNull.Value, businessDay), DBNull.Value))
            CreateParameter(cmdTransaction, "@AdditionalInfo", If(AdditionalInfo Is Nothing, DBNull.Value, AdditionalInfo.InnerXml))

            cmdTransaction.ExecuteNonQuery()

            ' The identity of the row just inserted becomes the current TransactionId. AddRow
            ' relies on this when it opens a transaction with a header.
            If ActivateTrigger Then TransactionId = DBFactory.GetLastInsertedIdentityValue(cmdTransaction)

        Catch ex As System.Exception
            AddRowDB = False
            AlertAndLogEvent(EventLogEntryType.Error, "Exception: [AddRowDB] - " & ex.Message)
        End Try
    End Function

#End Region

End Class

End Namespace
