' Pulls one unsynced point-of-sale summary transaction from tbSalesMain for sending elsewhere,
' then writes the send outcome back to it. SummaryDataBase handles the shared flow, and
' SummaryWithDateAdded supplies the SQL, using TransactionID, TransactionVersion, PollDate,
' RegisterID and DateAdded as the row key. The shared GetHeaders lists pending headers, and each
' header row builds one instance. Initialise claims the rows with a sync token, then loads them.
' CompareResult matches a returned result row and stores its code, which the parameterless
' UpdateSynced then writes to the Synced column.
Option Compare Text
Option Strict On
Imports System.Text
Imports Brinofen.BusinessObjects.LiveLink
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common
Imports Brinofen.Services
Imports Brinofen.Services.LiveLink

#Region "Interface"
''' <summary>
''' Initialise must run before Data holds anything, and the parameterless UpdateSynced writes only
''' what a matching CompareResult stored.
''' </summary>
Public Interface ILiveLinkData
	Sub Initialise()
	Function CompareResult(result As DataRow) As Boolean
	Function UpdateSynced(syncedValue As SendDataHelper.Synced) As Boolean
	Function UpdateSynced() As Boolean

	ReadOnly Property Data() As DataTable
	ReadOnly Property DataFormat() As String
	ReadOnly Property ResultDataFormat() As String
	ReadOnly Property TableName() As String
	ReadOnly Property TransactionID() As Long

End Interface
#End Region

#Region "Base Class"
Public MustInherit Class SummaryDataBase
	Implements ILiveLinkData

#Region "Attributes"
	Private Const _dataFormat As String = "SummaryData"
	Private Const _resultDataFormat As String = "SummaryResultsData"

	''' <summary>
	''' Both constants are already quoted SQL literals, so queries splice them straight into "=" and
	''' "IN (...)" clauses.
	''' </summary>
	Protected Const headerRecordType As String = "'Summary'"
	Protected Const detailRecordTypes As String = "'Item','Control','Service','Product','Event'"

	Private _data As DataSet
	Private _tableName As String
	Private _transactionID As Long
	''' <summary>
	''' Set only through ResultSyncValue by a matching CompareResult; until then it keeps the
	''' field's default.
	''' </summary>
	Private _resultSyncValue As SendDataHelper.Synced

	Protected syncToken As String

	Protected salesMainID As Long
	Protected pollDate As String
	Protected registerID As Integer
	Protected transactionVersion As Integer
	Protected dateAdded As DateTime
#End Region

#Region "Abstract Procedures"
	Protected MustOverride Function CreateDataQuery() As String
	Protected MustOverride Function CreateSyncUpdateQuery(syncValue As SendDataHelper.Synced) As String
	Protected MustOverride Function CreateSyncTokenQuery() As String

	Public MustOverride Function CompareResult(result As DataRow) As Boolean Implements ILiveLinkData.CompareResult
#End Region

