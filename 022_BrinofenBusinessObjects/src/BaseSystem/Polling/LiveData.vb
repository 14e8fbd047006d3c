' Holds one live sync record (IDs, type, sync token, creation time and a command response) and
' moves it between forms. It can be built from a data reader row, a dictionary or explicit values,
' and exposed again as a cached key/value dictionary, as a property list for reflection-driven
' readers, and as XML bytes. Every property setter drops the cached dictionary, so the dictionary
' is rebuilt from the current fields on its next read. LiveDataList loads many records from one
' reader and re-exposes them as a base-type list or as a data reader.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Configuration
Imports System.Data
Imports System.Data.Common
Imports System.IO
Imports System.Xml.Serialization
Imports Brinofen.Common.Serialization
Imports RENVATEC.Utilities

Namespace BaseSystem.Polling
    ''' <summary> Live Sync Object
    ''' </summary>
    <Serializable()> _
    Public Class LiveData
        Inherits MxBusinessObject

        Public Enum LiveDataType
            SessionCommandResponse
        End Enum
#Region "Implementation of Seriaisation Between VB6 and .NET"

        ''' <summary>
        ''' Serialises the object into binary data.
        ''' </summary>
        ''' <returns>Array of bytes</returns>
        Public Function Serialise() As Byte()
            ' Items carries XmlIgnore, so the cached dictionary is kept out of XML serialisation
            ' and only the data properties are written.
            Return SerializationHelper.XmlSerialise(Me).ToArray()
        End Function

        ''' <summary>
        ''' Deserialises the object from compressed binary data.
        ''' </summary>
        ''' <param name="compressedData">The compressed bytes containing the serialised object</param>
        ''' <returns>The deserialised object</returns>
        Public Shared Function Deserialise(ByVal compressedData As Byte()) As LiveData
            Dim mnuList As LiveData = Nothing

            ' Input must be GZip-compressed XML of a LiveData; the decompressed stream is disposed
            ' when the Using block ends, after the object has been read out of it.
            Using memoryStream As MemoryStream = DecompressByteArray(compressedData, CompressionFormat.GZip)
                Dim mnuListSerializer As _
                            New XmlSerializer(GetType(LiveData))
                ' Rewinds before reading, because the decompressed stream may be left positioned
                ' at its end, and deserialising from there would fail to find the XML.
                memoryStream.Position = 0
                mnuList = CType( _
                    mnuListSerializer.Deserialize( _
                        memoryStream), LiveData)
            End Using

            Return mnuList

        End Function

#End Region

#Region " Class Members"

        ''' <summary>
        ''' Backing fields; assigning them directly, as the constructors do, skips the cache reset
        ''' that the property setters perform.
        ''' </summary>
        Private _liveSyncID As Int32
        Private _entityID As Int64
        Private _type As String
        Private _headerID As Int32
        Private _syncToken As String
        Private _created As DateTime
        Private _commandResponse As SessionCommandResponse
#End Region

#Region " Class Properties"
        ''' <summary>
        ''' Each setter clears _items so the cached dictionary never returns a value from before the
        ''' change; e.g. setting LiveSyncID to 5 after Items was read makes the next Items call
        ''' rebuild with 5.
        ''' </summary>
        Public Overridable Property LiveSyncID() As Int32
            Get
                Return _liveSyncID
            End Get
            Set(ByVal value As Int32)
                _liveSyncID = value
                _items = Nothing
            End Set
        End Property
        Public Overridable Property EntityID() As Int64
            Get
                Return _entityID
            End Get
            Set(ByVal value As Int64)
                _entityID = value
                _items = Nothing
            End Set
        End Property
        Public Overridable Property Type() As String
            Get
                Return _type
            End Get
            Set(ByVal value As String)
                _type = value
                _items = Nothing
            End Set
        End Property
        Public Overridable Property HeaderID() As Int32
            Get
                Return _headerID
            End Get
            Set(ByVal value As Int32)
                _headerID = value
                _items = Nothing
            End Set
        End Property
        Public Overridable Property SyncToken() As String
            Get
                Return _syncToken
            End Get
            Set(ByVal value As String)
                _syncToken = value
                _items = Nothing
            End Set
        End Property

        Public Overridable Property Created() As DateTime
            Get
                Return _created
            End Get
            Set(ByVal value As DateTime)
                _created = value
                _items = Nothing
            End Set
        End Property
        Public Overridable Property CommandResponse() As SessionCommandResponse
            Get
                Return _commandResponse
            End Get
            Set(ByVal value As SessionCommandResponse)
                _commandResponse = value
                _items = Nothing
            End Set
        End Property
