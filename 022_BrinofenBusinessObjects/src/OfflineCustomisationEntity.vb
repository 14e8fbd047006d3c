' Holds one customisation-entity row as eleven typed fields, keyed by CustomisationEntityID and
' carrying a CustomisationID value. A list type loads many such rows from a data reader. The
' reader, dictionary and copy constructors fill the same fields, and each property setter sets a
' cached dictionary back to Nothing so that Items rebuilds it from the current fields on the next
' read. Empty returns a single shared instance with the same numeric and date fallbacks the reader
' and dictionary constructors pass, and String.Empty for the text fields.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports RENVATEC.Utilities

''' <summary>
''' Serializable covers instance fields only; the Shared _empty is not carried along with a
''' serialized object.
''' </summary>
<Serializable()> _
Public Class OfflineCustomisationEntity
    Inherits MxBusinessObject

#Region "Member variables"

    ''' <summary>
    ''' Primary key. Its fallback is Long.MinValue in the reader and dictionary constructors and in
    ''' Empty, while the default constructor leaves zero.
    ''' </summary>
    Private _customisationEntityID As Long
    ''' <summary>
    ''' Stored as a plain Long with no check against any customisation; its column and dictionary
    ''' key are both named CustomisationID.
    ''' </summary>
    Private _customisationID As Long
    Private _functionBigint1 As Long
    ''' <summary>
    ''' Any Long is stored here, since nothing limits it to the two values in the comment above; its
    ''' fallback is Long.MinValue, which is neither of them.
    ''' </summary>
    Private _functionBigint2 As Long
    ''' <summary>
    ''' The text fallback depends on the source: Nothing from the reader constructor, and
    ''' String.Empty from the dictionary constructor and Empty.
    ''' </summary>
    Private _functionVarchar1 As String
    Private _functionVarchar2 As String
    ''' <summary>
    ''' The Double, Date and EntityID fields follow the same pattern as the rest: fallbacks of
    ''' Double.MinValue, MxConstants.DATETIME_NULL and Long.MinValue, and setters that clear the
    ''' Items cache.
    ''' </summary>
    Private _functionFloat1 As Double
    Private _functionFloat2 As Double
    Private _functionDate1 As Date
    Private _functionDate2 As Date
    Private _entityID As Long
    ''' <summary>
    ''' One instance per type, created lazily by Empty and shared by all callers.
    ''' </summary>
    Private Shared _empty As OfflineCustomisationEntity
    ''' <summary>
    ''' Cached result of Items, reset to Nothing by every setter.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

#End Region
#Region "Properties"

    '--------------------------------------------------------------------------------
    '   CustomisationEntityID : 
    '   Primary key
    '--------------------------------------------------------------------------------
    Public Property CustomisationEntityID() As Long
        Get
            Return _customisationEntityID
        End Get
        Set(ByVal Value As Long)
            _customisationEntityID = Value
            ' Clearing the cache here is what keeps Items in step with the fields; a property
            ' added without this line would leave Items showing its old value until another setter
            ' runs.
            _items = Nothing
        End Set
    End Property
    '--------------------------------------------------------------------------------
    '   CustomisationID : 
    '   The customisation for which this is the entity
    '--------------------------------------------------------------------------------
    Public Property CustomisationID() As Long
        Get
            Return _customisationID
        End Get
        Set(ByVal Value As Long)
            _customisationID = Value
            _items = Nothing
        End Set
    End Property
    '--------------------------------------------------------------------------------
    '   FunctionBigint1 : 
    '   The customising entity ID
    '--------------------------------------------------------------------------------
    Public Property FunctionBigint1() As Long
        Get
            Return _functionBigint1
        End Get
        Set(ByVal Value As Long)
            _functionBigint1 = Value
            _items = Nothing
        End Set
    End Property
    '--------------------------------------------------------------------------------
    '   FunctionBigint2 : 
    '   1 if the entity is included, 0 if excluded
    '--------------------------------------------------------------------------------
    Public Property FunctionBigint2() As Long
        Get
            Return _functionBigint2
        End Get
        Set(ByVal Value As Long)
            _functionBigint2 = Value
            _items = Nothing
        End Set
    End Property
    '--------------------------------------------------------------------------------
    '   FunctionVarchar1 : 
    '   Entity Description
    '--------------------------------------------------------------------------------
    Public Property FunctionVarchar1() As String
        Get
            Return _functionVarchar1
        End Get
        Set(ByVal Value As String)
            _functionVarchar1 = Value
            _items = Nothing
        End Set
    End Property
    '--------------------------------------------------------------------------------
    '   FunctionVarchar2 : 
    '   Entity Name
    '--------------------------------------------------------------------------------
    Public Property FunctionVarchar2() As String
        Get
            Return _functionVarchar2
        End Get
        Set(ByVal Value As String)
            _functionVarchar2 = Value
            _items = Nothing
        End Set
    End Property
    Public Property FunctionFloat1() As Double
        Get
            Return _functionFloat1
        End Get
        Set(ByVal Value As Double)
            _functionFloat1 = Value
            _items = Nothing
        End Set
    End Property
    Public Property FunctionFloat2() As Double
        Get
            Return _functionFloat2
        End Get
        Set(ByVal Value As Double)
            _functionFloat2 = Value
            _items = Nothing
        End Set
    End Property
    Public Property FunctionDate1() As Date
        Get
            Return _functionDate1
        End Get
        Set(ByVal Value As Date)
            _functionDate1 = Value
            _items = Nothing
        End Set
    End Property
    Public Property FunctionDate2() As Date
        Get
            Return _functionDate2
        End Get
        Set(ByVal Value As Date)
            _functionDate2 = Value
            _items = Nothing
        End Set
    End Property
    Public Property EntityID As Long
        Get
            Return _entityID
        End Get
        Set(value As Long)
            _entityID = value
            _items = Nothing
        End Set
    End Property


