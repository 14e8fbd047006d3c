' Defines a threshold record holding an id, a parent key, a name, a message, a unit and a numeric
' value, plus keyed collections of thresholds and of Rule objects. A property setter acts only
' when the value really changes: it raises a change notification and clears the cached Items
' dictionary, which is rebuilt from the fields on the next read. PropertyInformation lists the
' same six properties by reflection, and the collections pass that list to the data readers they
' create. Both collections look items up by Key, skip duplicates in AddRange and replace items
' through ChangeItem.
#Region "Imports"
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Linq
Imports RENVATEC.Utilities
Imports Brinofen.Common.Domain
Imports System.Reflection
Imports System.Data
#End Region

Namespace BaseSystem.Rules

	''' <summary>
	''' Schwelle, Basisdatenklasse
	''' </summary>
    <Serializable()> _
	Public Class Threshold
        Inherits EntityBase

		''' <summary>
		''' The constructors write these backing fields directly, so building an object raises no
		''' change notification and leaves _items empty until Items is first read.
		''' </summary>
		Private _id As String
		Private _parentKey As String
		Private _name As String
		Private _message As String
		Private _unit As ThresholdUnit = ThresholdUnit.Absolute
		Private _value As Double = 0.0
		Private Shared _empty As Threshold

#Region "Properties"

		''' <summary>
		''' Id der Schwelle, derzeit wird Class + Selection als Schlüssel benutzt
		''' </summary>
		Public Overridable Property Id As String
			Get
				Return _id
			End Get
			Set(value As String)
				' The three null-aware branches let a change through only when old and new differ.
				' Short-circuiting means _id.Equals runs only when _id is set, so "A" to "A" or
				' Nothing to Nothing does nothing, while Nothing to "A" notifies.
				If (_id Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _id.Equals(value)) OrElse (value Is Nothing AndAlso _id IsNot Nothing)) Then
					_id = value
					OnPropertyChanged("Id")
					' Clearing the cache makes Items return the new value instead of the snapshot
					' taken before this change.
					_items = Nothing
				End If
			End Set
		End Property

		''' <summary>
		''' Mantis 3355, zusätzliches Feld ParentKey einführen, 
		''' da LinkQuota 1 zu n Regeln hat
		''' </summary>
		Public Overridable Property ParentKey As String
			Get
				Return _parentKey
			End Get
			Set(value As String)
				If (_parentKey Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _parentKey.Equals(value)) OrElse (value Is Nothing AndAlso _parentKey IsNot Nothing)) Then
					_parentKey = value
					OnPropertyChanged("ParentKey")
					_items = Nothing
				End If
			End Set
		End Property

		''' <summary>
		''' Name der Schwelle
		''' </summary>
		Public Overridable Property Name As String
			Get
				Return _name
			End Get
			Set(value As String)
				If (_name Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _name.Equals(value)) OrElse (value Is Nothing AndAlso _name IsNot Nothing)) Then
					_name = value
					OnPropertyChanged("Name")
					_items = Nothing
				End If
			End Set
		End Property

		''' <summary>
		''' Nachricht der Schwelle
		''' </summary>
		Public Overridable Property Message As String
			Get
				Return _message
			End Get
			Set(value As String)
				If (_message Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _message.Equals(value)) OrElse (value Is Nothing AndAlso _message IsNot Nothing)) Then
					_message = value
					OnPropertyChanged("Message")
					_items = Nothing
				End If
			End Set
		End Property

		''' <summary>
		''' Einheit der Schwelle
		''' </summary>
		Public Overridable Property Unit As ThresholdUnit
			Get
				Return _unit
			End Get
			Set(value As ThresholdUnit)
				' A boxed enum is never Nothing, so the Is Nothing tests are always false and only
				' Equals decides whether Unit changed.
				If (CObj(_unit) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _unit.Equals(CObj(value))) OrElse (CObj(value) Is Nothing AndAlso CObj(_unit) IsNot Nothing)) Then
					_unit = value
					OnPropertyChanged("Unit")
					_items = Nothing
				End If
			End Set
		End Property

		''' <summary>
		''' Der Wert der Schwelle
		''' </summary>
		Public Overridable Property Value As Double
			Get
				Return _value
			End Get
			Set(value As Double)
				' Double is also a value type, so only Equals counts here; Double.Equals treats
				' NaN as equal to NaN, so setting NaN twice notifies only once.
				If (CObj(_value) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _value.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_value) IsNot Nothing)) Then
					_value = value
					OnPropertyChanged("Value")
					_items = Nothing
				End If
			End Set
		End Property

		''' <summary>
		''' Leere Schwelle
		''' </summary>
		''' <value>The empty.</value>
		Public Shared ReadOnly Property Empty As Threshold
			Get
				' Every call returns the same shared instance, built once through the setters, so
				' a change made through it is seen by every later caller of Empty.
				If _empty Is Nothing Then
					_empty = New Threshold
					With _empty
						.Id = String.Empty
						.ParentKey = String.Empty
						.Name = String.Empty
						.Message = String.Empty
						.Unit = ThresholdUnit.Absolute
						.Value = 0.0
					End With
				End If
				Return _empty
			End Get
		End Property
