''' <summary>
''' Holds offline banking transaction records read one per row from a data reader, closes the reader
''' once the rows run out, and converts them to an MxBusinessObject list.
''' </summary>
<Serializable> _
Public Class OfflineBankingTransactionRecordList
    Inherits List(Of OfflineBankingTransactionRecord)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(reader As IDataReader)
        While reader.Read
            Me.Add(New OfflineBankingTransactionRecord(reader, False))
        End While
        If Not reader.IsClosed Then
            reader.Close()
        End If
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray)
    End Function
End Class
