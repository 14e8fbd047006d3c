' Builds a list of TransactionCashDepositSummary from every remaining reader row or from each
' DataRow of a table; the reader stays open while rows are read and is closed at the end if still
' open.
Imports System.Data

<Global.System.Serializable()>
Public Class TransactionCashDepositSummaryList
    Inherits System.Collections.Generic.List(Of TransactionCashDepositSummary)

    Public Sub New()
        'Make new instance here or when updating from a legacy datareader
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        Do While (reader.Read)
            Me.Add(New TransactionCashDepositSummary(reader, False))
        Loop

        If reader.IsClosed = False Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Touches no reader, so nothing is closed; a table with no rows yields an empty list.
    ''' </summary>
    Public Sub New(table As DataTable)
        For Each row As DataRow In table.Rows
            Me.Add(New TransactionCashDepositSummary(row))
        Next
    End Sub

    Public Function ToBusinessObjectList() As Generic.List(Of MxBusinessObject)
        Return New Generic.List(Of MxBusinessObject)(Me.ToArray)
    End Function
End Class
