' Holds one mapping row of four Long IDs, built from explicit values, the current row of a data
' reader, a dictionary, or another instance. Every property setter clears the cached Items
' dictionary, so the next read of Items rebuilds it from the current fields. PropertyInformation
' lists the four properties in a fixed order, and ReaderPropertyInformation returns that same list
' for reader-based use.
Option Strict On
Imports System.Xml.Serialization
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities

<Serializable()>
Public Class CustomIDMappedImportMapSourceItem
   Inherits MxBusinessObject

   ''' <summary>
   ''' Name-to-value snapshot returned by Items; Nothing means it must be rebuilt, which is why each
   ''' setter resets it.
   ''' </summary>
   Private _items As Dictionary(Of String, Object)

   <DebuggerBrowsable(DebuggerBrowsableState.Never)>
   Private _importMapSourceID As Long
   Public Overridable Property ImportMapSourceID() As Long
     Get
       Return _importMapSourceID
     End Get
     Set(ByVal value As Long)
       _importMapSourceID = value
       _items = Nothing
     End Set
   End Property

   <DebuggerBrowsable(DebuggerBrowsableState.Never)>
   Private _importEntityID As Long
   Public Overridable Property ImportEntityID() As Long
     Get
       Return _importEntityID
     End Get
     Set(ByVal value As Long)
       _importEntityID = value
       _items = Nothing
     End Set
   End Property

   <DebuggerBrowsable(DebuggerBrowsableState.Never)>
   Private _sourceItemID As Long
   Public Overridable Property SourceItemID() As Long
     Get
       Return _sourceItemID
     End Get
     Set(ByVal value As Long)
       _sourceItemID = value
       _items = Nothing
     End Set
   End Property

   <DebuggerBrowsable(DebuggerBrowsableState.Never)>
   Private _itemID As Long
   Public Overridable Property ItemID() As Long
     Get
       Return _itemID
     End Get
     Set(ByVal value As Long)
       _itemID = value
       _items = Nothing
     End Set
   End Property

   ''' <summary>
   ''' Leaves all four IDs at 0, unlike Empty, which sets them to Long.MinValue.
   ''' </summary>
   Public Sub New()
	End Sub

	Public Sub New(ByVal importMapSourceID_ As Long, ByVal importEntityID_ As Long, ByVal sourceItemID_ As Long, ByVal itemID_ As Long)
		MyBase.New()
     _importMapSourceID = importMapSourceID_
     _importEntityID = importEntityID_
     _sourceItemID = sourceItemID_
     _itemID = itemID_

	End Sub

	''' <summary>
	''' Reads only the row the reader is already on and never calls Read, so the caller must
	''' position it first. Long.MinValue is passed as the fallback for each column, and by default
	''' the reader is closed afterwards.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
		MyBase.New()
     _importMapSourceID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ImportMapSourceID", Long.MinValue)
     _importEntityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ImportEntityID", Long.MinValue)
     _sourceItemID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "SourceItemID", Long.MinValue)
     _itemID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ItemID", Long.MinValue)

     If closeAfterRead Then
			reader.Close()
		End If
	End Sub

	Public Sub New(ByVal dictionary As IDictionary)
		MyBase.New()
     _importMapSourceID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ImportMapSourceID", Long.MinValue)
     _importEntityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ImportEntityID", Long.MinValue)
     _sourceItemID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "SourceItemID", Long.MinValue)
     _itemID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ItemID", Long.MinValue)

	End Sub

	''' <summary>
	''' Copies through the property setters rather than the fields, so each assignment also clears
	''' this new object's cache.
	''' </summary>
	Public Sub New(ByVal source As CustomIDMappedImportMapSourceItem)
		MyBase.New()
     ImportMapSourceID = source.ImportMapSourceID
     ImportEntityID = source.ImportEntityID
     SourceItemID = source.SourceItemID
     ItemID = source.ItemID

	End Sub

	<XmlIgnore()>
	Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
		Get
			' Keys are the property names, so Items("ItemID") gives the same number as the ItemID
			' property until a setter clears the cache.
			If _items Is Nothing Then
				_items = New Dictionary(Of String, Object)
         _items.Add("ImportMapSourceID", _importMapSourceID)
         _items.Add("ImportEntityID", _importEntityID)
         _items.Add("SourceItemID", _sourceItemID)
         _items.Add("ItemID", _itemID)

         End If
			Return _items
		End Get
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)>
	Private Shared _empty As CustomIDMappedImportMapSourceItem
	''' <summary>
	''' One shared instance is created on first access and returned on every later call, so changing
	''' its properties changes the Empty that all callers see.
	''' </summary>
	Public Shared ReadOnly Property Empty() As CustomIDMappedImportMapSourceItem
		Get
			If _empty Is Nothing Then
				_empty = New CustomIDMappedImportMapSourceItem
				With _empty
           .ImportMapSourceID = Long.MinValue
           .ImportEntityID = Long.MinValue
           .SourceItemID = Long.MinValue
           .ItemID = Long.MinValue

         End With
			End If
			Return _empty
		End Get
	End Property

	''' <summary>
	''' Type.GetProperty returns Nothing for a name that matches no public property, so renaming a
	''' property without updating its string here adds Nothing to the collection.
	''' </summary>
	Public Shared Function PropertyInformation() As PropertyInfoCollection
		Dim pic As New PropertyInfoCollection
		Dim t As System.Type = GetType(CustomIDMappedImportMapSourceItem)
		pic.Add(t.GetProperty("ImportMapSourceID"))
     pic.Add(t.GetProperty("ImportEntityID"))
     pic.Add(t.GetProperty("SourceItemID"))
     pic.Add(t.GetProperty("ItemID"))

     Return pic
	End Function

	Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
		Return PropertyInformation()
	End Function

End Class
