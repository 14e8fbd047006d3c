Imports System.Windows.Forms
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.modLiveLink

Namespace ICG
    ''' <summary>
    ''' Copies the ICG sales, register closes and drawer skims that the POS triggers put in the
    ''' tbMx staging tables into tbSalesMain, and flags each staging row synced once it is written.
    ''' The ICG tables, the staging tables and tbSalesMain are all in the database of
    ''' LiveLinkConfiguration.ConnectionString. Connection, transaction and entity are Shared, so
    ''' the data classes reach them without an instance.
    ''' </summary>
    Public Class ICGProcess

        ''' <summary>
        ''' Shared, so every ICGProcess instance and every caller of the SqlConnection property use
        ''' this one connection; two runs at once would replace each other's connection.
        ''' </summary>
        Private Shared _sqlConnection As System.Data.SqlClient.SqlConnection = Nothing
        Private Shared _sqlTransaction As System.Data.SqlClient.SqlTransaction = Nothing
        ''' <summary>
        ''' Set only by the constructor. Because it is Shared, the most recently constructed
        ''' instance decides the EntityID that every reader sees.
        ''' </summary>
        Private Shared _entityID As Long

        Public Enum ICGDataType
            Transaction
            Deposit
            DrawerSkim
        End Enum

        ''' <summary>
        ''' Codes written to tbSalesMain.RecordType.
        ''' </summary>
        Public Class RecordType
            Public Shared Header As String = "H"
            Public Shared Item As String = "I"
            Public Shared Financial As String = "F"
            Public Shared Control As String = "C"
        End Class

        ''' <summary>
        ''' Values written to tbSalesMain.RecordSubType.
        ''' </summary>
        Public Class RecordSubType
            Public Shared Compliments As String = "Compliments"
            Public Shared GroupDiscount As String = "GroupDiscount"
            Public Shared Discount As String = "Discount"
            Public Shared Payment As String = "Payment"
            Public Shared AccountClient As String = "AccountClient"
            Public Shared Rounding As String = "Rounding"
            Public Shared Tax As String = "Tax"
            Public Shared DrawerSkim As String = "DrawerSkim"
            Public Shared RegisterClose As String = "RegisterClose"
        End Class

        Public Shared ReadOnly Property EntityID As Long
            Get
                Return _entityID
            End Get
        End Property

        ''' <summary>
        ''' Nothing until OpenSqlConnection runs and again after CloseSqlConnection, so readers get
        ''' a usable connection only between an open and a close.
        ''' </summary>
        Public Shared ReadOnly Property SqlConnection As System.Data.SqlClient.SqlConnection
            Get
                Return _sqlConnection
            End Get
        End Property

        Public Shared ReadOnly Property SqlTransaction As System.Data.SqlClient.SqlTransaction
            Get
                Return _sqlTransaction
            End Get
        End Property

        Public Sub New(ByVal entityID As Long)
            _entityID = entityID
        End Sub

        ''' <summary>
        ''' Reads every staged sale, close and skim, then writes each one. A row whose write fails
        ''' stays unsynced and is read again on the next run. Returns False only when the run throws.
        ''' </summary>
        Public Function Process() As Boolean
            ' Stays True when single writes fail, since those are only logged; only an exception
            ' reaching the Catch turns it False.
            Dim ok As Boolean = True
            Try
                ' All three reads fill one list in this order, so staged sales are written before
                ' register closes, and closes before drawer skims.
                Dim dataList As New List(Of IICGData)
                ICGTransaction.GetMxTransactions(dataList)
                ' DoEvents lets the UI thread handle pending window messages between the
                ' long-running steps.
                Application.DoEvents()
                ICGDeposit.GetMxDeposits(dataList)
                Application.DoEvents()
                ICGDrawerSkim.GetMxDrawerSkims(dataList)
                Application.DoEvents()

                ' Opened only after the staging rows are read, and held open for the whole write
                ' loop, where it is reachable through the shared SqlConnection property.
                OpenSqlConnection()
                For Each data As IICGData In dataList
                    ' An exception from AddToDB or UpdateSynced leaves the loop, so the items
                    ' after it are not written in this run and stay staged.
                    If data.AddToDB() Then
                        data.UpdateSynced()
                    Else
                        ' The loop goes on with the next item after this warning.
                        LogEvent(EventLogEntryType.Warning, "ICG: {0} not written; it stays unsynced.", data.Type)
                    End If
                    Application.DoEvents()
                Next
            Catch ex As Exception
                ok = False
                LogEvent(EventLogEntryType.Error, "Exception [ICG]: Exception occurred processing ICG data.{0}{0}Exception: {1}", vbCrLf, ex.ToString())
            Finally
                ' Runs on success and on exception alike. A transaction still open is dropped with
                ' the connection, and SqlClient rolls back its uncommitted work.
                CloseSqlConnection()
            End Try
            Return ok
        End Function

#Region "Connection"
        Public Shared Sub OpenSqlConnection()
            ' Closing first means a second open replaces the earlier connection instead of leaving
            ' it open, and it also clears any transaction on it.
            CloseSqlConnection()
            _sqlConnection = New System.Data.SqlClient.SqlConnection(LiveLinkConfiguration.ConnectionString)
            _sqlConnection.Open()
        End Sub

        Public Shared Sub CloseSqlConnection()
            If _sqlConnection IsNot Nothing Then
                _sqlConnection.Close()
                _sqlConnection = Nothing
                ' The transaction belongs to the connection just closed, so it is cleared as well;
                ' otherwise SqlCommand_List would attach a dead transaction to later commands.
                _sqlTransaction = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Opens the connection first when none is open.
        ''' </summary>
        Public Shared Sub OpenSqlTransaction()
            If _sqlConnection Is Nothing Then OpenSqlConnection()
            ' SqlClient allows one local transaction per connection, so calling this again before
            ' CloseSqlTransaction throws.
            _sqlTransaction = _sqlConnection.BeginTransaction()
        End Sub

        ''' <summary>
        ''' Commits or rolls back, then clears the transaction so later commands run without it.
        ''' </summary>
        Public Shared Sub CloseSqlTransaction(ByVal commit As Boolean)
            If _sqlTransaction IsNot Nothing Then
                If commit Then
                    _sqlTransaction.Commit()
                Else
                    _sqlTransaction.Rollback()
                End If
                _sqlTransaction = Nothing
            End If
        End Sub
#End Region

#Region "Database"
        ''' <summary>
        ''' Fills ds with the command's rows under tableName, in the open transaction if there is one.
        ''' On failure msg holds the error and False is returned.
        ''' </summary>
        Public Shared Function SqlCommand_List(ByVal command As System.Data.SqlClient.SqlCommand, ByVal tableName As String, ByRef msg As String, ByRef ds As DataSet) As Boolean
            Try
                ' SqlClient refuses to run a command on a connection with a pending local
                ' transaction unless the command is enlisted in it. Assigning the field, which may
                ' be Nothing, covers the case with a transaction and the case without one.
                command.Transaction = _sqlTransaction
                ' A new DataSet always replaces whatever the caller passed in, so on failure ds
                ' holds this empty set.
                ds = New DataSet("DataSetName")
                Using adapter As New System.Data.SqlClient.SqlDataAdapter(command)
                    adapter.Fill(ds, tableName)
                End Using
                Return True
            Catch ex As Exception
                msg = ex.ToString
                LogEvent(EventLogEntryType.Error, "SqlException: [SqlCommand_List] - {0}", ex.ToString)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' True when no header of this version of the transaction has been written. A failed check
        ''' counts as not unique, so nothing is written twice.
        ''' </summary>
        Public Shared Function CheckUnique(ByVal transactionID As Long, ByVal transactionDate As DateTime, ByVal posRegisterID As String, ByVal version As Integer) As Boolean
            ' Matches header rows only, on the four columns that identify one written version. The
            ' POS register is compared with SubTypeDescription because AddRowDB stores it there.
            Dim command As New System.Data.SqlClient.SqlCommand("SELECT TOP 1 SalesMainID FROM tbSalesMain WHERE RecordType=@RecordType AND TransactionID=@TransactionID " &
                                                                "AND PollDate=@PollDate AND SubTypeDescription=@PosRegisterID AND TransactionVersion=@Version", _sqlConnection)
            command.Parameters.AddWithValue("@RecordType", RecordType.Header)
            command.Parameters.AddWithValue("@TransactionID", transactionID)
            ' Same second-precision text that AddRowDB writes to PollDate; the two formats must
            ' stay identical or no row would match. A time of 13:05:07.250 is sent as 13:05:07.
            command.Parameters.AddWithValue("@PollDate", transactionDate.ToString("yyyy-MM-dd HH:mm:ss"))
            command.Parameters.AddWithValue("@PosRegisterID", posRegisterID)
            command.Parameters.AddWithValue("@Version", version)
            Dim msg As String = String.Empty
            Dim ds As DataSet = Nothing
            If Not SqlCommand_List(command, "tbSalesMain", msg, ds) Then Return False
            ' An empty result table means no header of this version exists yet.
            Return ds.Tables("tbSalesMain").Rows.Count = 0
        End Function

        ''' <summary>
        ''' For a sale changed in the POS: version becomes one above the highest version written.
        ''' False when no earlier version was written or the read fails.
        ''' </summary>
        Public Shared Function UpdateTransactionVersion(ByVal transactionID As Long, ByVal transactionDate As DateTime, ByVal posRegisterID As String, ByRef version As Integer) As Boolean
            ' MAX over zero matching rows still returns one row holding NULL, which is why Rows(0)
            ' is read without checking the row count.
            Dim command As New System.Data.SqlClient.SqlCommand("SELECT MAX(TransactionVersion) [Version] FROM tbSalesMain WHERE RecordType=@RecordType AND TransactionID=@TransactionID " &
                                                                "AND PollDate=@PollDate AND SubTypeDescription=@PosRegisterID", _sqlConnection)
            command.Parameters.AddWithValue("@RecordType", RecordType.Header)
            command.Parameters.AddWithValue("@TransactionID", transactionID)
            command.Parameters.AddWithValue("@PollDate", transactionDate.ToString("yyyy-MM-dd HH:mm:ss"))
            command.Parameters.AddWithValue("@PosRegisterID", posRegisterID)
            Dim msg As String = String.Empty
            Dim ds As DataSet = Nothing
            If Not SqlCommand_List(command, "version", msg, ds) Then Return False
            Dim last As Object = ds.Tables("version").Rows(0)("Version")
            ' NULL means no header of this transaction was written yet, and version is left as the
            ' caller passed it.
            If last Is DBNull.Value Then Return False
            ' Example: headers written with versions 1 and 2 give MAX 2, so version becomes 3. If
            ' IntegerValue falls back to its default of 0, version becomes 1.
            version = MxDataUtility.IntegerValue(last, 0) + 1
            Return True
        End Function

        ''' <summary>
        ''' Inserts one tbSalesMain row in the open transaction and returns its SalesMainID, or -1
        ''' when the insert fails. The POS register goes to SubTypeDescription and the client to
        ''' CustomerID; a parentRowID below 0 leaves ParentId empty.
        ''' </summary>
        Public Shared Function AddRowDB(ByVal recordType As String, ByVal subType As String, ByVal entityID As Long, ByVal transactionID As Long, ByVal registerID As Integer,
                                        ByVal transactionDate As DateTime, ByVal clerkID As Integer, ByVal clerkName As String, ByVal amount As Decimal, ByVal count As Decimal,
                                        ByVal pluCode As String, ByVal pluCodeID As Long, ByVal sequenceNo As Integer, ByVal itemTax As Decimal, ByVal parentRowID As Long,
                                        ByVal posRegisterID As String, ByVal version As Integer, ByVal clientID As Integer) As Long
            Try
                ' The same transactionID fills both TransactionID and POSTransactionID. Synced is
                ' always 0 and DateAdded takes the database server's clock. SCOPE_IDENTITY in the
                ' same batch returns the identity made by this insert, not one made in another
                ' scope such as a trigger.
                Dim command As New System.Data.SqlClient.SqlCommand("INSERT INTO tbSalesMain (RecordType, RecordSubType, EntityID, TransactionID, RegisterID, PollDate, PollCount, " &
                                                                    "PollAmount, ClerkID, ClerkName, CustomerID, Synced, PLUCode, PLUCodeID, SequenceNo, ItemTax, DateAdded, " &
                                                                    "SubTypeDescription, POSTransactionID, TransactionVersion, ParentId) VALUES " &
                                                                    "(@RecordType, @RecordSubType, @EntityID, @TransactionID, @RegisterID, @PollDate, @PollCount, " &
                                                                    "@PollAmount, @ClerkID, @ClerkName, @CustomerID, 0, @PLUCode, @PLUCodeID, @SequenceNo, @ItemTax, GETDATE(), " &
                                                                    "@SubTypeDescription, @TransactionID, @TransactionVersion, @ParentId); SELECT SCOPE_IDENTITY()", _sqlConnection, _sqlTransaction)
                command.Parameters.AddWithValue("@RecordType", recordType)
                ' A parameter given Nothing sends no value, and SQL Server then reports it as not
                ' supplied, so Nothing strings are sent as empty text.
                command.Parameters.AddWithValue("@RecordSubType", If(subType, String.Empty))
                command.Parameters.AddWithValue("@EntityID", entityID)
                command.Parameters.AddWithValue("@TransactionID", transactionID)
                command.Parameters.AddWithValue("@RegisterID", registerID)
                command.Parameters.AddWithValue("@PollDate", transactionDate.ToString("yyyy-MM-dd HH:mm:ss"))
                command.Parameters.AddWithValue("@PollCount", count)
                command.Parameters.AddWithValue("@PollAmount", amount)
                command.Parameters.AddWithValue("@ClerkID", clerkID)
                command.Parameters.AddWithValue("@ClerkName", If(clerkName, String.Empty))
                ' CustomerID is sent as text; for example, client 0 is stored as "0".
                command.Parameters.AddWithValue("@CustomerID", clientID.ToString)
                command.Parameters.AddWithValue("@PLUCode", If(pluCode, String.Empty))
                command.Parameters.AddWithValue("@PLUCodeID", pluCodeID)
                command.Parameters.AddWithValue("@SequenceNo", sequenceNo)
                command.Parameters.AddWithValue("@ItemTax", itemTax)
                command.Parameters.AddWithValue("@SubTypeDescription", If(posRegisterID, String.Empty))
                command.Parameters.AddWithValue("@TransactionVersion", version)
                ' CObj gives both branches the type Object so DBNull and a Long can share the If.
                ' A parentRowID of -1 stores NULL and 57 stores 57.
                command.Parameters.AddWithValue("@ParentId", If(parentRowID < 0, CObj(DBNull.Value), parentRowID))
                ' The scalar is converted by LongValue with -1 as its fallback, the same value the
                ' Catch returns, so callers check a single failure value.
                Return MxDataUtility.LongValue(command.ExecuteScalar(), -1)
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "Exception [ICG]: Failed to add {0}/{1} row of transaction {2} ({3}). {4}", recordType, subType, transactionID, posRegisterID, ex.ToString)
                Return -1
            End Try
        End Function