#Region "Constructors"
	''' <summary>
	''' Captures the key columns of a header row, typically one from GetHeaders. CLng, CInt and
	''' CDate throw if a column is DBNull or can't be converted. PollDate is kept as the stored
	''' text, not parsed.
	''' </summary>
	Public Sub New(header As DataRow)
		salesMainID = CLng(header("SalesMainID"))
		_transactionID = CLng(header("TransactionID"))
		pollDate = header("PollDate").ToString()
		registerID = CInt(header("RegisterID"))
		transactionVersion = CInt(header("TransactionVersion"))
		dateAdded = CDate(header("DateAdded"))
	End Sub
#End Region

#Region "Specific Procedures"

	''' <summary>
	''' Order matters. The token must exist before CreateSyncTokenQuery embeds it, and the table
	''' name must be set before GetSendData loads into it, because Data reads back by that name.
	''' </summary>
	Public Overridable Sub Initialise() Implements ILiveLinkData.Initialise
		SetSyncToken()
		CreateTableName()
		GetSendData()
	End Sub

	''' <summary>
	''' Marks the header and all detail rows of the transaction with the given Synced code in one
	''' UPDATE. On failure it logs the SQL and error, then throws, so False is never returned.
	''' </summary>
	Public Function UpdateSynced(syncValue As SendDataHelper.Synced) As Boolean Implements ILiveLinkData.UpdateSynced
		Dim LastSQLError As String = String.Empty
		Dim SQLStatement As String = CreateSyncUpdateQuery(syncValue)

		If Not RENVATECGeneric_Execute(SQLStatement, LastSQLError) Then
			LogEvent(EventLogEntryType.Error, "Failed to set 'Synced' for summary transaction. SQL:{0}{0}{1}{0}Error:{0}{0}{2}", vbCrLf, SQLStatement, LastSQLError)
			Throw New MxException("Failed to set 'Synced' for summary transaction.")
		End If

		Return True
	End Function

	Public Function UpdateSynced() As Boolean Implements ILiveLinkData.UpdateSynced
		Return UpdateSynced(_resultSyncValue)
	End Function

	''' <summary>
	''' For example, a SalesMainID of 1234 gives "summary-1234".
	''' </summary>
	Protected Sub CreateTableName()
		_tableName = String.Format("summary-{0}", salesMainID)
	End Sub

	''' <summary>
	''' Doubles single quotes so text can sit inside a quoted SQL literal, so a'b becomes a''b.
	''' Nothing is returned unchanged.
	''' </summary>
	Protected Shared Function EscapeSql(value As String) As String
		If value Is Nothing Then
			Return value
		End If

		Return value.Replace("'", "''")
	End Function

	''' <summary>
	''' A new GUID is generated on every call. The derived query only stamps rows whose SyncToken is
	''' still NULL, so a transaction claimed earlier keeps its old token in the database.
	''' </summary>
	Protected Sub SetSyncToken()
		Dim LastSQLError As String = String.Empty

		syncToken = Guid.NewGuid().ToString()

		Dim SQLStatement As String = CreateSyncTokenQuery()

		If Not RENVATECGeneric_Execute(SQLStatement, LastSQLError) Then
			LogEvent(EventLogEntryType.Error, "Failed to set 'SyncToken' for summary transaction. SQL:{0}{0}{1}{0}Error:{0}{0}{2}", vbCrLf, SQLStatement, LastSQLError)
			Throw New MxException("Failed to set 'SyncToken' for summary transaction.")
		End If
	End Sub

	''' <summary>
	''' Loads the rows into a table named _tableName.
	''' </summary>
	Protected Sub GetSendData()
		Dim LastSQLError As String = String.Empty
		Dim SQLStatement As String = CreateDataQuery()

		If Not RENVATECGeneric_ListAll(SQLStatement, _tableName, _data, LastSQLError) Then
			LogEvent(EventLogEntryType.Error, "Failed to get summary transaction. SQL:{0}{0}{1}{0}Error:{0}{0}{2}", vbCrLf, SQLStatement, LastSQLError)
			Throw New MxException("Failed to get summary transaction.")
		End If

		' The data query sorts the Summary row first, so the first row carries the transaction's
		' stored token.
		Dim headerRow As DataRow = ServicesUtility.GetFirstRow(_data)

		' If the stored token differs from the GUID just generated, the conditional update did not
		' overwrite it, so the instance adopts the stored token instead.
		If headerRow IsNot Nothing AndAlso MxDataUtility.StringValue(headerRow("SyncToken"), syncToken) <> syncToken Then
			syncToken = headerRow("SyncToken").ToString()
		End If
	End Sub

	''' <summary>
	''' Returns up to batchSize unsynced Summary rows as the "SummaryData" table, oldest first. For
	''' example, 50 yields "SELECT TOP 50 *".
	''' </summary>
	Public Shared Function GetHeaders(batchSize As Integer) As DataTable
		Dim ds As DataSet = Nothing
		Dim LastSQLError As String = String.Empty
		Dim SQLStatement As New StringBuilder(1024)

		SQLStatement.AppendFormat("SELECT TOP {0} * {1}", batchSize, vbCrLf)
		SQLStatement.AppendLine("FROM tbSalesMain ")
		SQLStatement.AppendFormat("WHERE RecordType = {0} {1}", headerRecordType, vbCrLf)
		SQLStatement.AppendLine("AND Synced=0 ")
		'Order by PollDate then DateAdded. It's a trade off between using date stamps and data stamps due to clock time changes and daylight saving
		SQLStatement.AppendLine("ORDER BY CONVERT(DATETIME,PollDate), DateAdded ")

		If Not RENVATECGeneric_ListAll(SQLStatement.ToString(), _dataFormat, ds, LastSQLError) Then
			LogEvent(EventLogEntryType.Error, "Failed to get summary header records. SQL:{0}{0}{1}{0}Error:{0}{0}{2}", vbCrLf, SQLStatement.ToString(), LastSQLError)
			Throw New MxException("Failed to get summary header records.")
		End If

		Return ds.Tables(_dataFormat)
	End Function

#End Region

#Region "Properties"

	''' <summary>
	''' Stores the result code as a Synced value, falling back to UnknownError if the conversion
	''' throws.
	''' </summary>
	Protected WriteOnly Property ResultSyncValue() As Integer
		Set(value As Integer)
			Try
				_resultSyncValue = CType(value, SendDataHelper.Synced)
			Catch ex As Exception
				_resultSyncValue = SendDataHelper.Synced.UnknownError
			End Try
		End Set
	End Property

	''' <summary>
	''' Nothing before Initialise has loaded a table.
	''' </summary>
	Public ReadOnly Property Data() As DataTable Implements ILiveLinkData.Data
		Get
			Dim ret As DataTable

			If _data Is Nothing OrElse _data.Tables.Count <= 0 Then
				ret = Nothing
			Else
				ret = _data.Tables(_tableName)
			End If

			Return ret
		End Get
	End Property

	Public ReadOnly Property DataFormat() As String Implements ILiveLinkData.DataFormat
		Get
			Return _dataFormat
		End Get
	End Property

	Public ReadOnly Property ResultDataFormat() As String Implements ILiveLinkData.ResultDataFormat
		Get
			Return _resultDataFormat
		End Get
	End Property

	Public ReadOnly Property TableName() As String Implements ILiveLinkData.TableName
		Get
			Return _tableName
		End Get
	End Property

	Public ReadOnly Property TransactionID() As Long Implements ILiveLinkData.TransactionID
		Get
			Return _transactionID
		End Get
	End Property

