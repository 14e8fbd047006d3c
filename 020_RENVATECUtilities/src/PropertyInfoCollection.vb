' Holds PropertyInfo objects keyed by property name, so lookup by name works and duplicate names
' are rejected.
Imports System.Collections.ObjectModel
Imports System.Reflection

''' <summary>
''' A collection of properties.
''' </summary>
Public Class PropertyInfoCollection
	Inherits KeyedCollection(Of String, PropertyInfo)

	Public Sub New()

	End Sub

	Protected Overrides Function GetKeyForItem(item As PropertyInfo) As String
		Return item.Name
	End Function

End Class
