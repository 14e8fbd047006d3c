' Holds one time-and-attendance finding: the entity and its ID, the employee, an optional shift
' window, a reason and details. It can be filled from constructor arguments, from the current row
' of a data reader, or from a dictionary, and its values are exposed through a lazily built Items
' dictionary. Each property setter discards that cached dictionary, so the next read of Items
' rebuilds it from the current fields. Empty returns one shared instance holding the fallback
' values, and PropertyInformation lists the properties so reflection-based code can map columns to
' properties.
Imports Brinofen.Common.Domain
Imports System.Data
Imports Brinofen.Common.Data
Imports RENVATEC.Utilities
Imports System.Xml.Serialization

Namespace Labour

    <Serializable()>
    Public Class TimeAndAttendanceException
        Inherits ValidationResult
#Region " Entity Properties "

#Region " Entity "

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _entity As String


        Public Overridable Property Entity() As String
            Get
                Return Me._entity
            End Get
            Set(ByVal value As String)
                ' The value is stored with no equality check and no change notification, and every
                ' assignment clears the Items cache, even when the new value equals the old one.
                Me._entity = value
                ' Without this reset, Items would keep returning the values captured when it was
                ' last built.
                Me._items = Nothing
            End Set
        End Property

#End Region

#Region " EntityID "

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _entityID As Long


        Public Overridable Property EntityID() As Long
            Get
                Return Me._entityID
            End Get
            Set(ByVal value As Long)
                Me._entityID = value
                Me._items = Nothing
            End Set
        End Property

#End Region

#Region " EmployeeName "

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _employeeName As String


        Public Overridable Property EmployeeName() As String
            Get
                Return Me._employeeName
            End Get
            Set(ByVal value As String)
                Me._employeeName = value
                Me._items = Nothing
            End Set
        End Property

#End Region

#Region " EmployeeNumber "

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _employeeNumber As String


        Public Overridable Property EmployeeNumber() As String
            Get
                Return Me._employeeNumber
            End Get
            Set(ByVal value As String)
                Me._employeeNumber = value
                Me._items = Nothing
            End Set
        End Property

#End Region

#Region " ShiftStart "

        ''' <summary>
        ''' Nullable, so a missing shift time stays Nothing rather than being held as a sentinel
        ''' date.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _shiftStart As Nullable(Of DateTime)


        Public Overridable Property ShiftStart() As Nullable(Of DateTime)
            Get
                Return Me._shiftStart
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                Me._shiftStart = value
                Me._items = Nothing
            End Set
        End Property

#End Region

#Region " ShiftEnd "

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _shiftEnd As Nullable(Of DateTime)


        Public Overridable Property ShiftEnd() As Nullable(Of DateTime)
            Get
                Return Me._shiftEnd
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                Me._shiftEnd = value
                Me._items = Nothing
            End Set
        End Property

#End Region

#Region " Reason "

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _reason As String


        Public Overridable Property Reason() As String
            Get
                Return Me._reason
            End Get
            Set(ByVal value As String)
                Me._reason = value
                Me._items = Nothing
            End Set
        End Property

#End Region

#Region " Details "

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _details As String


        Public Overridable Property Details() As String
            Get
                Return Me._details
            End Get
            Set(ByVal value As String)
                Me._details = value
                Me._items = Nothing
            End Set
        End Property

#End Region

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Sets up a new, blank instance.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Fields are assigned directly, so no setter runs and _items is still Nothing; Items is
        ''' first built when it is read.
        ''' </summary>
        Public Sub New(ByVal entity As String, ByVal entityID As Long, ByVal employeeName As String, ByVal employeeNumber As String, ByVal shiftStart As Nullable(Of DateTime), ByVal shiftEnd As Nullable(Of DateTime), ByVal reason As String, ByVal details As String)
            MyBase.New()
            Me._entity = entity
            Me._entityID = entityID
            Me._employeeName = employeeName
            Me._employeeNumber = employeeNumber
            Me._shiftStart = shiftStart
            Me._shiftEnd = shiftEnd
            Me._reason = reason
            Me._details = details
        End Sub

        ''' <summary>
        ''' Constructor. Loads the object with data from the current row of the <paramref name="reader">DataReader</paramref>, and optionally closes it when done.
        ''' </summary>
        ''' <param name="reader">The <see cref="IDataReader">IDataReader</see> to load from.</param>
        ''' <param name="closeAfterRead"><b>True</b> to close the datareader after loading it's data, <b>false</b> to keep it open.</param>
        Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
            MyBase.New()
            ' The third argument is the fallback handed to MxDataUtility: Nothing for the strings
            ' and shift times, Long.MinValue for EntityID.
            Me._entity = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Entity", Nothing)
            Me._entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
            Me._employeeName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "EmployeeName", Nothing)
            Me._employeeNumber = MxDataUtility.TryGetValueFromReader(Of String)(reader, "EmployeeNumber", Nothing)
            Me._shiftStart = MxDataUtility.TryGetValueFromReader(Of Nullable(Of DateTime))(reader, "ShiftStart", Nothing)
            Me._shiftEnd = MxDataUtility.TryGetValueFromReader(Of Nullable(Of DateTime))(reader, "ShiftEnd", Nothing)
            Me._reason = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Reason", Nothing)
            Me._details = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Details", Nothing)

            ' The reader is closed only after all eight columns are read. Passing False leaves the
            ' caller owning the reader, for example to move on to the next row. Callers that pass
            ' only a reader get the default True.
            If closeAfterRead Then reader.Close()
        End Sub

        ''' <summary>
        ''' Constructor. Loads the object with the values from <paramref name="dictionary">dictionary</paramref> if the key matches a column name.
        ''' </summary>
        ''' <param name="dictionary">An <see cref="IDictionary">IDictionary</see> to load from.</param>
        Public Sub New(ByVal dictionary As IDictionary)
            MyBase.New()
            ' String fallbacks here are String.Empty, whereas the reader constructor uses Nothing.
            ' So the same absent value becomes "" or Nothing depending on the source. The type
            ' argument is inferred from the fallback for strings and Long.
            Me._entity = MxDataUtility.TryGetValueFromDictionary(dictionary, "Entity", String.Empty)
            Me._entityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityID", Long.MinValue)
            Me._employeeName = MxDataUtility.TryGetValueFromDictionary(dictionary, "EmployeeName", String.Empty)
            Me._employeeNumber = MxDataUtility.TryGetValueFromDictionary(dictionary, "EmployeeNumber", String.Empty)
            ' The type argument is explicit because a bare Nothing gives the compiler no type to
            ' infer.
            Me._shiftStart = MxDataUtility.TryGetValueFromDictionary(Of Nullable(Of DateTime))(dictionary, "ShiftStart", Nothing)
            Me._shiftEnd = MxDataUtility.TryGetValueFromDictionary(Of Nullable(Of DateTime))(dictionary, "ShiftEnd", Nothing)
            Me._reason = MxDataUtility.TryGetValueFromDictionary(dictionary, "Reason", String.Empty)
            Me._details = MxDataUtility.TryGetValueFromDictionary(dictionary, "Details", String.Empty)
        End Sub

