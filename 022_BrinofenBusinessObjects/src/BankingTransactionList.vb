' Holds BankingTransaction objects in a serializable list. The list can be filled row by row from
' a data reader and handed back as a business-object list, as a business-object data reader, or as
' a new list of newly built items.
Imports System.Collections.Generic
Imports RENVATEC.Utilities

<Serializable()> _
Public Class BankingTransactionList
    Inherits List(Of BankingTransaction)

#Region "Public Functions"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New( _
        ByVal reader As IDataReader, _
        Optional ByVal closeAfterRead As Boolean = True)
        MyBase.New()
        ' Each Read moves to the next row before that row is passed to BankingTransaction, and an
        ' empty result set leaves the list empty.
        Do While reader.Read
            MyBase.Add(New BankingTransaction(reader, False))
        Loop
        If Not reader.IsClosed Then
            ' With closeAfterRead False the reader stays open, and the caller keeps ownership of
            ' it.
            If closeAfterRead Then
                reader.Close()
            End If
        End If
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        ' ToArray takes a snapshot, so later adds or removals here do not change the returned
        ' list.
        Return New List(Of MxBusinessObject)(Me.ToArray)
    End Function

    Public Function CreateReader() As MxBusinessObjectDataReader(Of BankingTransaction)
        Return New MxBusinessObjectDataReader(Of BankingTransaction)(Me, BankingTransaction.ReaderPropertyInformation())
    End Function

    Public Function Copy() As BankingTransactionList
        Dim result As New BankingTransactionList
        For Each item As BankingTransaction In Me
            ' New always creates a fresh instance from each element, so the result does not share
            ' element references with this list.
            result.Add(New BankingTransaction(item))
        Next
        Return result
    End Function
#End Region

End Class
