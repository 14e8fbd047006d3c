' Holds DmpcItem objects built one per data-reader row and can return them as a separate
' MxBusinessObject list.
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities
Imports System.Collections.Generic

<Serializable()> _
Public Class DmpcItemList
    Inherits List(Of DmpcItem)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        Dim item As DmpcItem
        ' The Finally block closes the reader whether the loop ends normally or a DmpcItem
        ' constructor throws.
        Try
            While reader.Read
                item = New DmpcItem(reader, False)
                MyBase.Add(item)
            End While
        Finally
            If reader.IsClosed = False Then reader.Close()
        End Try
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray)
    End Function
End Class
