' Generic contract that applies processing to a single input of type T.
Namespace BaseSystem.Rules
    Public Interface IRuleProcessor(Of T)
        Sub Process(ByVal input As T)
    End Interface
End Namespace
