' Loads one unsynced alert row from tbSalesMain, marks it with a sync token, and later writes back
' the sync outcome reported for it. Building an object from a header row only captures SalesMainID
' and TransactionID. Initialise must then set the token, then the table name, then load the data,
' because the data query reads the token back and the fetch stores its result under that table
' name. CompareResult picks the result row with the same SalesMainID and keeps its Result code,
' which the parameterless UpdateSynced then writes to the Synced column. The shared GetHeaders
' selects the batch of pending alerts that these objects are built from.
Option Compare Text

Imports System.Text
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common
Imports Brinofen.Services

Public Class AlertData
    Implements ILiveLinkData

#Region "Constants"
    ''' <summary>
    ''' Also used by GetHeaders as the name of the table the header rows are loaded into.
    ''' </summary>
    Private Const _dataFormat As String = "AlertData"
    Private Const _resultDataFormat As String = "AlertDataResult"

#End Region   ' Constants

#Region "Member Variables"

    ''' <summary>
    ''' Filled by GetSendData, which loads its table under _tableName; Data looks that table up.
    ''' </summary>
    Private _data As DataSet
    Private _tableName As String
    Private _transactionID As Long
    ''' <summary>
    ''' Holds 0 (UnSynced) until CompareResult stores a result code; the parameterless UpdateSynced
    ''' writes whatever value is held here.
    ''' </summary>
    Private _resultSyncValue As SendDataHelper.Synced
    ''' <summary>
    ''' Set to a new GUID in SetSyncToken, then replaced in GetSendData by the token already on the
    ''' row when the two differ.
    ''' </summary>
    Protected syncToken As String
    Protected salesMainID As Long

#End Region   ' Member Variables

