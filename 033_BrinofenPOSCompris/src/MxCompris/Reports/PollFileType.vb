' Two poll file kinds: Transfers (0) and COGS (1).
Namespace MxCompris.Reports
Public Enum PollFileType
	Transfers
	COGS
End Enum
End Namespace
