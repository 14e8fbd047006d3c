' Loads error dialog definitions from an XML file and picks one by message type and error type.
' LoadMessages validates the file against an XSD kept as a string resource, deserializes it, then
' sorts the entries by a text key. GetMessage binary-searches that list with a comparer built on
' the same key. Each loading failure is logged and yields Nothing instead of an exception. On a
' miss, GetMessage falls back to a per-instance table of built-in messages filled on first use.
' Lists built through New and Add are never sorted, so lookups on them may miss and use the
' defaults.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports Brinofen.POS.Common

<Serializable()>
<XmlRoot("ComprisActiveMessages", IsNullable:=False)>
Public Class ComprisActiveMessages

	''' <summary>
	''' Create the validation event handler for XSD validation event
	''' </summary>
	''' <remarks></remarks>
	Private Shared schemaValidation As New ValidationEventHandler(AddressOf ValidationHandler)

	''' <summary>
	''' Rethrowing the event's exception turns the first reported problem into an exception. That
	''' stops Validate and lands in ValidateXml's catch blocks, so one bad node is enough to reject
	''' the file.
	''' </summary>
	Private Shared Sub ValidationHandler(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
		Throw e.Exception
	End Sub

	''' <summary>
	''' Turns the schema text into ASCII bytes and parses them; any non-ASCII character becomes a
	''' question mark first. With no handler passed to XmlSchema.Read, a malformed schema throws
	''' XmlSchemaException, which ValidateXml catches.
	''' </summary>
	Private Shared Function GetSchemaByResource(ByVal resourceString As String) As XmlSchema
		' Create a stream to read the schema from
		Dim resourceStream As IO.Stream = New MemoryStream(System.Text.Encoding.ASCII.GetBytes(resourceString))

		' Read the schema object from the calling stream.
		Dim resourceSchema As XmlSchema = XmlSchema.Read(resourceStream, Nothing)

		' Return the object
		Return resourceSchema
	End Function

	''' <summary>
	''' Returns True only when the file parses as XML, the schema parses and validation raises
	''' nothing; each of those failures is logged and gives False. The file is opened before the
	''' Try, so a missing or locked file throws out of this method to the caller's handler.
	''' </summary>
	Private Shared Function ValidateXml(ByVal xmlFileName As String, ByVal xmlSchemaFileResource As String) As Boolean

		Dim bValid As Boolean = True

		' FileShare.None keeps other processes from opening the file while it is read. The stream
		' closes at End Using, before LoadMessages opens the file again.
		Using xmlFileStream As New FileStream(xmlFileName, FileMode.Open, FileAccess.Read, FileShare.None)
			Try

				' Read the XML file into an XMLDocument.
				Dim xdocument As New XmlDocument
				' Malformed XML throws an XmlException here, which is neither schema exception
				' type and so reaches the general catch.
				xdocument.Load(xmlFileStream)

				' Map the schema file
				xdocument.Schemas.Add(GetSchemaByResource(xmlSchemaFileResource))

				' Validate the XMLDocument against the schema map.
				xdocument.Validate(schemaValidation)

			Catch xsValEx As XmlSchemaValidationException
				' An error occurred during the validation
				LogEvent(EventLogEntryType.Error, "Xml Schema Validation Exception occurred for Compris Active Messages XML file: [{0}]{1}{1}Exception:{2}",
						 xmlFileName, vbCrLf, xsValEx.ToString)
				' This catch comes before the XmlSchemaException one because the validation
				' exception derives from it; in the reverse order this branch would never run.
				bValid = False

			Catch xsEx As XmlSchemaException
				' An error occurred during the creation of the schema file.
				LogEvent(EventLogEntryType.Error, "Xml Schema Exception occurred for Compris Active Messages XML file: [{0}]{1}{1}Exception:{2}",
						 xmlFileName, vbCrLf, xsEx.ToString)
				bValid = False

			Catch ex As Exception
				LogEvent(EventLogEntryType.Error, "Exception occurred while parsing Compris Active Messages XML file: [{0}]{1}{1}Exception:{2}",
						 xmlFileName, vbCrLf, ex.ToString)
				bValid = False

			End Try

		End Using

		Return bValid

	End Function

	''' <summary>
	''' Load the active messages from the XML file.
	''' </summary>
	Public Shared Function LoadMessages(ByVal xmlFileName As String) As ComprisActiveMessages

		' Starts as Nothing, and each failure path sets it back to Nothing, so callers get either
		' a sorted message set or Nothing.
		Dim activeMsgs As ComprisActiveMessages = Nothing

		Try

			' The schema text comes from the project resource ComprisActiveMessages; an invalid
			' file stops here, before any deserialization.
			If Not ValidateXml(xmlFileName, My.Resources.ComprisActiveMessages) Then
				Return Nothing
			End If

			' Reopened because ValidateXml closed its stream. An error opening it here falls
			' outside the inner Try and is caught by the outer one.
			Using xmlFileStream As New FileStream(xmlFileName, FileMode.Open, FileAccess.Read, FileShare.None)

				Try
					Dim xmlSerializer As New XmlSerializer(GetType(ComprisActiveMessages))

					' Errors inside Deserialize surface as InvalidOperationException and reach the
					' general catch below. The sort that follows must happen before any GetMessage
					' call. It works even for a file with no entries, because the collection
					' property creates an empty list on demand.
					activeMsgs = CType(xmlSerializer.Deserialize(xmlFileStream), ComprisActiveMessages)

					' Sort the messages so they can be searched
					activeMsgs.ComprisActiveErrorMessageCollection.Sort(New messageSorter())

				Catch xsValEx As XmlSchemaValidationException
					' An error occurred during the validation
					LogEvent(EventLogEntryType.Error, "Xml Schema Validation Exception occurred for Compris Active Messages XML file: [{0}]{1}{1}Exception:{2}",
							 xmlFileName, vbCrLf, xsValEx.ToString)
					activeMsgs = Nothing

				Catch xsEx As XmlSchemaException
					' An error occurred during the creation of the schema file.
					LogEvent(EventLogEntryType.Error, "Xml Schema Exception occurred for Compris Active Messages XML file: [{0}]{1}{1}Exception:{2}",
							 xmlFileName, vbCrLf, xsEx.ToString)
					activeMsgs = Nothing

				Catch ex As Exception
					LogEvent(EventLogEntryType.Error, "Exception occurred while parsing Compris Active Messages XML file: [{0}]{1}{1}Exception:{2}",
							 xmlFileName, vbCrLf, ex.ToString)
					activeMsgs = Nothing

				End Try

			End Using

		Catch ex As Exception
			' Catches what the inner Try cannot, such as a file that is missing or locked when
			' ValidateXml or the second open tries to read it.
			LogEvent(EventLogEntryType.Error, "Exception occurred reading Compris Active Messages XML file: [{0}]{1}{1}Exception:{2}",
					 xmlFileName, vbCrLf, ex.ToString)
			activeMsgs = Nothing

		End Try

		Return activeMsgs

	End Function

