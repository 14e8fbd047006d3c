''' <summary>
''' Copies an action item and sets its type to Forecast. It overrides the control and processor type
''' names with fixed Forecast-specific strings.
''' </summary>
Public Class ForecastActionItem
	Inherits ActionItem

	Public Sub New(ByVal actionItem As ActionItem)
		MyBase.New(actionItem)
		ActionTypeID = ActionType.Forecast
	End Sub

#Region " Conversion Methods "

	Public Overrides ReadOnly Property ActionItemControlType() As String
		Get
			Return "ForecastActionItemControl"
		End Get
	End Property

	Public Overrides ReadOnly Property ActionItemProcessorType() As String
		Get
			Return "ForecastActionItemProcessor"
		End Get
	End Property

#End Region

End Class
