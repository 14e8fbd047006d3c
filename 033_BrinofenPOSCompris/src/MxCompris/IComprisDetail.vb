Namespace MxCompris

''' <summary>
''' Implementers leave Time at the default Date value until the transaction completes.
''' BusinessDateString is derived from Time, so it is only meaningful after that.
''' </summary>
Public Interface IComprisDetail

	Property TransactionId() As Integer
	Property TerminalId() As Integer

	''' <summary>Gets or sets the time the event transpired.</summary>
	''' <returns>A DateTime value representing the time of the event.</returns>
	''' <remarks>This value is zero until a transaction is completed.</remarks>
	Property Time() As Date

	''' <summary>Gets the business date for this detail.</summary>
	''' <remarks>This is determined by the time.</remarks>
	ReadOnly Property BusinessDateString() As String

	''' <summary>Gets or sets the unique id of the order to which this detail belongs.</summary>
	Property OrderUniqueId() As String

	''' <summary>Gets or sets the amount of the event.</summary>
	Property Amount() As Double

	''' <summary>Gets the tax part of the amount.</summary>
	ReadOnly Property TaxAmount() As Double

	''' <summary>Gets or sets the operator context.</summary>
	Property [Operator]() As SaleOperator

	''' <summary>Gets or sets the security operator context.</summary>
	Property SecurityOperator() As SaleOperator

End Interface

End Namespace
