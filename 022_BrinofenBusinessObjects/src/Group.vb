''' <summary>
''' Holds one group record as typed fields, filled by hand, from the current row of a data reader,
''' or from a dictionary, and exposes those fields as a name-to-value map through Items. Every
''' property setter drops the cached Items dictionary, so the next read of Items rebuilds it from
''' the current fields. The reader and dictionary constructors pass MinValue as the fallback for
''' numeric fields, and the shared Empty instance holds the same MinValue values, so MinValue serves
''' as the "no value" marker across the class. GroupList builds many groups from one reader by
''' advancing it row by row and handing each row to the reader constructor without letting that
''' constructor close the reader.
''' </summary>
<Serializable()> _
Public Class Group
    Inherits MxBusinessObject

#Region " Fields "

    ''' <summary>
    ''' Lazily built cache behind Items, where Nothing means it must be rebuilt. Constructors leave
    ''' it Nothing and each setter resets it to Nothing, so the first Items read after construction
    ''' or after any change builds a fresh dictionary.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

#End Region

#Region " Properties "

    Public Property GroupID As Int64
        Get
            Return _groupID
        End Get
        Set(value As Int64)
            _groupID = value
            ' Clearing the cache here keeps Items in step with the fields. A new property whose
            ' setter lacks this line would let Items keep returning the old value until some other
            ' property changed.
            _items = Nothing
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the debugger so each value appears once, under its property. The other backing
    ''' fields below follow the same pattern.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _groupID As Int64

    Public Property GroupName As String
        Get
            Return _groupName
        End Get
        Set(value As String)
            _groupName = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _groupName As String

    Public Property Description As String
        Get
            Return _description
        End Get
        Set(value As String)
            _description = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _description As String

    Public Property SpecialCode As Integer
        Get
            Return _specialCode
        End Get
        Set(value As Integer)
            _specialCode = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _specialCode As Integer

    Public Property Usage1 As Int64
        Get
            Return _usage1
        End Get
        Set(value As Int64)
            _usage1 = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _usage1 As Int64

    Public Property Usage2 As Int64
        Get
            Return _usage2
        End Get
        Set(value As Int64)
            _usage2 = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _usage2 As Int64

    Public Property Usage3 As Int64
        Get
            Return _usage3
        End Get
        Set(value As Int64)
            _usage3 = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _usage3 As Int64

    Public Property Usage4 As Int64
        Get
            Return _usage4
        End Get
        Set(value As Int64)
            _usage4 = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _usage4 As Int64

    Public Property Usage5 As Int64
        Get
            Return _usage5
        End Get
        Set(value As Int64)
            _usage5 = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _usage5 As Int64

    Public Property Preference1 As Int64
        Get
            Return _preference1
        End Get
        Set(value As Int64)
            _preference1 = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _preference1 As Int64

    Public Property Preference2 As Int64
        Get
            Return _preference2
        End Get
        Set(value As Int64)
            _preference2 = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _preference2 As Int64

    Public Property Preference3 As Int64
        Get
            Return _preference3
        End Get
        Set(value As Int64)
            _preference3 = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _preference3 As Int64

    Public Property Preference4 As Int64
        Get
            Return _preference4
        End Get
        Set(value As Int64)
            _preference4 = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _preference4 As Int64

    Public Property Preference5 As Int64
        Get
            Return _preference5
        End Get
        Set(value As Int64)
            _preference5 = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _preference5 As Int64

    ''' <summary>
    ''' ParentGroupID is an Integer rather than an Int64 like GroupID, so it holds values only up to
    ''' Integer.MaxValue. Converting a larger Int64 into it throws OverflowException when overflow
    ''' checks are on.
    ''' </summary>
    Public Property ParentGroupID As Integer
        Get
            Return _parentGroupID
        End Get
        Set(value As Integer)
            _parentGroupID = value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _parentGroupID As Integer

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Instantiates a default group against which to bind a control and set its properties
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated group entity/object
    ''' </summary>
    Public Sub New(groupID As Int64, groupName As String, description As String, specialCode As Integer, usage1 As Int64, usage2 As Int64, usage3 As Int64, usage4 As Int64, usage5 As Int64, preference1 As Int64, preference2 As Int64, preference3 As Int64, preference4 As Int64, preference5 As Int64, parentGroupID As Integer)
        ' Writes the backing fields directly rather than through the setters, so no cache reset
        ' runs; none is needed because _items starts as Nothing.
        _groupID = groupID
        _groupName = groupName
        _description = description
        _specialCode = specialCode
        _usage1 = usage1
        _usage2 = usage2
        _usage3 = usage3
        _usage4 = usage4
        _usage5 = usage5
        _preference1 = preference1
        _preference2 = preference2
        _preference3 = preference3
        _preference4 = preference4
        _preference5 = preference5
        _parentGroupID = parentGroupID
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated group entity/object using a reader
    ''' </summary>
    Public Sub New(reader As System.Data.IDataReader, Optional closeAfterRead As Boolean = True)
        ' Reads only the reader's current row, so the caller must already have called Read. Column
        ' names must match these strings exactly, and MinValue is passed as the fallback for each
        ' numeric column.
        _groupID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "GroupID", Int64.MinValue)
        ' Strings read from a reader fall back to Nothing, while the dictionary constructor and
        ' Empty use String.Empty. Code that tests for a missing name must therefore handle both
        ' values.
        _groupName = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "GroupName", Nothing)
        _description = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of String)(reader, "Description", Nothing)
        _specialCode = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "SpecialCode", Integer.MinValue)
        _usage1 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "Usage1", Int64.MinValue)
        _usage2 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "Usage2", Int64.MinValue)
        _usage3 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "Usage3", Int64.MinValue)
        _usage4 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "Usage4", Int64.MinValue)
        _usage5 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "Usage5", Int64.MinValue)
        _preference1 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "Preference1", Int64.MinValue)
        _preference2 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "Preference2", Int64.MinValue)
        _preference3 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "Preference3", Int64.MinValue)
        _preference4 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "Preference4", Int64.MinValue)
        _preference5 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Int64)(reader, "Preference5", Int64.MinValue)
        _parentGroupID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "ParentGroupID", Integer.MinValue)
        ' Closing is the default, which suits a single-row query. GroupList passes False so the
        ' reader stays open for its next Read; closing it here would end that loop after the first
        ' row.
        If closeAfterRead = True Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated group entity/object using a dictionary
    ''' </summary>
    Public Sub New(dictionary As IDictionary)
        ' Uses the same keys and numeric fallbacks as the reader constructor. Nothing is closed
        ' here, and strings fall back to String.Empty instead of Nothing.
        _groupID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "GroupID", Int64.MinValue)
        _groupName = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "GroupName", String.Empty)
        _description = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Description", String.Empty)
        _specialCode = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "SpecialCode", Integer.MinValue)
        _usage1 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "Usage1", Int64.MinValue)
        _usage2 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "Usage2", Int64.MinValue)
        _usage3 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "Usage3", Int64.MinValue)
        _usage4 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "Usage4", Int64.MinValue)
        _usage5 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "Usage5", Int64.MinValue)
        _preference1 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "Preference1", Int64.MinValue)
        _preference2 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "Preference2", Int64.MinValue)
        _preference3 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "Preference3", Int64.MinValue)
        _preference4 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "Preference4", Int64.MinValue)
        _preference5 = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Int64)(dictionary, "Preference5", Int64.MinValue)
        _parentGroupID = RENVATEC.Utilities.MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "ParentGroupID", Integer.MinValue)
    End Sub

#End Region

#Region " Base Overrides/Implementations "

    ''' <summary>
    ''' Gets a collection containing the property name (Key), and value (Value) for each of the public properties in this object
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' Built on the first read after construction or after any setter ran. Later reads
            ' return the same dictionary instance until a setter clears it.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)()
                ' Each value is a boxed copy of its field at build time, and each key matches a
                ' property name, so callers can look values up by property name. Add would throw
                ' on a repeated key, but each build starts from a new, empty dictionary.
                _items.Add("GroupID", _groupID)
                _items.Add("GroupName", _groupName)
                _items.Add("Description", _description)
                _items.Add("SpecialCode", _specialCode)
                _items.Add("Usage1", _usage1)
                _items.Add("Usage2", _usage2)
                _items.Add("Usage3", _usage3)
                _items.Add("Usage4", _usage4)
                _items.Add("Usage5", _usage5)
                _items.Add("Preference1", _preference1)
                _items.Add("Preference2", _preference2)
                _items.Add("Preference3", _preference3)
                _items.Add("Preference4", _preference4)
                _items.Add("Preference5", _preference5)
                _items.Add("ParentGroupID", _parentGroupID)
            End If
            ' Returns the cached instance itself, not a copy. Any entries a caller changes stay
            ' visible to later reads until a setter clears the cache.
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Lazily creates one shared placeholder with MinValue in every numeric field and empty
    ''' strings. After the first call the same instance is returned each time, so a property set on
    ''' it is seen by every caller.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As Group
        Get
            If _empty Is Nothing Then
                _empty = New Group()
                With _empty
                    ' Assigned through the setters, each of which clears _items. This has no
                    ' effect here because the cache has not been built yet.
                    .GroupID = Int64.MinValue
                    .GroupName = String.Empty
                    .Description = String.Empty
                    .SpecialCode = Integer.MinValue
                    .Usage1 = Int64.MinValue
                    .Usage2 = Int64.MinValue
                    .Usage3 = Int64.MinValue
                    .Usage4 = Int64.MinValue
                    .Usage5 = Int64.MinValue
                    .Preference1 = Int64.MinValue
                    .Preference2 = Int64.MinValue
                    .Preference3 = Int64.MinValue
                    .Preference4 = Int64.MinValue
                    .Preference5 = Int64.MinValue
                    .ParentGroupID = Integer.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property
    ''' <summary>
    ''' Shared by all Group instances, and Nothing until Empty is first read.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private Shared _empty As Group

#End Region

End Class

''' <summary>
''' List of Group that can be filled with one Group per remaining row of a reader, and converted
''' into a list of the base type.
''' </summary>
<Serializable()> _
Public Class GroupList
    Inherits System.Collections.Generic.List(Of Group)

#Region " Constructors "

    ''' <summary>
    ''' Instantiates an empty group collection
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Instantiates a fully populated group collection using a reader
    ''' </summary>
    Public Sub New(reader As System.Data.IDataReader)
        ' Each Read advances to the next row, and the loop ends when Read returns False. A reader
        ' with no rows therefore yields an empty list.
        Do While reader.Read
            ' False stops the Group constructor from closing the reader, which would end this loop
            ' after one row.
            MyBase.Add(New Group(reader, False))
        Loop
        ' Closes the reader once every row has been consumed, unless it was already closed.
        If reader.IsClosed = False Then reader.Close()
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Gets the business objects as a generic object list
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        ' ToArray copies the current items. The new base-typed list holds the same Group
        ' references, so changing its order or membership leaves this list untouched, but changing
        ' a Group does not.
        Return New List(Of MxBusinessObject)(ToArray())
    End Function

#End Region

End Class
