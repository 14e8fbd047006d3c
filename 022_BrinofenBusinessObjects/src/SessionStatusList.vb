' Builds a list of session statuses from every remaining row of a data reader, closes the reader
' once the rows are used up, and converts the list to a base-type list.
Imports System.Data
Imports RENVATEC.Utilities

<Serializable()> Partial Public Class SessionStatusList
    Inherits List(Of SessionStatus)

#Region " Constructors "
    Public Sub New()
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        While (reader.Read())
            Add(New SessionStatus(reader, False))
        End While
        If Not (reader.IsClosed) Then
            reader.Close()
        End If
    End Sub
#End Region

#Region " Public Methods "
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray)
    End Function
#End Region

End Class
