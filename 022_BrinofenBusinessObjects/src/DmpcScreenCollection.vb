' Keys each IDmpcScreen by its Key property for lookup by string, and runs a delegate on every
' screen in stored order.
Imports System.Collections.ObjectModel

Public Class DmpcScreenCollection : Inherits KeyedCollection(Of String, IDmpcScreen)
    Protected Overrides Function GetKeyForItem(ByVal item As IDmpcScreen) As String
        Return item.Key
    End Function

    Public Sub ForEach(ByVal actionDelegate As System.Action(Of IDmpcScreen))
        For Each s As IDmpcScreen In Items
            actionDelegate(s)
        Next
    End Sub

End Class