#End Region

End Class
#End Region

#Region "Version 1.0"
Public Class SummaryWithDateAdded
	Inherits SummaryDataBase

	Public Sub New(header As DataRow)
		MyBase.New(header)
	End Sub

	''' <summary>
	''' The WHERE clause matches the header and every detail record type on the same five key
	''' values, so the whole transaction flips together.
	''' </summary>
	Protected Overrides Function CreateSyncUpdateQuery(syncValue As SendDataHelper.Synced) As String
		Dim SQLStatement As New StringBuilder(1024)

		SQLStatement.AppendLine("UPDATE tbSalesMain ")
		SQLStatement.AppendFormat("SET Synced={0} {1}", CInt(syncValue), vbCrLf)
		SQLStatement.AppendFormat("WHERE RecordType IN ({0},{1}) {2}", headerRecordType, detailRecordTypes, vbCrLf)
		SQLStatement.AppendFormat("AND TransactionID = {0} {1}", Me.TransactionID, vbCrLf)
		SQLStatement.AppendFormat("AND TransactionVersion = {0} {1}", transactionVersion, vbCrLf)
		SQLStatement.AppendFormat("AND PollDate = '{0}' {1}", EscapeSql(pollDate), vbCrLf)
		SQLStatement.AppendFormat("AND RegisterID = {0} {1}", registerID, vbCrLf)
		' DateAdded is matched as text, written as date digits, a space, then the time to
		' milliseconds. Rows therefore match only when the stored value agrees to the millisecond.
		SQLStatement.AppendFormat("AND DateAdded = '{0}' {1}", dateAdded.ToString("yyyyMMdd HH:mm:ss.fff"), vbCrLf)

		Return SQLStatement.ToString()
	End Function

	''' <summary>
	''' "SyncToken IS NULL" lets only the first claimant stamp the rows. Later calls leave them
	''' alone, and GetSendData then picks up the existing token.
	''' </summary>
	Protected Overrides Function CreateSyncTokenQuery() As String
		Dim SQLStatement As New StringBuilder(1024)

		SQLStatement.AppendLine("UPDATE tbSalesMain ")
		SQLStatement.AppendFormat("SET SyncToken='{0}' {1}", syncToken, vbCrLf)
		SQLStatement.AppendFormat("WHERE RecordType IN ({0},{1}) {2}", headerRecordType, detailRecordTypes, vbCrLf)
		SQLStatement.AppendFormat("AND TransactionID = {0} {1}", Me.TransactionID, vbCrLf)
		SQLStatement.AppendFormat("AND TransactionVersion = {0} {1}", transactionVersion, vbCrLf)
		SQLStatement.AppendFormat("AND PollDate = '{0}' {1}", EscapeSql(pollDate), vbCrLf)
		SQLStatement.AppendFormat("AND RegisterID = {0} {1}", registerID, vbCrLf)
		SQLStatement.AppendFormat("AND DateAdded = '{0}' {1}", dateAdded.ToString("yyyyMMdd HH:mm:ss.fff"), vbCrLf)
		SQLStatement.AppendLine("AND SyncToken IS NULL ")

		Return SQLStatement.ToString()
	End Function

	''' <summary>
	''' Unions the unsynced header (Order 1) with its unsynced detail rows (Order 2) and sorts on
	''' that column, so the header is always the first row.
	''' </summary>
	Protected Overrides Function CreateDataQuery() As String
		Dim SQLStatement As New StringBuilder(1024)

		SQLStatement.AppendLine("SELECT 1 AS [Order], * ")
		SQLStatement.AppendLine("FROM tbSalesMain ")
		SQLStatement.AppendFormat("WHERE RecordType = {0} {1}", headerRecordType, vbCrLf)
		SQLStatement.AppendFormat("AND TransactionID = {0} {1}", Me.TransactionID, vbCrLf)
		SQLStatement.AppendFormat("AND PollDate = '{0}' {1}", EscapeSql(pollDate), vbCrLf)
		SQLStatement.AppendFormat("AND RegisterID = {0} {1}", registerID, vbCrLf)
		SQLStatement.AppendFormat("AND TransactionVersion = {0} {1}", transactionVersion, vbCrLf)
		SQLStatement.AppendFormat("AND DateAdded = '{0}' {1}", dateAdded.ToString("yyyyMMdd HH:mm:ss.fff"), vbCrLf)
		SQLStatement.AppendLine("AND Synced=0 ")
		SQLStatement.AppendLine("UNION SELECT 2 AS [Order], * ")
		SQLStatement.AppendLine("FROM tbSalesMain ")
		SQLStatement.AppendFormat("WHERE RecordType IN ({0}) ", detailRecordTypes, vbCrLf)
		SQLStatement.AppendFormat("AND TransactionID = {0} {1}", Me.TransactionID, vbCrLf)
		SQLStatement.AppendFormat("AND PollDate = '{0}' {1}", EscapeSql(pollDate), vbCrLf)
		SQLStatement.AppendFormat("AND RegisterID = {0} {1}", registerID, vbCrLf)
		SQLStatement.AppendFormat("AND TransactionVersion = {0} {1}", transactionVersion, vbCrLf)
		SQLStatement.AppendFormat("AND DateAdded = '{0}' {1}", dateAdded.ToString("yyyyMMdd HH:mm:ss.fff"), vbCrLf)
		SQLStatement.AppendLine("AND Synced=0 ")
		SQLStatement.AppendLine("ORDER BY [Order] ")

		Return SQLStatement.ToString()
	End Function

	''' <summary>
	''' Returns True only when all five key values equal this instance's. It then stores the row's
	''' Result code for UpdateSynced(). Under Option Compare Text the PollDate comparison ignores
	''' case, while DateAdded must match exactly. CInt on Result throws if that column is missing or
	''' DBNull.
	''' </summary>
	Public Overrides Function CompareResult(result As DataRow) As Boolean
		Dim compareTransactionID As Long = CLng(result("TransactionID"))
		Dim comparePollDate As String = result("PollDate").ToString()
		Dim compareRegisterID As Integer = CInt(result("RegisterID"))
		Dim compareTransactionVersion As Integer = CInt(result("TransactionVersion"))
		Dim compareDateAdded As DateTime = CDate(result("DateAdded"))
		Dim resultSyncValue As Integer = CInt(result("Result"))

		If Me.TransactionID = compareTransactionID AndAlso pollDate = comparePollDate AndAlso registerID = compareRegisterID AndAlso transactionVersion = compareTransactionVersion AndAlso dateAdded = compareDateAdded Then
			Me.ResultSyncValue = resultSyncValue
			Return True
		Else
			Return False
		End If
	End Function

End Class

#End Region