#End Region

        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private Shared _empty As TimeAndAttendanceException
        ''' <summary>
        ''' Cache behind Items, cleared by every setter and built again on demand.
        ''' </summary>
        Private _items As Dictionary(Of String, Object)

        <XmlIgnoreAttribute()> _
        Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
            Get
                ' The dictionary is built once per cache lifetime and keyed by property name. It
                ' holds the field values as they were at build time. Writing into the returned
                ' dictionary does not change the fields.
                If _items Is Nothing Then
                    _items = New Dictionary(Of String, Object)
                    _items.Add("Entity", Me._entity)
                    _items.Add("EntityID", Me._entityID)
                    _items.Add("EmployeeName", Me._employeeName)
                    _items.Add("EmployeeNumber", Me._employeeNumber)
                    _items.Add("ShiftStart", Me._shiftStart)
                    _items.Add("ShiftEnd", Me._shiftEnd)
                    _items.Add("Reason", Me._reason)
                    _items.Add("Details", Me._details)

                End If
                Return _items
            End Get
        End Property

        Public Shared ReadOnly Property Empty() As TimeAndAttendanceException
            Get
                ' Created on the first read and then returned on every call. Because its
                ' properties have public setters, a change made through one caller is seen by all
                ' callers.
                If _empty Is Nothing Then
                    _empty = New TimeAndAttendanceException()
                    With _empty
                        ' These values match the dictionary constructor's fallbacks. An instance
                        ' loaded from an empty dictionary therefore equals Empty field by field:
                        ' "" for each string, Long.MinValue for EntityID, and Nothing for both
                        ' shift times.
                        .Entity = String.Empty
                        .EntityID = Long.MinValue
                        .EmployeeName = String.Empty
                        .EmployeeNumber = String.Empty
                        .ShiftStart = Nothing
                        .ShiftEnd = Nothing
                        .Reason = String.Empty
                        .Details = String.Empty

                    End With
                End If
                Return _empty
            End Get
        End Property

        Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
            Dim info As New RENVATEC.Utilities.PropertyInfoCollection
            Dim entityType As Type = GetType(TimeAndAttendanceException)
            ' Type.GetProperty returns Nothing for a name with no matching public property, so
            ' each string here must keep matching a property name exactly.
            info.Add(entityType.GetProperty("Entity"))
            info.Add(entityType.GetProperty("EntityID"))
            info.Add(entityType.GetProperty("EmployeeName"))
            info.Add(entityType.GetProperty("EmployeeNumber"))
            info.Add(entityType.GetProperty("ShiftStart"))
            info.Add(entityType.GetProperty("ShiftEnd"))
            info.Add(entityType.GetProperty("Reason"))
            info.Add(entityType.GetProperty("Details"))

            Return info
        End Function

        ''' <summary>
        ''' A collection of elements of type PropertyInfoDescriptor
        ''' </summary>
        ''' <returns>
        ''' A collection of elements of type PropertyInfoDescriptor
        ''' for a schema compliant datareader
        ''' </returns>
        ''' <remarks>
        ''' to be used to loop through columns in the reader
        ''' for dynamically populated columns in a select *
        ''' </remarks>
        Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
            ' The full list is reused because the reader constructor loads every one of the eight
            ' properties, so the reader and full property lists are the same.
            Return PropertyInformation()
        End Function

    End Class
End Namespace
