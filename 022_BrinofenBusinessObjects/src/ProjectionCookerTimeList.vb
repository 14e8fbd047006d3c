' Builds a list of ProjectionCookerTime from every remaining reader row, constructing each with
' closeAfterRead False so the loop continues, then closes the reader if still open;
' ToBusinessObjectList copies references into a base-typed list.
Imports System.Data

<Serializable()>
Public Class ProjectionCookerTimeList
    Inherits System.Collections.Generic.List(Of ProjectionCookerTime)

    Public Sub New()
        'Make new instance here or when updating from a legacy datareader
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        Do While (reader.Read)
            Me.Add(New ProjectionCookerTime(reader, False))
        Loop

        If reader.IsClosed = False Then
            reader.Close()
        End If
    End Sub

    Public Function ToBusinessObjectList() As Generic.List(Of MxBusinessObject)
        Return New Generic.List(Of MxBusinessObject)(Me.ToArray)
    End Function
End Class
