Imports Brinofen.POS.Common
Imports System.Data.SqlClient
Imports RENVATEC.Utilities

Namespace ICG

  ''' <summary>
  ''' One drawer skim from the POS pagos table, keyed by a tbMxPAGOS row. The constructor loads all
  ''' its data from the database, so an instance exists only if that lookup succeeded.
  ''' </summary>
  Friend Class ICGDrawerSkim
    Implements IICGData

    ' Private Member Variables
    Private _mxPagosID As Int64
    Private _posRegisterID As String
    Private _transactionID As Int64
    Private _storeNumber As String
    Private _registerID As Int32
    Private _transactionDate As DateTime
    Private _amount As Decimal
    Private _comment As String
    ' Clerk specific
    Private _clerkID As Int32
    Private _clerkName As String

    ' Public properties
    Public ReadOnly Property Type As ICGProcess.ICGDataType Implements IICGData.Type
      Get
        Return ICGProcess.ICGDataType.DrawerSkim
      End Get
    End Property

#Region "Constructors"
    ''' <summary>
    ''' Needs ICGProcess.SqlConnection to be open already; GetMxDrawerSkims opens it before building
    ''' each object. Throws MxException on a null row, a failed query or no matching row, so callers
    ''' must catch per row.
    ''' </summary>
    Public Sub New(row As DataRow)

      ' Copy datarow to member variables 
      If row Is Nothing Then
        Throw New MxException("Error creating new ICGDrawerSkim object. DataRow in constructor is empty")
      End If

      ' Get the MxPagosID primary key from the datarow
      _mxPagosID = MxDataUtility.LongValue(row("MxPagosID"))

      ' Get the synch key which we need to load the rest of our data
      Dim caja As String = MxDataUtility.StringValue(row("CAJA"))
      ' A pagos row is identified by four columns together: caja, tipo, numero and n. Here numero
      ' is read as Int32, while the arqueos lookup uses Int64.
      Dim tipo As Int32 = MxDataUtility.IntegerValue(row("TIPO"))
      Dim numero As Int32 = MxDataUtility.IntegerValue(row("NUMERO"))
      Dim n As String = MxDataUtility.StringValue(row("N"))

      ' Build our data query
      Dim sql As New Text.StringBuilder(1024)
      sql.AppendLine("SELECT ")
      sql.AppendLine("	drawerskim.caja	 [PosRegisterID] ")
      sql.AppendLine(",	drawerskim.numero [TransactionID] ")
      sql.AppendLine(",	entity.serie [StoreNumber] ")
      sql.AppendLine(",	register.posicion [RegisterID] ")
      ' Joins the separate date and time columns. Style 102 renders the date as yyyy.mm.dd and
      ' style 108 renders the time as hh:mi:ss, giving "yyyy.mm.dd hh:mi:ss", which is converted
      ' back to DATETIME.
      sql.AppendLine(",	CONVERT(DATETIME,CONVERT(VARCHAR(50),drawerskim.fecha,102) + ' ' + CONVERT(VARCHAR(50),drawerskim.hora,108)) [TransactionDate] ")
      sql.AppendLine(",	drawerskim.codvendedor [ClerkID] ")
      sql.AppendLine(",	employees.nomvendedor [ClerkName] ")
      sql.AppendLine(",	drawerskim.importe [Amount] ")
      sql.AppendLine(",	drawerskim.comentario [Comment] ")
      sql.AppendLine("FROM ")
      sql.AppendLine("	pagos drawerskim WITH (NOLOCK) ")
      ' These are inner joins, so a skim whose clerk or register has no row in vendedores or
      ' series returns nothing and the constructor throws.
      sql.AppendLine("JOIN vendedores employees WITH (NOLOCK) ")
      sql.AppendLine("ON	drawerskim.codvendedor = employees.codvendedor ")
      sql.AppendLine("JOIN series register WITH (NOLOCK) ")
      sql.AppendLine("ON	register.serie = drawerskim.caja ")
      sql.AppendLine("JOIN series entity WITH (NOLOCK) ")
      sql.AppendLine("ON	entity.id = register.idparent ")
      sql.AppendLine("WHERE ")
      sql.AppendLine("	drawerskim.caja = @caja ")
      sql.AppendLine("AND	drawerskim.tipo = @tipo ")
      sql.AppendLine("AND	drawerskim.numero = @numero ")
      sql.AppendLine("AND	drawerskim.n = @n ")

      ' Create our command and parameters
      Dim comd As New SqlCommand(sql.ToString, ICGProcess.SqlConnection)
      comd.Parameters.AddWithValue("@caja", caja)
      comd.Parameters.AddWithValue("@tipo", tipo)
      comd.Parameters.AddWithValue("@numero", numero)
      comd.Parameters.AddWithValue("@n", n)

      ' Use our list function to grab the data
      Dim sError As String = String.Empty
      Dim ds As DataSet = Nothing
      If ICGProcess.SqlCommand_List(comd, "drawerskim", sError, ds) = False Then
        Throw New MxException(String.Format("Error creating new ICGDrawerSkim object, SQL query failed. SQL Error: {0}", sError))
      End If

      ' Did we get any data
      If ds Is Nothing OrElse ds.Tables("drawerskim").Rows.Count <= 0 Then
        Throw New MxException(String.Format("Error creating new ICGDrawerSkim object. No data returned from query. CAJA:[{0}] TIPO:[{1}] NUMERO:[{2}] N:[{3}]", caja, tipo, numero, n))
      End If
      ' If the joins return more than one row, only the first is used.
      Dim dr As DataRow = ds.Tables("drawerskim").Rows(0)

      ' Copy the data we got back into our member variables so other processes can grab it for rebuilding
      _posRegisterID = dr("PosRegisterID").ToString()
      ' These CType casts throw on a NULL column, while the MxDataUtility reads below pass 0 or an
      ' empty string as their fallback.
      _transactionID = CType(dr("TransactionID"), Int64)
      _transactionDate = CType(dr("TransactionDate"), DateTime)
      _registerID = CType(dr("RegisterID"), Int32)
      _storeNumber = dr("StoreNumber").ToString
      _amount = MxDataUtility.DecimalValue(dr("Amount"), 0D)
      _comment = MxDataUtility.StringValue(dr("Comment"), String.Empty)
      ' Get clerk ID etc
      _clerkID = MxDataUtility.IntegerValue(dr("ClerkID"), 0)
      _clerkName = MxDataUtility.StringValue(dr("ClerkName"), String.Empty)

    End Sub
#End Region

    ''' <summary>
    ''' UpdateSynced will update the tbMxPAGOS table in the database and set the synced column to the
    ''' passed value
    ''' </summary>
    ''' <returns>True if update worked, False if there was an error</returns>
    Public Function UpdateSynced(Optional synced As Int16 = 1) As Boolean Implements IICGData.UpdateSynced

      Dim bSuccess As Boolean = True

      Try
        ' Build our update command
        Dim sqlStr As String = "UPDATE tbMxPAGOS SET Synced=@Synced WHERE MxPagosID=@MxPagosID"
        ' The update is enlisted in ICGProcess.SqlTransaction, so the flag change commits or rolls
        ' back with whatever transaction is open when this is called.
        Dim sqlComd As New SqlCommand(sqlStr, ICGProcess.SqlConnection, ICGProcess.SqlTransaction)
        sqlComd.Parameters.AddWithValue("@Synced", synced)
        sqlComd.Parameters.AddWithValue("@MxPagosID", _mxPagosID)

        ' Issue our command 
        If sqlComd.ExecuteNonQuery <= 0 Then
          ' Zero rows affected, meaning no row has this MxPagosID, is reported as a failure just
          ' like an exception.
          modLiveLink.LogEvent(EventLogEntryType.Error, "Error [ICG]: Failed to update synced flag of tbMxPAGOS table for ID ({0})", _mxPagosID)
          bSuccess = False
        End If
      Catch ex As Exception
        ' Exceptions are logged and turned into False, and nothing propagates to the caller.
        modLiveLink.LogEvent(EventLogEntryType.Error, "Exception [ICG]: Failed to update synced flag of tbMxPAGOS table for ID ({0})", _mxPagosID)
        bSuccess = False
      End Try

      ' Return our success flag
      Return bSuccess

    End Function

    ''' <summary>
    ''' Adds the drawer skim into our database 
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
          ' A skim that is already present writes nothing and still returns True, so the caller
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
          ' CloseSqlTransaction(False).
          bAddFinished = False
          bSuccess = False
          Exit Try
        End If

        ' Add our drawer skim now
        If ICGProcess.AddRowDB(ICGProcess.RecordType.Control, _
                                        ICGProcess.RecordSubType.DrawerSkim, _
                                        ICGProcess.EntityID, _
                                        _transactionID, _
                                        _registerID, _
                                        _transactionDate, _
                                        _clerkID, _
                                        _clerkName, _
                                        _amount, _
                                        Decimal.One, _
                                        _comment, _
                                        0, _
                                        0, _
                                        Decimal.Zero, _
                                        -1, _
                                        _posRegisterID, _
                                        0, _
                                        0) < 0 Then
          ' The skim comment takes the argument where the register close passes its store number,
          ' and 0 takes the place of the close's deposit number.
          bAddFinished = False
          bSuccess = False
          Exit Try
        End If

      Catch ex As Exception
        bSuccess = False
        bAddFinished = False

        ' Log error
        modLiveLink.LogEvent(EventLogEntryType.Error, "Exception [ICG]: Exception occurred adding ICG drawer skim transactionID:[{0}] registerID:[{1}] to database. {2}{2}Exception:{3}", _transactionID, _posRegisterID, vbCrLf, ex.ToString())

      Finally

        ' Close our SQL Transaction
        ICGProcess.CloseSqlTransaction(bAddFinished)

      End Try

      ' Return our results
      Return bSuccess

    End Function

    ''' <summary>
    ''' Pulls the list of drawer skims from the tbMxPAGOS table for processing into our database
    ''' </summary>
    ''' <param name="dataList">List of ICGData objects to fill</param>
    ''' <returns>True on success</returns>
    Public Shared Function GetMxDrawerSkims(dataList As List(Of IICGData)) As Boolean

      ' Declare our flags and variables
      Dim bSuccess As Boolean = True

      ' Every ICGDrawerSkim constructor in the loop below uses this connection, and Finally closes
      ' it again before returning.
      Try

        ' Connect to the database for future processing
        ICGProcess.OpenSqlConnection()

        ' Build our 'get list' query
        Dim sql As New Text.StringBuilder(1024)
        sql.AppendLine("SELECT ")
        sql.AppendLine("    MxPagosID ")
        sql.AppendLine(",   caja ")
        sql.AppendLine(",   tipo ")
        sql.AppendLine(",   numero ")
        sql.AppendLine(",   n ")
        sql.AppendLine("FROM ")
        sql.AppendLine("    tbMxPAGOS ")
        ' Only unflagged rows are read. A row whose constructor throws keeps Synced=0 and is read
        ' again on the next run.
        sql.AppendLine("WHERE Synced=0 ")

        ' Create our command
        Dim comd As New SqlCommand(sql.ToString, ICGProcess.SqlConnection)

        ' Use our list function to grab the data
        Dim sError As String = String.Empty
        Dim ds As DataSet = Nothing
        If ICGProcess.SqlCommand_List(comd, "MxDrawerSkims", sError, ds) = False Then
          Throw New MxException(String.Format("Error getting list of deposits from tbMxPAGOS, SQL query failed. SQL Error: {0}", sError))
        End If

        ' Make sure we aren't NULL even though we know we didn't get an error. Better safe than sorry
        If ds Is Nothing Then
          Throw New MxException("Error getting list of deposits from tbMxPAGOS, NULL dataset returned.")
        End If

        ' Populate our list from the query results
        For Each dr As DataRow In ds.Tables("MxDrawerSkims").Rows
          ' A bad row is logged and skipped so that one failure does not stop the rest. Rows
          ' already added stay in dataList.
          Try
            dataList.Add(New ICGDrawerSkim(dr))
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