#End Region

#Region "Setup"
        ''' <summary>
        ''' Creates the staging tables the POS triggers fill, and the triggers on albventacab, arqueos
        ''' and pagos, where missing. A sale's header is copied at every insert or update, an update
        ''' flagged Updated; a close or skim is staged by its key when inserted.
        ''' </summary>
        Public Shared Function CreateTables() As Boolean
            Dim result As Boolean = True
            Try
                OpenSqlConnection()
                ' In each "And result" the CreateObject call comes first, so all six objects are
                ' attempted even after a failure, and one False keeps result False. The tables
                ' come before the triggers that insert into them.
                result = CreateObject("tbMxALBVENTACAB",
                                      "CREATE TABLE [dbo].[tbMxALBVENTACAB] ( [MxAlbventacabID] [int] IDENTITY (1, 1) NOT NULL PRIMARY KEY, " &
                                      "[NUMSERIE] [nvarchar] (4) NOT NULL, [NUMALBARAN] [int] NOT NULL, [N] [nvarchar] (1) NOT NULL, [FECHA] [datetime] NULL, " &
                                      "[HORA] [datetime] NULL, [CODCLIENTE] [int] NULL, [CODVENDEDOR] [int] NULL, [TOTALNETO] [float] NULL, " &
                                      "[TOTALIMPUESTOS] [float] NULL, [Updated] [bit] NOT NULL DEFAULT 0, [Synced] [smallint] NOT NULL DEFAULT 0 )") And result
                result = CreateObject("tbMxARQUEOS",
                                      "CREATE TABLE [dbo].[tbMxARQUEOS] ( [MxArqueosID] [int] IDENTITY (1, 1) NOT NULL PRIMARY KEY, [FO] [smallint] NULL, " &
                                      "[ARQUEO] [nvarchar] (1) NOT NULL, [CAJA] [nvarchar] (3) NOT NULL, [NUMERO] [int] NOT NULL, [Synced] [smallint] NOT NULL DEFAULT 0 )") And result
                result = CreateObject("tbMxPAGOS",
                                      "CREATE TABLE [dbo].[tbMxPAGOS] ( [MxPagosID] [int] IDENTITY (1, 1) NOT NULL PRIMARY KEY, [CAJA] [nvarchar] (3) NOT NULL, " &
                                      "[TIPO] [int] NOT NULL, [NUMERO] [int] NOT NULL, [N] [nvarchar] (1) NOT NULL, [Synced] [smallint] NOT NULL DEFAULT 0 )") And result
                ' deleted holds rows only for an UPDATE, so Updated is 1 after an update and 0
                ' after an insert. Every row of inserted is staged, so a multi-row statement
                ' stages each row.
                result = CreateObject("trMxALBVENTACAB",
                                      "CREATE TRIGGER [dbo].[trMxALBVENTACAB] ON [dbo].[albventacab] AFTER INSERT, UPDATE AS " &
                                      "INSERT INTO tbMxALBVENTACAB (NUMSERIE, NUMALBARAN, N, FECHA, HORA, CODCLIENTE, CODVENDEDOR, TOTALNETO, TOTALIMPUESTOS, Updated, Synced) " &
                                      "SELECT i.numserie, i.numalbaran, i.n, i.fecha, i.hora, i.codcliente, i.codvendedor, i.totalneto, i.totalimpuestos, " &
                                      "CASE WHEN EXISTS (SELECT 1 FROM deleted) THEN 1 ELSE 0 END, 0 FROM inserted i") And result
                ' Only inserts are staged for arqueos and pagos, so later updates to those rows
                ' are not copied.
                result = CreateObject("trMxARQUEOS",
                                      "CREATE TRIGGER [dbo].[trMxARQUEOS] ON [dbo].[arqueos] AFTER INSERT AS " &
                                      "INSERT INTO tbMxARQUEOS (FO, ARQUEO, CAJA, NUMERO, Synced) SELECT i.fo, i.arqueo, i.caja, i.numero, 0 FROM inserted i") And result
                result = CreateObject("trMxPAGOS",
                                      "CREATE TRIGGER [dbo].[trMxPAGOS] ON [dbo].[pagos] AFTER INSERT AS " &
                                      "INSERT INTO tbMxPAGOS (CAJA, TIPO, NUMERO, N, Synced) SELECT i.caja, i.tipo, i.numero, i.n, 0 FROM inserted i") And result
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "Exception [ICG]: Exception occurred creating the ICG staging tables.{0}{0}Exception:{0}{1}", vbCrLf, ex.ToString())
                result = False
            Finally
                CloseSqlConnection()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Creates or alters the three procedures that list a sale's lines, payments and discounts
        ''' from the POS tables, in the columns ICGItem, ICGPayment and ICGDiscount read.
        ''' </summary>
        Public Shared Function CreateStoredProcedures() As Boolean
            Dim result As Boolean = True
            ' The leading space separates the procedure name from the parameters, and the trailing
            ' AS begins the body. CreateObject adds the keyword, giving "CREATE PROCEDURE
            ' [dbo].[mxLiveLink_ICG_GetItems] @PosRegisterID nvarchar(4), ... AS SELECT ...".
            Const parameters As String = " @PosRegisterID nvarchar(4), @TransactionID int, @Update nvarchar(1) AS "
            Try
                OpenSqlConnection()
                ' Each POS line comes back as its own top-level entry: parentSequenceNo equals
                ' sequenceNo, and modifierSequenceNo and level are 0.
                result = CreateObject("mxLiveLink_ICG_GetItems", "[dbo].[mxLiveLink_ICG_GetItems]" & parameters &
                                      "SELECT line.numlin [sequenceNo], line.numlin [parentSequenceNo], 0 [modifierSequenceNo], line.codarticulo [itemId], " &
                                      "line.descripcion [description], 0 [level], CASE WHEN line.precioiva = 0 AND line.preciodefecto <> 0 THEN 'I' ELSE 'V' END [itemType], " &
                                      "line.unidadestotal [quantity], line.precio [netAmount], line.precioiva [grossAmount], line.preciodefecto [defaultPrice], line.iva [taxRate] " &
                                      "FROM albventalin line WITH (NOLOCK) WHERE line.numserie = @PosRegisterID AND line.numalbaran = @TransactionID AND line.n = @Update " &
                                      "ORDER BY line.numlin", True) And result
                ' An inner join, so a payment whose codformapago has no row in formaspago is not
                ' listed.
                result = CreateObject("mxLiveLink_ICG_GetPayments", "[dbo].[mxLiveLink_ICG_GetPayments]" & parameters &
                                      "SELECT payment.codformapago [typeID], paymenttype.descripcion [description], payment.fecha [modificationTime], payment.importe [amount] " &
                                      "FROM tesoreria payment WITH (NOLOCK) JOIN formaspago paymenttype WITH (NOLOCK) ON paymenttype.codformapago = payment.codformapago " &
                                      "WHERE payment.serie = @PosRegisterID AND payment.numero = @TransactionID AND payment.n = @Update", True) And result
                ' UNION ALL returns two rows for each matching header, typeID 1 and typeID 2, even
                ' when an amount is zero.
                result = CreateObject("mxLiveLink_ICG_GetDiscounts", "[dbo].[mxLiveLink_ICG_GetDiscounts]" & parameters &
                                      "SELECT 1 [typeID], 'DTO COMERCIAL' [description], header.totdtocomercial [amount] FROM albventacab header WITH (NOLOCK) " &
                                      "WHERE header.numserie = @PosRegisterID AND header.numalbaran = @TransactionID AND header.n = @Update " &
                                      "UNION ALL SELECT 2 [typeID], 'DTO PRONTO PAGO' [description], header.totdtopp [amount] FROM albventacab header WITH (NOLOCK) " &
                                      "WHERE header.numserie = @PosRegisterID AND header.numalbaran = @TransactionID AND header.n = @Update", True) And result
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "Exception [ICG]: Exception occurred creating the ICG stored procedures.{0}{0}Exception:{0}{1}", vbCrLf, ex.ToString())
                result = False
            Finally
                CloseSqlConnection()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Runs the CREATE statement when sysobjects has no object of that name. A procedure that
        ''' exists is altered instead.
        ''' </summary>
        Private Shared Function CreateObject(ByVal name As String, ByVal statement As String, Optional ByVal procedure As Boolean = False) As Boolean
            ' Matches on name alone, so an object of any type with this name counts as present.
            Dim check As New System.Data.SqlClient.SqlCommand("SELECT name FROM [dbo].[sysobjects] WHERE name = @Name", _sqlConnection)
            check.Parameters.AddWithValue("@Name", name)
            Dim msg As String = String.Empty
            Dim ds As DataSet = Nothing
            ' A failed check counts as not existing, so creation is still attempted and any error
            ' it raises is logged there.
            Dim exists As Boolean = SqlCommand_List(check, "objects", msg, ds) AndAlso ds.Tables("objects").Rows.Count > 0
            ' Existing tables and triggers are left as they are, so changes to their definitions
            ' here do not reach a database that already has them. Procedures are always rewritten.
            If exists AndAlso Not procedure Then Return True
            If procedure Then statement = If(exists, "ALTER PROCEDURE ", "CREATE PROCEDURE ") & statement
            Try
                ' Runs without a transaction, so each object created stays in place even if a
                ' later one fails.
                Dim command As New System.Data.SqlClient.SqlCommand(statement, _sqlConnection)
                command.ExecuteNonQuery()
                Return True
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "Exception [ICG]: Failed to create {0}. {1}", name, ex.ToString)
                Return False
            End Try
        End Function
#End Region

    End Class
End Namespace