#End Region

#Region " Class Constructors "

        ''' <summary>
        ''' Default constructor
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Overload accepting all attributes.
        ''' </summary>
        Public Sub New(ByVal liveSyncID As Int32, ByVal entityID As Int64, ByVal type As String, _
                       ByVal headerID As Int32, ByVal syncToken As String, ByVal created As DateTime, ByVal commandResponse As SessionCommandResponse)
            ' Writes fields directly; _items is still Nothing on a new object, so no cache reset
            ' is needed here.
            _liveSyncID = liveSyncID
            _entityID = entityID
            _type = type
            _headerID = headerID
            _syncToken = syncToken
            _created = created
            _commandResponse = commandResponse
        End Sub

        ''' <summary>
        ''' Overload accepting a data reader.
        ''' </summary>
        Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
            ' Reads only the reader's current row and never calls Read, so the caller must already
            ' have advanced to a row; the third argument is the fallback used when no value can be
            ' taken, such as Int32.MinValue for LiveSyncID.
            _liveSyncID = MxDataUtility.TryGetValueFromReader(reader, "LiveSyncID", Int32.MinValue)
            _entityID = MxDataUtility.TryGetValueFromReader(reader, "EntityID", Int64.MinValue)
            ' String columns fall back to Nothing here, whereas the dictionary constructor and
            ' Empty use String.Empty, so a missing Type reads as Nothing from a reader but as an
            ' empty string from a dictionary.
            _type = MxDataUtility.TryGetValueFromReader(reader, "Type", CStr(Nothing))
            _headerID = MxDataUtility.TryGetValueFromReader(reader, "HeaderID", Int32.MinValue)
            _syncToken = MxDataUtility.TryGetValueFromReader(reader, "SyncToken", CStr(Nothing))
            _created = MxDataUtility.TryGetValueFromReader(reader, "Created", MxConstants.DATETIME_NULL)
            _commandResponse = MxDataUtility.TryGetValueFromReader(reader, "CommandResponse", CType(Nothing, SessionCommandResponse))

            ' LiveDataList passes False here so the same reader can keep moving to later rows.
            If closeAfterRead Then
                reader.Close()
            End If
        End Sub

        ''' <summary>
        ''' Overload accepting a dictionary.
        ''' </summary>
        Public Sub New(ByVal dictionary As IDictionary)
            _liveSyncID = MxDataUtility.TryGetValueFromDictionary(dictionary, "LiveSyncID", Int32.MinValue)
            _entityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityID", Int64.MinValue)
            _type = MxDataUtility.TryGetValueFromDictionary(dictionary, "Type", String.Empty)
            _headerID = MxDataUtility.TryGetValueFromDictionary(dictionary, "HeaderID", Int32.MinValue)
            _syncToken = MxDataUtility.TryGetValueFromDictionary(dictionary, "SyncToken", String.Empty)
            _created = MxDataUtility.TryGetValueFromDictionary(dictionary, "Created", MxConstants.DATETIME_NULL)
            _commandResponse = MxDataUtility.TryGetValueFromDictionary(dictionary, "CommandResponse", CType(Nothing, SessionCommandResponse))
        End Sub


#End Region

#Region " Interface Methods "
        ''' <summary>
        ''' Lazily built snapshot of the fields; Nothing means it must be rebuilt on next access,
        ''' which each of the seven setters forces.
        ''' </summary>
        Private _items As Dictionary(Of String, Object)
        ''' <summary>
        ''' Object items as a dictionary.
        ''' </summary>
        <XmlIgnore()> _
        Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
            Get
                ' Builds the dictionary once and reuses it until a setter clears it; its keys are
                ' the same property names that PropertyInformation looks up.
                If _items Is Nothing Then
                    _items = New Dictionary(Of String, Object)
                    _items.Add("LiveSyncID", _liveSyncID)
                    _items.Add("EntityID", _entityID)
                    _items.Add("Type", _type)
                    _items.Add("HeaderID", _headerID)
                    _items.Add("SyncToken", _syncToken)
                    _items.Add("Created", _created)
                    _items.Add("CommandResponse", _commandResponse)
                End If

                Return _items
            End Get
        End Property

        ''' <summary>
        ''' Returns an empty version of the object (with defaults).
        ''' </summary>
        Private Shared _empty As LiveData
        ''' <summary>
        ''' Returns one shared instance created on first use; it is mutable, so a caller that
        ''' changes a property on it changes it for every later caller.
        ''' </summary>
        Public Shared ReadOnly Property [Empty]() As LiveData
            Get
                If _empty Is Nothing Then
                    _empty = New LiveData
                    With _empty
                        ' Uses the same sentinels as the constructors: MinValue for the numeric
                        ' IDs, DATETIME_NULL for Created and Nothing for CommandResponse, with
                        ' String.Empty for the two strings.
                        .LiveSyncID = Int32.MinValue
                        .EntityID = Int64.MinValue
                        .Type = String.Empty
                        .HeaderID = Int32.MinValue
                        .SyncToken = String.Empty
                        .Created = MxConstants.DATETIME_NULL
                        .CommandResponse = CType(Nothing, SessionCommandResponse)
                    End With
                End If

                Return _empty
            End Get
        End Property

        ''' <summary>
        ''' Returns the property informaton for the object.
        ''' </summary>
        Public Shared Function PropertyInformation() As PropertyInfoCollection
            Dim coll As New PropertyInfoCollection
            ' Properties are looked up by name, so renaming a property without updating these
            ' strings makes GetProperty return Nothing for it.
            Dim objType As System.Type = GetType(LiveData)

            coll.Add(objType.GetProperty("LiveSyncID"))
            coll.Add(objType.GetProperty("EntityID"))
            coll.Add(objType.GetProperty("Type"))
            coll.Add(objType.GetProperty("HeaderID"))
            coll.Add(objType.GetProperty("SyncToken"))
            coll.Add(objType.GetProperty("Created"))
            coll.Add(objType.GetProperty("CommandResponse"))

            Return coll
        End Function

        Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
            ' Reader columns are exactly the seven properties listed by PropertyInformation.
            Return PropertyInformation()
        End Function

