''' <summary>
''' Four outcome codes, numbered 0 to 3 in declaration order.
''' </summary>
Public Enum ComprisStatusEOD
	Success
	Failure
	NoResponse
	Exception
End Enum
