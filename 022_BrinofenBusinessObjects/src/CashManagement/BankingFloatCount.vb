' Holds one banking float count record as typed fields and moves it between three shapes: an
' IDataReader row, a name-keyed dictionary, and the lazily built Items dictionary. A record can be
' built from explicit values, from the current row of a reader, or from an IDictionary whose keys
' match the column names. Each lookup passes a fallback: Long.MinValue, Double.MinValue,
' MxConstants.DATETIME_NULL or False, and for strings Nothing from a reader but String.Empty from
' a dictionary. Every property setter clears the cached Items dictionary so the next read rebuilds
' it from the current fields, and the shared Empty instance carries the same fallbacks. The list
' class loads every row of a reader into records, closes that reader itself, and can expose the
' list again as a reader using PropertyInformation.
Imports System.Collections
Imports System.Collections.Generic
Imports Brinofen.Common
Imports Brinofen.Common.Validation
Imports Brinofen.Configuration
Imports Brinofen.BusinessObjects.General
Imports RENVATEC.Utilities
Imports Brinofen.Configuration.Security
Namespace CashManagement
'-------------------------------------------------------------------------------------------------
''' <summary>
''' This class holds the data for a Brinofen BankingFloatCount object.
''' </summary>
<Serializable()> _
Public Class BankingFloatCount
   Inherits MxBusinessObject

#Region " Class Member Declarations "
   ''' <summary>
   ''' The backing fields are hidden from debugger variable windows, so a debugger shows the public
   ''' properties instead. Each field is read by exactly one property, one Items key and one
   ''' PropertyInformation entry, all using the same name.
   ''' </summary>
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _floatCountID As Long
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _entityID As Long
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _floatDate As Date
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _timeStamp As Date
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _float As Double
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _total As Double
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _variance As Double
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _floatCountRefID As Long
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _topSafe As Double
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _topSafeCountRefID As Long
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _bottomSafe As Double
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _bottomSafeCountRefID As Long
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _skims As Double
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _finalDrop As Double
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _comments As String
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _pettyCash As Double
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _pettyCashAuthorisedBy As String
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _authorisedBy1 As String
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _authorisedBy2 As String
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _authorised As Boolean
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private _bankingTypeID As Long

   ''' <summary>
   ''' Shared cache for the Empty property, created on its first access and then reused by every
   ''' caller in the process.
   ''' </summary>
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
   Private Shared _empty As BankingFloatCount
   ''' <summary>
   ''' Cache of field values keyed by property name. Nothing means it must be rebuilt, and every
   ''' setter sets it back to Nothing. The constructors leave it Nothing, so the first Items read
   ''' after construction always builds it fresh.
   ''' </summary>
   Private _items As Dictionary(Of String,Object)

#End Region

#Region " Object Property Definitions "
   ''' <summary> Gets/Sets the FloatCountID property </summary>
   Public Property FloatCountID() As Long
      Get
         Return _floatCountID
      End Get
      Set(ByVal value As Long)
         _floatCountID = value
         ' Clearing the cache here is what keeps Items in step with the fields; a setter that
         ' skipped this line would let Items return the old value until some other property
         ' changed. The same line ends every setter below.
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the EntityID property </summary>
   Public Property EntityID() As Long
      Get
         Return _entityID
      End Get
      Set(ByVal value As Long)
         _entityID = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the FloatDate property </summary>
   Public Property FloatDate() As Date
      Get
         Return _floatDate
      End Get
      Set(ByVal value As Date)
         _floatDate = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the TimeStamp property </summary>
   Public Property TimeStamp() As Date
      Get
         Return _timeStamp
      End Get
      Set(ByVal value As Date)
         _timeStamp = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the Float property </summary>
   Public Property [Float]() As Double
      Get
         Return _float
      End Get
      Set(ByVal value As Double)
         _float = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the Total property </summary>
   Public Property Total() As Double
      Get
         Return _total
      End Get
      Set(ByVal value As Double)
         _total = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the Variance property </summary>
   Public Property Variance() As Double
      Get
         Return _variance
      End Get
      Set(ByVal value As Double)
         _variance = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the FloatCountRefID property </summary>
   Public Property FloatCountRefID() As Long
      Get
         Return _floatCountRefID
      End Get
      Set(ByVal value As Long)
         _floatCountRefID = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the TopSafe property </summary>
   Public Property TopSafe() As Double
      Get
         Return _topSafe
      End Get
      Set(ByVal value As Double)
         _topSafe = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the TopSafeCountRefID property </summary>
   Public Property TopSafeCountRefID() As Long
      Get
         Return _topSafeCountRefID
      End Get
      Set(ByVal value As Long)
         _topSafeCountRefID = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the BottomSafe property </summary>
   Public Property BottomSafe() As Double
      Get
         Return _bottomSafe
      End Get
      Set(ByVal value As Double)
         _bottomSafe = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the BottomSafeCountRefID property </summary>
   Public Property BottomSafeCountRefID() As Long
      Get
         Return _bottomSafeCountRefID
      End Get
      Set(ByVal value As Long)
         _bottomSafeCountRefID = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the Skims property </summary>
   Public Property Skims() As Double
      Get
         Return _skims
      End Get
      Set(ByVal value As Double)
         _skims = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the FinalDrop property </summary>
   Public Property FinalDrop() As Double
      Get
         Return _finalDrop
      End Get
      Set(ByVal value As Double)
         _finalDrop = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the Comments property </summary>
   Public Property Comments() As String
      Get
         Return _comments
      End Get
      Set(ByVal value As String)
         _comments = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the PettyCash property </summary>
   Public Property PettyCash() As Double
      Get
         Return _pettyCash
      End Get
      Set(ByVal value As Double)
         _pettyCash = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the PettyCashAuthorisedBy property </summary>
   Public Property PettyCashAuthorisedBy() As String
      Get
         Return _pettyCashAuthorisedBy
      End Get
      Set(ByVal value As String)
         _pettyCashAuthorisedBy = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the AuthorisedBy1 property </summary>
   Public Property AuthorisedBy1() As String
      Get
         Return _authorisedBy1
      End Get
      Set(ByVal value As String)
         _authorisedBy1 = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the AuthorisedBy2 property </summary>
   Public Property AuthorisedBy2() As String
      Get
         Return _authorisedBy2
      End Get
      Set(ByVal value As String)
         _authorisedBy2 = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the Authorised property </summary>
   Public Property Authorised() As Boolean
      Get
         Return _authorised
      End Get
      Set(ByVal value As Boolean)
         _authorised = value
         _items = Nothing
      End Set
   End Property
   ''' <summary> Gets/Sets the BankingTypeID property </summary>
   Public Property BankingTypeID() As Long
      Get
         Return _bankingTypeID
      End Get
      Set(ByVal value As Long)
         _bankingTypeID = value
         _items = Nothing
      End Set
   End Property
#End Region

#Region " Class Method Definitions "
   ''' <summary>This constructor will create a default BankingFloatCount object.</summary>
   Public Sub New()
   End Sub
   ''' <summary>This constructor will create a new BankingFloatCount object.</summary>
   Public Sub New(ByVal floatCountID As Long, _
         ByVal entityID As Long, _
         ByVal floatDate As Date, _
         ByVal timeStamp As Date, _
         ByVal float As Double, _
         ByVal total As Double, _
         ByVal variance As Double, _
         ByVal floatCountRefID As Long, _
         ByVal topSafe As Double, _
         ByVal topSafeCountRefID As Long, _
         ByVal bottomSafe As Double, _
         ByVal bottomSafeCountRefID As Long, _
         ByVal skims As Double, _
         ByVal finalDrop As Double, _
         ByVal comments As String, _
         ByVal pettyCash As Double, _
         ByVal pettyCashAuthorisedBy As String, _
         ByVal authorisedBy1 As String, _
         ByVal authorisedBy2 As String, _
         ByVal authorised As Boolean, _
         ByVal bankingTypeID As Long)

      ' Fields are assigned directly rather than through the setters, which is enough because
      ' _items is still Nothing at this point.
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
   ''' Reads only the row the reader is currently on, so the caller must already have called Read
   ''' and had it return True. With the default closeAfterRead of True, the reader is closed after
   ''' this single row; BankingFloatCountList passes False so it can keep reading.
   ''' </summary>
   Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
      ' The third argument is the value used when the column yields nothing. For example, a row
      ' whose EntityID is unavailable leaves _entityID at Long.MinValue, the same value Empty
      ' uses, so callers can compare against that sentinel.
      _floatCountID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "FloatCountID", Long.MinValue)
      _entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
      _floatDate = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "FloatDate", MxConstants.DATETIME_NULL)
      _timeStamp = MxDataUtility.TryGetValueFromReader(Of Date)(reader, "TimeStamp", MxConstants.DATETIME_NULL)
      _float = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "Float", Double.MinValue)
      _total = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "Total", Double.MinValue)
      _variance = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "Variance", Double.MinValue)
      _floatCountRefID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "FloatCountRefID", Long.MinValue)
      _topSafe = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "TopSafe", Double.MinValue)
      _topSafeCountRefID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "TopSafeCountRefID", Long.MinValue)
      _bottomSafe = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "BottomSafe", Double.MinValue)
      _bottomSafeCountRefID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "BottomSafeCountRefID", Long.MinValue)
      _skims = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "Skims", Double.MinValue)
      _finalDrop = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "FinalDrop", Double.MinValue)
      ' String columns fall back to Nothing here, whereas the dictionary constructor and Empty use
      ' String.Empty. Code that tests for a missing comment may therefore need to handle both
      ' values.
      _comments = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Comments", Nothing)
      _pettyCash = MxDataUtility.TryGetValueFromReader(Of Double)(reader, "PettyCash", Double.MinValue)
      _pettyCashAuthorisedBy = MxDataUtility.TryGetValueFromReader(Of String)(reader, "PettyCashAuthorisedBy", Nothing)
      _authorisedBy1 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuthorisedBy1", Nothing)
      _authorisedBy2 = MxDataUtility.TryGetValueFromReader(Of String)(reader, "AuthorisedBy2", Nothing)
      ' A missing Authorised value becomes False, which cannot be told apart from a stored False.
      _authorised = MxDataUtility.TryGetValueFromReader(Of Boolean)(reader, "Authorised", False)
      _bankingTypeID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "BankingTypeID", Long.MinValue)
      ' Closing here affects the caller's reader; any later Read on the same reader would then
      ' fail.
      If closeAfterRead Then
         reader.Close()
      End If
   End Sub

   ''' <summary>
   ''' The keys match those written by Items, so New BankingFloatCount(other.Items) rebuilds an
   ''' equal record. This works because the generic Dictionary also implements the non-generic
   ''' IDictionary taken here.
   ''' </summary>
   Public Sub New(ByVal dictionary As IDictionary)
      _floatCountID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "FloatCountID", Long.MinValue)
      _entityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
      _floatDate = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "FloatDate", MxConstants.DATETIME_NULL)
      _timeStamp = MxDataUtility.TryGetValueFromDictionary(Of Date)(dictionary, "TimeStamp", MxConstants.DATETIME_NULL)
      _float = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "Float", Double.MinValue)
      _total = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "Total", Double.MinValue)
      _variance = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "Variance", Double.MinValue)
      _floatCountRefID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "FloatCountRefID", Long.MinValue)
      _topSafe = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "TopSafe", Double.MinValue)
      _topSafeCountRefID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "TopSafeCountRefID", Long.MinValue)
      _bottomSafe = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "BottomSafe", Double.MinValue)
      _bottomSafeCountRefID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "BottomSafeCountRefID", Long.MinValue)
      _skims = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "Skims", Double.MinValue)
      _finalDrop = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "FinalDrop", Double.MinValue)
      ' Unlike the reader constructor, a missing string here becomes String.Empty rather than
      ' Nothing.
      _comments = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Comments", String.Empty)
      _pettyCash = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "PettyCash", Double.MinValue)
      _pettyCashAuthorisedBy = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "PettyCashAuthorisedBy", String.Empty)
      _authorisedBy1 = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "AuthorisedBy1", String.Empty)
      _authorisedBy2 = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "AuthorisedBy2", String.Empty)
      _authorised = MxDataUtility.TryGetValueFromDictionary(Of Boolean)(dictionary, "Authorised", False)
      _bankingTypeID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "BankingTypeID", Long.MinValue)
   End Sub
