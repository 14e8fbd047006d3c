' Describes one configurable error dialog. Its message type and error type are written as XML
' attributes. The dialog title, message text, suffix, document link and link text are written as
' child elements. Each public property is marked XmlIgnore and wraps a public double-underscore
' field, and XmlSerializer reads and writes those fields. Each enum field pairs with a Boolean
' field named after it plus Specified, and XmlSerializer uses that flag to decide whether to write
' the attribute. The enum property setters raise the flag, but the string setters touch no flag.
Imports System.ComponentModel
Imports System.Xml.Serialization

<Serializable()> _
<XmlRoot("ComprisActiveErrorMessage", IsNullable:=False)> _
Public Class ComprisActiveErrorMessage

	''' <summary>
	''' Summary of ComprisActiveErrorMessage.ComprisActiveMessageType
	''' </summary>
	''' <remarks></remarks>
	<XmlIgnore> _
	Public Property ComprisActiveMessageType() As ComprisActiveMessageType
		Get
			Return __ComprisActiveMessageType
		End Get
		Set
			' Raising the flag here is what makes the attribute appear on serialization. Assigning
			' the field directly leaves the flag False, and an unset instance reads back as sod,
			' the enum's zero value.
			__ComprisActiveMessageType = Value
			__ComprisActiveMessageTypeSpecified = True
		End Set
	End Property

	''' <summary>
	''' XmlSerializer sets the paired Specified field to True when it reads this attribute, so a
	''' loaded message carries both the value and the flag.
	''' </summary>
	<System.Xml.Serialization.XmlAttributeAttribute("ComprisActiveMessageType")> _
	<System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)> _
	Public __ComprisActiveMessageType As ComprisActiveMessageType

	''' <summary>
	''' Summary of ComprisActiveErrorMessage.ComprisActiveMessageTypeSpecified
	''' </summary>
	''' <remarks></remarks>
	<XmlIgnore()> _
	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public __ComprisActiveMessageTypeSpecified As Boolean


	''' <summary>
	''' Summary of ComprisActiveErrorMessage.ComprisActiveErrorType
	''' </summary>
	''' <remarks></remarks>
	<XmlIgnore> _
	Public Property ComprisActiveErrorType() As ComprisActiveErrorType
		Get
			Return __ComprisActiveErrorType
		End Get
		Set
			' Same pattern as the message type: without this flag the attribute is left out, and a
			' value never set reads as Generic (0).
			__ComprisActiveErrorType = Value
			__ComprisActiveErrorTypeSpecified = True
		End Set
	End Property

	<System.Xml.Serialization.XmlAttributeAttribute("ComprisActiveErrorType")> _
	<System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)> _
	Public __ComprisActiveErrorType As ComprisActiveErrorType

	''' <summary>
	''' Summary of ComprisActiveErrorMessage.ComprisActiveErrorTypeSpecified
	''' </summary>
	''' <remarks></remarks>
	<XmlIgnore()> _
	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public __ComprisActiveErrorTypeSpecified As Boolean


	''' <summary>
	''' Summary of ComprisActiveErrorMessage.dialogTitle
	''' </summary>
	''' <remarks></remarks>
	<XmlIgnore()> _
	Public Property dialogTitle() As String
		Get
			Return __dialogTitle
		End Get
		Set(ByVal value As String)
			__dialogTitle = value
		End Set
	End Property

	''' <summary>
	''' With IsNullable False, a Nothing title is left out of the XML instead of being written as a
	''' nil element; the other string fields behave the same way.
	''' </summary>
	<XmlElementAttribute(ElementName:="dialogTitle", IsNullable:=False, DataType:="string")> _
	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public __dialogTitle As String

	''' <summary>
	''' Summary of ComprisActiveErrorMessage.messageText
	''' </summary>
	''' <remarks></remarks>
	<XmlIgnore()> _
	Public Property messageText() As String
		Get
			Return __messageText
		End Get
		Set(ByVal value As String)
			__messageText = value
		End Set
	End Property

	<XmlElementAttribute(ElementName:="messageText", IsNullable:=False, DataType:="string")> _
	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public __messageText As String

	''' <summary>
	''' Summary of ComprisActiveErrorMessage.messageSuffix
	''' </summary>
	''' <remarks></remarks>
	<XmlIgnore()> _
	Public Property messageSuffix() As String
		Get
			Return __messageSuffix
		End Get
		Set(ByVal value As String)
			__messageSuffix = value
		End Set
	End Property

	<XmlElementAttribute(ElementName:="messageSuffix", IsNullable:=False, DataType:="string")> _
	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public __messageSuffix As String

	''' <summary>
	''' Summary of ComprisActiveErrorMessage.documentLink
	''' </summary>
	''' <remarks></remarks>
	<XmlIgnore()> _
	Public Property documentLink() As String
		Get
			Return __documentLink
		End Get
		Set(ByVal value As String)
			__documentLink = value
		End Set
	End Property

	<XmlElementAttribute(ElementName:="documentLink", IsNullable:=False, DataType:="string")> _
	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public __documentLink As String

	''' <summary>
	''' Summary of ComprisActiveErrorMessage.documentLinkText
	''' </summary>
	''' <remarks></remarks>
	<XmlIgnore()> _
	Public Property documentLinkText() As String
		Get
			Return __documentLinkText
		End Get
		Set(ByVal value As String)
			__documentLinkText = value
		End Set
	End Property

	<XmlElementAttribute(ElementName:="documentLinkText", IsNullable:=False, DataType:="string")> _
	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public __documentLinkText As String

	''' <summary>
	''' ObleTia.POS.Compris.ComprisActiveErrorMessage.New
	''' </summary>
	''' <remarks></remarks>
	Public Sub New()
		' XmlSerializer needs this public parameterless constructor to build instances while
		' deserializing.
		MyBase.New()
	End Sub

End Class
