' Holds a template name and numeric ID, filled from arguments, the current row of a data reader,
' or a dictionary. Both setters clear the cached Items dictionary so its next read rebuilds it
' from the fields. The shared Empty instance carries String.Empty and Long.MinValue as its
' no-value markers.
Imports RENVATEC.Utilities
Imports System.Xml.Serialization
Imports System.ComponentModel

<Serializable()> _
Public Class WorkflowTemplate
   Inherits MxBusinessObject

   Public Property [TemplateName] As String
      Get
         Return _templateName
      End Get
      Set(value As String)
         _templateName = value
         _items = Nothing
      End Set
   End Property
   Private _templateName As String

   Public Property [TemplateID] As Long
      Get
         Return _templateID
      End Get
      Set(value As Long)
         _templateID = value
         _items = Nothing
      End Set
   End Property
   Private _templateID As Long

   Public Sub New()
   End Sub

   Public Sub New(ByVal templateName As String, ByVal templateID As Long)
      _templateName = templateName
      _templateID = templateID
   End Sub

   ''' <summary>
   ''' Reads only the current row without calling Read. The name falls back to Nothing here but to
   ''' String.Empty in the dictionary constructor and Empty, so a no-value check must handle both.
   ''' WorkflowTemplateList passes False so the reader stays open between rows.
   ''' </summary>
   Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
      _templateName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "TemplateName", Nothing)
      _templateID = MxDataUtility.TryGetValueFromReader(reader, "TemplateID", Long.MinValue)
      If closeAfterRead Then reader.Close()
   End Sub

   Public Sub New(ByVal dictionary As IDictionary)
      _templateName = MxDataUtility.TryGetValueFromDictionary(dictionary, "TemplateName", String.Empty)
      _templateID = MxDataUtility.TryGetValueFromDictionary(dictionary, "TemplateID", Long.MinValue)
   End Sub

   ''' <summary>
   ''' Rebuilt lazily after construction or any setter call; it holds snapshot values, and edits to
   ''' it are not written back to the fields.
   ''' </summary>
   <XmlIgnore()> _
   Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
      Get
         If _items Is Nothing Then
            _items = New Dictionary(Of String, Object)
            _items.Add("TemplateName", _templateName)
            _items.Add("TemplateID", _templateID)
         End If
         Return _items
      End Get
   End Property
   Private _items As Dictionary(Of String, Object)

   ''' <summary>
   ''' One shared instance created on first access; changing its properties changes them for every
   ''' caller.
   ''' </summary>
   Public Shared ReadOnly Property Empty() As WorkflowTemplate
      Get
         If _empty Is Nothing Then
            _empty = New WorkflowTemplate()
            With _empty
               .[TemplateName] = String.Empty
               .[TemplateID] = Long.MinValue
            End With
         End If
         Return _empty
      End Get
   End Property

   Private Shared _empty As WorkflowTemplate
End Class
