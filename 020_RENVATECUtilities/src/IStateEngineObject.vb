''' <summary>
''' Marks an object whose State a StateEngine reads and replaces.
''' </summary>
Public Interface IStateEngineObject
	Property State() As State
End Interface
