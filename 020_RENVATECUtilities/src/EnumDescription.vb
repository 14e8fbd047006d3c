''' <summary>
''' Assigns a description to an Enumeration element
''' </summary>
Public Class EnumDescription
	Inherits Attribute
	''' <summary>
	''' Without an AttributeUsage declaration this attribute may be placed on any target, but
	''' only once per target.
	''' </summary>
	Private _description As String
	Private _extendedDescription As String


	''' <summary>
	''' Initializes a new instance of the EnumDescription class.
	''' </summary>
	''' <param name="description">The description.</param>
	Public Sub New(ByVal description As String)
		' ExtendedDescription stays Nothing when this one-argument constructor is used.
		_description = description
	End Sub

	''' <summary>
	''' Initializes a new instance of the EnumDescription class.
	''' </summary>
	''' <param name="description">The description.</param>
	''' <param name="extendedDescription">The extended description: often used as a Help Context ID</param>
	Public Sub New(ByVal description As String, ByVal extendedDescription As String)
		_description = description
		_extendedDescription = extendedDescription
	End Sub

	''' <summary>
	''' Gets the description for this element
	''' </summary>
	''' <value></value>
	Public ReadOnly Property Description() As String
		Get
			' Returned exactly as passed to the constructor, including Nothing.
			Return _description
		End Get
	End Property

	''' <summary>
	''' Gets the extended description for this element
	''' </summary>
	''' <value></value>
	Public ReadOnly Property ExtendedDescription() As String
		Get
			Return _extendedDescription
		End Get
	End Property
End Class