#End Region

    End Class

	''' <summary>
	''' List of LiveData objects.
	''' </summary>
	<Serializable()> _
	Public Class LiveDataList
		Inherits List(Of LiveData)

#Region " Class Constructors "

		''' <summary>
		''' Default constructor
		''' </summary>
		Public Sub New()
			MyBase.New()
		End Sub
		
		''' <summary>
		''' Overload accepting a data reader.
		''' </summary>
		Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)

			' Each LiveData reads the row just advanced to; an empty result set gives an empty
			' list.
			While (reader.Read)
				Me.Add(New LiveData(reader, False))
			End While

			' Closes only when the reader is still open and the caller asked for it; with
			' closeAfterRead False the caller keeps ownership of the reader.
			If Not reader.IsClosed Then
				If closeAfterRead Then
					reader.Close()
				 End If
			End If
		End Sub

#End Region

        Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
            ' Copies references into a new list typed by the base class; the items are shared with
            ' this list, but adding to or removing from the result does not change it.
            Return New List(Of MxBusinessObject)(Me.ToArray)
        End Function

		Public Function CreateReader() As MxBusinessObjectDataReader(Of LiveData)
			' Exposes the list's items through the reader wrapper, using LiveData's property list
			' for its columns.
			Return New MxBusinessObjectDataReader(Of LiveData)(Me, LiveData.ReaderPropertyInformation())
		End Function

	End Class

End Namespace