#End Region

#Region "Events"
		Public Event ThresholdReached As EventHandler(Of ThresholdEventArgs)
		Public Event ThresholdExceeded As EventHandler(Of ThresholdEventArgs)

#End Region

#Region "Constructors"
		''' <summary>
		''' Neue Schwelle
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Unlike the setters, this stores the arguments unchanged, including Nothing strings.
		''' </summary>
		Public Sub New(id As String, parentKey As String, name As String, message As String, unit As ThresholdUnit, value As Double)
			_id = id
			_parentKey = parentKey
			_name = name
			_message = message
			_unit = unit
			_value = value
		End Sub

#End Region


#Region "Read functions"
		''' <summary>
		''' Liest den Datensatz aus einem Dictionary und erstellt ein neues Objekt.
		''' </summary>
		''' <param name="dictionary">Dictionary</param>
		Public Sub New(dictionary As IDictionary)
			' Each lookup passes its own fallback, so a dictionary that has only "Name" gives Id
			' "", Unit Absolute and Value 0.0.
			_id = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Id", String.Empty)
			_parentKey = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "ParentKey", String.Empty)
			_name = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Name", String.Empty)
			_message = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Message", String.Empty)
			_unit = MxDataUtility.TryGetValueFromDictionary(Of ThresholdUnit)(dictionary, "Unit", ThresholdUnit.Absolute)
			_value = MxDataUtility.TryGetValueFromDictionary(Of Double)(dictionary, "Value", 0.0)

		End Sub

		''' <summary>
		''' Snapshot of the six values, keyed by property name; any setter that changes a value sets
		''' it back to Nothing.
		''' </summary>
		Private _items As Dictionary(Of String, Object)
		<System.Xml.Serialization.XmlIgnore> _
		Public Overrides ReadOnly Property Items As System.Collections.Generic.Dictionary(Of String, Object)
			Get
				' Values are copied in when the snapshot is built, so the dictionary returned
				' earlier does not follow later property changes.
				If _items Is Nothing Then
					_items = New System.Collections.Generic.Dictionary(Of String, Object)
					_items.Add("Id", _id)
					_items.Add("ParentKey", _parentKey)
					_items.Add("Name", _name)
					_items.Add("Message", _message)
					_items.Add("Unit", _unit)
					_items.Add("Value", _value)
				End If
				Return _items
			End Get
		End Property

		''' <summary>
		''' Creates the property information.
		''' </summary>
		''' <returns>PropertyInfoCollection.</returns>
		Public Shared Function PropertyInformation() As PropertyInfoCollection
			' The property order is Id, ParentKey, Name, Message, Unit, Value, which matches the
			' order of the keys in Items.
			Dim retVal As New PropertyInfoCollection()
			With GetType(Threshold)
				retVal.Add(.GetProperty("Id"))
				retVal.Add(.GetProperty("ParentKey"))
				retVal.Add(.GetProperty("Name"))
				retVal.Add(.GetProperty("Message"))
				retVal.Add(.GetProperty("Unit"))
				retVal.Add(.GetProperty("Value"))
			End With
			Return retVal
		End Function


		''' <summary>
		''' Liest die Informationen für den MxBusinessObjectDataReader
		''' </summary>
		''' <returns>PropertyInfoCollection.</returns>
		Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
			' The reader gets exactly the same property list as PropertyInformation.
			Return PropertyInformation()
		End Function

#End Region

        ''' <summary>
        ''' ThresholdCollection uses this key. KeyedCollection stores the key when an item is added,
        ''' so changing Id on a threshold that is already in a collection does not move its entry in
        ''' the lookup.
        ''' </summary>
        Public ReadOnly Property Key As String
            Get
                Return Id
            End Get
        End Property
	End Class

#Region "EventArgs"
    ''' <summary>
    ''' Payload for ThresholdReached and ThresholdExceeded: the threshold, the measured value and
    ''' the Rule involved.
    ''' </summary>
    Public Class ThresholdEventArgs
        Inherits System.EventArgs

        Public Sub New()
        End Sub

        Public Property Threshold As Threshold
        Public Property CurrentValue As Double
        Public Property Rule As Rule
    End Class
