
''' <summary>
''' Module exposing one public string constant, SchemaVersion, project-wide.
''' </summary>
Public Module Declarations

	Public Const SchemaVersion As String = ""

End Module
