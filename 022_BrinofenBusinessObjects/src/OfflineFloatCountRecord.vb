' Bundles a FloatCount, a RegisterConfirmationList and a CashCount into one serializable business
' object. A list type can be filled from a data reader or exposed as one. Each property setter
' clears a cached name-to-object dictionary that Items rebuilds on demand. PropertyInformation
' describes the same three properties by reflection, so the list's CreateReader can wrap the
' records in an MxBusinessObjectDataReader. The reader and dictionary constructors fetch a whole
' object per key and fall back to Nothing.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.ComponentModel
Imports System.Reflection
Imports System.Xml.Serialization
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects.CashManagement

''' <summary>
''' Binary serialization walks the member fields, so serializing a record also requires its
''' FloatCount, RegisterConfirmationList and CashCount to be serializable.
''' </summary>
<Serializable()> _
Public Class OfflineFloatCountRecord
    Inherits MxBusinessObject

#Region "Properties"

    ''' <summary>
    ''' Setting any of the three properties clears the Items cache, so the next Items read reflects
    ''' the objects currently assigned.
    ''' </summary>
    Public Property FloatCountDetail() As FloatCount
        Get
            Return _floatCountDetail
        End Get
        Set(ByVal Value As FloatCount)
            _floatCountDetail = Value
            _items = Nothing
        End Set
    End Property
    ''' <summary>
    ''' Hiding the backing fields from the debugger leaves only the properties in watch windows, so
    ''' each value appears once.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _floatCountDetail As FloatCount

    Public Property RegisterConfirmations() As RegisterConfirmationList
        Get
            Return _registerConfirmations
        End Get
        Set(ByVal Value As RegisterConfirmationList)
            _registerConfirmations = Value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _registerConfirmations As RegisterConfirmationList

    Public Property CashCount() As CashCount
        Get
            Return _cashCount
        End Get
        Set(ByVal Value As CashCount)
            _cashCount = Value
            _items = Nothing
        End Set
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _cashCount As CashCount


#End Region

#Region "Public Methods"

    '--------------------------------------------------------------------------------
    '   General Constructor.
    '--------------------------------------------------------------------------------
    Public Sub New()
        ' Leaves the three members at their defaults, which is the same state Empty holds.
        MyBase.New()
    End Sub

    '--------------------------------------------------------------------------------
    '   Public Full Constructor/Parameterized Constructor.
    '--------------------------------------------------------------------------------
    Public Sub New(ByVal floatCountDetail As FloatCount, _
            ByVal registerConfirmations As RegisterConfirmationList, _
            ByVal cashCount As CashCount)

        ' Stores the arguments as given, accepting Nothing for any of them; no new member objects
        ' are created.
        _floatCountDetail = floatCountDetail
        _registerConfirmations = registerConfirmations
        _cashCount = cashCount
    End Sub ' end sub New

    '--------------------------------------------------------------------------------
    '   Constructor taking a data reader. This constructor is used by data and
    '   business layers for populating the object
    '--------------------------------------------------------------------------------
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        ' Each column is read as a whole object of the target type rather than a scalar, with
        ' Nothing as the fallback; the reader must already be on a row.
        _floatCountDetail = MxDataUtility.TryGetValueFromReader(Of FloatCount)(reader, "FloatCountDetail", Nothing)
        _registerConfirmations = MxDataUtility.TryGetValueFromReader(Of RegisterConfirmationList)(reader, "RegisterConfirmations", Nothing)
        _cashCount = MxDataUtility.TryGetValueFromReader(Of CashCount)(reader, "CashCount", Nothing)

        ' The list constructor passes False so the reader stays open across rows.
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

        ' Keys match those Items writes, so an Items dictionary can be passed back here to rebuild
        ' the record.
        _floatCountDetail = MxDataUtility.TryGetValueFromDictionary(Of FloatCount)(dictionary, "FloatCountDetail", Nothing)
        _registerConfirmations = MxDataUtility.TryGetValueFromDictionary(Of RegisterConfirmationList)(dictionary, "RegisterConfirmations", Nothing)
        _cashCount = MxDataUtility.TryGetValueFromDictionary(Of CashCount)(dictionary, "CashCount", Nothing)
    End Sub

    '--------------------------------------------------------------------------------
    '   Copy Constructor taking an object of the same type.
    '--------------------------------------------------------------------------------
    Public Sub New(ByVal ssource As OfflineFloatCountRecord)
        ' Assigns through the properties, so the copy gets its own empty cache. No new member
        ' objects are built; the copy holds whatever the source's properties return.
        FloatCountDetail = ssource.FloatCountDetail
        RegisterConfirmations = ssource.RegisterConfirmations
        Me.CashCount = ssource.CashCount
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the dictionary out of XmlSerializer output.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides ReadOnly Property Items As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' Built once and reused until a setter clears it. The reset fires only when a property
            ' is assigned, not when something inside a member object changes.
            If (_items Is Nothing) Then
                _items = New Dictionary(Of String, Object)
                _items.Add("FloatCountDetail", _floatCountDetail)
                _items.Add("RegisterConfirmations", _registerConfirmations)
                _items.Add("CashCount", _cashCount)
            End If
            Return _items
        End Get
    End Property

#End Region

#Region "Static Members"

    '--------------------------------------------------------------------------------
    '   public Shared property to get an "empty" object
    '--------------------------------------------------------------------------------
    Public Shared ReadOnly Property Empty() As OfflineFloatCountRecord
        Get
            ' The shared instance is created on the first call; assigning its public properties
            ' changes it for every caller.
            If _empty Is Nothing Then
                _empty = New OfflineFloatCountRecord()
                With _empty
                    .FloatCountDetail = Nothing
                    .RegisterConfirmations = Nothing
                    .CashCount = Nothing
                End With
            End If
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Builds a reflection description of the three properties in a fixed order; the list's
    ''' CreateReader passes this collection to MxBusinessObjectDataReader.
    ''' </summary>
    Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Dim pic As RENVATEC.Utilities.PropertyInfoCollection = New RENVATEC.Utilities.PropertyInfoCollection()
        Dim t As System.Type = GetType(OfflineFloatCountRecord)

        ' GetProperty returns Nothing when no public property has the given name, so renaming a
        ' property without updating this literal would add Nothing to the collection.
        pic.Add(t.GetProperty("FloatCountDetail"))
        pic.Add(t.GetProperty("RegisterConfirmations"))
        pic.Add(t.GetProperty("CashCount"))

        Return pic
    End Function
#End Region

#Region "Member variables"
    ''' <summary>
    ''' These fields are declared after the methods; where they sit in the class has no effect on
    ''' how they work.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As OfflineFloatCountRecord
    ''' <summary>
    ''' Cache behind Items, set back to Nothing by every setter.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