#End Region

#Region "IMxBusinessObject Interface Definitions"

   ''' <summary>
   ''' Excluded from XML serialization, since the dictionary only mirrors the fields and can be
   ''' rebuilt on demand.
   ''' </summary>
   <System.Xml.Serialization.XmlIgnore()> _
   Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
      Get
         'Create a new dictionary if it's not been defined
         If _items Is Nothing Then
            ' Built only when the cache is empty. Calls between two setter calls get back the same
            ' instance, so a caller that edits the returned dictionary changes what later callers
            ' see. Such edits are never written back into the fields.
            _items = New Dictionary(Of String, Object)

            'Now populate the values in the dictionary
            _items.Add("FloatCountID", _floatCountID)
            ' Keys are added in field order, each exactly once, so Add cannot fail on a duplicate
            ' key. A new field needs a matching line here, in both constructors, in Empty and in
            ' PropertyInformation.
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
            ' String values are stored as they stand, so a Nothing comment from a reader row
            ' appears here as a Nothing value under the Comments key.
            _items.Add("Comments", _comments)
            _items.Add("PettyCash", _pettyCash)
            _items.Add("PettyCashAuthorisedBy", _pettyCashAuthorisedBy)
            _items.Add("AuthorisedBy1", _authorisedBy1)
            _items.Add("AuthorisedBy2", _authorisedBy2)
            _items.Add("Authorised", _authorised)
            _items.Add("BankingTypeID", _bankingTypeID)
         End If
         'Now return the list of items
         Return _items
      End Get

   End Property

   ''' <summary>
   ''' Builds one shared record whose fields all hold the sentinel values the constructors use for
   ''' missing data. Because the instance is shared and mutable, setting a property on Empty changes
   ''' it for every later caller.
   ''' </summary>
   Public Shared ReadOnly Property Empty() As BankingFloatCount
      Get
         If _empty Is Nothing Then
            _empty = New BankingFloatCount()
            With _empty
               ' Values are assigned through the setters, so each assignment also clears the new
               ' instance's _items. This is harmless here because nothing has read Items yet.
               .FloatCountID = Long.MinValue
               .EntityID = Long.MinValue
               .FloatDate = MxConstants.DATETIME_NULL
               .TimeStamp = MxConstants.DATETIME_NULL
               .Float = Double.MinValue
               .Total = Double.MinValue
               .Variance = Double.MinValue
               .FloatCountRefID = Long.MinValue
               .TopSafe = Double.MinValue
               .TopSafeCountRefID = Long.MinValue
               .BottomSafe = Double.MinValue
               .BottomSafeCountRefID = Long.MinValue
               .Skims = Double.MinValue
               .FinalDrop = Double.MinValue
               ' Empty uses String.Empty for text, matching the dictionary constructor rather than
               ' the reader constructor.
               .Comments = String.Empty
               .PettyCash = Double.MinValue
               .PettyCashAuthorisedBy = String.Empty
               .AuthorisedBy1 = String.Empty
               .AuthorisedBy2 = String.Empty
               .Authorised = False
               .BankingTypeID = Long.MinValue
            End With
         End If
         ' After the first call this returns the cached instance without re-applying the
         ' sentinels.
         Return _empty
      End Get
   End Property

   ''' <summary>
   ''' Builds a new collection through reflection on every call and is not cached. The order of the
   ''' Add calls fixes the order in which the properties are handed to MxBusinessObjectDataReader by
   ''' CreateReader.
   ''' </summary>
   Public Shared Function PropertyInformation() As PropertyInfoCollection
      ' Type.GetProperty returns Nothing for a name it cannot find. Renaming a property without
      ' updating its string here would add Nothing to the collection instead of failing at this
      ' point.
      Dim coll As New PropertyInfoCollection()
      Dim objType As Type = GetType(BankingFloatCount)
      coll.Add(objType.GetProperty("FloatCountID"))
      coll.Add(objType.GetProperty("EntityID"))
      coll.Add(objType.GetProperty("FloatDate"))
      coll.Add(objType.GetProperty("TimeStamp"))
      ' The brackets around the Float declaration are not part of the property's name, so the
      ' plain string "Float" finds it.
      coll.Add(objType.GetProperty("Float"))
      coll.Add(objType.GetProperty("Total"))
      coll.Add(objType.GetProperty("Variance"))
      coll.Add(objType.GetProperty("FloatCountRefID"))
      coll.Add(objType.GetProperty("TopSafe"))
      coll.Add(objType.GetProperty("TopSafeCountRefID"))
      coll.Add(objType.GetProperty("BottomSafe"))
      coll.Add(objType.GetProperty("BottomSafeCountRefID"))
      coll.Add(objType.GetProperty("Skims"))
      coll.Add(objType.GetProperty("FinalDrop"))
      coll.Add(objType.GetProperty("Comments"))
      coll.Add(objType.GetProperty("PettyCash"))
      coll.Add(objType.GetProperty("PettyCashAuthorisedBy"))
      coll.Add(objType.GetProperty("AuthorisedBy1"))
      coll.Add(objType.GetProperty("AuthorisedBy2"))
      coll.Add(objType.GetProperty("Authorised"))
      coll.Add(objType.GetProperty("BankingTypeID"))

      ' Returns 21 entries, one for each backing field.
      Return coll
   End Function