#End Region

	''' <summary>
	''' Rule collection
	''' </summary>
    <Serializable()> _
	Public Class RuleCollection
        Inherits KeyedCollection(Of String, Rule)

		''' <summary>
		''' Items are indexed by Rule.Key, so Add throws ArgumentException when another rule already
		''' has that key.
		''' </summary>
		Protected Overrides Function GetKeyForItem(item As Rule) As String
			Return item.Key
		End Function


		''' <summary>
		''' The reader goes over this collection and takes its columns from
		''' Rule.ReaderPropertyInformation.
		''' </summary>
		Public Overloads Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of Rule)
			Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of Rule)(Me, Rule.ReaderPropertyInformation)
		End Function


		''' <summary>
		''' Adds a range of items to the collection
		''' </summary>
		''' <param name="rangeToAdd">The range to add.</param>
		Public Overloads Sub AddRange(rangeToAdd As IList(Of Rule))

			' Checking Contains first turns duplicates into skips instead of exceptions; for a
			' range A, B, A' with A' sharing A's key, only A and B are added, and items already
			' present win.
			For Each item As Rule In rangeToAdd
				'einfügen nur falls noch nicht exisitert
				If Not Contains(item.Key) Then
					Me.Add(item)
				End If
			Next item

		End Sub

		''' <summary>
		''' Versucht einen Wert aus der Collection zu holen
		''' </summary>
		''' <param name="key">Der Key</param>
		''' <param name="value">Falls Key gefunden, Value des Items, sonst Default</param>
		''' <param name="defaultValue">Default</param>
		Public Shadows Sub TryGetValue(key As String, ByRef value As Rule,
							  Optional ByVal defaultValue As Rule = Nothing)
			' KeyedCollection.Contains throws ArgumentNullException for a Nothing key, so key must
			' be set; a missing key returns defaultValue, which is Nothing unless one is given.
			If Me.Contains(key) Then
				value = Me.Item(key)
			Else
				value = defaultValue
			End If
		End Sub

        Public Shadows Sub ChangeItem(index As Integer, item As Rule)
            Me.SetItem(index, item)
        End Sub

        Public Shadows Sub ChangeItem(item As Rule)
            ' IndexOf uses the list's equality check, not the key; an item that is not found gives
            ' -1, and SetItem then throws ArgumentOutOfRangeException.
            Dim index = Me.Items.IndexOf(item)
            Me.SetItem(index, item)
        End Sub
    End Class

	''' <summary>
	''' Schwellen
	''' </summary>
    <Serializable()> _
	Public Class ThresholdCollection
        Inherits KeyedCollection(Of String, Threshold)

        ''' <summary>
        ''' Keyed by Threshold.Key, which is the Id, so two thresholds with the same Id cannot both
        ''' be added with Add.
        ''' </summary>
        Protected Overrides Function GetKeyForItem(item As Threshold) As String
            Return item.Key
        End Function


        Public Overloads Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of Threshold)
            Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of Threshold)(Me, Threshold.ReaderPropertyInformation)
        End Function


        ''' <summary>
        ''' Adds a range of items to the collection
        ''' </summary>
        ''' <param name="rangeToAdd">The range to add.</param>
        Public Overloads Sub AddRange(rangeToAdd As IList(Of Threshold))

            ' Same rule as in RuleCollection: the first item with a given key wins, and later ones
            ' are silently dropped.
            For Each item As Threshold In rangeToAdd
                'einfügen nur falls noch nicht exisitert
                If Not Contains(item.Key) Then
                    Me.Add(item)
                End If
            Next item

        End Sub

        ''' <summary>
        ''' Versucht einen Wert aus der Collection zu holen
        ''' </summary>
        ''' <param name="key">Der Key</param>
        ''' <param name="value">Falls Key gefunden, Value des Items, sonst Default</param>
        ''' <param name="defaultValue">Default</param>
        Public Shadows Sub TryGetValue(key As String, ByRef value As Threshold,
                              Optional ByVal defaultValue As Threshold = Nothing)
            ' A Nothing key throws in Contains, and a missing key gives defaultValue.
            If Me.Contains(key) Then
                value = Me.Item(key)
            Else
                value = defaultValue
            End If
        End Sub

        Public Shadows Sub ChangeItem(index As Integer, item As Threshold)
            Me.SetItem(index, item)
        End Sub

        Public Shadows Sub ChangeItem(item As Threshold)
            ' The item is found by equality; if it is absent, the index is -1 and SetItem throws.
            Dim index = Me.Items.IndexOf(item)
            Me.SetItem(index, item)
        End Sub
    End Class
End Namespace