#End Region


End Class ' end class OfflineFloatCountRecord

'--------------------------------------------------------------------------------
'    class OfflineFloatCountRecordList
'--------------------------------------------------------------------------------
<Serializable()> _
Public Class OfflineFloatCountRecordList
    Inherits List(Of OfflineFloatCountRecord)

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
            ' False keeps the reader open so the loop can go on past the first row.
            Add(New OfflineFloatCountRecord(reader, False))
        Loop

        'close the reader
        If (Not reader.IsClosed) Then
            ' Closes the reader once after the loop; with zero rows the list is simply empty.
            reader.Close()
        End If
    End Sub ' end sub new

    '--------------------------------------------------------------------------------
    '    public ToBusinessObjectList() As List(Of MxBusinessObject)
    '--------------------------------------------------------------------------------
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        ' The returned list shares the record objects but is a separate list.
        Return New List(Of MxBusinessObject)(ToArray())
    End Function ' end function ToBusinessObjectList

    '--------------------------------------------------------------------------------
    '	public CreateReader() As MxBusinessObjectDataReader(Of OfflineFloatCountRecord)
    '--------------------------------------------------------------------------------
    Public Function CreateReader() As MxBusinessObjectDataReader(Of OfflineFloatCountRecord)
        ' Pairs this list with the property description, so code that reads rows from an
        ' MxBusinessObjectDataReader can consume the records.
        Return New MxBusinessObjectDataReader(Of OfflineFloatCountRecord)(Me, OfflineFloatCountRecord.PropertyInformation())
    End Function

End Class ' end OfflineFloatCountRecordList
