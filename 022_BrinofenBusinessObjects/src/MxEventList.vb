''' <summary>
''' Collects an MxEvent from each remaining reader row, passing False as the second argument, then
''' closes the reader if it is still open.
''' </summary>
Public Class MxEventList
    Inherits List(Of MxEvent)
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal reader As IDataReader)
        Do While reader.Read
            Me.Add(New MxEvent(reader, False))
        Loop
        If Not reader.IsClosed Then
            reader.Close()
        End If
    End Sub
End Class
