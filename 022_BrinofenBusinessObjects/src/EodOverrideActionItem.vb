''' <summary>
''' Copies an action item, setting its type to EODOverride and giving it a fixed title.
''' </summary>
Public Class EodOverrideActionItem
	Inherits ActionItem

	Public Sub New(ByVal actionItem As ActionItem)
		MyBase.New(actionItem)
		ActionTypeID = ActionType.EODOverride
		Title = "Override EOD Register Offline Check"
	End Sub

End Class
