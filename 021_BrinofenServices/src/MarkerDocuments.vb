Imports System.Xml

''' <summary>
''' A day/shift marker request: &lt;request operation="GetData|UpdateData"&gt; holding one child element
''' per argument (selection, markers, shifts).
''' </summary>
Public Class MarkerRequestDocument
    Inherits XmlDocument

    Public Enum OperationType
        GetData
        UpdateData
    End Enum

    ''' <summary>
    ''' The operation attribute of the root; Nothing or an unknown name gives -1.
    ''' </summary>
    Public ReadOnly Property Operation As OperationType
        Get
            Dim value As OperationType
            Dim text As String = If(DocumentElement Is Nothing, Nothing, DocumentElement.GetAttribute("operation"))
            Return If([Enum].TryParse(text, True, value), value, CType(-1, OperationType))
        End Get
    End Property

    ''' <summary>
    ''' The root's child element of that name, or Nothing.
    ''' </summary>
    Public Function GetArgument(ByVal name As String) As XmlNode
        Return If(DocumentElement Is Nothing, Nothing, DocumentElement.Item(name))
    End Function

End Class

''' <summary>
''' A day/shift marker response: &lt;response success="true|false" message="..."&gt; holding one child
''' element per returned part.
''' </summary>
Public Class MarkerResponseDocument
    Inherits XmlDocument

    Public Sub New()
        AppendChild(CreateElement("response"))
        Success = False
    End Sub

    Public Shared Function SimpleError(ByVal message As String) As MarkerResponseDocument
        Dim response As New MarkerResponseDocument()
        response.Message = message
        Return response
    End Function

    Public Property Success As Boolean
        Get
            Return DocumentElement.GetAttribute("success") = "true"
        End Get
        Set(ByVal value As Boolean)
            DocumentElement.SetAttribute("success", If(value, "true", "false"))
        End Set
    End Property

    Public Property Message As String
        Get
            Return DocumentElement.GetAttribute("message")
        End Get
        Set(ByVal value As String)
            DocumentElement.SetAttribute("message", value)
        End Set
    End Property

    ''' <summary>
    ''' Appends an empty element of that name to the root and returns it.
    ''' </summary>
    Public Function AddReturn(ByVal name As String) As XmlNode
        Return DocumentElement.AppendChild(CreateElement(name))
    End Function

End Class
