' Minimal notify sink for type library conversion that ignores importer events and resolves no
' referenced assemblies.
Imports System.Runtime.InteropServices
Imports System.Reflection

Public Class ConversionEventHandler
    Implements ITypeLibImporterNotifySink
    Public Sub ReportEvent(ByVal eventKind As _
    ImporterEventKind, ByVal eventCode As Integer, _
    ByVal eventMsg As String) Implements  _
    ITypeLibImporterNotifySink.ReportEvent
    End Sub

    Public Function ResolveRef(ByVal typeLib As Object) _
    As [Assembly] Implements  _
    ITypeLibImporterNotifySink.ResolveRef
       ' Returning Nothing leaves references to other type libraries unresolved by this sink.
       Return Nothing
    End Function

End Class
