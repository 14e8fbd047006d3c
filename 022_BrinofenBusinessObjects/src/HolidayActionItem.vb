''' <summary>
''' Copies an action item and sets its type to PayAdjustment. It overrides the control and processor
''' type names with fixed holiday-specific strings.
''' </summary>
Public Class HolidayActionItem
	Inherits ActionItem

	Public Sub New(ByVal actionItem As ActionItem)
		MyBase.New(actionItem)
		ActionTypeID = ActionType.PayAdjustment
	End Sub

#Region " Conversion Methods "

	Public Overrides ReadOnly Property ActionItemControlType() As String
		Get
			Return "HolidayActionItemControl"
		End Get
	End Property

#Region "Creation Methods"

	Public Overrides ReadOnly Property ActionItemProcessorType() As String
		Get
			Return "HolidayActionItemProcessor"
		End Get
	End Property

#End Region


#End Region

End Class
