' Holds four strings as an MxBusinessObject: a property name, its value, its default value and a
' description. They can be loaded from explicit values, from the current row of an IDataReader or
' from a dictionary. Every setter stores its value and clears the cached Items dictionary, which
' is rebuilt from the fields the next time it is read. Empty returns one shared instance whose
' four strings are String.Empty.
Imports System.Xml.Serialization
Imports RENVATEC.Utilities

<Serializable()> _
Public Class MenuStyle
	Inherits MxBusinessObject

#Region "Fields"
	Private _propertyName As String
	Private _propertyValue As String
	Private _propertyDefaultValue As String
	Private _description As String

	Private Shared _empty As MenuStyle
	''' <summary>
	''' Cached name-to-value view returned by Items; Nothing means it must be rebuilt from the
	''' fields.
	''' </summary>
	Private _items As Dictionary(Of String, Object)
#End Region

#Region "Properties"
	Public Property PropertyName() As String
		Get
			Return _propertyName
		End Get
		Set(ByVal value As String)
			_propertyName = value
			' There is no equality check or change notification here: every assignment, even of
			' the same value, clears the cache.
			_items = Nothing
		End Set
	End Property

	Public Property PropertyValue() As String
		Get
			Return _propertyValue
		End Get
		Set(ByVal value As String)
			_propertyValue = value
			_items = Nothing
		End Set
	End Property

	Public Property PropertyDefaultValue() As String
		Get
			Return _propertyDefaultValue
		End Get
		Set(ByVal value As String)
			_propertyDefaultValue = value
			_items = Nothing
		End Set
	End Property

	Public Property Description() As String
		Get
			Return _description
		End Get
		Set(ByVal value As String)
			_description = value
			_items = Nothing
		End Set
	End Property

#End Region

#Region "Constructors"
	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Sets fields directly, so the cache stays Nothing until Items is first read.
	''' </summary>
	Public Sub New(ByVal propertyName As String, ByVal propertyValue As String, ByVal propertyDefaultValue As String, ByVal description As String)
		MyBase.New()

		_propertyName = propertyName
		_propertyValue = propertyValue
		_propertyDefaultValue = propertyDefaultValue
		_description = description
	End Sub
    
	''' <summary>
	''' Reads only the row the reader is already on and passes Nothing as each column's fallback.
	''' With closeAfterRead left at True the reader is closed afterwards, so callers looping over
	''' rows pass False.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
		MyBase.New()

		_propertyName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "PropertyName", Nothing)
		_propertyValue = MxDataUtility.TryGetValueFromReader(Of String)(reader, "PropertyValue", Nothing)
		_propertyDefaultValue = MxDataUtility.TryGetValueFromReader(Of String)(reader, "PropertyDefaultValue", Nothing)
		_description = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Description", Nothing)

		If closeAfterRead Then reader.Close()

	End Sub

    ''' <summary>
    ''' Missing entries fall back to String.Empty here, rather than Nothing as in the reader
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
        MyBase.New()

        _propertyName = MxDataUtility.TryGetValueFromDictionary(dictionary, "PropertyName", String.Empty)
        _propertyValue = MxDataUtility.TryGetValueFromDictionary(dictionary, "PropertyValue", String.Empty)
        _propertyDefaultValue = MxDataUtility.TryGetValueFromDictionary(dictionary, "PropertyDefaultValue", String.Empty)
        _description = MxDataUtility.TryGetValueFromDictionary(dictionary, "Description", String.Empty)
    End Sub
#End Region

#Region "Local Properties"

	<XmlIgnore()>
	Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
		Get
			' Built once from the four fields and reused until a setter clears it; a dictionary
			' handed out earlier keeps the old values.
			If _items Is Nothing Then

				_items = New Dictionary(Of String, Object)
				_items.Add("PropertyName", _propertyName)
				_items.Add("PropertyValue", _propertyValue)
				_items.Add("PropertyDefaultValue", _propertyDefaultValue)
				_items.Add("Description", _description)

			End If
			Return _items
		End Get
	End Property

    ''' <summary>
    ''' Created on first read and shared by every caller, so setting a property on it changes Empty
    ''' for everyone.
    ''' </summary>
    Public Shared ReadOnly Property Empty As MenuStyle
        Get
            If _empty Is Nothing Then
                _empty = New MenuStyle()
                With _empty
			        .PropertyName = String.Empty
			        .PropertyValue = String.Empty
			        .PropertyDefaultValue = String.Empty
			        .Description = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property
#End Region

End Class
