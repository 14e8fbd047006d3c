Imports System.IO
Imports System.Text
Imports System.Xml.Schema

Public Module XmlUtilities

	''' <summary>
	''' Creates and initializes a new attribute node.
	''' </summary>
	Public Function CreateAttribute(xml As System.Xml.XmlDocument, name As [String], value As [String]) As System.Xml.XmlAttribute
		Dim att As System.Xml.XmlAttribute = xml.CreateAttribute(name)
		att.Value = value
		Return att
	End Function

	''' <summary>
	''' Encode the string to make is suitable for including in XML data.
	''' </summary>
	Public Function XMLEncode(value As String) As String
		If value Is Nothing Then
			Return Nothing
		End If
		' The ampersand must be replaced first; otherwise the ampersands added by later
		' replacements would be escaped again.
		Return value.Replace("&", "&amp;").Replace("'", "&apos;").Replace(ControlChars.Quote, "&quot;").Replace("<", "&lt;").Replace(">", "&gt;")
	End Function

	''' <summary>
	''' Decode the XML encoded string.
	''' </summary>
	Public Function XMLDecode(value As String) As String
		If value Is Nothing Then
			Return Nothing
		End If
		' The ampersand is decoded last, so "&amp;lt;" becomes "&lt;" rather than "<".
		Return value.Replace("&apos;", "'").Replace("&quot;", ControlChars.Quote).Replace("&lt;", "<").Replace("&gt;", ">").Replace("&amp;", "&")
	End Function

	Public Enum XmlDocLocation
		File
		[String]
	End Enum

	Public Enum XmlSchemaLocation
		File
		AsciiString
		UnicodeString
		UTF8String
	End Enum

	''' <summary>
	''' Validate xml against the supplied schema.
	''' </summary>
	''' <param name="xmlDocLocation">enumeration indicating whether xml is a file or an xml string.</param>
	''' <param name="schema">the xml schema.</param>
	''' <param name="xmlSchemaLocation">is the schema a file or a string.</param>
	Public Sub ValidateXml(xml As String, xmlDocLocation As XmlDocLocation, schema As String, xmlSchemaLocation As XmlSchemaLocation)
		Try

			' Load the document and add the schema to it.
			Dim xmlDocument As New Xml.XmlDocument()
			' Loading does not resolve external resources such as DTDs or entities.
			xmlDocument.XmlResolver = Nothing

			Select Case xmlDocLocation
				Case XmlDocLocation.File
					Using reader As New StreamReader(xml)
						xmlDocument.Load(reader)
					End Using
				Case XmlDocLocation.String
					xmlDocument.LoadXml(xml)
			End Select

			Dim mySchema As XmlSchema = Nothing
			Select Case xmlSchemaLocation
				Case XmlSchemaLocation.File
					Using reader As New StreamReader(schema)
						mySchema = XmlSchema.Read(reader, Nothing)
					End Using
				Case XmlSchemaLocation.AsciiString
					' ASCII encoding turns non-ASCII characters into question marks before the
					' schema is parsed.
					mySchema = XmlSchema.Read(New MemoryStream(Encoding.ASCII.GetBytes(schema)), Nothing)
				Case XmlSchemaLocation.UnicodeString
					mySchema = XmlSchema.Read(New MemoryStream(Encoding.Unicode.GetBytes(schema)), Nothing)
				Case XmlSchemaLocation.UTF8String
					mySchema = XmlSchema.Read(New MemoryStream(Encoding.UTF8.GetBytes(schema)), Nothing)
			End Select

			xmlDocument.Schemas.Add(mySchema)
			' Validation stops at the first error or warning, because the handler throws.
			xmlDocument.Validate(AddressOf ValidationHandler)

		Catch ex As XmlSchemaValidationException
			Throw New MxException(ex.Message, ex)
		Catch ex As XmlSchemaException
			Throw New MxException(ex.Message, ex)
		Catch ex As Xml.XmlException
			Throw New MxException(ex.Message, ex)
		End Try
	End Sub

	''' <summary>
	''' Warnings as well as errors are thrown here and then wrapped by the catch blocks above.
	''' </summary>
	Private Sub ValidationHandler(sender As Object, e As ValidationEventArgs)
		Throw e.Exception
	End Sub
End Module
