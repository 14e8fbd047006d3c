' Collects WorkflowTaskInstance objects built row by row from a data reader. It can convert them
' to a list of the base business-object type, wrap them in a data reader, or copy them item by
' item.
Imports RENVATEC.Utilities

<Serializable()> _
Public Class WorkflowTaskInstanceList
   Inherits List(Of WorkflowTaskInstance)

   Public Sub New()
   End Sub

   ''' <summary>
   ''' Each row becomes one instance built with closeAfterRead False, so the reader stays open for
   ''' the next Read. After the last row the reader is closed only if closeAfterRead is True and it
   ''' isn't already closed; an empty result gives an empty list.
   ''' </summary>
   Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
      Do While reader.Read()
         Me.Add(New WorkflowTaskInstance(reader, False))
      Loop
      If Not (reader.IsClosed) Then
         If closeAfterRead Then reader.Close()
      End If
   End Sub

   Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
      Return New List(Of MxBusinessObject)(ToArray)
   End Function

   Public Function CreateReader() As MxBusinessObjectDataReader(Of WorkflowTaskInstance)
      Return New MxBusinessObjectDataReader(Of WorkflowTaskInstance)(Me, WorkflowTaskInstance.ReaderPropertyInformation)
   End Function

   ''' <summary>
   ''' Each item is rebuilt by the copy constructor, so edits to a copied item don't reach the
   ''' original list's item.
   ''' </summary>
   Public Function Copy() As WorkflowTaskInstanceList
      Dim copied As WorkflowTaskInstanceList = New WorkflowTaskInstanceList
      For Each item As WorkflowTaskInstance In Me
         copied.Add(New WorkflowTaskInstance(item))
      Next
      Return copied
   End Function

End Class