#Region "Properties"

    ''' <summary>
    ''' Integer codes map to Synced by declared position: 0 UnSynced, 1 Success, 2 Error, 3
    ''' WrongEntity, 4 DuplicateTransaction, 5 UnknownError. A failed conversion falls back to
    ''' UnknownError.
    ''' </summary>
    Protected WriteOnly Property ResultSyncValue As Integer
        Set(value As Integer)
            Try
                _resultSyncValue = CType(value, SendDataHelper.Synced)
            Catch ex As Exception
                _resultSyncValue = SendDataHelper.Synced.UnknownError
            End Try
        End Set
    End Property

    Public ReadOnly Property Data As DataTable Implements ILiveLinkData.Data
        Get
            If _data Is Nothing Then
                Return Nothing
            End If
            If _data.Tables.Count <= 0 Then
                Return Nothing
            End If
            ' The DataSet indexer gives Nothing when no table carries this name.
            Return _data.Tables(_tableName)
        End Get
    End Property

    Public ReadOnly Property DataFormat As String Implements ILiveLinkData.DataFormat
        Get
            Return _dataFormat
        End Get
    End Property

    Public ReadOnly Property ResultDataFormat As String Implements ILiveLinkData.ResultDataFormat
        Get
            Return _resultDataFormat
        End Get
    End Property

    Public ReadOnly Property TableName As String Implements ILiveLinkData.TableName
        Get
            Return _tableName
        End Get
    End Property

    Public ReadOnly Property TransactionID As Long Implements ILiveLinkData.TransactionID
        Get
            Return _transactionID
        End Get
    End Property

#End Region   ' Properties

#Region "Constructors"

    ''' <summary>
    ''' Both columns must be present and numeric, or the conversions throw; the alert queries
    ''' themselves key only on SalesMainID.
    ''' </summary>
    Public Sub New(header As DataRow)
        Me.salesMainID = CLng(header("SalesMainID"))
        Me._transactionID = CLng(header("TransactionID"))
    End Sub

#End Region   ' Constructors

#Region "Methods"

    ''' <summary>
    ''' Each alert query is limited to RecordType 'Alert' and this one SalesMainID. For example,
    ''' Success with SalesMainID 42 produces SET Synced=1 ... AND SalesMainID = 42.
    ''' </summary>
    Protected Function CreateSyncUpdateQuery(syncValue As SendDataHelper.Synced) As String
        Dim _builder As StringBuilder
        _builder = New StringBuilder(1024)

        _builder.AppendLine("UPDATE tbSalesMain ")
        _builder.AppendFormat("SET Synced={0} {1}", CInt(syncValue), vbNewLine)
        _builder.AppendFormat("WHERE RecordType='Alert' {0}", vbNewLine)
        _builder.AppendFormat("AND SalesMainID = {0} {1}", salesMainID, vbNewLine)

        Return _builder.ToString
    End Function

    ''' <summary>
    ''' The IS NULL guard keeps any token already on the row, so a row that was fetched earlier but
    ''' never confirmed keeps its first token; GetSendData then picks that token up.
    ''' </summary>
    Protected Function CreateSyncTokenQuery() As String

        Dim _builder As StringBuilder
        _builder = New StringBuilder(1024)

        _builder.AppendLine("UPDATE tbSalesMain ")
        _builder.AppendFormat("SET SyncToken='{0}' {1}", syncToken, vbNewLine)
        _builder.AppendFormat("WHERE RecordType= 'Alert' {0}", vbNewLine)
        _builder.AppendFormat("AND SalesMainID = {0} {1}", salesMainID, vbNewLine)
        _builder.AppendLine("AND SyncToken IS NULL ")

        Return _builder.ToString
    End Function

    ''' <summary>
    ''' Returns the row only while Synced is still 0; once the row has been marked, the result is an
    ''' empty table.
    ''' </summary>
    Protected Function CreateDataQuery() As String
        Dim _builder As StringBuilder
        _builder = New StringBuilder(1024)

        _builder.AppendLine("SELECT * ")
        _builder.AppendLine("FROM tbSalesMain ")
        _builder.AppendFormat("WHERE RecordType = 'Alert' {0}", vbNewLine)
        _builder.AppendFormat("AND SalesMainID = {0} {1}", salesMainID, vbNewLine)
        _builder.AppendLine("AND Synced=0 ")

        Return _builder.ToString

    End Function

    ''' <summary>
    ''' Matches a result row to this alert by SalesMainID alone. For example, a result with
    ''' SalesMainID 42 and Result 3, checked against this object's 42, stores WrongEntity and
    ''' returns True.
    ''' </summary>
    Public Function CompareResult(result As DataRow) As Boolean Implements ILiveLinkData.CompareResult

        Dim _salesMainID As Long
        Dim _resultValue As Integer
        Dim _result As Boolean

        _salesMainID = CLng(result("SalesMainID"))
        _resultValue = CInt(result("Result"))

        If salesMainID = _salesMainID Then
            Me.ResultSyncValue = _resultValue
            _result = True
        Else
            _result = False
        End If

        Return _result

    End Function

    ''' <summary>
    ''' The token is written before GetSendData reads the row back, and CreateTableName must run
    ''' before GetSendData, which loads the data under that name.
    ''' </summary>
    Public Overridable Sub Initialise() Implements ILiveLinkData.Initialise

        SetSyncToken()
        CreateTableName()
        GetSendData()

    End Sub

    ''' <summary>
    ''' Any failure is logged together with the SQL and raised as MxException, so a returned value
    ''' is always True.
    ''' </summary>
    Public Function UpdateSynced(syncValue As SendDataHelper.Synced) As Boolean Implements ILiveLinkData.UpdateSynced

        Dim _error As String
        Dim _SQL As String

        _error = String.Empty
        _SQL = CreateSyncUpdateQuery(syncValue)
        If Not RENVATECGeneric_Execute(_SQL, _error) Then
            LogEvent(EventLogEntryType.Error, "Failed to set 'Synced' for alert transaction. SQL:{0}{0}{1}{0}Error:{0}{0}{2}", vbNewLine, _SQL, _error)
            Throw New MxException("Failed to set 'Synced' for alert transaction.")
        End If
        Return True

    End Function

    ''' <summary>
    ''' Writes the code stored by CompareResult, or UnSynced (0) if no result has been matched yet.
    ''' </summary>
    Public Function UpdateSynced() As Boolean Implements ILiveLinkData.UpdateSynced

        Return Me.UpdateSynced(Me._resultSyncValue)

    End Function

    Protected Sub CreateTableName()
        ' For example, SalesMainID 42 gives the table name alert-42.
        Me._tableName = String.Format("alert-{0}", Me.salesMainID)
    End Sub

    Protected Sub SetSyncToken()

        Dim _error As String
        Dim _SQL As String

        _error = String.Empty
        ' Create a new sync token.
        Me.syncToken = Guid.NewGuid.ToString

        ' A GUID string holds only hex digits and hyphens, so it needs no quote escaping in the
        ' query text.
        _SQL = Me.CreateSyncTokenQuery()
        ' Update the tbSalesMain row with the new token.
        If Not RENVATECGeneric_Execute(_SQL, _error) Then
            LogEvent(EventLogEntryType.Error, "Failed to set 'SyncToken' for alert transaction. SQL:{0}{0}{1}{0}Error:{0}{0}{2}", vbNewLine, _SQL, _error)
            Throw New MxException("Failed to set 'SyncToken' for alert transaction.")
        End If

    End Sub

    Protected Sub GetSendData()

        Dim _error As String
        Dim _SQL As String
        Dim _row As DataRow

        _error = String.Empty
        ' Get the transaction that was assigned a sync token.
        _SQL = CreateDataQuery()
        ' Get the data to send.
        If Not RENVATECGeneric_ListAll(_SQL, _tableName, _data, _error) Then
            LogEvent(EventLogEntryType.Error, "Failed to get alert transaction. SQL:{0}{0}{1}{0}Error:{0}{0}{2}", vbNewLine, _SQL, _error)
            Throw New MxException("Failed to get alert transaction.")
        End If
        ' Only the first row is used, since the query selects a single SalesMainID.
        _row = ServicesUtility.GetFirstRow(_data)
        ' When the row's token differs from the GUID just generated, the row already carried a
        ' token that the IS NULL guard left unchanged, and that token is adopted here. Under
        ' Option Compare Text this comparison ignores case.
        If _row IsNot Nothing AndAlso MxDataUtility.StringValue(_row("SyncToken"), syncToken) <> syncToken Then
            ' Is this an already existing transaction.
            syncToken = _row("SyncToken").ToString()
        End If

    End Sub

    ''' <summary>
    ''' Selects up to batchSize unsynced alerts, earliest PollDate first with DateAdded breaking
    ''' ties. PollDate is converted so that rows sort by date rather than by the column's raw value.
    ''' </summary>
    Public Shared Function GetHeaders(batchSize As Integer) As DataTable

        Dim _data As DataSet = Nothing
        Dim _error As String = String.Empty
        Dim _builder As StringBuilder
        _builder = New StringBuilder(1024)
        _builder.AppendFormat("SELECT TOP {0} * {1}", batchSize, vbNewLine)

        _builder.AppendLine("FROM tbSalesMain ")
        _builder.AppendFormat("WHERE RecordType = 'Alert' {0}", vbNewLine)
        _builder.AppendLine("AND Synced=0 ")
        _builder.AppendLine("ORDER BY CONVERT(DATETIME,PollDate), DateAdded ")

        ' A failed query logs the SQL and throws, so this method never returns Nothing on that
        ' path.
        If Not RENVATECGeneric_ListAll(_builder.ToString, _dataFormat, _data, _error) Then
            LogEvent(EventLogEntryType.Error, "Failed to get alert header records. SQL:{0}{0}{1}{0}Error:{0}{0}{2}", vbNewLine, _builder.ToString, _error)
            Throw New MxException("Failed to get alert header records.")
        Else
            Return _data.Tables(_dataFormat)
        End If

    End Function

#End Region ' Methods

End Class
