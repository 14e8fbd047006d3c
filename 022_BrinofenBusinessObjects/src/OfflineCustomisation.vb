' Holds one customisation row as eleven typed fields and exposes them as a name-to-value
' dictionary that is built only when first read. A list type loads many such rows from a data
' reader. Instances are built from field values, from a reader's current row, from a dictionary
' keyed by the column names, or by copying another instance. Items keeps its dictionary until any
' property setter sets the cache back to Nothing, so it shows the values after the last
' assignment. Empty returns one shared instance filled with the same numeric and date fallbacks
' that the reader and dictionary constructors pass.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports RENVATEC.Utilities

''' <summary>
''' Serializable lets instances and the list go through binary serialization; the Shared _empty
''' field belongs to the type, so it is never part of an instance's serialized state.
''' </summary>
<Serializable()> _
Public Class OfflineCustomisation
    Inherits MxBusinessObject

#Region "Member variables"

    ''' <summary>
    ''' Primary key. The reader and dictionary constructors pass Long.MinValue as its fallback and
    ''' Empty sets the same value, so code testing for an unset key should compare with
    ''' Long.MinValue, not zero; zero is what the default constructor leaves.
    ''' </summary>
    Private _customisationID As Long
    Private _functionID As Long
    ''' <summary>
    ''' The Long fields share the Long.MinValue fallback, and no range is checked on any of them, so
    ''' zero or a negative value is stored as given.
    ''' </summary>
    Private _functionBigint1 As Long
    Private _functionBigint2 As Long
    ''' <summary>
    ''' The string fields get a different empty value depending on the source: the reader
    ''' constructor passes Nothing as fallback, while the dictionary constructor and Empty use
    ''' String.Empty, so callers testing these should treat both as empty.
    ''' </summary>
    Private _functionVarchar1 As String
    Private _functionVarchar2 As String
    ''' <summary>
    ''' The Double fields fall back to Double.MinValue in the reader and dictionary constructors and
    ''' in Empty; the default constructor leaves 0.0.
    ''' </summary>
    Private _functionFloat1 As Double
    Private _functionFloat2 As Double
    ''' <summary>
    ''' The Date fields fall back to MxConstants.DATETIME_NULL, while the default constructor leaves
    ''' the Date type's own default rather than that constant.
    ''' </summary>
    Private _functionDate1 As Date
    Private _functionDate2 As Date
    Private _entityID As Long
    ''' <summary>
    ''' Created by Empty on first use and then shared by every caller, so all callers receive one
    ''' object rather than a fresh one each time.
    ''' </summary>
    Private Shared _empty As OfflineCustomisation
    ''' <summary>
    ''' Cache behind Items; Nothing means the dictionary must be rebuilt from the fields on the next
    ''' read.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

#End Region
#Region "Properties"

    '--------------------------------------------------------------------------------
    '   CustomisationID : 
    '   Primary key identifying customisation itself
    '--------------------------------------------------------------------------------
    Public Property CustomisationID() As Long
        Get
            Return _customisationID
        End Get
        Set(ByVal Value As Long)
            _customisationID = Value
            ' Every setter clears the cache the same way, so a later Items read never returns a
            ' value older than the last assignment; a new property that skips this step would
            ' leave Items showing its old value.
            _items = Nothing
        End Set
    End Property
    '--------------------------------------------------------------------------------
    '   FunctionID : 
    '   The function identifier of this customisation
    '--------------------------------------------------------------------------------
    Public Property FunctionID() As Long
        Get
            Return _functionID
        End Get
        Set(ByVal Value As Long)
            _functionID = Value
            _items = Nothing
        End Set
    End Property
    '--------------------------------------------------------------------------------
    '   FunctionBigint1 : 
    '   The customising user type subscription ID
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
    '   The customising user type ID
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
    '   The customising user type name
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
    '   The customising table name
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
    '--------------------------------------------------------------------------------
    '   FunctionFloat1 : 
    '   SearchControl Entity Type
    '--------------------------------------------------------------------------------
    Public Property FunctionFloat1() As Double
        Get
            Return _functionFloat1
        End Get
        Set(ByVal Value As Double)
            _functionFloat1 = Value
            _items = Nothing
        End Set
    End Property
    '--------------------------------------------------------------------------------
    '   FunctionFloat2 : 
    '   Offline Enabled
    '--------------------------------------------------------------------------------
    Public Property FunctionFloat2() As Double
        Get
            Return _functionFloat2
        End Get
        Set(ByVal Value As Double)
            _functionFloat2 = Value
            _items = Nothing
        End Set
    End Property
    '--------------------------------------------------------------------------------
    '   FunctionDate1 : 
    '   The date this Offline Row was downloaded.
    '--------------------------------------------------------------------------------
    Public Property FunctionDate1() As Date
        Get
            Return _functionDate1
        End Get
        Set(ByVal Value As Date)
            _functionDate1 = Value
            _items = Nothing
        End Set
    End Property
    '--------------------------------------------------------------------------------
    '   FunctionDate2 : 
    '   The date that this Offline Row was changed for this device.
    '--------------------------------------------------------------------------------
    Public Property FunctionDate2() As Date
        Get
            Return _functionDate2
        End Get
        Set(ByVal Value As Date)
            _functionDate2 = Value
            _items = Nothing
        End Set
    End Property
    ''' <summary>
    ''' EntityID follows the same pattern as the other properties and clears the Items cache when
    ''' set.
    ''' </summary>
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
        ' Leaves every field at its type default (zero, Nothing or the default Date), not at the
        ' sentinel values Empty uses, so a default-constructed object does not match Empty field
        ' for field.
        MyBase.New()
    End Sub

    '--------------------------------------------------------------------------------
    '   Public Full Constructor/Parameterized Constructor.
    '--------------------------------------------------------------------------------
    Public Sub New(CustomisationID As Long, _
        FunctionID As Long, _
        FunctionBigint1 As Long, _
        FunctionBigint2 As Long, _
        FunctionVarchar1 As String, _
        FunctionVarchar2 As String, _
        FunctionFloat1 As Double, _
        FunctionFloat2 As Double, _
        FunctionDate1 As Date, _
        FunctionDate2 As Date, _
        EntityID As Long)


        ' Writes the backing fields directly instead of using the setters; this is enough because
        ' _items is still Nothing in a newly built object.
        _customisationID = CustomisationID
        _functionID = FunctionID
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
        ' Reads only the reader's current row, so the caller must already have called Read and got
        ' True. Each literal must match a column name exactly, and the same names are later used
        ' as Items keys.
        _customisationID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "CustomisationID", Long.MinValue)
        _functionID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "FunctionID", Long.MinValue)
        _functionBigint1 = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "FunctionBigint1", Long.MinValue)
        _functionBigint2 = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "FunctionBigint2", Long.MinValue)
        _functionVarchar1 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "FunctionVarchar1", Nothing)
        _functionVarchar2 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "FunctionVarchar2", Nothing)
        _functionFloat1 = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "FunctionFloat1", Double.MinValue)
        _functionFloat2 = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "FunctionFloat2", Double.MinValue)
        _functionDate1 = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "FunctionDate1", MxConstants.DATETIME_NULL)
        _functionDate2 = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "FunctionDate2", MxConstants.DATETIME_NULL)
        _entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
        ' With the default True, the reader is closed after this one row, which suits a
        ' single-record load; the list constructor passes False so it can go on reading.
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
        ' Uses the same keys that Items writes, so a dictionary taken from Items, for example one
        ' cached in the session, can be passed back here to rebuild an object with the same field
        ' values.
        _customisationID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "CustomisationID", Long.MinValue)
        _functionID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "FunctionID", Long.MinValue)
        _functionBigint1 = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "FunctionBigint1", Long.MinValue)
        _functionBigint2 = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "FunctionBigint2", Long.MinValue)
        ' The string fallback here is String.Empty, unlike the Nothing used by the reader
        ' constructor.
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
    Public Sub New(ByVal ssource As OfflineCustomisation)
        ' Copies through the properties, so each assignment clears _items and the copy builds its
        ' own dictionary later instead of sharing the source's. Passing Nothing as ssource throws
        ' a NullReferenceException on the first property read.
        CustomisationID = ssource.CustomisationID
        FunctionID = ssource.FunctionID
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
    ''' XmlIgnore keeps XmlSerializer from writing the dictionary, so XML output carries only the
    ''' public read-write properties.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' The dictionary is built once, and the same instance is returned until a setter
            ' clears it. Changes a caller makes to the returned dictionary are not written back to
            ' the fields and are lost when it is rebuilt.
            If (_items Is Nothing) Then
                _items = New Dictionary(Of String, Object)
                ' Values are boxed at build time. For example, after reading Items, setting
                ' FunctionID to 5 clears the cache, and the next read builds a new dictionary
                ' whose FunctionID entry is 5.
                _items.Add("CustomisationID", _customisationID)
                _items.Add("FunctionID", _functionID)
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
    Public Shared ReadOnly Property Empty() As OfflineCustomisation
        Get
            ' Created on the first call and reused afterwards. Because the instance is shared and
            ' its setters are public, assigning a property on Empty changes what every later
            ' caller receives.
            If _empty Is Nothing Then
                _empty = New OfflineCustomisation()
                With _empty
                    ' Going through the setters clears _items on each assignment, which costs
                    ' nothing here because no dictionary has been built yet.
                    .CustomisationID = Long.MinValue
                    .FunctionID = Long.MinValue
                    .FunctionBigint1 = Long.MinValue
                    .FunctionBigint2 = Long.MinValue
                    ' Empty uses String.Empty for both strings, whereas a row read through the
                    ' reader constructor can hold Nothing.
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

End Class ' end class OfflineCustomisation

'--------------------------------------------------------------------------------
'    class OfflineCustomisationList
'--------------------------------------------------------------------------------
<Serializable()> _
Public Class OfflineCustomisationList
    Inherits List(Of OfflineCustomisation)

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
            ' Passing False keeps the reader open; with True, the row constructor would close it
            ' after the first row and the loop could not read the rest.
            Add(New OfflineCustomisation(reader, False))
        Loop

        'close the reader
        If (Not reader.IsClosed) Then
            ' The IsClosed check avoids a second Close. With zero rows the loop body never runs,
            ' so the list stays empty, but the reader is still closed here.
            reader.Close()
        End If
    End Sub ' end sub new

    '--------------------------------------------------------------------------------
    '    public ToBusinessObjectList() As List(Of MxBusinessObject)
    '--------------------------------------------------------------------------------
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        ' ToArray takes a snapshot, so adding to or removing from the returned list leaves this
        ' one unchanged, but both hold the same item objects, so edits to an item show in both.
        Return New List(Of MxBusinessObject)(ToArray())
    End Function ' end function ToBusinessObjectList

End Class ' end OfflineCustomisationList
