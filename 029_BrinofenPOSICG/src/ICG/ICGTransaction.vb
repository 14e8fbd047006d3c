' Loads unsynced sales records from tbMxALBVENTACAB and writes each one out as header, item and
' financial rows. GetMxTransactions opens the shared connection, selects up to the configured
' number of rows with Synced=0, and builds an ICGTransaction for each. The constructor reads the
' header with a joined query, then fills the item, discount and payment lists through stored
' procedures. AddToDB later replays those lists through AddRowDB inside one SQL transaction.
' UpdateSynced sets the Synced flag on the source row, which keeps it out of later reads. Every
' query runs on the shared SqlConnection, so construction must happen while that connection is
' open.
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.modLiveLink
Imports Brinofen.POS.ICG.ICG.ICGProcess
Imports System.Text
Imports System.Windows.Forms

Namespace ICG
    Friend Class ICGTransaction
        Implements IICGData
#Region "Enumerations"
        Private Enum ICGItemType
            V = 0
            I = 1
        End Enum
#End Region

#Region "Constants"
        ''' <summary>
        ''' Both are compared by exact string match with a payment's Description; a match adds a
        ''' second financial row, an account-client row or a rounding row, alongside the payment
        ''' row.
        ''' </summary>
        Private Const _accountPaymentType As String = "ON ACCOUNT"
        Private Const _roundingPaymentType As String = "ROUNDING"
#End Region

#Region "Private Member Variables"
        ''' <summary>
        ''' Key of the source row in tbMxALBVENTACAB; it selects the header in the constructor and
        ''' is the row UpdateSynced flags.
        ''' </summary>
        Private _mxAlbventacabID As Long
        Private _posRegisterID As String
        Private _transactionID As Long
        Private _storeNumber As String
        Private _registerID As Integer
        Private _transactionDate As Date
        Private _total As Decimal
        Private _tax As Decimal
        Private _clerkID As Integer
        Private _clerkName As String
        Private _clientID As Integer
        Private _client As String
        Private _update As String
        Private _items As New List(Of ICGItem)
        Private _payments As New List(Of ICGPayment)
        Private _discounts As New List(Of ICGDiscount)
        ''' <summary>
        ''' Taken from the Updated column, defaulting to False; when True, AddToDB must get a
        ''' version number from UpdateTransactionVersion before writing anything.
        ''' </summary>
        Private _updatedTransaction As Boolean
#End Region

#Region "Public Properties"
        ''' <summary>
        ''' Fixed tag that tells code working through IICGData that this object is a sales
        ''' transaction.
        ''' </summary>
        Public ReadOnly Property Type As ICGProcess.ICGDataType Implements IICGData.Type
            Get
                Return ICGProcess.ICGDataType.Transaction
            End Get
        End Property
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Reads the source row's key and Updated flag, then loads the header and its item,
        ''' discount and payment lists. If the header query returns no row, the object is still
        ''' created, but _posRegisterID stays Nothing and the lists stay empty; AddToDB rejects such
        ''' an object.
        ''' </summary>
        Public Sub New(row As DataRow)
            If row Is Nothing Then
                Throw New MxException("Error creating new ICGDeposit object. DataRow in constructor is empty")
            Else
                ' Retrieve Brinofen data
                _mxAlbventacabID = MxDataUtility.LongValue(row("MxAlbventacabID"))
                Dim posSerieID As String = MxDataUtility.StringValue(row("NUMSERIE"))
                Dim transactionID As Long = MxDataUtility.LongValue(row("NUMALBARAN"))
                Dim update As String = MxDataUtility.StringValue(row("N"))
                _updatedTransaction = MxDataUtility.BooleanValue(row("Updated"), False)

                ' Retrieve the POS Transaction information from the header table 
                Dim sqlString As StringBuilder = New StringBuilder(1024)
                sqlString.AppendLine("SELECT  ")
                sqlString.AppendLine("	header.numserie [PosRegisterID] ")
                sqlString.AppendLine(",	header.numalbaran [TransactionID] ")
                sqlString.AppendLine(",	entity.serie [StoreNumber] ")
                sqlString.AppendLine(",	register.posicion [RegisterID] ")
                sqlString.AppendLine(",	header.codvendedor [ClerkID] ")
                sqlString.AppendLine(",	employees.nomvendedor [ClerkName] ")
                sqlString.AppendLine(",	header.codcliente [ClientID] ")
                sqlString.AppendLine(",	clients.nombrecliente [Client] ")
                sqlString.AppendLine(",	header.totalneto [Total] ")
                sqlString.AppendLine(",	header.totalimpuestos [Tax] ")
                ' Joins the date and time columns into one DATETIME: style 102 renders the date as
                ' yyyy.mm.dd and style 108 renders the time as hh:mi:ss, and the two are joined
                ' with a space before converting back.
                sqlString.AppendLine(",	CONVERT(DATETIME,CONVERT(VARCHAR(50),header.fecha,102) + ' ' + CONVERT(VARCHAR(50),header.hora,108)) [TransactionDate] ")
                sqlString.AppendLine(",	header.n [Update] ")
                sqlString.AppendLine("FROM ")
                sqlString.AppendLine("	tbMxALBVENTACAB header WITH (NOLOCK) ")
                ' The series table is walked up twice. The header's numserie finds the
                ' register-location row, its idparent finds the register (posicion gives
                ' RegisterID), and that row's idparent finds the entity (serie gives StoreNumber).
                ' A missing level drops the whole row because these are inner joins.
                sqlString.AppendLine("JOIN series registerlocation WITH (NOLOCK) ")
                sqlString.AppendLine("ON  header.MxAlbventacabID = @MxAlbventacabID ")
                sqlString.AppendLine("AND	registerlocation.serie=header.numserie	 ")
                sqlString.AppendLine("JOIN series register WITH (NOLOCK) ")
                sqlString.AppendLine("ON	register.id=registerlocation.idparent ")
                sqlString.AppendLine("JOIN series entity WITH (NOLOCK) ")
                sqlString.AppendLine("ON	entity.id=register.idparent ")
                ' Inner join, so a header whose codcliente has no clientes row yields no result.
                ' The LEFT JOIN on vendedores instead lets a missing clerk come back as NULL, read
                ' below as ID 0 and an empty name.
                sqlString.AppendLine("JOIN clientes clients WITH (NOLOCK) ")
                sqlString.AppendLine("ON	header.codcliente = clients.codcliente ")
                sqlString.AppendLine("LEFT JOIN vendedores employees WITH (NOLOCK) ")
                sqlString.AppendLine("ON	header.codvendedor=employees.codvendedor ")
                Dim sqlCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(sqlString.ToString, SqlConnection)
                sqlCmd.Parameters.AddWithValue("@MxAlbventacabID", _mxAlbventacabID)
                Dim msg As String = String.Empty
                Dim ds As DataSet = Nothing
                ' As used here, SqlCommand_List reports success, puts any error text in msg and
                ' fills ds with a table named by its second argument. Failure aborts construction
                ' with an exception, which GetMxTransactions logs per row.
                If Not SqlCommand_List(sqlCmd, "transaction", msg, ds) Then
                    Throw New MxException(String.Format("Error creating new ICGTransaction object, SQL query failed. SQL Error: {0}", msg))
                Else
                    ' No matching header leaves the object half-filled rather than failing; see
                    ' the _posRegisterID check at the start of AddToDB.
                    If ds IsNot Nothing AndAlso ds.Tables("transaction").Rows.Count > 0 Then
                        Dim xRow As DataRow = ds.Tables("transaction").Rows(0)
                        _posRegisterID = xRow("posRegisterID").ToString()
                        _transactionID = CLng(xRow("transactionID"))
                        _transactionDate = CDate(xRow("transactionDate"))
                        _registerID = CInt(xRow("registerID"))
                        _storeNumber = xRow("storeNumber").ToString
                        _total = MxDataUtility.DecimalValue(xRow("total"), 0)
                        _tax = MxDataUtility.DecimalValue(xRow("tax"), 0)
                        _clerkID = MxDataUtility.IntegerValue(xRow("clerkID"), 0)
                        _clerkName = MxDataUtility.StringValue(xRow("clerkName"), String.Empty)
                        _clientID = MxDataUtility.IntegerValue(xRow("clientID"), 0)
                        _client = MxDataUtility.StringValue(xRow("client"), String.Empty)
                        _update = MxDataUtility.StringValue(xRow("update"), String.Empty)

                        ' Get list of items for this transaction
                        GetItems()
                        ' GetItems, GetDiscounts and GetPayments bind _posRegisterID,
                        ' _transactionID and _update, so they must follow the assignments above. A
                        ' failed or empty result just leaves that list empty, and an empty list
                        ' writes no rows later.
                        GetDiscounts()
                        GetPayments()
                    End If
                End If
            End If
        End Sub
#End Region

#Region "Private Methods"
        ''' <summary>
        ''' Runs the item procedure and turns each returned row into an ICGItem, in result order.
        ''' AddToDB relies on that order to attach modifier rows to the item before them. Returns
        ''' False both on a logged query error and when no rows come back; in either case _items is
        ''' left unchanged.
        ''' </summary>
        Private Function GetItems() As Boolean
            Dim selectStatement As String = "exec mxLiveLink_ICG_GetItems @PosRegisterID, @TransactionID, @Update"
            Dim selectCmd As New SqlClient.SqlCommand(selectStatement, SqlConnection)
            selectCmd.Parameters.AddWithValue("@PosRegisterID", _posRegisterID)
            selectCmd.Parameters.AddWithValue("@TransactionID", _transactionID)
            selectCmd.Parameters.AddWithValue("@Update", _update)
            Dim ds As DataSet = Nothing
            Dim msg As String = String.Empty
            If Not SqlCommand_List(selectCmd, "items", msg, ds) Then
                LogEvent(EventLogEntryType.Error, "Error [ICG]: Error occurred getting list of items for POS # {0} - TransactionID {1}. SQL Error: {2}", _posRegisterID, _transactionID, msg)
                Return False
            Else
                If ds Is Nothing OrElse ds.Tables("items").Rows.Count <= 0 Then
                    ' No items found
                    Return False
                Else
                    Dim row As DataRow = Nothing
                    For Each row In ds.Tables("items").Rows
                        _items.Add(New ICGItem(row))
                    Next
                    Return True
                End If
            End If
        End Function

        ''' <summary>
        ''' Same pattern as GetItems for payments: each row becomes an ICGPayment in _payments.
        ''' False means a logged query error or no rows.
        ''' </summary>
        Private Function GetPayments() As Boolean
            Dim selectStatement As String = "exec mxLiveLink_ICG_GetPayments @PosRegisterID, @TransactionID, @Update"
            Dim selectCmd As New SqlClient.SqlCommand(selectStatement, SqlConnection)
            selectCmd.Parameters.AddWithValue("@PosRegisterID", _posRegisterID)
            selectCmd.Parameters.AddWithValue("@TransactionID", _transactionID)
            selectCmd.Parameters.AddWithValue("@Update", _update)
            Dim ds As DataSet = Nothing
            Dim msg As String = String.Empty
            If Not SqlCommand_List(selectCmd, "payments", msg, ds) Then
                LogEvent(EventLogEntryType.Error, "Error [ICG]: Error occurred getting list of payments for POS # {0} - TransactionID {1}. SQL Error: {2}", _posRegisterID, _transactionID, msg)
                Return False
            Else
                If ds Is Nothing OrElse ds.Tables("payments").Rows.Count <= 0 Then
                    ' No payments found
                    Return False
                Else
                    Dim row As DataRow = Nothing
                    For Each row In ds.Tables("payments").Rows
                        _payments.Add(New ICGPayment(row))
                    Next
                    Return True
                End If
            End If
        End Function

        ''' <summary>
        ''' Same pattern for discounts, filling _discounts; its error log also records _update.
        ''' </summary>
        Private Function GetDiscounts() As Boolean
            Dim selectStatement As String = "exec mxLiveLink_ICG_GetDiscounts @PosRegisterID, @TransactionID, @Update"
            Dim selectCmd As New SqlClient.SqlCommand(selectStatement, SqlConnection)
            selectCmd.Parameters.AddWithValue("@PosRegisterID", _posRegisterID)
            selectCmd.Parameters.AddWithValue("@TransactionID", _transactionID)
            selectCmd.Parameters.AddWithValue("@Update", _update)
            Dim ds As DataSet = Nothing
            Dim msg As String = String.Empty
            If Not SqlCommand_List(selectCmd, "discounts", msg, ds) Then
                LogEvent(EventLogEntryType.Error, "Error [ICG]: Error occurred getting list of discounts for POS # {0} - TransactionID {1} - Update ({2}). SQL Error: {3}", _posRegisterID, _transactionID, _update, msg)
                Return False
            Else
                If ds Is Nothing OrElse ds.Tables("discounts").Rows.Count <= 0 Then
                    ' No discounts found
                    Return False
                Else
                    Dim row As DataRow = Nothing
                    For Each row In ds.Tables("discounts").Rows
                        _discounts.Add(New ICGDiscount(row))
                    Next
                    Return True
                End If
            End If
        End Function
