' Holds BankingCloseTransaction items read row by row from an IDataReader. The list can be passed
' on as EntityBase items, exposed as a data reader using the entity's reader property list, or
' duplicated through the entity's copy constructor.
Imports Brinofen.Common.Domain

<Serializable()>
Public Class BankingCloseTransactionList
    Inherits List(Of BankingCloseTransaction)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(reader As IDataReader, Optional closeAfterRead As Boolean = True)
        While reader.Read
            ' False keeps each entity from closing the reader after its row, so the loop reaches
            ' every row; closing happens once below.
            Me.Add(New BankingCloseTransaction(reader, False))
        End While
        If Not reader.IsClosed AndAlso closeAfterRead Then
            reader.Close()
        End If
    End Sub

    Public Function ToBaseList() As List(Of Common.Domain.EntityBase)
        Dim list As New List(Of Common.Domain.EntityBase)
        ' The array's elements are upcast to EntityBase; the new list holds the same objects, not
        ' copies.
        list.AddRange(Me.ToArray())
        Return list
    End Function

    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of BankingCloseTransaction)
        Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of BankingCloseTransaction)(Me, BankingCloseTransaction.ReaderPropertyInformation)
    End Function

    Public Function Copy() As BankingCloseTransactionList
        Dim copyList As New BankingCloseTransactionList()
        For Each item As BankingCloseTransaction In Me
            ' The copy constructor gives each element its own new instance, so edits to the copy
            ' do not reach this list's items.
            copyList.Add(New BankingCloseTransaction(item))
        Next
        Return copyList
    End Function

End Class
