''' <summary>
''' Collects WorkflowTemplate objects read row by row from a data reader and converts them to a list
''' of the base business-object type.
''' </summary>
<Serializable()> _
Public Class WorkflowTemplateList
   Inherits List(Of WorkflowTemplate)

   Public Sub New()
   End Sub

   ''' <summary>
   ''' There is no closeAfterRead option: after the last row the reader is closed unless it already
   ''' is.
   ''' </summary>
   Public Sub New(ByVal reader As IDataReader)
      Do While reader.Read()
         Me.Add(New WorkflowTemplate(reader, False))
      Loop
      If Not (reader.IsClosed) Then reader.Close()
   End Sub

   Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
      Return New List(Of MxBusinessObject)(ToArray)
   End Function

End Class
