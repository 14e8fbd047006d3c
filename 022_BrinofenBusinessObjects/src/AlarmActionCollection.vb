Imports System.Collections.ObjectModel
Imports RENVATEC.Utilities

''' <summary>
''' Represents a collection of Alarm actions
''' </summary>
Public Class AlarmActionCollection
    Inherits KeyedCollection(Of Long, AlarmAction)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Keyed by ActionId, so adding a duplicate id throws. Changing ActionId on an item already
    ''' in the collection does not update its key.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As AlarmAction) As Long
        Return item.ActionId
    End Function

End Class