#Region " Default Messages "

	''' <summary>
	''' An instance field, so each ComprisActiveMessages object builds its own defaults; it starts
	''' empty and GetMessage fills it on the first miss.
	''' </summary>
	Private defaultMessages As New Dictionary(Of ComprisActiveMessageType, Dictionary(Of ComprisActiveErrorType, ComprisActiveErrorMessage))

	''' <summary>
	''' Fills six sod entries: DayAlreadyOpen, Generic, NoResponse, NoResult, Exception and
	''' TerminalFailure. Fills seven eod entries: the same minus DayAlreadyOpen, plus OrdersOpen and
	''' TerminalsOffline. Each Add throws on a key already present, so this must run only once per
	''' instance, which the Count check in GetMessage ensures.
	''' </summary>
	Private Sub LoadDefaultMessages()

		' sod
		defaultMessages.Add(ComprisActiveMessageType.sod, New Dictionary(Of ComprisActiveErrorType, ComprisActiveErrorMessage))
		' Each default message leaves both enum properties at zero with their Specified flags
		' False, and sets no document link. A returned default therefore does not carry the type
		' it was looked up under.
		defaultMessages(ComprisActiveMessageType.sod).Add(ComprisActiveErrorType.DayAlreadyOpen, New ComprisActiveErrorMessage)
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.DayAlreadyOpen).dialogTitle = "ObleTia - Error!"
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.DayAlreadyOpen).messageText =
				"Your Start of day failed because the day is already open."
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.DayAlreadyOpen).messageSuffix = ""

		defaultMessages(ComprisActiveMessageType.sod).Add(ComprisActiveErrorType.Generic, New ComprisActiveErrorMessage)
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.Generic).dialogTitle = "ObleTia - Error!"
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.Generic).messageText =
				"Your Start of Day has failed because of a generic failure from Compris."
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.Generic).messageSuffix = ""

		defaultMessages(ComprisActiveMessageType.sod).Add(ComprisActiveErrorType.NoResponse, New ComprisActiveErrorMessage)
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.NoResponse).dialogTitle = "ObleTia - Error!"
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.NoResponse).messageText =
				"Your Start of Day has failed because a failure response was received from Compris."
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.NoResponse).messageSuffix = ""

		defaultMessages(ComprisActiveMessageType.sod).Add(ComprisActiveErrorType.NoResult, New ComprisActiveErrorMessage)
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.NoResult).dialogTitle = "ObleTia - Error!"
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.NoResult).messageText =
				"Your Start of Day has failed because no result was received from Compris."
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.NoResult).messageSuffix = ""

		defaultMessages(ComprisActiveMessageType.sod).Add(ComprisActiveErrorType.Exception, New ComprisActiveErrorMessage)
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.Exception).dialogTitle = "ObleTia - Error!"
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.Exception).messageText =
				"Your Start of Day has failed because of an unhandled exception."
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.Exception).messageSuffix = ""

		defaultMessages(ComprisActiveMessageType.sod).Add(ComprisActiveErrorType.TerminalFailure, New ComprisActiveErrorMessage)
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.TerminalFailure).dialogTitle = "ObleTia - Error!"
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.TerminalFailure).messageText =
				"Your Start of Day has failed for terminals:"
		defaultMessages(ComprisActiveMessageType.sod)(ComprisActiveErrorType.TerminalFailure).messageSuffix = ""

		' eod
		defaultMessages.Add(ComprisActiveMessageType.eod, New Dictionary(Of ComprisActiveErrorType, ComprisActiveErrorMessage))
		' OrdersOpen is the only default with a non-empty suffix.
		defaultMessages(ComprisActiveMessageType.eod).Add(ComprisActiveErrorType.OrdersOpen, New ComprisActiveErrorMessage)
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.OrdersOpen).dialogTitle = "ObleTia - Error!"
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.OrdersOpen).messageText =
				"Your End of Day has failed because there are open orders on Compris."
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.OrdersOpen).messageSuffix =
				"Close any open orders and attempt the End of Day again."

		defaultMessages(ComprisActiveMessageType.eod).Add(ComprisActiveErrorType.TerminalsOffline, New ComprisActiveErrorMessage)
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.TerminalsOffline).dialogTitle = "ObleTia - Error!"
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.TerminalsOffline).messageText =
				"Your End of Day has failed because the following terminals are offline:"
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.TerminalsOffline).messageSuffix = ""

		defaultMessages(ComprisActiveMessageType.eod).Add(ComprisActiveErrorType.Generic, New ComprisActiveErrorMessage)
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.Generic).dialogTitle = "ObleTia - Error!"
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.Generic).messageText =
				"Your End of Day has failed because of a generic failure from Compris."
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.Generic).messageSuffix = ""

		defaultMessages(ComprisActiveMessageType.eod).Add(ComprisActiveErrorType.NoResponse, New ComprisActiveErrorMessage)
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.NoResponse).dialogTitle = "ObleTia - Error!"
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.NoResponse).messageText =
				"Your End of Day has failed because a failure response was received from Compris."
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.NoResponse).messageSuffix = ""

		defaultMessages(ComprisActiveMessageType.eod).Add(ComprisActiveErrorType.NoResult, New ComprisActiveErrorMessage)
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.NoResult).dialogTitle = "ObleTia - Error!"
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.NoResult).messageText =
				"Your End of Day has failed because no result was received from Compris."
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.NoResult).messageSuffix = ""

		defaultMessages(ComprisActiveMessageType.eod).Add(ComprisActiveErrorType.Exception, New ComprisActiveErrorMessage)
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.Exception).dialogTitle = "ObleTia - Error!"
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.Exception).messageText =
				"Your End of Day has failed because of an unhandled exception."
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.Exception).messageSuffix = ""

		defaultMessages(ComprisActiveMessageType.eod).Add(ComprisActiveErrorType.TerminalFailure, New ComprisActiveErrorMessage)
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.TerminalFailure).dialogTitle = "ObleTia - Error!"
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.TerminalFailure).messageText =
				"Your End of Day has failed for terminals:"
		defaultMessages(ComprisActiveMessageType.eod)(ComprisActiveErrorType.TerminalFailure).messageSuffix = ""

	End Sub