#End Region

#Region "Public Methods"

    '--------------------------------------------------------------------------------
    '   General Constructor.
    '--------------------------------------------------------------------------------
    Public Sub New()
        ' Leaves the fields at their type defaults, so the numbers are zero rather than
        ' Long.MinValue and the strings are Nothing rather than String.Empty.
        MyBase.New()
    End Sub

    '--------------------------------------------------------------------------------
    '   Public Full Constructor/Parameterized Constructor.
    '--------------------------------------------------------------------------------
    Public Sub New(CustomisationEntityID As Long, _
        CustomisationID As Long, _
        FunctionBigint1 As Long, _
        FunctionBigint2 As Long, _
        FunctionVarchar1 As String, _
        FunctionVarchar2 As String, _
        FunctionFloat1 As Double, _
        FunctionFloat2 As Double, _
        FunctionDate1 As Date, _
        FunctionDate2 As Date, _
        EntityID As Long)


        ' Assigns the backing fields directly, because a new object has no cache to clear yet.
        _customisationEntityID = CustomisationEntityID
        _customisationID = CustomisationID
        _functionBigint1 = FunctionBigint1
        _functionBigint2 = FunctionBigint2
        _functionVarchar1 = FunctionVarchar1
        _functionVarchar2 = FunctionVarchar2
        _functionFloat1 = FunctionFloat1
        _functionFloat2 = FunctionFloat2
        _functionDate1 = FunctionDate1
        _functionDate2 = FunctionDate2
        _entityID = EntityID
    End Sub
    ' end sub New

    '--------------------------------------------------------------------------------
    '   Constructor taking a data reader. This constructor is used by data and
    '   business layers for populating the object
    '--------------------------------------------------------------------------------
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        ' Reads the current row only, so the reader must already be positioned by a successful
        ' Read; each literal has to match a column name.
        _customisationEntityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "CustomisationEntityID", Long.MinValue)
        _customisationID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "CustomisationID", Long.MinValue)
        _functionBigint1 = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "FunctionBigint1", Long.MinValue)
        _functionBigint2 = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "FunctionBigint2", Long.MinValue)
        ' Passes Nothing as the text fallback, unlike the String.Empty used by the dictionary
        ' constructor.
        _functionVarchar1 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "FunctionVarchar1", Nothing)
        _functionVarchar2 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "FunctionVarchar2", Nothing)
        _functionFloat1 = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "FunctionFloat1", Double.MinValue)
        _functionFloat2 = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "FunctionFloat2", Double.MinValue)
        _functionDate1 = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "FunctionDate1", MxConstants.DATETIME_NULL)
        _functionDate2 = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "FunctionDate2", MxConstants.DATETIME_NULL)
        _entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
        ' The default closes the reader after one row, while OfflineCustomisationEntityList passes
        ' False to keep it open.
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub
    ' end constructor. 

    '--------------------------------------------------------------------------------
    '   Constructor taking a dictionary. This constructor is used by business layer
    '   for deserialize the object. E.g., for caching in the session
    '--------------------------------------------------------------------------------
    Public Sub New(ByVal dictionary As IDictionary)
        ' Keys match those Items writes, so the Items dictionary can be fed back here to rebuild
        ' an object, for example after caching it in the session.
        _customisationEntityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "CustomisationEntityID", Long.MinValue)
        _customisationID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "CustomisationID", Long.MinValue)
        _functionBigint1 = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "FunctionBigint1", Long.MinValue)
        _functionBigint2 = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "FunctionBigint2", Long.MinValue)
        _functionVarchar1 = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "FunctionVarchar1", String.Empty)
        _functionVarchar2 = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "FunctionVarchar2", String.Empty)
        _functionFloat1 = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "FunctionFloat1", Double.MinValue)
        _functionFloat2 = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "FunctionFloat2", Double.MinValue)
        _functionDate1 = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "FunctionDate1", MxConstants.DATETIME_NULL)
        _functionDate2 = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "FunctionDate2", MxConstants.DATETIME_NULL)
        _entityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)

    End Sub

    '--------------------------------------------------------------------------------
    '   Copy Constructor taking an object of the same type.
    '--------------------------------------------------------------------------------
    Public Sub New(ByVal ssource As OfflineCustomisationEntity)
        ' Uses the setters, so the copy starts with an empty cache. Since the strings are
        ' immutable, reassigning a property on either object later does not affect the other.
        CustomisationEntityID = ssource.CustomisationEntityID
        CustomisationID = ssource.CustomisationID
        FunctionBigint1 = ssource.FunctionBigint1
        FunctionBigint2 = ssource.FunctionBigint2
        FunctionVarchar1 = ssource.FunctionVarchar1
        FunctionVarchar2 = ssource.FunctionVarchar2
        FunctionFloat1 = ssource.FunctionFloat1
        FunctionFloat2 = ssource.FunctionFloat2
        FunctionDate1 = ssource.FunctionDate1
        FunctionDate2 = ssource.FunctionDate2
        EntityID = ssource.EntityID
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the dictionary out of XmlSerializer output, leaving the public properties to
    ''' carry the data.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' Built on demand and returned as the same instance until a setter clears it; edits
            ' made through the returned dictionary do not reach the fields.
            If (_items Is Nothing) Then
                _items = New Dictionary(Of String, Object)
                ' For example, an object read with CustomisationEntityID 42 gets an entry holding
                ' 42; setting the property to 43 clears the cache, and the next read holds 43.
                _items.Add("CustomisationEntityID", _customisationEntityID)
                _items.Add("CustomisationID", _customisationID)
                _items.Add("FunctionBigint1", _functionBigint1)
                _items.Add("FunctionBigint2", _functionBigint2)
                _items.Add("FunctionVarchar1", _functionVarchar1)
                _items.Add("FunctionVarchar2", _functionVarchar2)
                _items.Add("FunctionFloat1", _functionFloat1)
                _items.Add("FunctionFloat2", _functionFloat2)
                _items.Add("FunctionDate1", _functionDate1)
                _items.Add("FunctionDate2", _functionDate2)
                _items.Add("EntityID", _entityID)
            End If
            Return _items
        End Get
    End Property

#End Region

#Region "Static Members"

    '--------------------------------------------------------------------------------
    '   public Shared property to get an "empty" object
    '--------------------------------------------------------------------------------
    Public Shared ReadOnly Property Empty() As OfflineCustomisationEntity
        Get
            ' The first call creates and fills the shared instance, and every later call returns
            ' that same object. Assigning one of its public properties changes it for all callers.
            If _empty Is Nothing Then
                _empty = New OfflineCustomisationEntity()
                With _empty
                    .CustomisationEntityID = Long.MinValue
                    .CustomisationID = Long.MinValue
                    .FunctionBigint1 = Long.MinValue
                    .FunctionBigint2 = Long.MinValue
                    ' String.Empty here, whereas a reader row with no value for the column gets
                    ' Nothing.
                    .FunctionVarchar1 = String.Empty
                    .FunctionVarchar2 = String.Empty
                    .FunctionFloat1 = Double.MinValue
                    .FunctionFloat2 = Double.MinValue
                    .FunctionDate1 = MxConstants.DATETIME_NULL
                    .FunctionDate2 = MxConstants.DATETIME_NULL
                    .EntityID = Long.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

#End Region

End Class ' end class OfflineCustomisationEntity

'--------------------------------------------------------------------------------
'    class OfflineCustomisationEntityList
'--------------------------------------------------------------------------------
<Serializable()> _
Public Class OfflineCustomisationEntityList
    Inherits List(Of OfflineCustomisationEntity)

    '--------------------------------------------------------------------------------
    '   public sub New()
    '--------------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()
    End Sub

    '--------------------------------------------------------------------------------
    '   public sub New(ByVal reader as IDataReader)
    '--------------------------------------------------------------------------------
    Public Sub New(ByVal reader As IDataReader)

        'add all records into the list
        Do While reader.Read()
            ' Passing False stops the row constructor from closing the reader, which would
            ' otherwise prevent the loop from reading past the first row.
            Add(New OfflineCustomisationEntity(reader, False))
        Loop

        'close the reader
        If (Not reader.IsClosed) Then
            ' Runs once after the last row; if the reader returned no rows, the list is empty and
            ' the reader is still closed here.
            reader.Close()
        End If
    End Sub ' end sub new

    '--------------------------------------------------------------------------------
    '    public ToBusinessObjectList() As List(Of MxBusinessObject)
    '--------------------------------------------------------------------------------
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        ' Builds a new list from an array snapshot, so the item objects are shared but the list
        ' itself is not.
        Return New List(Of MxBusinessObject)(ToArray())
    End Function ' end function ToBusinessObjectList

End Class ' end OfflineCustomisationEntityList
