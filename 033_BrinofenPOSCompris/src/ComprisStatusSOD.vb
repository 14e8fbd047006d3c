''' <summary>
''' Five outcome codes numbered 0 to 4; DayAlreadyOpen is 3.
''' </summary>
Public Enum ComprisStatusSOD
	Success
	Failure
	NoResponse
	DayAlreadyOpen
	Exception
End Enum
