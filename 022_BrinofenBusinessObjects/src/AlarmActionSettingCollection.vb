''' <summary>
''' Holds AlarmActionSetting items keyed by each item's Action, so adding a duplicate Action throws;
''' the reader constructor loads every remaining row and closes the reader even when loading fails.
''' </summary>
<Serializable()> _
Public Class AlarmActionSettingCollection
	Inherits System.Collections.ObjectModel.KeyedCollection(Of String, AlarmActionSetting)

	Public Sub New()
	End Sub

	Protected Overrides Function GetKeyForItem(ByVal item As AlarmActionSetting) As String
		Return item.Action
	End Function

	Public Sub New(ByVal reader As IDataReader)
		Try
			Do While reader.Read
				Add(New AlarmActionSetting(reader, False))
			Loop
		Finally
			If reader.IsClosed = False Then
				reader.Close()
			End If
		End Try
	End Sub

End Class
