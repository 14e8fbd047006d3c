' Holds ControlInfoSystemCode objects built from every remaining data-reader row, closes the
' reader afterwards, and can return them as an MxBusinessObject list.
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities
Imports System.Collections.Generic

<Serializable()> _
Public Class ControlInfoSystemCodeList
    Inherits List(Of ControlInfoSystemCode)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        Dim item As ControlInfoSystemCode
        While reader.Read
            ' False keeps each item from closing the reader, and an empty result set still reaches
            ' the close below.
            item = New ControlInfoSystemCode(reader, False)
            MyBase.Add(item)
        End While
        If reader.IsClosed = False Then reader.Close()
    End Sub

    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray)
    End Function
End Class
