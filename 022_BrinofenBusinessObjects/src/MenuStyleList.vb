''' <summary>
''' Serializable list of MenuStyle filled from every remaining IDataReader row without closing per
''' row, closed at the end; ToBusinessObjectList copies the items into a new MxBusinessObject list.
''' </summary>
<Serializable()> _
Public Class MenuStyleList
    Inherits List(Of MenuStyle)

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal reader As IDataReader)
        MyBase.New()
        While reader.Read()
            MyBase.Add(New MenuStyle(reader, False))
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
