' Holds alarms keyed by Name, so adding two alarms with the same name throws. StartAll starts each
' alarm with its default duration, and StopAll stops each one.
Imports System.Collections.ObjectModel
Imports RENVATEC.Utilities

'''  Represents a collection of Brinofen Alarm objects
Public Class AlarmCollection
    Inherits KeyedCollection(Of String, Alarm)

    Public Sub StartAll()
        For Each alarm As Alarm In [Items]
            alarm.Start()
        Next
    End Sub

    Public Sub StopAll()
        For Each alarm As Alarm In [Items]
            alarm.Stop()
        Next
    End Sub

    Protected Overrides Function GetKeyForItem(ByVal item As Alarm) As String
        Return item.Name
    End Function
End Class
