''' <summary>
''' Serializable list of Job filled from every remaining IDataReader row, passing False as each
''' Job's second argument, then closing the reader if still open; ToBusinessObjectList copies the
''' jobs into a new MxBusinessObject list.
''' </summary>
<Serializable> _
Public Class JobList
    Inherits List(Of Job)

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        MyBase.New()
        While reader.Read()
            MyBase.Add(New Job(reader, False))
        End While
        If Not reader.IsClosed Then reader.Close()
    End Sub
#End Region

#Region "Conversion"
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(ToArray())
    End Function
#End Region


End Class
