' Copies new POS checks from an ODBC source into a SQL Server sales database. Import reads the
' store id and the highest SequenceNo already stored for it. It then fetches only the CHKHDR rows
' above that number, in sequence order. For each one it writes a header record followed by that
' check's CHKITEMS rows through the records' Import method. RecordImported is raised once per
' written header or item, so listeners can follow progress.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports Brinofen.POS.Common
''' <summary>
''' POSI database class.
''' </summary>
Public Class PosiDatabase
    Private MyConnectionString As String
    Private MyConnection As SqlConnection
    Public Event RecordImported()
    Public Event RecordSkipped()
    Private MyEntityId As Long
    ''' <summary>
    ''' ConnectionString here is the SQL Server target; the ODBC source string is passed separately
    ''' to Import.
    ''' </summary>
    Public Sub New(ConnectionString As String)
        Me.MyConnectionString = ConnectionString
    End Sub
    Public Sub Import(ConnectionString As String)
        Dim MyLocalConnection As OdbcConnection
        Dim MyLocalCommand As OdbcCommand
        Dim MyLocalAdapter As OdbcDataAdapter
        Dim MyItemCommand As OdbcCommand
        Dim MyItemAdapter As OdbcDataAdapter
        Dim MyLocalDataSet As DataSet
        Dim MyItemDataSet As DataSet
        Dim MyDataRow As DataRow
        Dim MyItemDataRow As Object
        Dim MyRecordHeader As PosiRecordHeader
        Dim MyRecordItem As PosiRecordItem
        Dim MyLastSequenceNo As Long

        MyLocalConnection = New OdbcConnection(ConnectionString)
        Try
        MyLocalConnection.Open()

        MyConnection = New SqlConnection(MyConnectionString)
        MyConnection.Open()

        MyEntityId = CType(New SqlCommand("SELECT StoreId FROM [tbStoreInfo]", MyConnection).ExecuteScalar, Long)
        ' COALESCE turns an empty sales table into -1, so a first run imports every check with
        ' SEQ_NUM 0 or above; with a stored maximum of 57, only checks from 58 upward are read.
        Dim MySequenceCommand As New SqlCommand("SELECT COALESCE(MAX(SequenceNo), -1) FROM [tbSalesMain] WHERE EntityID = @EntityID", MyConnection)
        MySequenceCommand.Parameters.AddWithValue("@EntityID", MyEntityId)
        MyLastSequenceNo = CType(MySequenceCommand.ExecuteScalar, Long)

        MyLocalCommand = New OdbcCommand("SELECT * FROM CHKHDR WHERE SEQ_NUM > (?) ORDER BY SEQ_NUM", MyLocalConnection)
        MyLocalCommand.Parameters.Add(New OdbcParameter("@SEQ_NUM", OdbcType.Int)).Value = MyLastSequenceNo
        MyLocalAdapter = New OdbcDataAdapter(MyLocalCommand)

        ' One command serves every check; only its CHECK_NUM parameter value changes per header
        ' row.
        MyItemCommand = New OdbcCommand("SELECT * FROM CHKITEMS WHERE CHECK_NUM = (?) ORDER BY SEQ_NUM", MyLocalConnection)
        MyItemCommand.Parameters.Add(New OdbcParameter("@CHECK_NUM", OdbcType.Int))
        MyItemAdapter = New OdbcDataAdapter(MyItemCommand)

        MyLocalDataSet = New DataSet
        MyLocalAdapter.Fill(MyLocalDataSet)
        For Each MyDataRow In MyLocalDataSet.Tables.Item(0).Rows

            ' Create and import the header record.
            MyRecordHeader = New PosiRecordHeader()
            With MyRecordHeader
                .EntityId = MyEntityId
                .PollDate = CType(MyDataRow.Item("DATE"), Date)
                .PollAmount = CType(MyDataRow.Item("AMOUNT"), Decimal)
                .SequenceNo = CType(MyDataRow.Item("SEQ_NUM"), Integer)
                .Import(MyConnection)
                RaiseEvent RecordImported()
            End With

            ' Create the item records.
            MyItemCommand.Parameters.Item("@CHECK_NUM").Value = MyDataRow.Item("CHECK_NUM")
            ' A fresh DataSet each time keeps Fill from appending the previous check's items to
            ' this one.
            MyItemDataSet = New DataSet
            MyItemAdapter.Fill(MyItemDataSet)

            For Each MyItemDataRow In MyItemDataSet.Tables.Item(0).Rows
                MyRecordItem = New PosiRecordItem
                With MyRecordItem
                    .EntityId = MyEntityId
                    .PollDate = CType(MyItemDataRow("DATE"), Date)
                    .PollCount = CType(MyItemDataRow("NUM_SOLD"), Single)
                    .PluCodeId = CType(MyItemDataRow("ITEM_NUM"), Integer)
                    .SequenceNo = CType(MyItemDataRow("SEQ_NUM"), Integer)
                    .Import(MyConnection)
                    RaiseEvent RecordImported()
                End With
            Next
            ' Runs after each check's items, resetting any tbSalesMain row with Synced 100 to 0.
            Call New SqlCommand("Update tbSalesMain Set Synced=0 Where Synced=100", MyConnection).ExecuteNonQuery()
        Next

        Finally
            ' MyConnection is still Nothing if the ODBC open fails before it is assigned on a
            ' first call, hence the check.
            If MyConnection IsNot Nothing Then MyConnection.Close()
            MyLocalConnection.Close()
        End Try

    End Sub
End Class
