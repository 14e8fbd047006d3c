''' <summary>Strongly Typed BusinessObject For table: TrafficDataEntry</summary>
<Serializable()> _
Public Class TrafficDataEntry
    Inherits Brinofen.Common.Domain.EntityBase


    ''' <summary>
    ''' The backing fields are written directly by the positional and dictionary constructors, which
    ''' skip change notification. The debugger attribute hides them so only the properties show.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Dim _entityID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Dim _storeNumber As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Dim _businessDay As Date
    ''' <summary>
    ''' Starts at 0, the same default that Empty and the dictionary constructor use for this field.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Dim _readingMinutes As Integer = 0
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Dim _trafficCount As Integer
    ''' <summary>
    ''' Cache for the shared instance returned by Empty, created on first access.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As TrafficDataEntry
    ''' <summary>
    ''' Snapshot of the field values built on demand by Items. Each setter that actually changes a
    ''' value resets it to Nothing so that the next read rebuilds it.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

    ''' <summary>This is what we can use for serializing the object to xml text file</summary>
    Public Function SerializeToXml() As String
        ' The Using block disposes the StringWriter even if Serialize throws; the string is taken
        ' before disposal.
        Using textWriter As New System.IO.StringWriter()
            ' Items carries XmlIgnore, so the cached dictionary is left out of the XML.
            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(TrafficDataEntry))
            serializer.Serialize(textWriter, Me)
            Dim outputString As String = textWriter.ToString
            Return outputString


        End Using
    End Function


    ''' <summary>
    ''' Gets or sets EntityID. EntityID is the common location for inventory, reservations, etc....
    ''' </summary>
    Public Overridable Property EntityID() As Long
        Get
            Return _entityID
        End Get
        Set(ByVal value As Long)
            ' _entityID and value are boxed Longs, so the Is Nothing tests are never true and the
            ' condition reduces to inequality. Setting 5 over 5 raises no event and keeps the
            ' Items cache, while 5 to 6 raises "EntityID" and clears it.
            If (CObj(_entityID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _entityID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_entityID) IsNot Nothing) Then
                _entityID = value
                Me.OnPropertyChanged("EntityID")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets StoreNumber. Store Number from a third-party point-of-sale system.
    ''' </summary>
    Public Overridable Property StoreNumber() As String
        Get
            Return _storeNumber
        End Get
        Set(ByVal value As String)
            ' This is the only setter where Nothing can occur; each null case is checked before
            ' Equals is called on _storeNumber. The comparison is ordinal and case-sensitive, so
            ' "a" to "A" counts as a change, and so do Nothing to "" and "" to Nothing.
            If (_storeNumber Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _storeNumber.Equals(value)) OrElse (value Is Nothing AndAlso _storeNumber IsNot Nothing) Then
                _storeNumber = value
                Me.OnPropertyChanged("StoreNumber")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets BusinessDay. A strategic business date from a third-party point-of-sale system.
    ''' </summary>
    Public Overridable Property BusinessDay() As Date
        Get
            Return _businessDay
        End Get
        Set(ByVal value As Date)
            ' Date is a value type, so only the Equals test matters. DateTime.Equals compares
            ' ticks, so two equal instants with different Kind count as unchanged.
            If (CObj(_businessDay) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _businessDay.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_businessDay) IsNot Nothing) Then
                _businessDay = value
                Me.OnPropertyChanged("BusinessDay")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets ReadingMinutes. Time of traffic count in minutes from the beginning of the day.
    ''' </summary>
    Public Overridable Property ReadingMinutes() As Integer
        Get
            Return _readingMinutes
        End Get
        Set(ByVal value As Integer)
            ' Same pattern as EntityID: a change is detected only when the integers differ.
            If (CObj(_readingMinutes) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _readingMinutes.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_readingMinutes) IsNot Nothing) Then
                _readingMinutes = value
                Me.OnPropertyChanged("ReadingMinutes")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets TrafficCount. Integer from a third-party point-of-sale system.
    ''' </summary>
    Public Overridable Property TrafficCount() As Integer
        Get
            Return _trafficCount
        End Get
        Set(ByVal value As Integer)
            ' Same rule: an unchanged count raises no event and keeps the Items cache.
            If (CObj(_trafficCount) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse (CObj(value) IsNot Nothing AndAlso Not _trafficCount.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_trafficCount) IsNot Nothing) Then
                _trafficCount = value
                Me.OnPropertyChanged("TrafficCount")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>Default constructor</summary>
    Public Sub New()
    End Sub

    ''' <summary>Create a new TrafficDataEntry and set the fields</summary>
    Public Sub New( _
                    ByVal entityID As Long, _
                    ByVal storeNumber As String, _
                    ByVal businessDay As Date, _
                    ByVal readingMinutes As Integer, _
                    ByVal trafficCount As Integer)
        ' Plain field writes, so a newly built entry raises no OnPropertyChanged events.
        _entityID = entityID
        _storeNumber = storeNumber
        _businessDay = businessDay
        _readingMinutes = readingMinutes
        _trafficCount = trafficCount
    End Sub

    ''' <summary>Creates a new object from an object dictionary</summary>
    Public Sub New(ByVal dictionary As IDictionary)
        ' Each key falls back to the given default, and these are the same sentinels that Empty
        ' uses: Long.MinValue, String.Empty, DATETIME_NULL, 0 and Integer.MinValue.
        _entityID = Common.Data.DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
        _storeNumber = Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "StoreNumber", String.Empty)
        _businessDay = Common.Data.DataHelper.TryGetValueFromDictionary(Of Date)(dictionary, "BusinessDay", RENVATEC.Utilities.MxConstants.DATETIME_NULL)
        _readingMinutes = Common.Data.DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "ReadingMinutes", 0)
        _trafficCount = Common.Data.DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "TrafficCount", Integer.MinValue)
    End Sub

    ''' <summary>Copy constructor</summary>
    Public Sub New(ByVal source As TrafficDataEntry)
        ' The copy goes through the setters, so an event fires only where the source differs from
        ' the fresh defaults. ReadingMinutes 0 matches the initial 0 and raises nothing, while
        ' StoreNumber "12" differs from Nothing and raises "StoreNumber".
        EntityID = source.EntityID
        StoreNumber = source.StoreNumber
        BusinessDay = source.BusinessDay
        ReadingMinutes = source.ReadingMinutes
        TrafficCount = source.TrafficCount
    End Sub

    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Built once and then reused until a setter changes a value. Keys match the property
            ' names, and the values are the field values at build time.
            If (_items Is Nothing) Then
                _items = New Dictionary(Of String, Object)()
                _items.Add("EntityID", _entityID)
                _items.Add("StoreNumber", _storeNumber)
                _items.Add("BusinessDay", _businessDay)
                _items.Add("ReadingMinutes", _readingMinutes)
                _items.Add("TrafficCount", _trafficCount)
            End If

            ' Returns the cached dictionary itself, so edits by a caller persist until the next
            ' setter change discards it.
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Returns the same instance on every call. Its properties stay settable, so a change made
    ''' through one caller is seen by every later caller.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As TrafficDataEntry
        Get
            If (_empty Is Nothing) Then
                ' Values are assigned through the setters, so the sentinels pass the change
                ' checks; ReadingMinutes 0 matches the field default and raises no event.
                _empty = New TrafficDataEntry()
                With _empty
                    .EntityID = Long.MinValue
                    .StoreNumber = String.Empty
                    .BusinessDay = RENVATEC.Utilities.MxConstants.DATETIME_NULL
                    .ReadingMinutes = 0
                    .TrafficCount = Integer.MinValue

                End With
            End If
            Return _empty


        End Get
    End Property

    ''' <summary>Returns a description of the properties in this class for use in binding and reflection</summary>
    Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        ' Properties are added in declaration order, and ReaderPropertyInformation passes this
        ' same collection to readers.
        Dim retVal As New RENVATEC.Utilities.PropertyInfoCollection()

        Dim t As Type = GetType(TrafficDataEntry)

        retVal.Add(t.GetProperty("EntityID"))
        retVal.Add(t.GetProperty("StoreNumber"))
        retVal.Add(t.GetProperty("BusinessDay"))
        retVal.Add(t.GetProperty("ReadingMinutes"))
        retVal.Add(t.GetProperty("TrafficCount"))


        Return retVal
    End Function

    ''' <summary>
    ''' CreateReader in TrafficDataEntryList passes this collection to the reader it builds.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Return PropertyInformation()
    End Function