#End Region

#Region "Public Methods"
        ''' <summary>
        ''' Sets Synced on the source row, 1 by default. GetMxTransactions only reads rows with
        ''' Synced=0, so marking 1 keeps the row out of later batches. Returns False, after logging,
        ''' when no row is updated or an exception is raised.
        ''' </summary>
        Public Function UpdateSynced(Optional synced As Int16 = 1) As Boolean Implements IICGData.UpdateSynced
            Dim success As Boolean = True
            Try
                Dim statement As String = "UPDATE tbMxALBVENTACAB SET Synced=@Synced WHERE MxAlbventacabID=@MxAlbventacabID"
                ' Enlists in the current SqlTransaction, so the update is kept or discarded
                ' together with whatever else that transaction holds.
                Dim cmd As New SqlClient.SqlCommand(statement, SqlConnection, SqlTransaction)
                cmd.Parameters.AddWithValue("@Synced", synced)
                cmd.Parameters.AddWithValue("@MxAlbventacabID", _mxAlbventacabID)
                ' Zero rows affected means the key matched no row, which is treated as failure.
                If cmd.ExecuteNonQuery <= 0 Then
                    LogEvent(EventLogEntryType.Error, "Error [ICG]: Failed to update synced flag of tbMxALBVENTACAB table for ID ({0})", _mxAlbventacabID)
                    success = False
                End If
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "Exception [ICG]: Failed to update synced flag of tbMxALBVENTACAB table for ID ({0})", _mxAlbventacabID)
                success = False
            End Try
            Return success
        End Function

        ''' <summary>
        ''' Writes the transaction in this order: header, items (with modifiers and compliments),
        ''' one group line-discount row, discounts, payments, a rounding adjustment if the parts and
        ''' the total differ, then tax. Any AddRowDB result below 0 aborts with False. Returns True
        ''' when the rows were written or when CheckUnique reports the transaction already present.
        ''' </summary>
        Public Function AddToDB() As Boolean Implements IICGData.AddToDB
            Dim added As Boolean = True 'we will set this to false only if we should not update synced flag in Brinofen
            Dim doTransaction As Boolean = True
            ' Stays 0 for a new transaction; for an updated one, UpdateTransactionVersion supplies
            ' it by reference, and every row written carries it.
            Dim versionNumber As Integer = 0

            ' Empty when the constructor found no header row. Returning before the Try means no
            ' SQL transaction is opened.
            If String.IsNullOrEmpty(_posRegisterID) Then
                LogEvent(EventLogEntryType.Error, "Error: No POS register details retrieved for this transaction. MxAlbventacabID=[{0}].{1}Marking as error! not processing transaction.", _mxAlbventacabID, vbNewLine)
                Return False
            End If

            Try
                ' Everything up to the Finally runs in one SQL transaction. Each early Return
                ' still passes through the Finally, which closes the transaction using
                ' doTransaction.
                OpenSqlTransaction()

                ' An updated transaction needs a prior version; if UpdateTransactionVersion fails,
                ' the whole write is abandoned and False is returned.
                If _updatedTransaction Then
                    ' Check - Update transaction versions
                    If Not UpdateTransactionVersion(_transactionID, _transactionDate, _posRegisterID, versionNumber) Then
                        'update failed because there is no previous version or version update failed, mark as failed
                        doTransaction = False
                        added = False
                        Return False
                    End If
                End If

                ' Check to see if ICG is live and transaction already there.
                If Not CheckUnique(_transactionID, _transactionDate, _posRegisterID, versionNumber) Then 'we need a unique number for this
                    ' A transaction already present is skipped without writing anything; returning
                    ' True lets the caller carry on with the batch.
                    doTransaction = False    'do not add to database
                    added = True 'this so we can continue processing the rest of the batch
                    Return True 'don't add
                End If

                ' Add Header record
                Dim headerRowID As Long = AddRowDB(RecordType.Header, String.Empty, EntityID, _transactionID, _registerID, _transactionDate, _clerkID, _clerkName, _total, 1, _storeNumber, 0, 0, 0, -1, _posRegisterID, versionNumber, _clientID)
                ' Later rows are tied to this transaction through _transactionID, _posRegisterID
                ' and versionNumber, not through headerRowID.
                If headerRowID < 0 Then
                    doTransaction = False
                    added = False
                    Return False
                End If

                ' Add Item records
                Dim rowID As Long = -1
                ' lastQty and rowID remember the most recent main item, so the modifiers that
                ' follow can be attached to it and scaled by its quantity.
                Dim lastQty As Decimal = 1
                Dim totalItemAmount As Decimal = 0
                ' Sum of (DefaultPrice - GrossAmount) * Quantity over priced items, written as one
                ' GroupDiscount row under the client's name when not 0. Example: default 5.00,
                ' gross 4.00 and quantity 2 add 2.00.
                Dim totalLineDiscounts As Decimal = 0
                Dim totalTransactionDiscounts As Decimal = 0
                Dim description As String = String.Empty
                ' Parent row ID and quantity multiplier for the current run of modifiers; each
                ' main item resets them to -1 and 1.
                Dim parentRowID As Long = -1
                Dim parentMultiplier As Decimal = 1
                For Each item As ICGItem In _items
                    'add modifiers as parents
                    If item.ModifierSeqNo > 0 Then
                        ' Only the first modifier after a main item captures the parent, so a
                        ' whole run of modifiers points to that item's row. Example: an item with
                        ' quantity 2 written as row 100, followed by modifiers of quantity 1,
                        ' gives each modifier parent 100 and quantity 2.
                        If parentRowID < 0 Then
                            parentRowID = rowID
                            parentMultiplier = lastQty
                        End If
                        ' Modifier IDs are written negated and their descriptions prefixed with *.
                        ' These changes are made on the ICGItem in _items itself.
                        item.ItemId = item.ItemId * -1
                        item.Quantity = item.Quantity * parentMultiplier
                        description = "*"
                    Else
                        parentRowID = -1
                        parentMultiplier = 1
                        description = String.Empty
                    End If
                    If item.Type = ICGItemType.I.ToString Then
                        'compliment
                        rowID = AddRowDB(RecordType.Item, String.Empty, EntityID, _transactionID, _registerID, _transactionDate, _clerkID, _clerkName, 0, item.Quantity, _
                                         String.Format("{0}{1}", description, item.Description), item.ItemId, item.ModifierSeqNo, 0, parentRowID, _posRegisterID, versionNumber, 0)
                        ' Still updated, so modifiers following a compliment scale by its
                        ' quantity.
                        lastQty = item.Quantity
                        'do write off
                        AddRowDB(RecordType.Financial, RecordSubType.Compliments, EntityID, _transactionID, _registerID, _transactionDate, _clerkID, _clerkName, (item.DefaultPrice * item.Quantity), item.Quantity, _
                                 item.Description, item.ItemId, item.ModifierSeqNo, item.TaxRate, -1, _posRegisterID, versionNumber, 0)
                    Else
                        ' Priced item row: the amount is NetAmount * Quantity, which is also added
                        ' to totalItemAmount for the rounding check further down.
                        rowID = AddRowDB(RecordType.Item, String.Empty, EntityID, _transactionID, _registerID, _transactionDate, _clerkID, _clerkName, _
                                         (item.NetAmount * item.Quantity), item.Quantity, String.Format("{0}{1}", description, item.Description), item.ItemId, _
                                         item.ModifierSeqNo, item.TaxRate, parentRowID, _posRegisterID, versionNumber, 0)
                        lastQty = item.Quantity
                        totalItemAmount += (item.NetAmount * item.Quantity)
                        If item.GrossAmount <> item.DefaultPrice Then
                            totalLineDiscounts += ((item.DefaultPrice - item.GrossAmount) * item.Quantity)
                        End If
                    End If
                    ' rowID comes from the item row only; a failure there abandons the whole
                    ' transaction.
                    If rowID < 0 Then
                        doTransaction = False
                        added = False 'failed to add here, something went wrong, we need to close the transaction
                        Return False
                    End If
                Next item

                ' Add Group Discount record (if necessary)
                If Not totalLineDiscounts = 0 Then
                    ' Add Group Discount record
                    Dim groupDiscountRowID As Long = AddRowDB(RecordType.Financial, RecordSubType.GroupDiscount, EntityID, _transactionID, _registerID, _transactionDate, _clerkID, _clerkName, totalLineDiscounts, 1, _client, 0, 0, _
                                     0, -1, _posRegisterID, versionNumber, 0)
                    If groupDiscountRowID < 0 Then
                        doTransaction = False
                        added = False
                        Return False
                    End If
                End If

                ' Add Discount records
                Dim discountRowId As Long = -1
                For Each Discount As ICGDiscount In _discounts
                    ' Zero-amount discounts are skipped. Each other discount is subtracted from
                    ' totalItemAmount, so the later check compares items minus discounts plus tax
                    ' against the header total.
                    If Not Discount.Amount = 0 Then
                        totalItemAmount -= Discount.Amount
                        ' Add Discount record
                        discountRowId = AddRowDB(RecordType.Financial, RecordSubType.Discount, EntityID, _transactionID, _registerID, _transactionDate, _clerkID, _clerkName, Discount.Amount, 1, _
                                                 Discount.Description, Discount.TypeID, 0, 0, -1, _posRegisterID, versionNumber, 0)
                        If discountRowId < 0 Then
                            doTransaction = False
                            added = False
                            Return False
                        End If
                    End If
                Next

                Dim paymentRowId As Long = -1
                ' Add Payment records
                For Each Payment As ICGPayment In _payments
                    ' Zero-amount payments write nothing, not even the account or rounding row.
                    If Not Payment.Amount = 0 Then
                        ' Add Payment record
                        paymentRowId = AddRowDB(RecordType.Financial, RecordSubType.Payment, EntityID, _transactionID, _registerID, _transactionDate, _clerkID, _clerkName, Payment.Amount, 1, _
                                                 Payment.Description, Payment.TypeID, 0, 0, -1, _posRegisterID, versionNumber, 0)
                        If paymentRowId < 0 Then
                            doTransaction = False
                            added = False
                            Return False
                        End If
                        ' Matching is on the exact description text; a payment with any other
                        ' description writes only its payment row.
                        Select Case Payment.Description
                            Case _accountPaymentType ' we have a client account charged, add a financial here
                                ' An on-account payment also writes an AccountClient row for the
                                ' same amount, labelled with the client's name and keyed by the
                                ' client ID.
                                Dim clientChargeRowId = AddRowDB(RecordType.Financial, RecordSubType.AccountClient, EntityID, _transactionID, _registerID, _transactionDate, _clerkID, _clerkName, Payment.Amount, 1, _
                                                        _client, _clientID, 0, 0, -1, _posRegisterID, versionNumber, 0)
                                If clientChargeRowId < 0 Then
                                    doTransaction = False
                                    added = False
                                    Return False
                                End If
                            Case _roundingPaymentType
                                ' A rounding payment also writes a Rounding row with the payment's
                                ' own description and type.
                                paymentRowId = AddRowDB(RecordType.Financial, RecordSubType.Rounding, EntityID, _transactionID, _registerID, _transactionDate, _clerkID, _clerkName, Payment.Amount, 1, _
                                        Payment.Description, Payment.TypeID, 0, 0, -1, _posRegisterID, versionNumber, 0)
                                If paymentRowId < 0 Then
                                    doTransaction = False
                                    added = False
                                    Return False
                                End If
                        End Select
                    End If
                Next

                ' next Add transaction discount and Rounding as discounts
                'row total is total of items so we need to add tax
                totalItemAmount += _tax
                ' Calculate adjustment (in case there is a slight difference between sum of parts vs whole)
                Dim adjustment As Decimal = totalItemAmount - _total
                ' Any gap between items minus discounts plus tax and the header total becomes a
                ' TRANSACTION ROUNDING discount row. Example: items 10.00, a 1.00 discount and
                ' 0.90 tax give 9.90; a total of 9.89 gives an adjustment of 0.01, and a total of
                ' 9.90 writes nothing.
                If Not adjustment = 0 Then  'there seems to be a difference
                    Dim roundingRowId As Long = AddRowDB(RecordType.Financial, RecordSubType.Discount, EntityID, _transactionID, _registerID, _transactionDate, _clerkID, _clerkName, adjustment, 1, _
                                            "TRANSACTION ROUNDING", 0, 0, 0, -1, _posRegisterID, versionNumber, 0)
                    If roundingRowId < 0 Then
                        doTransaction = False
                        added = False
                        Return False
                    End If
                End If

                ' Add tax record
                Dim taxRowID As Long = AddRowDB(RecordType.Financial, RecordSubType.Tax, EntityID, _transactionID, _registerID, _transactionDate, _clerkID, _clerkName, _tax, 1, String.Empty, 0, 0, 0, -1, _
                                                _posRegisterID, versionNumber, 0)

                ' The tax row is always written, even when _tax is 0.
                If taxRowID < 0 Then
                    doTransaction = False
                    added = False
                    Return False
                End If
            Catch ex As Exception
                ' Any exception marks the write as failed and is logged with the transaction and
                ' register IDs.
                added = False
                doTransaction = False
                LogEvent(EventLogEntryType.Error, "Exception [ICG]: Exception occurred adding ICG sales transactionID:[{0}] registerID:[{1}] to database. {2}{2}Exception:{3}", _transactionID, _posRegisterID, vbNewLine, ex.ToString)
            Finally
                ' Runs on every path inside the Try, the early Returns included, handing
                ' CloseSqlTransaction the flag that says whether all steps succeeded.
                CloseSqlTransaction(doTransaction)
            End Try
            ' Reached only after the Try completes without an early Return; an early Return inside
            ' it has already decided the result.
            Return added
        End Function

        ''' <summary>
        ''' Fills dataList with a transaction object for each unsynced source row, up to the
        ''' configured maximum per read. The connection stays open for the whole loop because each
        ''' constructor runs its own queries on it. Returns False when the list query fails or an
        ''' exception escapes the per-row handling.
        ''' </summary>
        Public Shared Function GetMxTransactions(dataList As List(Of IICGData)) As Boolean
            Dim success As Boolean = True
            Try
                OpenSqlConnection()
                Dim query As New System.Text.StringBuilder(1024)
                ' The per-read maximum is formatted straight into the SELECT TOP text, followed by
                ' a newline before the column list.
                query.AppendFormat("SELECT TOP {0} {1}", LiveLinkConfiguration.ICGMaximumTransactionsPerRead, vbNewLine)
                query.AppendLine("    MxAlbventacabID ")
                query.AppendLine(",   numserie ")
                query.AppendLine(",   numalbaran ")
                query.AppendLine(",   n ")
                query.AppendLine(",   updated ")
                query.AppendLine("FROM ")
                query.AppendLine("    tbMxALBVENTACAB ")
                ' Rows stay selectable until UpdateSynced sets Synced to a value other than 0.
                query.AppendLine("WHERE Synced=0 ")
                Dim cmd As New SqlClient.SqlCommand(query.ToString, SqlConnection)
                Dim msg As String = String.Empty
                Dim ds As DataSet = Nothing
                If Not SqlCommand_List(cmd, "MxTransactions", msg, ds) Then
                    Throw New MxException(String.Format("Error getting list of deposits from tbMxALBVENTACAB, SQL query failed. SQL Error: {0}", msg))
                Else
                    ' A successful call that returns no dataset is treated as an error, unlike an
                    ' empty table, which simply adds nothing.
                    If ds Is Nothing Then
                        Throw New MxException("Error getting list of deposits from tbMxALBVENTACAB, NULL dataset returned.")
                    Else
                        For Each row As DataRow In ds.Tables("MxTransactions").Rows
                            ' A row that fails to build is logged and skipped, so the rest of the
                            ' batch still loads.
                            Try
                                dataList.Add(New ICGTransaction(row))
                            Catch ex As Exception
                                LogEvent(EventLogEntryType.Error, "Exception [ICG parse]: {0}", ex.ToString)
                            End Try
                            ' Lets the Windows Forms message loop run between rows, so the UI
                            ' stays responsive during a long read.
                            Application.DoEvents()
                        Next
                    End If
                End If
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "Exception [ICG]: {0}", ex.ToString)
                success = False
            Finally
                ' Always closes the connection, so every object in dataList must already be fully
                ' loaded by this point.
                CloseSqlConnection()
            End Try
            Return success
        End Function
#End Region
    End Class
End Namespace