#End Region

	''' <summary>
	''' Searches the sorted list first and returns the matching loaded entry; on a miss or an
	''' exception it returns the built-in default for the same pair. Example: for eod and OrdersOpen
	''' the probe key is "eod-OrdersOpen". If the file has no such entry, BinarySearch returns a
	''' negative number and the eod OrdersOpen default is returned.
	''' </summary>
	Public Function GetMessage(ByVal messageType As ComprisActiveMessageType, ByVal errorType As ComprisActiveErrorType) As ComprisActiveErrorMessage

		Dim msgComparer As New messageComparer

		Try

			' ArrayList.BinarySearch calls the comparer with the list element first and the probe
			' second, which is the order messageComparer casts to. If two entries share a key,
			' which one is found is not defined.
			Dim result As Integer = Me.ComprisActiveErrorMessageCollection.BinarySearch(
					New messageSearch(messageType, errorType), msgComparer)
			If result >= 0 Then
				Return Me.ComprisActiveErrorMessageCollection(result)
			End If

		Catch ex As Exception
			' A cast failure in the comparer, for example from a list item that is not a
			' ComprisActiveErrorMessage, is logged here and the default is used.
			LogEvent(EventLogEntryType.Error, "Exception occurred retrieving Compris error message for [{0}] type [{1}]{2}{2}Exception:{3}",
					 messageType, errorType, vbCrLf, ex.ToString)

		End Try

		' No match found in the list use the default
		If defaultMessages Is Nothing OrElse defaultMessages.Count <= 0 Then
			' Runs only while the table is empty, so the defaults are built once per instance.
			LoadDefaultMessages()
		End If

		' Throws KeyNotFoundException for pairs without a default, such as sod with OrdersOpen or
		' eod with DayAlreadyOpen.
		Return defaultMessages(messageType)(errorType)

	End Function

	''' <summary>
	''' Summary of ComprisActiveMessages.GetEnumerator
	''' </summary>	
	''' <remarks></remarks>
	<DispId(-4)> _
	Public Function GetEnumerator() As System.Collections.IEnumerator
		' DispId -4 marks this as the enumerator COM clients use to walk the messages with For
		' Each.
		Return Me.ComprisActiveErrorMessageCollection.GetEnumerator
	End Function

	''' <summary>
	''' Summary of ComprisActiveMessages.Add
	''' </summary>
	''' <remarks></remarks>
	Public Function Add(ByVal obj As ComprisActiveErrorMessage) As ComprisActiveErrorMessage
		' Appends without re-sorting, so GetMessage may not find the new entry by binary search.
		Return Me.ComprisActiveErrorMessageCollection.Add(obj)
	End Function

	''' <summary>
	''' Summary of ComprisActiveMessages.Item
	''' </summary>
	''' <remarks></remarks>
	<XmlIgnore()> _
	Default Public ReadOnly Property Item(ByVal index As Integer) As ComprisActiveErrorMessage
		Get
			Return Me.ComprisActiveErrorMessageCollection.Item(index)
		End Get
	End Property

	''' <summary>
	''' Summary of ComprisActiveMessages.Count
	''' </summary>
	''' <remarks></remarks>
	<XmlIgnore()> _
	Public ReadOnly Property Count() As Integer
		Get
			Return Me.ComprisActiveErrorMessageCollection.Count
		End Get
	End Property

	''' <summary>
	''' Summary of ComprisActiveMessages.Clear
	''' </summary>
	''' <remarks></remarks>
	Public Sub Clear()
		' After clearing, each GetMessage call falls back to the defaults.
		Me.ComprisActiveErrorMessageCollection.Clear()
	End Sub

	''' <summary>
	''' Summary of ComprisActiveMessages.Remove
	''' </summary>
	''' <remarks></remarks>
	Public Function Remove(ByVal index As Integer) As ComprisActiveErrorMessage
		' Reads the item, sets it as the return value, then removes it by reference. The message
		' class does not override Equals, so if the same object also sits at a lower index, that
		' earlier occurrence is the one removed.
		Dim deleted As ComprisActiveErrorMessage = Me.ComprisActiveErrorMessageCollection.Item(index)
		Remove = deleted
		Me.ComprisActiveErrorMessageCollection.Remove(deleted)
	End Function

	''' <summary>
	''' Summary of ComprisActiveMessages.Remove
	''' </summary>
	''' <remarks></remarks>
	Public Sub Remove(ByVal obj As Object)
		' CType throws InvalidCastException for an object of another type.
		Me.ComprisActiveErrorMessageCollection.Remove(CType(obj, ComprisActiveErrorMessage))
	End Sub

	''' <summary>
	''' Summary of ComprisActiveMessages.ComprisActiveErrorMessageCollection
	''' </summary>
	''' <remarks></remarks>
	<XmlIgnore()> _
	Public Property ComprisActiveErrorMessageCollection() As ComprisActiveErrorMessageCollection
		Get
			' Created on demand, so Sort, BinarySearch and Count never see Nothing, even when the
			' XML had no message elements or the setter was given Nothing.
			If __ComprisActiveErrorMessageCollection Is Nothing Then
				__ComprisActiveErrorMessageCollection = New ComprisActiveErrorMessageCollection
			End If
			Return __ComprisActiveErrorMessageCollection
		End Get
		Set(ByVal value As ComprisActiveErrorMessageCollection)
			__ComprisActiveErrorMessageCollection = value
		End Set
	End Property

	''' <summary>
	''' XmlSerializer fills this field directly, one item per ComprisActiveErrorMessage child
	''' element with no wrapping element. The property above is XmlIgnore so the list is not written
	''' twice.
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	<XmlElementAttribute(Type:=GetType(ComprisActiveErrorMessage), ElementName:="ComprisActiveErrorMessage", IsNullable:=False)> _
	Public __ComprisActiveErrorMessageCollection As ComprisActiveErrorMessageCollection

	''' <summary>
	''' ObleTia.POS.Compris.ComprisActiveMessages.New
	''' </summary>
	''' <remarks></remarks>
	Public Sub New()
		' XmlSerializer in LoadMessages requires this public parameterless constructor.
		MyBase.New()
	End Sub

	''' <summary>
	''' Compares a list element, the first argument, with a messageSearch probe, the second, by
	''' their key strings. This matches the order BinarySearch uses; swapping them would fail the
	''' casts.
	''' </summary>
	Private Class messageComparer
		Implements IComparer

		Public Function Compare(ByVal match As Object, ByVal searchCriteria As Object) As Integer _
			Implements System.Collections.IComparer.Compare

			Return StrComp(ComprisActiveMessages.messageSearch.CreateCompareString(
						   CType(match, ComprisActiveErrorMessage).ComprisActiveMessageType,
						   CType(match, ComprisActiveErrorMessage).ComprisActiveErrorType),
						   CType(searchCriteria, messageSearch).CompareString)

		End Function

	End Class

	''' <summary>
	''' Orders two list elements by the same key string the search uses, so the sorted order is the
	''' one BinarySearch expects. Keys sort by enum name, not value: sod-DayAlreadyOpen (5) comes
	''' before sod-Exception (1) and sod-Generic (0), and every eod key comes before every sod key.
	''' </summary>
	Private Class messageSorter
		Implements IComparer

		Public Function Compare(ByVal x1 As Object, ByVal x2 As Object) As Integer Implements IComparer.Compare

			Return StrComp(ComprisActiveMessages.messageSearch.CreateCompareString(
						   CType(x1, ComprisActiveErrorMessage).ComprisActiveMessageType,
						   CType(x1, ComprisActiveErrorMessage).ComprisActiveErrorType),
						   ComprisActiveMessages.messageSearch.CreateCompareString(
						   CType(x2, ComprisActiveErrorMessage).ComprisActiveMessageType,
						   CType(x2, ComprisActiveErrorMessage).ComprisActiveErrorType))

		End Function

	End Class

	''' <summary>
	''' Probe object for BinarySearch that carries only the two enums, so a search needs no
	''' ComprisActiveErrorMessage instance.
	''' </summary>
	Private Class messageSearch

		Private _messageType As ComprisActiveMessageType
		Private _errorType As ComprisActiveErrorType

		Public ReadOnly Property CompareString() As Object
			Get
				Return CreateCompareString(_messageType, _errorType)
			End Get
		End Property

		Public Sub New(ByVal messageType As ComprisActiveMessageType, ByVal errorType As ComprisActiveErrorType)
			_messageType = messageType
			_errorType = errorType
		End Sub

		''' <summary>
		''' Builds the key as type name, hyphen, error name; for example, sod and TerminalFailure
		''' give "sod-TerminalFailure". A value with no enum name yields its number, such as
		''' "sod-9".
		''' </summary>
		Public Shared Function CreateCompareString(ByVal messageType As ComprisActiveMessageType,
												   ByVal errorType As ComprisActiveErrorType) As String

			Return messageType.ToString & "-" & errorType.ToString

		End Function

	End Class

End Class
