' Contract of two Boolean methods: GetData, and SaveResult taking an UpdateStatus.
Namespace MxCompris.Updates
Public Interface IDataUpdate

	Function GetData() As Boolean
	Function SaveResult(ByVal status As UpdateStatus) As Boolean

End Interface
End Namespace