End Class

''' <summary>List of TrafficDataEntry</summary>
<Serializable()> _
Public Class TrafficDataEntryList
    Inherits List(Of TrafficDataEntry)

#Region " Constructors "

#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal collection As IEnumerable(Of TrafficDataEntry))
        ' Copies references, so the new list shares the same entry objects as the source.
        MyBase.New(collection)
    End Sub

#Region " Properties "

#End Region


#Region " Methods "

    ''' <summary>
    ''' Convert to List(of Common.Domain.EntityBase) without needing to cast each member ie. ctype(current,common.domain.entitybase)
    ''' </summary>
    Public Function ToBaseList() As List(Of Common.Domain.EntityBase)
        ' Only the container is new; the elements are the same TrafficDataEntry objects typed as
        ' their base class.
        Return New List(Of Common.Domain.EntityBase)(Me.ToArray())

    End Function

    Public Function CreateReader() As RENVATEC.Utilities.MxBusinessObjectDataReader(Of TrafficDataEntry)
        Return New RENVATEC.Utilities.MxBusinessObjectDataReader(Of TrafficDataEntry)(Me, TrafficDataEntry.ReaderPropertyInformation)
    End Function

    ''' <summary>
    ''' Each entry goes through the copy constructor, so changing a copy leaves the original
    ''' untouched; an empty list gives an empty copy.
    ''' </summary>
    Public Function Copy() As TrafficDataEntryList

        Dim copyList As New TrafficDataEntryList()
        For Each i As TrafficDataEntry In Me
            copyList.Add(New TrafficDataEntry(i))
        Next
        Return copyList
    End Function

#End Region

End Class
