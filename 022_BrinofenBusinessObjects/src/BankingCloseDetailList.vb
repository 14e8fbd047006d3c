''' <summary>
''' Holds BankingCloseDetail items, filled row by row from an IDataReader. The list can be handed on
''' as MxBusinessObject items, read back through a data reader, or duplicated item by item.
''' </summary>
<Serializable()>
Public Class BankingCloseDetailList
    Inherits List(Of BankingCloseDetail)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(reader As IDataReader, Optional closeAfterRead As Boolean = True)
        While reader.Read
            ' Passing False stops each item from closing the shared reader mid-loop, so every row
            ' is read; the list closes it once at the end.
            Me.Add(New BankingCloseDetail(reader, False))
        End While
        If Not reader.IsClosed AndAlso closeAfterRead Then
            reader.Close()
        End If
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray())
    End Function

    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of BankingCloseDetail)
        Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of BankingCloseDetail)(Me, BankingCloseDetail.ReaderPropertyInformation)
    End Function

    Public Function Copy() As BankingCloseDetailList
        Dim copyList As New BankingCloseDetailList()
        For Each item As BankingCloseDetail In Me
            ' Each element is rebuilt through the BankingCloseDetail constructor that takes an
            ' existing item.
            copyList.Add(New BankingCloseDetail(item))
        Next
        Return copyList
    End Function
End Class
