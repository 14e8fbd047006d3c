' Holds one float count record in private fields behind properties, and can be filled from a full
' argument list, a DataRow, the current record of an IDataReader or an IDictionary. Each
' constructor that reads from a source passes a fallback value per column: Int64.MinValue or
' Double.MinValue for numbers, MxConstants.DATETIME_NULL for dates and False for the flag. The
' Items property lazily builds a name-keyed dictionary from the fields, and every property setter
' discards that cached dictionary so the next read rebuilds it from current values. FloatCountList
' turns a whole reader or DataTable into a list of these records, reading each reader record
' without closing and closing the reader once at the end.
Imports System.Collections.Generic
Imports System.Data
Imports RENVATEC.Utilities

  ''' <summary>
  ''' Contains properties relating to a float count
  ''' </summary>
<Serializable()> _
  Public Class FloatCount
    Inherits Brinofen.BusinessObjects.MxBusinessObject

#Region " Field Declarations "
    ''' <summary>
    ''' Numeric and date fields use the MinValue and DATETIME_NULL fallbacks from the reading
    ''' constructors and from Empty, so those values rather than zero show that a value was absent.
    ''' </summary>
    Private _floatCountID As Int64
    Private _entityID As Int64
    Private _floatDate As DateTime
    Private _timeStamp As DateTime
    Private _float As Double
    Private _total As Double
    Private _variance As Double
    Private _floatCountRefID As Int64
    Private _topSafe As Double
    Private _topSafeCountRefID As Int64
    Private _bottomSafe As Double
    Private _bottomSafeCountRefID As Int64
    Private _skims As Double
    Private _finalDrop As Double
    Private _comments As String
    Private _pettyCash As Double
    Private _pettyCashAuthorisedBy As String
    Private _authorisedBy1 As String
    Private _authorisedBy2 As String
    Private _authorised As Boolean
    Private _bankingTypeID As Int64
    ''' <summary>
    ''' Cache for Items; it starts as Nothing because no constructor sets it, and it goes back to
    ''' Nothing whenever any property is set.
    ''' </summary>
    Private _items As System.Collections.Generic.Dictionary(Of String, Object)
#End Region

#Region " Properties "
    Public Property FloatCountID() As Int64
      Get
        Return _floatCountID
      End Get
      Set(ByVal Value As Int64)
        ' Clearing the cache here, as every setter does, makes the next Items read rebuild from
        ' the fields; without it Items would keep returning the values from before this
        ' assignment.
        _floatCountID = Value
        _items = Nothing
      End Set
    End Property

    Public Property EntityID() As Int64
      Get
        Return _entityID
      End Get
      Set(ByVal Value As Int64)
        _entityID = Value
        _items = Nothing
      End Set
    End Property

    Public Property FloatDate() As DateTime
      Get
        Return _floatDate
      End Get
      Set(ByVal Value As DateTime)
        _floatDate = Value
        _items = Nothing
      End Set
    End Property

    Public Property TimeStamp() As DateTime
      Get
        Return _timeStamp
      End Get
      Set(ByVal Value As DateTime)
        _timeStamp = Value
        _items = Nothing
      End Set
    End Property

    Public Property Float() As Double
      Get
        Return _float
      End Get
      Set(ByVal Value As Double)
        _float = Value
        _items = Nothing
      End Set
    End Property

    Public Property Total() As Double
      Get
        Return _total
      End Get
      Set(ByVal Value As Double)
        _total = Value
        _items = Nothing
      End Set
    End Property

    Public Property Variance() As Double
      Get
        Return _variance
      End Get
      Set(ByVal Value As Double)
        _variance = Value
        _items = Nothing
      End Set
    End Property

    Public Property FloatCountRefID() As Int64
      Get
        Return _floatCountRefID
      End Get
      Set(ByVal Value As Int64)
        _floatCountRefID = Value
        _items = Nothing
      End Set
    End Property

    Public Property TopSafe() As Double
      Get
        Return _topSafe
      End Get
      Set(ByVal Value As Double)
        _topSafe = Value
        _items = Nothing
      End Set
    End Property

    Public Property TopSafeCountRefID() As Int64
      Get
        Return _topSafeCountRefID
      End Get
      Set(ByVal Value As Int64)
        _topSafeCountRefID = Value
        _items = Nothing
      End Set
    End Property

    Public Property BottomSafe() As Double
      Get
        Return _bottomSafe
      End Get
      Set(ByVal Value As Double)
        _bottomSafe = Value
        _items = Nothing
      End Set
    End Property

    Public Property BottomSafeCountRefID() As Int64
      Get
        Return _bottomSafeCountRefID
      End Get
      Set(ByVal Value As Int64)
        _bottomSafeCountRefID = Value
        _items = Nothing
      End Set
    End Property

    Public Property Skims() As Double
      Get
        Return _skims
      End Get
      Set(ByVal Value As Double)
        _skims = Value
        _items = Nothing
      End Set
    End Property

    Public Property FinalDrop() As Double
      Get
        Return _finalDrop
      End Get
      Set(ByVal Value As Double)
        _finalDrop = Value
        _items = Nothing
      End Set
    End Property

    Public Property Comments() As String
      Get
        Return _comments
      End Get
      Set(ByVal Value As String)
        _comments = Value
        _items = Nothing
      End Set
    End Property

    Public Property PettyCash() As Double
      Get
        Return _pettyCash
      End Get
      Set(ByVal Value As Double)
        _pettyCash = Value
        _items = Nothing
      End Set
    End Property

    Public Property PettyCashAuthorisedBy() As String
      Get
        Return _pettyCashAuthorisedBy
      End Get
      Set(ByVal Value As String)
        _pettyCashAuthorisedBy = Value
        _items = Nothing
      End Set
    End Property

    Public Property AuthorisedBy1() As String
      Get
        Return _authorisedBy1
      End Get
      Set(ByVal Value As String)
        _authorisedBy1 = Value
        _items = Nothing
      End Set
    End Property

    Public Property AuthorisedBy2() As String
      Get
        Return _authorisedBy2
      End Get
      Set(ByVal Value As String)
        _authorisedBy2 = Value
        _items = Nothing
      End Set
    End Property

    Public Property Authorised() As Boolean
      Get
        Return _authorised
      End Get
      Set(ByVal Value As Boolean)
        _authorised = Value
        _items = Nothing
      End Set
    End Property

    Public Property BankingTypeID() As Int64
      Get
        Return _bankingTypeID
      End Get
      Set(ByVal Value As Int64)
        _bankingTypeID = Value
        _items = Nothing
      End Set
    End Property

#End Region

#Region " Constructor "
    ''' <summary>
    ''' Leaves every field at its language default (0, False, Nothing, the default Date), not at the
    ''' MinValue sentinels; use Empty when the sentinel-filled form is wanted.
    ''' </summary>
    Public Sub New()


    End Sub

    ''' <summary>
    ''' Assigns straight to the fields, bypassing the setters, which is fine because _items is still
    ''' Nothing. Many neighbouring parameters share a type (several Double, several Int64), so
    ''' arguments passed in the wrong order still compile and silently land in the wrong fields.
    ''' </summary>
    Public Sub New(ByVal floatCountID As Int64, ByVal entityID As Int64, ByVal floatDate As DateTime, ByVal timeStamp As DateTime, ByVal float As Double, ByVal total As Double, ByVal variance As Double, ByVal floatCountRefID As Int64, ByVal topSafe As Double, ByVal topSafeCountRefID As Int64, ByVal bottomSafe As Double, ByVal bottomSafeCountRefID As Int64, ByVal skims As Double, ByVal finalDrop As Double, ByVal comments As String, ByVal pettyCash As Double, ByVal pettyCashAuthorisedBy As String, ByVal authorisedBy1 As String, ByVal authorisedBy2 As String, ByVal authorised As Boolean, ByVal bankingTypeID As Int64)
      _floatCountID = floatCountID
      _entityID = entityID
      _floatDate = floatDate
      _timeStamp = timeStamp
      _float = float
      _total = total
      _variance = variance
      _floatCountRefID = floatCountRefID
      _topSafe = topSafe
      _topSafeCountRefID = topSafeCountRefID
      _bottomSafe = bottomSafe
      _bottomSafeCountRefID = bottomSafeCountRefID
      _skims = skims
      _finalDrop = finalDrop
      _comments = comments
      _pettyCash = pettyCash
      _pettyCashAuthorisedBy = pettyCashAuthorisedBy
      _authorisedBy1 = authorisedBy1
      _authorisedBy2 = authorisedBy2
      _authorised = authorised
      _bankingTypeID = bankingTypeID
    End Sub

    ''' <summary>
    ''' Each column is read through TryGetValueFromRow with a fallback of the field's own type, so
    ''' the generic type is inferred from the fallback argument. The string columns fall back to
    ''' Nothing, unlike the dictionary constructor and Empty, which use String.Empty: a record with
    ''' no Comments value gives Comments = Nothing here but "" from the dictionary constructor.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
      _floatCountID = MxDataUtility.TryGetValueFromRow(row, "FloatCountID", Int64.MinValue)
      _entityID = MxDataUtility.TryGetValueFromRow(row, "EntityID", Int64.MinValue)
      _floatDate = MxDataUtility.TryGetValueFromRow(row, "FloatDate", MxConstants.DATETIME_NULL)
      _timeStamp = MxDataUtility.TryGetValueFromRow(row, "TimeStamp", MxConstants.DATETIME_NULL)
      _float = MxDataUtility.TryGetValueFromRow(row, "Float", Double.MinValue)
      _total = MxDataUtility.TryGetValueFromRow(row, "Total", Double.MinValue)
      _variance = MxDataUtility.TryGetValueFromRow(row, "Variance", Double.MinValue)
      _floatCountRefID = MxDataUtility.TryGetValueFromRow(row, "FloatCountRefID", Int64.MinValue)
      _topSafe = MxDataUtility.TryGetValueFromRow(row, "TopSafe", Double.MinValue)
      _topSafeCountRefID = MxDataUtility.TryGetValueFromRow(row, "TopSafeCountRefID", Int64.MinValue)
      _bottomSafe = MxDataUtility.TryGetValueFromRow(row, "BottomSafe", Double.MinValue)
      _bottomSafeCountRefID = MxDataUtility.TryGetValueFromRow(row, "BottomSafeCountRefID", Int64.MinValue)
      _skims = MxDataUtility.TryGetValueFromRow(row, "Skims", Double.MinValue)
      _finalDrop = MxDataUtility.TryGetValueFromRow(row, "FinalDrop", Double.MinValue)
      ' Of String is written out because the fallback Nothing carries no type that the generic
      ' call could infer String from.
      _comments = MxDataUtility.TryGetValueFromRow(Of String)(row, "Comments", Nothing)
      _pettyCash = MxDataUtility.TryGetValueFromRow(row, "PettyCash", Double.MinValue)
      _pettyCashAuthorisedBy = MxDataUtility.TryGetValueFromRow(Of String)(row, "PettyCashAuthorisedBy", Nothing)
      _authorisedBy1 = MxDataUtility.TryGetValueFromRow(Of String)(row, "AuthorisedBy1", Nothing)
      _authorisedBy2 = MxDataUtility.TryGetValueFromRow(Of String)(row, "AuthorisedBy2", Nothing)
      _authorised = MxDataUtility.TryGetValueFromRow(row, "Authorised", False)
      _bankingTypeID = MxDataUtility.TryGetValueFromRow(row, "BankingTypeID", Int64.MinValue)
    End Sub

    ''' <summary>
    ''' Reads only the record the reader is currently on and never calls Read, so the caller must
    ''' already have advanced it. With the default closeAfterRead = True the reader is closed after
    ''' this single record; FloatCountList passes False so it can keep reading.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
      _floatCountID = MxDataUtility.TryGetValueFromReader(reader, "FloatCountID", Int64.MinValue)
      _entityID = MxDataUtility.TryGetValueFromReader(reader, "EntityID", Int64.MinValue)
      _floatDate = MxDataUtility.TryGetValueFromReader(reader, "FloatDate", MxConstants.DATETIME_NULL)
      _timeStamp = MxDataUtility.TryGetValueFromReader(reader, "TimeStamp", MxConstants.DATETIME_NULL)
      _float = MxDataUtility.TryGetValueFromReader(reader, "Float", Double.MinValue)
      _total = MxDataUtility.TryGetValueFromReader(reader, "Total", Double.MinValue)
      _variance = MxDataUtility.TryGetValueFromReader(reader, "Variance", Double.MinValue)
      _floatCountRefID = MxDataUtility.TryGetValueFromReader(reader, "FloatCountRefID", Int64.MinValue)
      _topSafe = MxDataUtility.TryGetValueFromReader(reader, "TopSafe", Double.MinValue)
      _topSafeCountRefID = MxDataUtility.TryGetValueFromReader(reader, "TopSafeCountRefID", Int64.MinValue)
      _bottomSafe = MxDataUtility.TryGetValueFromReader(reader, "BottomSafe", Double.MinValue)
      _bottomSafeCountRefID = MxDataUtility.TryGetValueFromReader(reader, "BottomSafeCountRefID", Int64.MinValue)
      _skims = MxDataUtility.TryGetValueFromReader(reader, "Skims", Double.MinValue)
      _finalDrop = MxDataUtility.TryGetValueFromReader(reader, "FinalDrop", Double.MinValue)
      _comments = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Comments", Nothing)
      _pettyCash = MxDataUtility.TryGetValueFromReader(reader, "PettyCash", Double.MinValue)
      _pettyCashAuthorisedBy = MxDataUtility.TryGetValueFromReader(Of String)(reader, "PettyCashAuthorisedBy", Nothing)
      _authorisedBy1 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuthorisedBy1", Nothing)
      _authorisedBy2 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuthorisedBy2", Nothing)
      _authorised = MxDataUtility.TryGetValueFromReader(reader, "Authorised", False)
      _bankingTypeID = MxDataUtility.TryGetValueFromReader(reader, "BankingTypeID", Int64.MinValue)
      ' Once closed, no further records can be read from this reader, so pass False whenever more
      ' rows follow.
      If closeAfterRead Then
        reader.Close()
      End If
    End Sub

    ''' <summary>
    ''' Same column names and numeric fallbacks as the DataRow and reader constructors, but strings
    ''' fall back to String.Empty instead of Nothing.
    ''' </summary>
    Public Sub New(ByVal dictionary As IDictionary)
      _floatCountID = MxDataUtility.TryGetValueFromDictionary(dictionary, "FloatCountID", Int64.MinValue)
      _entityID = MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityID", Int64.MinValue)
      _floatDate = MxDataUtility.TryGetValueFromDictionary(dictionary, "FloatDate", MxConstants.DATETIME_NULL)
      _timeStamp = MxDataUtility.TryGetValueFromDictionary(dictionary, "TimeStamp", MxConstants.DATETIME_NULL)
      _float = MxDataUtility.TryGetValueFromDictionary(dictionary, "Float", Double.MinValue)
      _total = MxDataUtility.TryGetValueFromDictionary(dictionary, "Total", Double.MinValue)
      _variance = MxDataUtility.TryGetValueFromDictionary(dictionary, "Variance", Double.MinValue)
      _floatCountRefID = MxDataUtility.TryGetValueFromDictionary(dictionary, "FloatCountRefID", Int64.MinValue)
      _topSafe = MxDataUtility.TryGetValueFromDictionary(dictionary, "TopSafe", Double.MinValue)
      _topSafeCountRefID = MxDataUtility.TryGetValueFromDictionary(dictionary, "TopSafeCountRefID", Int64.MinValue)
      _bottomSafe = MxDataUtility.TryGetValueFromDictionary(dictionary, "BottomSafe", Double.MinValue)
      _bottomSafeCountRefID = MxDataUtility.TryGetValueFromDictionary(dictionary, "BottomSafeCountRefID", Int64.MinValue)
      _skims = MxDataUtility.TryGetValueFromDictionary(dictionary, "Skims", Double.MinValue)
      _finalDrop = MxDataUtility.TryGetValueFromDictionary(dictionary, "FinalDrop", Double.MinValue)
      _comments = MxDataUtility.TryGetValueFromDictionary(dictionary, "Comments", String.Empty)
      _pettyCash = MxDataUtility.TryGetValueFromDictionary(dictionary, "PettyCash", Double.MinValue)
      _pettyCashAuthorisedBy = MxDataUtility.TryGetValueFromDictionary(dictionary, "PettyCashAuthorisedBy", String.Empty)
      _authorisedBy1 = MxDataUtility.TryGetValueFromDictionary(dictionary, "AuthorisedBy1", String.Empty)
      _authorisedBy2 = MxDataUtility.TryGetValueFromDictionary(dictionary, "AuthorisedBy2", String.Empty)
      _authorised = MxDataUtility.TryGetValueFromDictionary(dictionary, "Authorised", False)
      _bankingTypeID = MxDataUtility.TryGetValueFromDictionary(dictionary, "BankingTypeID", Int64.MinValue)
    End Sub
#End Region

#Region " Public Methods "

#End Region

#Region " Private Methods "

#End Region

#Region " Shared Methods "
    ''' <summary>
    ''' XmlIgnore keeps this derived cache out of XML serialization, since it only mirrors the
    ''' fields. The keys are the same names the reading constructors look up, one entry for each of
    ''' the 21 fields.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As System.Collections.Generic.Dictionary(Of String, Object)
      Get
        ' Building only when the cache is Nothing matters because Dictionary.Add throws on a
        ' duplicate key, so adding into an existing dictionary would fail on the first key.
        If _items Is Nothing Then
          _items = New System.Collections.Generic.Dictionary(Of String, Object)
          _items.Add("FloatCountID", _floatCountID)
          _items.Add("EntityID", _entityID)
          _items.Add("FloatDate", _floatDate)
          _items.Add("TimeStamp", _timeStamp)
          _items.Add("Float", _float)
          _items.Add("Total", _total)
          _items.Add("Variance", _variance)
          _items.Add("FloatCountRefID", _floatCountRefID)
          _items.Add("TopSafe", _topSafe)
          _items.Add("TopSafeCountRefID", _topSafeCountRefID)
          _items.Add("BottomSafe", _bottomSafe)
          _items.Add("BottomSafeCountRefID", _bottomSafeCountRefID)
          _items.Add("Skims", _skims)
          _items.Add("FinalDrop", _finalDrop)
          _items.Add("Comments", _comments)
          _items.Add("PettyCash", _pettyCash)
          _items.Add("PettyCashAuthorisedBy", _pettyCashAuthorisedBy)
          _items.Add("AuthorisedBy1", _authorisedBy1)
          _items.Add("AuthorisedBy2", _authorisedBy2)
          _items.Add("Authorised", _authorised)
          _items.Add("BankingTypeID", _bankingTypeID)
        End If
        ' Returns the same dictionary on every read until a setter clears it. Value types were
        ' boxed and strings are immutable, so changing an entry in the returned dictionary does
        ' not change the fields, and it is lost at the next rebuild.
        Return _items
      End Get
    End Property

    ''' <summary>
    ''' One shared instance behind Empty, created on first access and kept for the life of the
    ''' program.
    ''' </summary>
    Private Shared _empty As FloatCount
    Public Shared ReadOnly Property Empty() As FloatCount
      Get
        ' Because every caller gets this same instance, setting a property on the object returned
        ' by Empty changes it for every later caller too.
        If _empty Is Nothing Then
          _empty = New FloatCount()
          ' Goes through the setters, so each one clears _items; that is harmless here because
          ' Items has not been read yet. Numbers and dates match the fallbacks of the reading
          ' constructors, while strings are String.Empty as in the dictionary constructor.
          With _empty
            .FloatCountID = Int64.MinValue
            .EntityID = Int64.MinValue
            .FloatDate = MxConstants.DATETIME_NULL
            .TimeStamp = MxConstants.DATETIME_NULL
            .Float = Double.MinValue
            .Total = Double.MinValue
            .Variance = Double.MinValue
            .FloatCountRefID = Int64.MinValue
            .TopSafe = Double.MinValue
            .TopSafeCountRefID = Int64.MinValue
            .BottomSafe = Double.MinValue
            .BottomSafeCountRefID = Int64.MinValue
            .Skims = Double.MinValue
            .FinalDrop = Double.MinValue
            .Comments = String.Empty
            .PettyCash = Double.MinValue
            .PettyCashAuthorisedBy = String.Empty
            .AuthorisedBy1 = String.Empty
            .AuthorisedBy2 = String.Empty
            .Authorised = False
            .BankingTypeID = Int64.MinValue
          End With
        End If
        Return _empty
      End Get
    End Property

#End Region

  End Class

  ''' <summary>
  ''' A list of FloatCount records with constructors that fill it in source order from a reader or a
  ''' DataTable.
  ''' </summary>
  <Serializable()> _
  Public Class FloatCountList
    Inherits List(Of FloatCount)

    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Each loop pass advances the reader and builds one record from it with closeAfterRead =
    ''' False, so the reader stays open for the next Read. For example, with three records Read
    ''' returns True three times, three items are added and the fourth Read returns False. An empty
    ''' result adds nothing but still reaches the close below.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
      While reader.Read
        Me.Add(New FloatCount(reader, False))
      End While
      ' Closes the reader after the last record unless it is already closed, so the caller cannot
      ' read further from it after this constructor returns.
      If Not reader.IsClosed Then
        reader.Close()
      End If
    End Sub

    ''' <summary>
    ''' Adds one FloatCount per row, in the order of table.Rows, using the DataRow constructor's
    ''' fallbacks for absent values; an empty table gives an empty list, and the table itself is not
    ''' changed.
    ''' </summary>
    Public Sub New(ByVal table As DataTable)
      MyBase.New()
      Dim row As DataRow
      For Each row In table.Rows
        Me.Add(New FloatCount(row))
      Next
    End Sub

    ''' <summary>
    ''' ToArray copies the element references into a new array, which becomes a separate List of the
    ''' base type. Adding or removing entries there does not affect this list, but both lists hold
    ''' the same FloatCount objects, so changing a property through either list shows in both.
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
      Return New List(Of MxBusinessObject)(Me.ToArray)
    End Function

  End Class
