' Fills a list of StoreInfo from each remaining reader row, building each with closeAfterRead
' False so the loop can continue, then closes the reader if still open; ToBusinessObjectList
' copies references into a base-typed list.
Imports System.Data

<Serializable()>
Public Class StoreInfoList
    Inherits System.Collections.Generic.List(Of StoreInfo)

    Public Sub New()
        'Make new instance here or when updating from a legacy datareader
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        Do While (reader.Read)
            Me.Add(New StoreInfo(reader, False))
        Loop

        If reader.IsClosed = False Then
            reader.Close()
        End If
    End Sub

    Public Function ToBusinessObjectList() As Generic.List(Of MxBusinessObject)
        Return New Generic.List(Of MxBusinessObject)(Me.ToArray)
    End Function
End Class
