' Holds one session command record (ID, command type and text, status, multi-command flag and date
' added) and maps it to and from readers, dictionaries and a name-keyed Items dictionary. Each
' setter clears the cached Items so it is rebuilt on next access. PropertyInformation lists the
' six properties by reflection in a fixed order. ReaderPropertyInformation returns the same set,
' and SessionCommandList hands it to MxBusinessObjectDataReader to expose a list of commands as a
' data reader. Absent values become sentinels such as Integer.MinValue and
' MxConstants.DATETIME_NULL.
Imports System.Collections.Generic
Imports RENVATEC.Utilities
Imports System.Xml.Serialization
Imports System.Data
Imports System.Data.SqlClient
Imports Brinofen.Configuration
Imports Brinofen.BusinessObjects.Interface
Imports System.Diagnostics

''' -----------------------------------------------------------------------------
'''<summary>
''' Contains properties to identify and contain a SessionCommand Item
''' </summary>
''' -----------------------------------------------------------------------------
<Serializable()> _
Partial Public Class SessionCommand
Inherits MxBusinessObject

#Region " Member Variables & Public Properties "

''' <summary>
''' Fields are hidden from the debugger, so inspecting an instance shows only the public properties.
''' </summary>
<DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
Private _sessionCommandID As Integer
<DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
Private _commandType As String
<DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
Private _commandText As String
<DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
Private _status As Integer
<DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
Private _multiCommand As Byte = 0
<DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
Private _dateAdded As DateTime

Public Overridable Property SessionCommandID() As Integer
    Get
        Return _sessionCommandID
    End Get
    Set(ByVal value As Integer)
        _sessionCommandID = value
        ' Clearing the cache keeps Items consistent with the fields, and every setter in this
        ' class does the same.
        _items = Nothing
    End Set
End Property

Public Overridable Property CommandType() As String
    Get
        Return _commandType
    End Get
    Set(ByVal value As String)
        _commandType = value
        _items = Nothing
    End Set
End Property

Public Overridable Property CommandText() As String
    Get
        Return _commandText
    End Get
    Set(ByVal value As String)
        _commandText = value
        _items = Nothing
    End Set
End Property

Public Overridable Property Status() As Integer
    Get
        Return _status
    End Get
    Set(ByVal value As Integer)
        _status = value
        _items = Nothing
    End Set
End Property

Public Overridable Property MultiCommand() As Byte
    Get
        Return _multiCommand
    End Get
    Set(ByVal value As Byte)
        _multiCommand = value
        _items = Nothing
    End Set
End Property

Public Overridable Property DateAdded() As DateTime
    Get
        Return _dateAdded
    End Get
    Set(ByVal value As DateTime)
        _dateAdded = value
        _items = Nothing
    End Set
End Property
#End Region

#Region " Constructors "
Public Sub New()
    MyBase.New()
End Sub

Public Sub New(ByVal sessionCommandID As Integer, ByVal commandType As String, ByVal commandText As String, ByVal status As Integer, ByVal multiCommand As Byte, ByVal dateAdded As DateTime)
    MyBase.New()
    With Me
        ._sessionCommandID = sessionCommandID
        ._commandType = commandType
        ._commandText = commandText
        ._status = status
        ._multiCommand = multiCommand
        ._dateAdded = dateAdded
    End With
End Sub

''' <summary>
''' Reads the reader's current row without advancing it. The reader is closed afterwards unless
''' closeAfterRead is False, which SessionCommandList passes so it can move on to the next row.
''' </summary>
Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
    MyBase.New()
    With Me
        ._sessionCommandID = MxDataUtility.TryGetValueFromReader(of Integer)(reader, "SessionCommandID", Integer.MinValue)
        ._commandType = MxDataUtility.TryGetValueFromReader(of String)(reader, "CommandType", Nothing)
        ._commandText = MxDataUtility.TryGetValueFromReader(of String)(reader, "CommandText", Nothing)
        ._status = MxDataUtility.TryGetValueFromReader(of Integer)(reader, "Status", Integer.MinValue)
        ._multiCommand = MxDataUtility.TryGetValueFromReader(of Byte)(reader, "MultiCommand", 0)
        ' When no DateAdded value is obtained, the field falls back to MxConstants.DATETIME_NULL,
        ' the same sentinel Empty uses.
        ._dateAdded = MxDataUtility.TryGetValueFromReader(of DateTime)(reader, "DateAdded", MxConstants.DATETIME_NULL)
    End With
    If closeAfterRead Then
        reader.Close()
    End If
End Sub

Public Sub New(ByVal dictionary As IDictionary)
    MyBase.New()
    With Me
        ._sessionCommandID = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "SessionCommandID", Integer.MinValue)
        ' Absent strings become String.Empty here but Nothing in the reader constructor, so
        ' callers that test for a missing value must allow for both.
        ._commandType = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "CommandType", String.Empty)
        ._commandText = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "CommandText", String.Empty)
        ._status = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "Status", Integer.MinValue)
        ._multiCommand = MxDataUtility.TryGetValueFromDictionary(Of Byte)(dictionary, "MultiCommand", 0)
        ._dateAdded = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "DateAdded", MxConstants.DATETIME_NULL)
    End With
End Sub
#End Region

#Region " Shared Methods "
<XmlIgnore()> _
Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
    Get
        ' Built once on first access, keyed by the same names the constructors read, and reused
        ' until a setter clears it.
        If _items Is Nothing Then
            _items = New Dictionary(Of String, Object)
            _items.Add("SessionCommandID", _sessionCommandID)
            _items.Add("CommandType", _commandType)
            _items.Add("CommandText", _commandText)
            _items.Add("Status", _status)
            _items.Add("MultiCommand", _multiCommand)
            _items.Add("DateAdded", _dateAdded)
        End If
        Return _items
    End Get
End Property


#End Region

#Region " Shared Members "
<DebuggerBrowsableAttribute(DebuggerBrowsableState.Never)> _
Private Shared _empty As SessionCommand
Public Shared ReadOnly Property Empty() As SessionCommand
    Get
        ' One shared instance is built on first use and returned to every later caller, so
        ' changing its properties changes it for all of them.
        If (_empty Is Nothing) Then
            _empty = New SessionCommand()
            With _empty
                .SessionCommandID = Integer.MinValue
                .CommandType = String.Empty
                .CommandText = String.Empty
                .Status = Integer.MinValue
                .MultiCommand = 0
                .DateAdded = MxConstants.DATETIME_NULL
            End With
        End If
        Return _empty
    End Get
End Property

''' <summary>
''' A new collection is built on each call. GetProperty looks up each property by its exact name, so
''' renaming a property without updating its string here adds Nothing to the collection. The order
''' of the Add calls sets the order of the properties.
''' </summary>
Public Shared Function PropertyInformation() As PropertyInfoCollection
    Dim pic As New PropertyInfoCollection
    With GetType(SessionCommand)
        pic.Add(.GetProperty("SessionCommandID"))
        pic.Add(.GetProperty("CommandType"))
        pic.Add(.GetProperty("CommandText"))
        pic.Add(.GetProperty("Status"))
        pic.Add(.GetProperty("MultiCommand"))
        pic.Add(.GetProperty("DateAdded"))
    End With
    Return pic
End Function

Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
    ' Returns a fresh collection holding the same six properties. SessionCommandList.CreateReader
    ' passes it to the business-object data reader.
    ReaderPropertyInformation = PropertyInformation()
End Function
#End Region

#Region " Private Members "
Private _items As Dictionary(Of String, Object)
#End Region


End Class
