' Builds the SQL for one summary transaction in tbSalesMain, identified by TransactionID,
' TransactionVersion, PollDate and RegisterID. The transaction's rows are spread over a header
' record type and one or more detail record types. The class overrides the query builders and the
' result matching of SummaryDataBase. The token and sync-state updates cover header and detail
' rows together, while the data query returns the header first and its details after it.
Option Compare Text

Imports System
Imports System.Data
Imports System.Linq
Imports System.Text
Imports Brinofen.POS.Common
Imports Brinofen.Services
Imports Brinofen.LiveLink.Interface

''' <summary>
''' Summary type of transaction data.
''' </summary>
Public Class SummaryBasic
    Inherits SummaryDataBase

    Public Sub New(header As DataRow)
        MyBase.New(header)
    End Sub

    ''' <summary>
    ''' Nothing becomes an empty string and each single quote is doubled, so a value like a'b is
    ''' written as 'a''b' inside the quoted literal.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return If(value, String.Empty).Replace("'", "''")
    End Function

    Protected Overrides Function CreateSyncUpdateQuery(syncValue As SendDataHelper.Synced) As String
        Dim _builder As StringBuilder
        _builder = New StringBuilder(1024)

        _builder.AppendLine("UPDATE tbSalesMain ")
        _builder.AppendFormat("SET Synced={0} {1}", CInt(syncValue), vbNewLine)
        ' headerRecordType and detailRecordTypes are placed inside IN (...) exactly as they are,
        ' so each must already be SQL literal text, possibly comma-separated. This update has no
        ' Synced or SyncToken filter, so every row with this key gets the value.
        _builder.AppendFormat("WHERE RecordType IN ({0},{1}) {2}", Me.headerRecordType, Me.detailRecordTypes, vbNewLine)
        _builder.AppendFormat("AND TransactionID = {0} {1}", Me.TransactionID, vbNewLine)
        _builder.AppendFormat("AND TransactionVersion = {0} {1}", Me.transactionVersion, vbNewLine)
        _builder.AppendFormat("AND PollDate = '{0}' {1}", SqlText(Me.pollDate), vbNewLine)
        _builder.AppendFormat("AND RegisterID = {0} {1}", Me.registerID, vbNewLine)

        Return _builder.ToString

    End Function

    Protected Overrides Function CreateSyncTokenQuery() As String
        Dim _builder As StringBuilder
        _builder = New StringBuilder(1024)

        _builder.AppendLine("UPDATE tbSalesMain ")
        _builder.AppendFormat("SET SyncToken='{0}' {1}", Me.syncToken, vbNewLine)
        _builder.AppendFormat("WHERE RecordType IN ({0},{1}) {2}", Me.headerRecordType, Me.detailRecordTypes, vbNewLine)
        _builder.AppendFormat("AND TransactionID = {0} {1}", Me.TransactionID, vbNewLine)
        _builder.AppendFormat("AND TransactionVersion = {0} {1}", Me.transactionVersion, vbNewLine)
        _builder.AppendFormat("AND PollDate = '{0}' {1}", SqlText(Me.pollDate), vbNewLine)
        _builder.AppendFormat("AND RegisterID = {0} {1}", Me.registerID, vbNewLine)
        ' Rows that already hold a token keep it, so repeated runs do not overwrite the first
        ' token.
        _builder.AppendLine("AND SyncToken IS NULL ")

        Return _builder.ToString

    End Function

    Protected Overrides Function CreateDataQuery() As String

        Dim _builder As StringBuilder
        _builder = New StringBuilder(1024)

        ' The constant Order column tags header rows 1 and detail rows 2, so ORDER BY [Order]
        ' returns the header before its details. Both halves also require Synced=0.
        _builder.AppendLine("SELECT 1 AS [Order], * ")
        _builder.AppendLine("FROM tbSalesMain ")
        _builder.AppendFormat("WHERE RecordType = {0} {1}", Me.headerRecordType, vbNewLine)
        _builder.AppendFormat("AND TransactionID = {0} {1}", Me.TransactionID, vbNewLine)
        _builder.AppendFormat("AND PollDate = '{0}' {1}", SqlText(Me.pollDate), vbNewLine)
        _builder.AppendFormat("AND RegisterID = {0} {1}", Me.registerID, vbNewLine)
        _builder.AppendFormat("AND TransactionVersion = {0} {1}", Me.transactionVersion, vbNewLine)
        _builder.AppendLine("AND Synced=0 ")
        _builder.AppendLine("UNION SELECT 2 AS [Order], * ")
        _builder.AppendLine("FROM tbSalesMain ")
        _builder.AppendFormat("WHERE RecordType IN ({0}) ", Me.detailRecordTypes, vbNewLine)
        _builder.AppendFormat("AND TransactionID = {0} {1}", Me.TransactionID, vbNewLine)
        _builder.AppendFormat("AND PollDate = '{0}' {1}", SqlText(Me.pollDate), vbNewLine)
        _builder.AppendFormat("AND RegisterID = {0} {1}", Me.registerID, vbNewLine)
        _builder.AppendFormat("AND TransactionVersion = {0} {1}", Me.transactionVersion, vbNewLine)
        _builder.AppendLine("AND Synced=0 ")
        _builder.AppendLine("ORDER BY [Order] ")
        Return _builder.ToString

    End Function

    Public Overrides Function CompareResult(result As DataRow) As Boolean
        Dim _transactionID As Long
        Dim _pollDate As String
        Dim _registerID As Integer
        Dim _transactionVersion As Integer
        Dim _resultValue As Integer
        Dim _result As Boolean

        'Ensure the PK matches.
        _transactionID = CLng(result("TransactionID"))
        ' Read as text; converting to a date loses precision.
        _pollDate = result("PollDate").ToString
        _registerID = CInt(result("RegisterID"))
        _transactionVersion = CInt(result("TransactionVersion"))
        _resultValue = CInt(result("Result"))

        ' All four key parts must match, and under Option Compare Text the PollDate text
        ' comparison ignores case. For example, with the same TransactionID, RegisterID, version
        ' and PollDate text, Result 1 stores Success and returns True; a different version returns
        ' False and stores nothing.
        If TransactionID = _transactionID AndAlso pollDate = _pollDate AndAlso registerID = _registerID AndAlso transactionVersion = _transactionVersion Then
            Me.ResultSyncValue = _resultValue
            _result = True
        Else
            _result = False
        End If

        Return _result

    End Function

End Class
