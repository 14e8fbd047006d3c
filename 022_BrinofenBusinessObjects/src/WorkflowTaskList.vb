' Collects WorkflowTask objects read row by row from a data reader. It converts them to a base
' business-object list and wraps them in MxBusinessObjectDataReader with
' WorkflowTask.ReaderPropertyInformation.
Imports RENVATEC.Utilities

<Serializable()> _
Public Class WorkflowTaskList
   Inherits List(Of WorkflowTask)

   Public Sub New()
   End Sub

   ''' <summary>
   ''' The same reader goes to a WorkflowTask for each row with False as the second argument; the
   ''' reader is closed here after the loop only when closeAfterRead is True.
   ''' </summary>
   Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
      Do While reader.Read()
         Me.Add(New WorkflowTask(reader, False))
      Loop
      If Not (reader.IsClosed) Then
         If closeAfterRead Then reader.Close()
      End If
   End Sub

   Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
      Return New List(Of MxBusinessObject)(ToArray)
   End Function

   Public Function CreateReader() As MxBusinessObjectDataReader(Of WorkflowTask)
      Return New MxBusinessObjectDataReader(Of WorkflowTask)(Me, WorkflowTask.ReaderPropertyInformation)
   End Function

End Class
