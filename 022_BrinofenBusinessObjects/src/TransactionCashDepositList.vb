' Holds TransactionCashDeposit objects loaded from a data reader, a DataTable or another sequence.
' It can convert them to an EntityBase list, expose them as a data reader, or copy them item by
' item.
Imports System.Data
Imports RENVATEC.Utilities
Imports Brinofen.Common.Domain
Imports System.Collections.ObjectModel

<Serializable()> _
Partial Public Class TransactionCashDepositList
    Inherits List(Of TransactionCashDeposit)

#Region " Constructors "
    Public Sub New()
    End Sub
    Public Sub New(ByVal collection As IEnumerable(Of TransactionCashDeposit))
        MyBase.New(collection)
    End Sub
    Public Sub New(ByVal reader As IDataReader)
        ' The one-argument form closes the reader after reading its rows, unless the reader is
        ' already closed.
        Me.New(reader, True)
    End Sub

    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        While (reader.Read())
            Add(New TransactionCashDeposit(reader, False))
        End While
        If Not (reader.IsClosed) Then
            If closeAfterRead Then reader.Close()
        End If
    End Sub

    Public Sub New(ByVal table As DataTable)
        For Each row As DataRow In table.Rows
            Add(New TransactionCashDeposit(row))
        Next
    End Sub
#End Region

#Region " Public Methods "
    Public Function ToBaseList() As List(Of EntityBase)
        ' The new list holds the same item references as this list, typed as EntityBase.
        Return New List(Of EntityBase)(Me.ToArray)
    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of TransactionCashDeposit)
        Return New MxBusinessObjectDataReader(Of TransactionCashDeposit)(Me, TransactionCashDeposit.ReaderPropertyInformation)
    End Function
#End Region

#Region " Copy Methods "

    Public Function Copy() As TransactionCashDepositList

        Dim listCopy As New TransactionCashDepositList()
        For Each item As TransactionCashDeposit In Me
            ' Each item is passed to a TransactionCashDeposit constructor that takes an existing
            ' instance, so the copied list holds new objects rather than the originals. How deeply
            ' their fields are copied depends on that constructor.
            listCopy.Add(New TransactionCashDeposit(item))
        Next

        Return listCopy
    End Function

#End Region

End Class
