' Holds four values, three Long IDs and a source employee code string, built from explicit values,
' from the current row of an IDataReader, from an IDictionary, or by copying another instance.
' Every setter clears the cached Items dictionary, so the next read of Items rebuilds it from the
' current fields. Empty hands out one shared instance whose IDs are Long.MinValue and whose code
' is String.Empty. PropertyInformation and ReaderPropertyInformation both return the four
' properties by name.
Imports System
Imports System.Collections.Generic
Imports RENVATEC.Utilities

''' <summary>
''' Represents a ImportMapSourceEmployees custom business object.
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class ImportMapSourceEmployees : Inherits MxBusinessObject

#Region "Field Declarations"
    Private _importMapSourceID As Long
    Private _importEntityID As Long
    Private _sourceEmployeeCode As String
    Private _userID As Long
    ''' <summary>
    ''' Created by Empty on first access and then reused by every caller.
    ''' </summary>
    Private Shared _empty As ImportMapSourceEmployees
    ''' <summary>
    ''' Cache behind Items; Nothing means rebuild it on the next read.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
#End Region

#Region " Property definitions "

    Public Overridable Property ImportMapSourceID() As Long
        Get
            Return Me._importMapSourceID
        End Get
        Set(ByVal value As Long)
            Me._importMapSourceID = value
            ' Discards the cached dictionary so that Items does not keep reporting the old value;
            ' the other three setters do the same.
            Me._items = Nothing
        End Set
    End Property

    Public Overridable Property ImportEntityID() As Long
        Get
            Return Me._importEntityID
        End Get
        Set(ByVal value As Long)
            Me._importEntityID = value
            Me._items = Nothing
        End Set
    End Property

    Public Overridable Property SourceEmployeeCode() As String
        Get
            Return Me._sourceEmployeeCode
        End Get
        Set(ByVal value As String)
            Me._sourceEmployeeCode = value
            Me._items = Nothing
        End Set
    End Property

    Public Overridable Property UserID() As Long
        Get
            Return Me._userID
        End Get
        Set(ByVal value As Long)
            Me._userID = value
            Me._items = Nothing
        End Set
    End Property

#End Region

#Region " Constructor overloads "

    Public Sub New()
        'Default constructor
    End Sub

    ''' <summary>
    ''' Stores the arguments unchanged, so a Nothing code stays Nothing rather than becoming
    ''' String.Empty.
    ''' </summary>
    Public Sub New(ByVal importMapSourceID As Long, ByVal importEntityID As Long, ByVal sourceEmployeeCode As String, ByVal userID As Long)
        'Basic details constructor
        Me._importMapSourceID = importMapSourceID
        Me._importEntityID = importEntityID
        Me._sourceEmployeeCode = sourceEmployeeCode
        Me._userID = userID
    End Sub

    ''' <summary>
    ''' Reads the reader's current row only, so the caller must already have advanced it with Read.
    ''' Leaving closeAfterRead at True closes the reader afterwards, so pass False when more rows
    ''' are to follow.
    ''' </summary>
    Public Sub New(ByVal reader As System.Data.IDataReader, Optional ByVal closeAfterRead As Boolean = True)

        'Null values read from database are replaced by default empty values
        Me._importMapSourceID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ImportMapSourceID", Long.MinValue)
        Me._importEntityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ImportEntityID", Long.MinValue)
        ' A missing code falls back to Nothing here, but to String.Empty in the dictionary
        ' constructor and in Empty.
        Me._sourceEmployeeCode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "SourceEmployeeCode", CType(Nothing, String))
        Me._userID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "UserID", Long.MinValue)

        'Close the data reader if neccessary
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same key names that Items produces, so the two line up key for key.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)

        'Missing values are replaced by default empty values
        Me._importMapSourceID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ImportMapSourceID", Long.MinValue)
        Me._importEntityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ImportEntityID", Long.MinValue)
        Me._sourceEmployeeCode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "SourceEmployeeCode", String.Empty)
        Me._userID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "UserID", Long.MinValue)
    End Sub

    ''' <summary>
    ''' Copies the four values through the Overridable setters, so a subclass override of any setter
    ''' runs during the copy. A Nothing source throws NullReferenceException on the first read. The
    ''' source's cached dictionary is not carried over; this object's _items stays Nothing until
    ''' Items is read.
    ''' </summary>
    Public Sub New(ByVal source As ImportMapSourceEmployees)
        Me.ImportMapSourceID = source.ImportMapSourceID
        Me.ImportEntityID = source.ImportEntityID
        Me.SourceEmployeeCode = source.SourceEmployeeCode
        Me.UserID = source.UserID
    End Sub

#End Region

#Region " Method overrides "

    ''' <summary>
    ''' Excluded from XML serialization. It is built on first read as a snapshot of the four fields
    ''' and reused until a setter clears it.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            'Lazy load dictionary on first access.
            If Me._items Is Nothing Then
                Me._items = New Dictionary(Of String, Object)
                Me._items.Add("ImportMapSourceID", Me._importMapSourceID)
                Me._items.Add("ImportEntityID", Me._importEntityID)
                Me._items.Add("SourceEmployeeCode", Me._sourceEmployeeCode)
                Me._items.Add("UserID", Me._userID)
            End If
            Return Me._items
        End Get
    End Property

#End Region

#Region " Shared property definitions "
    ''' <summary>
    ''' One shared instance; changing its properties changes what every later caller of Empty sees.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As ImportMapSourceEmployees
        Get
            If _empty Is Nothing Then
                _empty = New ImportMapSourceEmployees
                With _empty
                    .ImportMapSourceID = Long.MinValue
                    .ImportEntityID = Long.MinValue
                    .SourceEmployeeCode = String.Empty
                    .UserID = Long.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

#End Region

#Region " Property information property definitions "
    ''' <summary>
    ''' Returns a new collection on each call. GetProperty gives Nothing for an unknown name, so
    ''' these strings must match the property names exactly.
    ''' </summary>
    Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Dim result As New RENVATEC.Utilities.PropertyInfoCollection()
        With GetType(ImportMapSourceEmployees)
            result.Add(.GetProperty("ImportMapSourceID"))
            result.Add(.GetProperty("ImportEntityID"))
            result.Add(.GetProperty("SourceEmployeeCode"))
            result.Add(.GetProperty("UserID"))
        End With
        Return result
    End Function

    ''' <summary>
    ''' Delegates to PropertyInformation, so both give the same four properties in the same order.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Return PropertyInformation()
    End Function

#End Region

End Class
