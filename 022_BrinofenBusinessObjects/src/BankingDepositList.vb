''' <summary>
''' Holds BankingDeposit items that can come from an existing sequence or be read row by row from an
''' IDataReader. The list can be passed on as EntityBase items, exposed as a data reader, or rebuilt
''' item by item through a BankingDeposit constructor.
''' </summary>
<Serializable()>
Public Class BankingDepositList
    Inherits List(Of BankingDeposit)

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(collection As IEnumerable(Of BankingDeposit))
        MyBase.New(collection)
    End Sub
    Public Sub New(reader As IDataReader)
        ' Defaults to closing the reader once all rows are read.
        Me.New(reader, True)
    End Sub
    Public Sub New(reader As IDataReader, closeAfterRead As Boolean)
        While reader.Read
            ' False leaves the reader open between rows so the loop can continue; the list closes
            ' it afterwards when closeAfterRead is True.
            Me.Add(New BankingDeposit(reader, False))
        End While
        If Not reader.IsClosed AndAlso closeAfterRead Then
            reader.Close()
        End If
    End Sub

    Public Function ToBaseList() As List(Of Common.Domain.EntityBase)
        Dim list As New List(Of Common.Domain.EntityBase)
        ' The new list holds the same deposit objects upcast to EntityBase.
        list.AddRange(Me.ToArray())
        Return list
    End Function

    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of BankingDeposit)
        Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of BankingDeposit)(Me, BankingDeposit.ReaderPropertyInformation)
    End Function

    Public Function Copy() As BankingDepositList
        Dim copyList As New BankingDepositList()
        For Each item As BankingDeposit In Me
            copyList.Add(New BankingDeposit(item))
        Next
        Return copyList
    End Function
End Class
