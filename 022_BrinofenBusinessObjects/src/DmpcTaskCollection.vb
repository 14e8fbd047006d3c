Imports System.Collections.ObjectModel
Imports RENVATEC.Utilities

<Serializable()> _
Public Class DmpcTaskCollection : Inherits KeyedCollection(Of String, DmpcTask)
    ''' <summary>
    ''' Sorts the underlying list in place by Sequence. Keys are unaffected, and tasks added
    ''' afterwards are appended unsorted.
    ''' </summary>
    Public Sub SortBySequence()
        ' if we want to sort them at the time of adding, we will 
        ' need to override the Add(), Insert() and SetItem() methods
        CType(Items, List(Of DmpcTask)).Sort()
    End Sub

    ''' <summary>
    ''' A task renamed after being added stays under its old key.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As DmpcTask) As String
        Return item.Name
    End Function


End Class
