Imports Brinofen.POS.Common
Imports System.Data.SqlClient
Imports RENVATEC.Utilities

Namespace ICG

  ''' <summary>
  ''' One register close from the POS arqueos table, keyed by a tbMxARQUEOS row. The constructor
  ''' loads all its data from the database, so an instance exists only if that lookup succeeded.
  ''' </summary>
  Friend Class ICGDeposit
    Implements IICGData

    ' Private Member Variables
    Private _mxArqueosID As Int64
    Private _posRegisterID As String
    Private _transactionID As Int64
    Private _storeNumber As String
    Private _registerID As Int32
    Private _transactionDate As DateTime
    Private _total As Decimal
    ' Deposit Specific
    Private _depositNumber As Int32
    ' Clerk specific
    Private _clerkID As Int32
    Private _clerkName As String

    ' Public properties
    Public ReadOnly Property Type As ICGProcess.ICGDataType Implements IICGData.Type
      Get
        Return ICGProcess.ICGDataType.Deposit
      End Get
    End Property

#Region "Constructors"
    ''' <summary>
    ''' Needs ICGProcess.SqlConnection to be open already; GetMxDeposits opens it before building
    ''' each object. Throws MxException on a null row, a failed query or no matching row, so callers
    ''' must catch per row.
    ''' </summary>
    Public Sub New(row As DataRow)

      ' Copy datarow to member variables 
      If row Is Nothing Then
        Throw New MxException("Error creating new ICGDeposit object. DataRow in constructor is empty")
      End If

      ' Get the MxArqueosID primary key from the datarow
      _mxArqueosID = MxDataUtility.LongValue(row("MxArqueosID"))

      ' Get the synch key which we need to load the rest of our data
      Dim fo As Int16 = MxDataUtility.ShortValue(row("FO"))
      Dim sArqueo As String = MxDataUtility.StringValue(row("ARQUEO"))
      Dim caja As String = MxDataUtility.StringValue(row("CAJA"))
      Dim numero As Int64 = MxDataUtility.LongValue(row("NUMERO"))

      ' Build our data query
      Dim sql As New Text.StringBuilder(1024)
      sql.AppendLine("SELECT ")
      sql.AppendLine("	deposit.caja [PosRegisterID] ")
      sql.AppendLine(",	deposit.numero [TransactionID] ")
      sql.AppendLine(",	entity.serie [StoreNumber] ")
      sql.AppendLine(",	register.posicion [RegisterID] ")
      sql.AppendLine(",	deposit.codvendedor [ClerkID] ")
      sql.AppendLine(",	employees.nomvendedor [ClerkName] ")
      sql.AppendLine(",	deposit.total [Total] ")
      ' Joins the separate date and time columns. Style 102 renders the date as yyyy.mm.dd and
      ' style 108 renders the time as hh:mi:ss, giving "yyyy.mm.dd hh:mi:ss", which is converted
      ' back to DATETIME. Any date part stored in the time column is dropped.
      sql.AppendLine(",	CONVERT(DATETIME,CONVERT(VARCHAR(50),deposit.fecha,102)	+ ' ' + CONVERT(VARCHAR(50),deposit.hora,108)) [TransactionDate] ")
      sql.AppendLine(",	deposit.sesion [DepositNumber] ")
      sql.AppendLine("FROM ")
      sql.AppendLine("	arqueos deposit WITH (NOLOCK) ")
      ' These are inner joins, so a close whose clerk or register has no row in vendedores or
      ' series returns nothing and the constructor throws.
      sql.AppendLine("JOIN vendedores employees WITH (NOLOCK) ")
      sql.AppendLine("ON	deposit.codvendedor = employees.codvendedor ")
      sql.AppendLine("JOIN series register WITH (NOLOCK) ")
      sql.AppendLine("ON	register.serie = deposit.caja ")
      sql.AppendLine("JOIN series entity WITH (NOLOCK) ")
      sql.AppendLine("ON	entity.id = register.idparent ")
      sql.AppendLine("WHERE ")
      sql.AppendLine("	deposit.arqueo = @arqueo ")
      sql.AppendLine("AND	deposit.caja = @caja ")
      sql.AppendLine("AND	deposit.numero = @numero ")

      ' Create our command and parameters
      Dim comd As New SqlCommand(sql.ToString, ICGProcess.SqlConnection)
      comd.Parameters.AddWithValue("@arqueo", sArqueo)
      comd.Parameters.AddWithValue("@caja", caja)
      comd.Parameters.AddWithValue("@numero", numero)

      ' Use our list function to grab the data
      Dim sError As String = String.Empty
      Dim ds As DataSet = Nothing
      If ICGProcess.SqlCommand_List(comd, "deposit", sError, ds) = False Then
        Throw New MxException(String.Format("Error creating new ICGDeposit object, SQL query failed. SQL Error: {0}", sError))
      End If

      ' Did we get any data
      If ds Is Nothing OrElse ds.Tables("deposit").Rows.Count <= 0 Then
        ' FO is not part of the lookup key; it only appears in this message.
        Throw New MxException(String.Format("Error creating new ICGDeposit object. No data returned from query. FO:[{0}] ARQUEO:[{1}] CAJA:[{2}] NUMERO:[{3}]", fo, sArqueo, caja, numero))
      End If
      ' If the joins return more than one row, only the first is used.
      Dim dr As DataRow = ds.Tables("deposit").Rows(0)

      ' Copy the data we got back into our member variables so other processes can grab it for rebuilding
      _posRegisterID = dr("posRegisterID").ToString()
      ' The column names here differ in case from the query aliases, and DataRow lookup matches
      ' them case-insensitively. These CType casts throw on a NULL column, while the MxDataUtility
      ' reads below pass 0 or an empty string as their fallback.
      _transactionID = CType(dr("transactionID"), Int64)
      _transactionDate = CType(dr("transactionDate"), DateTime)
      _registerID = CType(dr("registerID"), Int32)
      _storeNumber = dr("storeNumber").ToString
      _total = MxDataUtility.DecimalValue(dr("total"), 0D)
      ' Deposit specific
      _depositNumber = MxDataUtility.IntegerValue(dr("depositNumber"), 0)
      ' Get clerk information
      _clerkID = MxDataUtility.IntegerValue(dr("clerkID"), 0)
      _clerkName = MxDataUtility.StringValue(dr("clerkName"), String.Empty)

    End Sub
#End Region

    ''' <summary>
    ''' UpdateSynced will update the tbMxARQUEOS table in the database and set the synced column to the
    ''' passed value
    ''' </summary>
    ''' <returns>True if update worked, False if there was an error</returns>
    Public Function UpdateSynced(Optional synced As Int16 = 1) As Boolean Implements IICGData.UpdateSynced

      Dim bSuccess As Boolean = True

      Try
        ' Build our update command
        Dim sqlStr As String = "UPDATE tbMxARQUEOS SET Synced=@Synced WHERE MxArqueosID=@MxArqueosID"
        ' The update is enlisted in ICGProcess.SqlTransaction, so the flag change commits or rolls
        ' back with whatever transaction is open when this is called.
        Dim sqlComd As New SqlCommand(sqlStr, ICGProcess.SqlConnection, ICGProcess.SqlTransaction)
        sqlComd.Parameters.AddWithValue("@Synced", synced)
        sqlComd.Parameters.AddWithValue("@MxArqueosID", _mxArqueosID)

        ' Issue our command 
        If sqlComd.ExecuteNonQuery <= 0 Then
          ' Zero rows affected, meaning no row has this MxArqueosID, is reported as a failure just
          ' like an exception.
          modLiveLink.LogEvent(EventLogEntryType.Error, "Error [ICG]: Failed to update synced flag of tbMxARQUEOS table for ID ({0})", _mxArqueosID)
          bSuccess = False
        End If
      Catch ex As Exception
        ' Exceptions are logged and turned into False, and nothing propagates to the caller.
        modLiveLink.LogEvent(EventLogEntryType.Error, "Exception [ICG]: Failed to update synced flag of tbMxARQUEOS table for ID ({0})", _mxArqueosID)
        bSuccess = False
      End Try

      ' Return our success flag
      Return bSuccess

    End Function

    ''' <summary>
    ''' Adds the register close into our database 
    ''' </summary>
    ''' <returns>True if row added/updated, False if error</returns>
    Public Function AddToDB() As Boolean Implements IICGData.AddToDB

      ' Declare our flags and variables
      Dim bSuccess As Boolean = True
      ' This is the value CloseSqlTransaction receives in Finally. Every path that does not write
      ' both rows sets it to False.
      Dim bAddFinished As Boolean = True

      ' OpenSqlTransaction sits inside the Try, so if it throws, Finally still calls
      ' CloseSqlTransaction(False).
      Try

        ' Start transaction
        ICGProcess.OpenSqlTransaction()

        ' Make sure this transaction is unique
        If ICGProcess.CheckUnique(_transactionID, _transactionDate, _posRegisterID, 0) = False Then
          ' A close that is already present writes nothing and still returns True, so the caller
          ' treats it as handled rather than as an error.
          bAddFinished = False  ' No need for rollback as we haven't changed anything
          bSuccess = True  ' We finished, but not successfuly
          Exit Try
        End If

        ' Add our top level header information
        If ICGProcess.AddRowDB( _
                                        ICGProcess.RecordType.Header, _
                                        String.Empty, _
                                        ICGProcess.EntityID, _
                                        _transactionID, _
                                        _registerID, _
                                        _transactionDate, _
                                        _clerkID, _
                                        _clerkName, _
                                        Decimal.Zero, _
                                        Decimal.Zero, _
                                        _storeNumber, _
                                        0, _
                                        0, _
                                        Decimal.Zero, _
                                        -1, _
                                        _posRegisterID, _
                                        0, _
                                        0) < 0 Then
          ' AddRowDB signals failure with a negative result; zero or more counts as written. The
          ' header goes first, and a failure on the control row after it still reaches
          ' CloseSqlTransaction(False) within the same transaction.
          bAddFinished = False
          bSuccess = False
          Exit Try
        End If

        ' Add our deposit now
        If ICGProcess.AddRowDB(ICGProcess.RecordType.Control, _
                                        ICGProcess.RecordSubType.RegisterClose, _
                                        ICGProcess.EntityID, _
                                        _transactionID, _
                                        _registerID, _
                                        _transactionDate, _
                                        _clerkID, _
                                        _clerkName, _
                                        _total, _
                                        Decimal.One, _
                                        _storeNumber, _
                                        _depositNumber, _
                                        0, _
                                        Decimal.Zero, _
                                        -1, _
                                        _posRegisterID, _
                                        0, _
                                        0) < 0 Then
          ' The control row differs from the header by the RegisterClose sub type, the close
          ' total, Decimal.One in place of zero, and the session number in the slot where the
          ' header passes 0.
          bAddFinished = False
          bSuccess = False
          Exit Try
        End If

      Catch ex As Exception
        bSuccess = False
        bAddFinished = False

        ' Log error
        modLiveLink.LogEvent(EventLogEntryType.Error, "Exception [ICG]: Exception occurred adding ICG register close transactionID:[{0}] registerID:[{1}] to database. {2}{2}Exception:{3}", _transactionID, _posRegisterID, vbCrLf, ex.ToString())

      Finally

        ' Close our SQL Transaction
        ICGProcess.CloseSqlTransaction(bAddFinished)

      End Try

      ' Return our results
      Return bSuccess

    End Function

    ''' <summary>
    ''' Pulls the list of deposits from the tbMxARQUEOS table for processing into our database
    ''' </summary>
    ''' <param name="dataList">List of ICGData objects to fill</param>
    ''' <returns>True on success</returns>
    Public Shared Function GetMxDeposits(dataList As List(Of IICGData)) As Boolean

      ' Declare our flags and variables
      Dim bSuccess As Boolean = True

      ' Every ICGDeposit constructor in the loop below uses this connection, and Finally closes it
      ' again before returning.
      Try

        ' Connect to the database for future processing
        ICGProcess.OpenSqlConnection()

        ' Build our 'get list' query
        Dim sql As New Text.StringBuilder(1024)
        sql.AppendLine("SELECT ")
        sql.AppendLine("    MxArqueosID ")
        sql.AppendLine(",   fo ")
        sql.AppendLine(",   arqueo ")
        sql.AppendLine(",   caja ")
        sql.AppendLine(",   numero ")
        sql.AppendLine("FROM ")
        sql.AppendLine("    tbMxARQUEOS ")
        ' Only unflagged rows are read. A row whose constructor throws keeps Synced=0 and is read
        ' again on the next run.
        sql.AppendLine("WHERE Synced=0 ")

        ' Create our command
        Dim comd As New SqlCommand(sql.ToString, ICGProcess.SqlConnection)

        ' Use our list function to grab the data
        Dim sError As String = String.Empty
        Dim ds As DataSet = Nothing
        If ICGProcess.SqlCommand_List(comd, "MxDeposits", sError, ds) = False Then
          Throw New MxException(String.Format("Error getting list of deposits from tbMxARQUEOS, SQL query failed. SQL Error: {0}", sError))
        End If

        ' Make sure we aren't NULL even though we know we didn't get an error. Better safe than sorry
        If ds Is Nothing Then
          Throw New MxException("Error getting list of deposits from tbMxARQUEOS, NULL dataset returned.")
        End If

        ' Populate our list from the query results
        For Each dr As DataRow In ds.Tables("MxDeposits").Rows
          ' A bad row is logged and skipped so that one failure does not stop the rest. Rows
          ' already added stay in dataList.
          Try
            dataList.Add(New ICGDeposit(dr))
          Catch ex As Exception
            ' Just log the error and go on with it. We want to try and process the rest of the data
            modLiveLink.LogEvent(EventLogEntryType.Error, "Exception [ICG parse]: {0}", ex.ToString)
          End Try
        Next dr

      Catch ex As Exception
        modLiveLink.LogEvent(EventLogEntryType.Error, "Exception [ICG]: {0}", ex.ToString)
        bSuccess = False
      Finally
        ' Disconnect from the database
        ICGProcess.CloseSqlConnection()
      End Try

      ' All done
      Return bSuccess

    End Function

  End Class

End Namespace
