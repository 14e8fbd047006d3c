' Carries one response to a session command, including the raw Response XML text and a Status
' byte, built from explicit values, the current reader row, or a dictionary. GetErrorMessage
' parses the Response text into a readable error line. Serialise and Deserialise turn the whole
' object into bytes and back with XML serialisation. Each setter clears the cached Items
' dictionary so Items is rebuilt from the fields on its next read; these setters raise no change
' event.
Option Strict On
Imports System.Xml.Serialization
Imports Brinofen.Common.Serialization
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities
Imports System.IO
Imports System.Xml

<Serializable()>
Public Class SessionCommandResponse
	Inherits MxBusinessObject

	''' <summary>
	''' The type path is evaluated from the document root, while the message and return-code paths
	''' are relative to the matched Error node.
	''' </summary>
	Private Const _xmlTypeXPath As String = "Command/Type"
	Private Const _xmlErrorXPath As String = "Command/Parameters/Errors/Error"
	Private Const _xmlErrorMessageXPath As String = "Message"
	Private Const _xmlErrorReturnCodeXPath As String = "ReturnCode"

	Private _items As Dictionary(Of String, Object)

	''' <summary>
	''' Status is stored as a plain Byte, so callers convert between it and these values; 0, the
	''' value of an unset byte, reads as Executing.
	''' </summary>
	Public Enum ResponseStatus As Byte
		Executing = 0
		Success = 1
		[Error] = 2
		Retry = 3
		CompletedSuccess = 4
		CompletedError = 5
		ErrorContinue = 6
		Unknown = 7
	End Enum

	''' <summary>
	''' Returns String.Empty when Response is empty, has no Error node, or has no text in its
	''' Message. Otherwise it returns the message, with the command type before it and the return
	''' code after it when a return code is present. A parse failure is logged and also gives
	''' String.Empty, so callers cannot tell a failed parse from no error.
	''' </summary>
	Public Function GetErrorMessage() As String
		If String.IsNullOrEmpty(Me.Response) Then
			Return String.Empty
		End If

		Try
			' Use a normal XmlDocument.
			Dim xmlDoc As New XmlDocument
			' With no resolver, the document does not fetch external DTDs or entities referenced
			' in the Response text.
			xmlDoc.XmlResolver = Nothing

			' Load the XML document.
			xmlDoc.LoadXml(Response)

			' Select a few nodes for error messsage.
			Dim errorNode As XmlNode = xmlDoc.SelectSingleNode(_xmlErrorXPath)
			' SelectSingleNode takes the first matching Error, so only the first of several errors
			' is reported.
			If errorNode Is Nothing Then
				Return String.Empty
			End If

			Dim messageNode As XmlNode = errorNode.SelectSingleNode(_xmlErrorMessageXPath)
			Dim returnCodeNode As XmlNode = errorNode.SelectSingleNode(_xmlErrorReturnCodeXPath)

			Dim errorMessage As String = String.Empty

			' Get the error messsage
			If messageNode Is Nothing OrElse Not messageNode.HasChildNodes Then
				Return String.Empty
			Else

				' Value of the first child node, which for a text node is its text.
				errorMessage = messageNode.ChildNodes(0).Value

				' Return error message if no error code.
				If returnCodeNode Is Nothing OrElse Not returnCodeNode.HasChildNodes Then
					Return errorMessage
				End If


				' The command type is looked up only once a return code is present; without a
				' return code the message is returned bare.
				Dim typeNode As XmlNode = xmlDoc.SelectSingleNode(_xmlTypeXPath)
				Dim typeErrorMsg As String = String.Empty
				If typeNode IsNot Nothing AndAlso typeNode.HasChildNodes Then
					typeErrorMsg = String.Format("{0} failed{1}{1}", typeNode.ChildNodes(0).Value, vbCrLf)
				End If

				' Example: Type "Sync", Message "Timeout" and ReturnCode "5" give "Sync failed",
				' two line breaks, "Timeout.", two line breaks, then "Return Code:(5)". With no
				' Type text the result starts with "Timeout.".
				Return String.Format("{0}{1}.{3}{3}Return Code:({2})", typeErrorMsg, errorMessage, returnCodeNode.ChildNodes(0).Value, vbCrLf)
			End If
		Catch ex As Exception
			' Any exception, such as malformed XML, is logged here, and the method then falls
			' through to return String.Empty.
			MxLogger.LogError(MxLogger.LogCategory.Application, MxLogger.EventId.System, 0, "SessionCommandResponse: GetErrorMessage", Nothing, String.Format("Exception occurred attempting to parse error message. Exception: {0}", ex.ToString()))
		End Try

		' Return string.empty if unable to get the error message.
		Return String.Empty
	End Function

	Public Function Serialise() As Byte()
		' Items carries XmlIgnore, so the cached dictionary is left out of the XML produced here.
		Return SerializationHelper.XmlSerialise(Of SessionCommandResponse)(Me).ToArray()
	End Function

	''' <summary>
	''' The bytes are passed to DecompressByteArray with CompressionFormat.None, and a new
	''' XmlSerializer for this type reads the resulting stream.
	''' </summary>
	Public Shared Function Deserialise(compressedData As Byte()) As SessionCommandResponse
		Dim response As SessionCommandResponse = Nothing

		Using ms As MemoryStream = DecompressByteArray(compressedData, CompressionFormat.None)

			Dim s As New XmlSerializer(GetType(SessionCommandResponse))
			' XmlSerializer reads from the stream's current position, so rewinding makes sure the
			' whole content is read.
			ms.Position = 0

			response = DirectCast(s.Deserialize(ms), SessionCommandResponse)
		End Using

		Return response

	End Function

	<DebuggerBrowsable(DebuggerBrowsableState.Never)>
	Private _sessionCommandResponseID As Nullable(Of Integer)
	''' <summary>
	''' Nullable, unlike the other IDs, so Empty and the reader's fallback leave it with no value
	''' rather than a MinValue marker.
	''' </summary>
	Public Overridable Property SessionCommandResponseID() As Nullable(Of Integer)
		Get
			Return _sessionCommandResponseID
		End Get
		Set(ByVal value As Nullable(Of Integer))
			_sessionCommandResponseID = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)>
	Private _sessionCommandID As Integer
	Public Overridable Property SessionCommandID() As Integer
		Get
			Return _sessionCommandID
		End Get
		Set(ByVal value As Integer)
			_sessionCommandID = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)>
	Private _entityID As Long
	Public Overridable Property EntityID() As Long
		Get
			Return _entityID
		End Get
		Set(ByVal value As Long)
			_entityID = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)>
	Private _machineID As String
	Public Overridable Property MachineID() As String
		Get
			Return _machineID
		End Get
		Set(ByVal value As String)
			_machineID = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)>
	Private _responseID As Integer
	Public Overridable Property ResponseID() As Integer
		Get
			Return _responseID
		End Get
		Set(ByVal value As Integer)
			_responseID = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)>
	Private _responseDate As DateTime
	Public Overridable Property ResponseDate() As DateTime
		Get
			Return _responseDate
		End Get
		Set(ByVal value As DateTime)
			_responseDate = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)>
	Private _response As String
	Public Overridable Property Response() As String
		Get
			Return _response
		End Get
		Set(ByVal value As String)
			_response = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)>
	Private _status As Byte
	''' <summary>
	''' Plain Byte holding a ResponseStatus value.
	''' </summary>
	Public Overridable Property Status() As Byte
		Get
			Return _status
		End Get
		Set(ByVal value As Byte)
			_status = value
			_items = Nothing
		End Set
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)>
	Private _dateAdded As DateTime
	Public Overridable Property DateAdded() As DateTime
		Get
			Return _dateAdded
		End Get
		Set(ByVal value As DateTime)
			_dateAdded = value
			_items = Nothing
		End Set
	End Property

	Public Sub New()
	End Sub

	Public Sub New(ByVal sessionCommandResponseID_ As Nullable(Of Integer), ByVal sessionCommandID_ As Integer, ByVal entityID_ As Long, ByVal machineID_ As String, ByVal responseID_ As Integer, ByVal responseDate_ As DateTime, ByVal response_ As String, ByVal status_ As Byte, ByVal dateAdded_ As DateTime)
		MyBase.New()
		_sessionCommandResponseID = sessionCommandResponseID_
		_sessionCommandID = sessionCommandID_
		_entityID = entityID_
		_machineID = machineID_
		_responseID = responseID_
		_responseDate = responseDate_
		_response = response_
		_status = status_
		_dateAdded = dateAdded_
	End Sub

	''' <summary>
	''' A response to a session command; EntityID and MachineID stay unset and DateAdded is now.
	''' </summary>
	Public Sub New(ByVal sessionCommandResponseID_ As Nullable(Of Integer), ByVal sessionCommandID_ As Integer, ByVal responseID_ As Integer, ByVal response_ As String, ByVal status_ As Byte, ByVal responseDate_ As DateTime)
		' The argument order differs from the full constructor: responseDate comes last here.
		' EntityID becomes 0 rather than Long.MinValue, and DateTime.Now is local time.
		Me.New(sessionCommandResponseID_, sessionCommandID_, 0, Nothing, responseID_, responseDate_, response_, status_, DateTime.Now)
	End Sub

	''' <summary>
	''' Reads only the current row and never calls Read; by default the reader is closed afterwards.
	''' String fallbacks are Nothing here but String.Empty in the dictionary constructor.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
		MyBase.New()
		_sessionCommandResponseID = MxDataUtility.TryGetValueFromReader(Of Nullable(Of Integer))(reader, "SessionCommandResponseID", Nothing)
		_sessionCommandID = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "SessionCommandID", Integer.MinValue)
		_entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
		_machineID = MxDataUtility.TryGetValueFromReader(Of String)(reader, "MachineID", Nothing)
		_responseID = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "ResponseID", Integer.MinValue)
		_responseDate = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "ResponseDate", MxConstants.DATETIME_NULL)
		_response = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Response", Nothing)
		' Nothing as a Byte fallback is 0, which is ResponseStatus.Executing.
		_status = MxDataUtility.TryGetValueFromReader(Of Byte)(reader, "Status", Nothing)
		_dateAdded = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "DateAdded", MxConstants.DATETIME_NULL)

		If closeAfterRead Then
			reader.Close()
		End If
	End Sub

	Public Sub New(ByVal dictionary As IDictionary)
		MyBase.New()
		_sessionCommandResponseID = MxDataUtility.TryGetValueFromDictionary(Of Nullable(Of Integer))(dictionary, "SessionCommandResponseID", Nothing)
		_sessionCommandID = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "SessionCommandID", Integer.MinValue)
		_entityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
		_machineID = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "MachineID", String.Empty)
		_responseID = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "ResponseID", Integer.MinValue)
		_responseDate = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "ResponseDate", MxConstants.DATETIME_NULL)
		_response = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Response", String.Empty)
		_status = MxDataUtility.TryGetValueFromDictionary(Of Byte)(dictionary, "Status", Nothing)
		_dateAdded = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "DateAdded", MxConstants.DATETIME_NULL)
	End Sub

	<XmlIgnore()>
	Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
		Get
			' Rebuilt only after a setter clears the cache. Boxing a Nullable that has no value
			' gives Nothing, so Items("SessionCommandResponseID") is Nothing when no ID is set.
			If _items Is Nothing Then
				_items = New Dictionary(Of String, Object)
				_items.Add("SessionCommandResponseID", _sessionCommandResponseID)
				_items.Add("SessionCommandID", _sessionCommandID)
				_items.Add("EntityID", _entityID)
				_items.Add("MachineID", _machineID)
				_items.Add("ResponseID", _responseID)
				_items.Add("ResponseDate", _responseDate)
				_items.Add("Response", _response)
				_items.Add("Status", _status)
				_items.Add("DateAdded", _dateAdded)
			End If
			Return _items
		End Get
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)>
	Private Shared _empty As SessionCommandResponse
	''' <summary>
	''' Created once and shared by all callers. It is filled through the setters, so its Status is 0
	''' (Executing) and its ID has no value.
	''' </summary>
	Public Shared ReadOnly Property Empty() As SessionCommandResponse
		Get
			If _empty Is Nothing Then
				_empty = New SessionCommandResponse
				With _empty
					.SessionCommandResponseID = Nothing
					.SessionCommandID = Integer.MinValue
					.EntityID = Long.MinValue
					.MachineID = String.Empty
					.ResponseID = Integer.MinValue
					.ResponseDate = MxConstants.DATETIME_NULL
					.Response = String.Empty
					.Status = Nothing
					.DateAdded = MxConstants.DATETIME_NULL
				End With
			End If
			Return _empty
		End Get
	End Property

	Public Shared Function PropertyInformation() As PropertyInfoCollection
		Dim pic As New PropertyInfoCollection
		Dim t As System.Type = GetType(SessionCommandResponse)
		pic.Add(t.GetProperty("SessionCommandResponseID"))
		pic.Add(t.GetProperty("SessionCommandID"))
		pic.Add(t.GetProperty("EntityID"))
		pic.Add(t.GetProperty("MachineID"))
		pic.Add(t.GetProperty("ResponseID"))
		pic.Add(t.GetProperty("ResponseDate"))
		pic.Add(t.GetProperty("Response"))
		pic.Add(t.GetProperty("Status"))
		pic.Add(t.GetProperty("DateAdded"))
		Return pic
	End Function

	''' <summary>
	''' Same list as PropertyInformation, rebuilt on each call.
	''' </summary>
	Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
		Return PropertyInformation()
	End Function

End Class
