' Fills a list of ReferenceData from a reader's remaining rows, keeping the reader open for each
' row and closing it at the end. It can also copy its items into a new list typed for the
' MxBusinessObject base class.
Imports System
Imports System.Data

Imports System.Xml.Serialization

Imports RENVATEC.Utilities

''' <summary>
''' Represents a list of ReferenceData objects.
''' </summary>
<Serializable()> _
Public Class ReferenceDataList
    Inherits System.Collections.Generic.List(Of ReferenceData)

    Public Sub New()
    End Sub

    Public Sub New(ByVal reader As System.Data.IDataReader)
        Do While reader.Read()
            Me.Add(New ReferenceData(reader, False))
        Loop
        If Not reader.IsClosed Then reader.Close()
    End Sub

    Public Function ToBusinessObjectList() As System.Collections.Generic.List(Of MxBusinessObject)
        Return New System.Collections.Generic.List(Of MxBusinessObject)(Me.ToArray())
    End Function

End Class
