' Two sync actions: Update (0) and Delete (1).
Namespace MxCompris.Updates
Public Enum SyncType
	Update
	Delete
End Enum
End Namespace
