' Fills a list of pay-scale types from every remaining row of a data reader, then closes the
' reader if it is still open.
Imports System.Data
Imports RENVATEC.Utilities

<Serializable()> _
Partial Public Class SchedulePayScaleTypeList
    Inherits List(Of SchedulePayScaleType)

#Region " Constructors "
    Public Sub New()
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        While (reader.Read())
            ' Passing False stops each item from closing the reader in the middle of the loop.
            Add(New SchedulePayScaleType(reader, False))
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
