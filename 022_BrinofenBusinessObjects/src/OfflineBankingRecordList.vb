''' <summary>
''' Holds offline banking records, one per data-reader row, and can hand them back as a plain list
''' of MxBusinessObject.
''' </summary>
<Serializable> _
Public Class OfflineBankingRecordList
    Inherits List(Of OfflineBankingRecord)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(reader As IDataReader)
        While reader.Read
            ' False keeps the reader open for the next row.
            Me.Add(New OfflineBankingRecord(reader, False))
        End While
        If Not reader.IsClosed Then
            reader.Close()
        End If
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray)
    End Function
End Class