#End Region

End Class

'/----------------------------------------------------------------------------------------------/
'/This class defines a list of BankingFloatCount business objects.
'//----------------------------------------------------------------------------------------------/
<Serializable()> _
Public Class BankingFloatCountList
   Inherits List(Of BankingFloatCount)

#Region " Class Method Definitions "
   ''' <summary>
   ''' Creates an empty list to be filled with Add.
   ''' </summary>
   Public Sub New()
   End Sub
   ''' <summary>
   ''' Takes ownership of the reader: every remaining row is consumed and the reader is closed
   ''' before the constructor returns. A reader with no rows yields an empty list and is still
   ''' closed.
   ''' </summary>
   Public Sub New(ByVal reader As IDataReader)
      While reader.Read()
         ' Passes False so the record constructor leaves the reader open for the next Read. Each
         ' row becomes a separate record, and duplicate rows produce duplicate records.
         Me.Add(New BankingFloatCount(reader, False))
      End While
      ' The IsClosed check avoids a second Close when the reader was already closed.
      If Not reader.IsClosed Then
         reader.Close()
      End If
   End Sub

   ''' <summary>
   ''' ToArray copies the current references into a new list typed as the base class. Adding or
   ''' removing items in this list afterward does not change the returned list, although both share
   ''' the same record objects.
   ''' </summary>
   Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
      Return New List(Of MxBusinessObject)(ToArray())
   End Function

   Public Function CreateReader() As MxBusinessObjectDataReader(Of BankingFloatCount)
      ' PropertyInformation is called here without parentheses, which Visual Basic allows for a
      ' parameterless function. A fresh property collection is therefore built for each reader,
      ' and the reader is given the list itself rather than a copy.
      Return New MxBusinessObjectDataReader(Of BankingFloatCount)(Me, BankingFloatCount.PropertyInformation)
   End Function
#End Region

End Class
End Namespace
