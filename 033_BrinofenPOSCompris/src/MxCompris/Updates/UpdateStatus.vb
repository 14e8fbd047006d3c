' Processing states; UnProcessed is 0, so an unset variable defaults to it.
Namespace MxCompris.Updates
Public Enum UpdateStatus
	UnProcessed
	Success
	Failure
End Enum
End Namespace
