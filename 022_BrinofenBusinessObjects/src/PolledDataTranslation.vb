' Describes one poll-code translation row: its own ID, an entity, a POS configuration, a
' UseDefault integer, a kind from the nested Type enum, and poll and system codes with their IDs.
' Instances come from explicit values, the current reader row, or a dictionary. Each setter raises
' OnPropertyChanged and clears the cached Items dictionary only when the new value differs from
' the stored one. Items rebuilds a name-to-value snapshot from the fields on demand, and
' PropertyInformation lists the nine properties in a fixed order for reader-based use.
Imports System.Xml.Serialization
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities

<Serializable()>
Public Class PolledDataTranslation
	Inherits EntityBase

   ''' <summary>
   ''' Without explicit values the members are numbered from 0: ControlInfoID is 0, SalesItemID 1,
   ''' RevenueCentre 2 and ItemSalesCategoryID 3. Inside this class the name Type means this enum,
   ''' hiding System.Type.
   ''' </summary>
   Public Enum Type
     ControlInfoID
     SalesItemID
     RevenueCentre
     ItemSalesCategoryID
   End Enum

   ''' <summary>
   ''' Cached snapshot for Items; reset to Nothing by any setter that actually changes a value.
   ''' </summary>
   Private _items As Dictionary(Of String, Object)

   <DebuggerBrowsable(DebuggerBrowsableState.Never)>
   Private _polledDataTranslationID As Long
   Public Overridable Property PolledDataTranslationID() As Long
		Get
			Return _polledDataTranslationID
		End Get
		Set(ByVal value As Long)
			' For a Long, CObj boxes the value and is never Nothing, so the first and third
			' clauses are always false and the test reduces to Not
			' _polledDataTranslationID.Equals(value). Assigning the current value therefore raises
			' no notification and keeps the cache. Every value-typed property below uses the same
			' pattern.
			If (CObj(_polledDataTranslationID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _polledDataTranslationID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_polledDataTranslationID) IsNot Nothing) Then
				_polledDataTranslationID = value
				OnPropertyChanged("PolledDataTranslationID")
				_items = Nothing
			End If
		End Set
   End Property

   <DebuggerBrowsable(DebuggerBrowsableState.Never)>
   Private _entityID As Long
   Public Overridable Property EntityID() As Long
     Get
       Return _entityID
     End Get
     Set(ByVal value As Long)
       If (CObj(_entityID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _entityID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_entityID) IsNot Nothing) Then
         _entityID = value
         OnPropertyChanged("EntityID")
         _items = Nothing
       End If
     End Set
   End Property

   <DebuggerBrowsable(DebuggerBrowsableState.Never)>
   Private _pOSConfigID As Long
   Public Overridable Property POSConfigID() As Long
     Get
       Return _pOSConfigID
     End Get
     Set(ByVal value As Long)
       If (CObj(_pOSConfigID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _pOSConfigID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pOSConfigID) IsNot Nothing) Then
         _pOSConfigID = value
         OnPropertyChanged("POSConfigID")
         _items = Nothing
       End If
     End Set
   End Property

   <DebuggerBrowsable(DebuggerBrowsableState.Never)>
   Private _useDefault As Integer
   Public Overridable Property UseDefault() As Integer
     Get
       Return _useDefault
     End Get
     Set(ByVal value As Integer)
       If (CObj(_useDefault) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _useDefault.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_useDefault) IsNot Nothing) Then
         _useDefault = value
         OnPropertyChanged("UseDefault")
         _items = Nothing
       End If
     End Set
   End Property

   <DebuggerBrowsable(DebuggerBrowsableState.Never)>
   Private _typeCode As Type
   ''' <summary>
   ''' Type here is the nested enum, not System.Type, so the value is one of the four kinds or
   ''' another integer cast to the enum.
   ''' </summary>
   Public Overridable Property TypeCode() As Type
     Get
       Return _typeCode
     End Get
     Set(ByVal value As Type)
       If (CObj(_typeCode) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _typeCode.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_typeCode) IsNot Nothing) Then
         _typeCode = value
         OnPropertyChanged("TypeCode")
         _items = Nothing
       End If
     End Set
   End Property

   <DebuggerBrowsable(DebuggerBrowsableState.Never)>
   Private _pollCode As String
   Public Overridable Property PollCode() As String
     Get
       Return _pollCode
     End Get
     Set(ByVal value As String)
       ' The first clause catches a change from Nothing to a string before the second runs, so
       ' Equals is never called on a Nothing field. String.Equals is ordinal, so changing "abc" to
       ' "ABC" counts as a change. The third clause catches a change to Nothing.
       If (_pollCode Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _pollCode.Equals(value)) OrElse (value Is Nothing AndAlso _pollCode IsNot Nothing) Then
         _pollCode = value
         OnPropertyChanged("PollCode")
         _items = Nothing
       End If
     End Set
   End Property

   <DebuggerBrowsable(DebuggerBrowsableState.Never)>
   Private _pollCodeID As Long
   Public Overridable Property PollCodeID() As Long
     Get
       Return _pollCodeID
     End Get
     Set(ByVal value As Long)
       If (CObj(_pollCodeID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _pollCodeID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pollCodeID) IsNot Nothing) Then
         _pollCodeID = value
         OnPropertyChanged("PollCodeID")
         _items = Nothing
       End If
     End Set
   End Property

   <DebuggerBrowsable(DebuggerBrowsableState.Never)>
   Private _systemCode As String
   Public Overridable Property SystemCode() As String
     Get
       Return _systemCode
     End Get
     Set(ByVal value As String)
       If (_systemCode Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _systemCode.Equals(value)) OrElse (value Is Nothing AndAlso _systemCode IsNot Nothing) Then
         _systemCode = value
         OnPropertyChanged("SystemCode")
         _items = Nothing
       End If
     End Set
   End Property

   <DebuggerBrowsable(DebuggerBrowsableState.Never)>
   Private _systemCodeID As Long
   Public Overridable Property SystemCodeID() As Long
     Get
       Return _systemCodeID
     End Get
     Set(ByVal value As Long)
       If (CObj(_systemCodeID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _systemCodeID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_systemCodeID) IsNot Nothing) Then
         _systemCodeID = value
         OnPropertyChanged("SystemCodeID")
         _items = Nothing
       End If
     End Set
   End Property

   ''' <summary>
   ''' Leaves numbers at 0, strings at Nothing and TypeCode at ControlInfoID, unlike Empty, which
   ''' uses MinValue markers and empty strings.
   ''' </summary>
   Public Sub New()
	End Sub

	''' <summary>
	''' Assigns the fields directly, so no change notification is raised during construction.
	''' </summary>
	Public Sub New(ByVal polledDataTranslationID_ As Long, ByVal entityID_ As Long, ByVal pOSConfigID_ As Long, ByVal useDefault_ As Integer, ByVal typeCode_ As Type, ByVal pollCode_ As String, ByVal pollCodeID_ As Long, ByVal systemCode_ As String, ByVal systemCodeID_ As Long)
		MyBase.New()
		_polledDataTranslationID = polledDataTranslationID_
     _entityID = entityID_
     _pOSConfigID = pOSConfigID_
     _useDefault = useDefault_
     _typeCode = typeCode_
     _pollCode = pollCode_
     _pollCodeID = pollCodeID_
     _systemCode = systemCode_
     _systemCodeID = systemCodeID_
	End Sub

	Public Sub New(ByVal reader As IDataReader)
		Me.New(reader, True)
	End Sub

	''' <summary>
	''' Reads only the row the reader is currently on and never calls Read. The string fallbacks
	''' passed here are Nothing, whereas the dictionary constructor passes String.Empty, so the two
	''' paths can disagree for a missing code.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
		MyBase.New()
		_polledDataTranslationID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "PolledDataTranslationID", Long.MinValue)
     _entityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
     _pOSConfigID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "POSConfigID", Long.MinValue)
     _useDefault = MxDataUtility.TryGetValueFromReader(Of Integer)(reader, "UseDefault", Integer.MinValue)
     ' Nothing as an enum fallback is its 0 member, so the fallback passed here equals
     ' ControlInfoID and cannot be told apart from it.
     _typeCode = MxDataUtility.TryGetValueFromReader(Of Type)(reader, "TypeCode", Nothing)
     _pollCode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "PollCode", Nothing)
     _pollCodeID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "PollCodeID", Long.MinValue)
     _systemCode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "SystemCode", Nothing)
     _systemCodeID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "SystemCodeID", Long.MinValue)

     If closeAfterRead Then
			reader.Close()
		End If
	End Sub

	Public Sub New(ByVal dictionary As IDictionary)
		MyBase.New()
		_polledDataTranslationID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "PolledDataTranslationID", Long.MinValue)
     _entityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
     _pOSConfigID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "POSConfigID", Long.MinValue)
     _useDefault = MxDataUtility.TryGetValueFromDictionary(Of Integer)(dictionary, "UseDefault", Integer.MinValue)
     _typeCode = MxDataUtility.TryGetValueFromDictionary(Of Type)(dictionary, "TypeCode", Nothing)
     _pollCode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "PollCode", String.Empty)
     _pollCodeID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "PollCodeID", Long.MinValue)
     _systemCode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "SystemCode", String.Empty)
     _systemCodeID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "SystemCodeID", Long.MinValue)
	End Sub

	<XmlIgnore()>
	Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
		Get
			' Rebuilt from the fields only after a setter has cleared the cache. TypeCode is
			' stored as a boxed enum value and the code strings as they are, possibly Nothing.
			If _items Is Nothing Then
				_items = New Dictionary(Of String, Object)
				_items.Add("PolledDataTranslationID", _polledDataTranslationID)
         _items.Add("EntityID", _entityID)
         _items.Add("POSConfigID", _pOSConfigID)
         _items.Add("UseDefault", _useDefault)
         _items.Add("TypeCode", _typeCode)
         _items.Add("PollCode", _pollCode)
         _items.Add("PollCodeID", _pollCodeID)
         _items.Add("SystemCode", _systemCode)
         _items.Add("SystemCodeID", _systemCodeID)
			End If
			Return _items
		End Get
	End Property

	<DebuggerBrowsable(DebuggerBrowsableState.Never)>
	Private Shared _empty As PolledDataTranslation
	''' <summary>
	''' Built once and shared. Values go through the property setters, so each change raises
	''' OnPropertyChanged on the new instance. Setting TypeCode to Nothing leaves it at
	''' ControlInfoID, which equals its current value, so that assignment raises nothing.
	''' </summary>
	Public Shared ReadOnly Property Empty() As PolledDataTranslation
		Get
			If _empty Is Nothing Then
				_empty = New PolledDataTranslation
				With _empty
					.PolledDataTranslationID = Long.MinValue
           .EntityID = Long.MinValue
           .POSConfigID = Long.MinValue
           .UseDefault = Integer.MinValue
           .TypeCode = Nothing
           .PollCode = string.Empty
           .PollCodeID = Long.MinValue
           .SystemCode = string.Empty
           .SystemCodeID = Long.MinValue

         End With
			End If
			Return _empty
		End Get
	End Property

   Public Shared Function PropertyInformation() As PropertyInfoCollection
		Dim pic As New PropertyInfoCollection
		' System.Type is written out in full because inside this class Type names the nested enum.
		Dim t As System.Type = GetType(PolledDataTranslation)
		pic.Add(t.GetProperty("PolledDataTranslationID"))
		pic.Add(t.GetProperty("EntityID"))
     pic.Add(t.GetProperty("POSConfigID"))
     pic.Add(t.GetProperty("UseDefault"))
     pic.Add(t.GetProperty("TypeCode"))
     pic.Add(t.GetProperty("PollCode"))
     pic.Add(t.GetProperty("PollCodeID"))
     pic.Add(t.GetProperty("SystemCode"))
     pic.Add(t.GetProperty("SystemCodeID"))

     Return pic
	End Function

	''' <summary>
	''' Returns the same collection as PropertyInformation, built fresh on each call.
	''' </summary>
	Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
		Return PropertyInformation()
	End Function

End Class
