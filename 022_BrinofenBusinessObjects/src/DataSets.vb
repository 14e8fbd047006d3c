' Defines two business objects that each hold one record's values, plus a typed list for one of
' them. Each object can be filled from explicit values, the current row of an IDataReader, an
' IDictionary, or another instance. It exposes its values as a name-to-value dictionary through
' Items and as reflected properties through PropertyInformation. Items is built lazily into
' _items, and every property setter sets _items to Nothing, so the next read rebuilds it from the
' current fields. The list reads rows from a reader into objects and can wrap itself back into an
' MxBusinessObjectDataReader over the PropertyInformation set.
Imports RENVATEC.Utilities

<Serializable()> _
Public Class ImportMapSourceJobs
	Inherits MxBusinessObject

#Region "Fields"
	''' <summary>
	''' Backing fields are hidden from debugger variable windows, so the public properties are what
	''' a debugger shows; _items below carries no such attribute.
	''' </summary>
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _importMapSourceID As Long
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _importEntityID As Long
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _sourceJobCode As String
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private _jobID As Long

	''' <summary>
	''' Shared instance handed out by Empty; it stays Nothing until Empty is first read.
	''' </summary>
	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private Shared _empty As ImportMapSourceJobs
	''' <summary>
	''' Cache for Items. Nothing means not built yet or out of date, so any code that changes a
	''' field must reset it, or Items keeps returning the old values.
	''' </summary>
	Private _items As Dictionary(Of String, Object)
#End Region

#Region "Properties"
	''' <summary>
	''' Items reads the backing fields directly, so an override of this or any other property here
	''' does not change what Items reports.
	''' </summary>
	Public Overridable Property ImportMapSourceID() As Long
		Get
			Return _importMapSourceID
		End Get
		Set(ByVal value As Long)
			_importMapSourceID = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property ImportEntityID() As Long
		Get
			Return _importEntityID
		End Get
		Set(ByVal value As Long)
			_importEntityID = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property SourceJobCode() As String
		Get
			Return _sourceJobCode
		End Get
		Set(ByVal value As String)
			_sourceJobCode = value
			_items = Nothing
		End Set
	End Property

	Public Overridable Property JobID() As Long
		Get
			Return _jobID
		End Get
		Set(ByVal value As Long)
			_jobID = value
			_items = Nothing
		End Set
	End Property
#End Region

#Region "Constructors"
	Public Sub New()
	End Sub

	''' <summary>
	''' Assigns fields directly without touching _items, which is still Nothing, so the first Items
	''' read builds from these values.
	''' </summary>
	Public Sub New(ByVal importMapSourceID As Long, ByVal importEntityID As Long, ByVal sourceJobCode As String, ByVal jobID As Long)
		_importMapSourceID = importMapSourceID
		_importEntityID = importEntityID
		_sourceJobCode = sourceJobCode
		_jobID = jobID
	End Sub

	''' <summary>
	''' Reads only the row the reader is on now, so the caller must already have called Read. The
	''' defaults passed are Long.MinValue for the IDs and Nothing for SourceJobCode, while the
	''' dictionary constructor and Empty use String.Empty for that field.
	''' </summary>
	Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
		_importMapSourceID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ImportMapSourceID", Long.MinValue)
		_importEntityID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ImportEntityID", Long.MinValue)
		_sourceJobCode = MxDataUtility.TryGetValueFromReader(Of String)(reader, "SourceJobCode", Nothing)
		_jobID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "JobID", Long.MinValue)
		' Closing by default suits a single-row read; the list constructor passes False so it can
		' keep advancing the same reader.
		If closeAfterRead Then reader.Close()
	End Sub

	''' <summary>
	''' Uses the same key names as the reader constructor, but SourceJobCode defaults to
	''' String.Empty instead of Nothing.
	''' </summary>
	Public Sub New(ByVal dictionary As IDictionary)
		_importMapSourceID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ImportMapSourceID", Long.MinValue)
		_importEntityID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ImportEntityID", Long.MinValue)
		_sourceJobCode = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "SourceJobCode", String.Empty)
		_jobID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "JobID", Long.MinValue)
	End Sub

	''' <summary>
	''' Copies through the properties, so overrides on the source are read and each setter runs;
	''' source must not be Nothing.
	''' </summary>
	Public Sub New(ByVal source As ImportMapSourceJobs)
		ImportMapSourceID = source.ImportMapSourceID
		ImportEntityID = source.ImportEntityID
		SourceJobCode = source.SourceJobCode
		JobID = source.JobID
	End Sub
#End Region

#Region "Public Methods"
	''' <summary>
	''' XmlIgnore keeps this derived cache out of XML serialization. Values are copied into the
	''' dictionary when it is built, and setters discard it rather than update it. For example,
	''' after JobID = 5 the next read builds a new dictionary whose JobID entry is 5.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()> _
	Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
		Get
			If _items Is Nothing Then
				_items = New Dictionary(Of String, Object)
				_items.Add("ImportMapSourceID", _importMapSourceID)
				_items.Add("ImportEntityID", _importEntityID)
				_items.Add("SourceJobCode", _sourceJobCode)
				_items.Add("JobID", _jobID)
			End If
			Return _items
		End Get
	End Property

	''' <summary>
	''' Built on first access and shared after that, so every later call returns the same instance,
	''' with Long.MinValue IDs and an empty SourceJobCode.
	''' </summary>
	Public Shared ReadOnly Property Empty() As ImportMapSourceJobs
		Get
			If _empty Is Nothing Then
				_empty = New ImportMapSourceJobs
				With _empty
					.ImportMapSourceID = Long.MinValue
					.ImportEntityID = Long.MinValue
					.SourceJobCode = String.Empty
					.JobID = Long.MinValue
				End With
			End If
			Return _empty
		End Get
	End Property

	''' <summary>
	''' Builds a new collection on each call, adding properties in the same order as the Items keys.
	''' </summary>
	Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
		Dim info As New RENVATEC.Utilities.PropertyInfoCollection()
		Dim type As Type = GetType(ImportMapSourceJobs)
		info.Add(type.GetProperty("ImportMapSourceID"))
		info.Add(type.GetProperty("ImportEntityID"))
		info.Add(type.GetProperty("SourceJobCode"))
		info.Add(type.GetProperty("JobID"))
		Return info
	End Function

	''' <summary>
	''' Returns exactly the PropertyInformation set.
	''' </summary>
	Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
		Return ImportMapSourceJobs.PropertyInformation()
	End Function
#End Region

End Class

''' <summary>
''' Follows the same pattern as ImportMapSourceJobs with two fields. Its properties are not
''' Overridable, and it has no ReaderPropertyInformation, so its list passes PropertyInformation
''' directly.
''' </summary>
<Serializable()> _
Public Class ImportMapSourceSystem
    Inherits MxBusinessObject

#Region "Fields"
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _importMapSourceID As Long
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _sourceSystemName As String

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private Shared _empty As ImportMapSourceSystem
    Private _items As Dictionary(Of String, Object)
#End Region

#Region "Properties"
    Public Property ImportMapSourceID() As Long
        Get
            Return _importMapSourceID
        End Get
        Set(ByVal value As Long)
            _importMapSourceID = value
            _items = Nothing
        End Set
    End Property

    Public Property SourceSystemName() As String
        Get
            Return _sourceSystemName
        End Get
        Set(ByVal value As String)
            _sourceSystemName = value
            _items = Nothing
        End Set
    End Property
#End Region

#Region "Constructors"
    Public Sub New()
    End Sub

    Public Sub New(ByVal importMapSourceID As Long, ByVal sourceSystemName As String)
        _importMapSourceID = importMapSourceID
        _sourceSystemName = sourceSystemName
    End Sub

    ''' <summary>
    ''' Reads the current row only. SourceSystemName defaults to Nothing here, but to String.Empty
    ''' in the dictionary constructor and Empty.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _importMapSourceID = MxDataUtility.TryGetValueFromReader(Of Long)(reader, "ImportMapSourceID", Long.MinValue)
        _sourceSystemName = MxDataUtility.TryGetValueFromReader(Of String)(reader, "SourceSystemName", Nothing)
        If closeAfterRead Then reader.Close()
    End Sub

    Public Sub New(ByVal dictionary As IDictionary)
        _importMapSourceID = MxDataUtility.TryGetValueFromDictionary(Of Long)(dictionary, "ImportMapSourceID", Long.MinValue)
        _sourceSystemName = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "SourceSystemName", String.Empty)
    End Sub

    Public Sub New(ByVal source As ImportMapSourceSystem)
        ImportMapSourceID = source.ImportMapSourceID
        SourceSystemName = source.SourceSystemName
    End Sub
#End Region

#Region "Public Methods"
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("ImportMapSourceID", _importMapSourceID)
                _items.Add("SourceSystemName", _sourceSystemName)
            End If
            Return _items
        End Get
    End Property

    Public Shared ReadOnly Property Empty() As ImportMapSourceSystem
        Get
            If _empty Is Nothing Then
                _empty = New ImportMapSourceSystem
                With _empty
                    .ImportMapSourceID = Long.MinValue
                    .SourceSystemName = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property

    Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Dim info As New RENVATEC.Utilities.PropertyInfoCollection()
        Dim type As Type = GetType(ImportMapSourceSystem)
        info.Add(type.GetProperty("ImportMapSourceID"))
        info.Add(type.GetProperty("SourceSystemName"))
        Return info
    End Function
#End Region

End Class

<Serializable()> _
Public Class ImportMapSourceSystemList
    Inherits List(Of ImportMapSourceSystem)

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Advances the reader itself and builds one object per row with closeAfterRead False, so the
    ''' reader stays open through the loop. Afterwards it closes the reader unless it is already
    ''' closed, and this constructor offers no way to keep it open. A reader with no rows gives an
    ''' empty list.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        MyBase.New()
        Do While reader.Read()
            Me.Add(New ImportMapSourceSystem(reader, False))
        Loop
        If Not reader.IsClosed() Then
            reader.Close()
        End If
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' ToArray plus array covariance lets the elements pass as MxBusinessObject. The result is a
    ''' new list holding the same object references, so adding to or removing from it leaves this
    ''' list unchanged.
    ''' </summary>
    Public Function ToBusinessObjectList() As List(Of MxBusinessObject)
        Return New List(Of MxBusinessObject)(Me.ToArray())
    End Function

    ''' <summary>
    ''' Pairs this list with the ImportMapSourceSystem property set to expose its contents as a data
    ''' reader.
    ''' </summary>
    Public Function CreateReader() As MxBusinessObjectDataReader(Of ImportMapSourceSystem)
        Return (New RENVATEC.Utilities.MxBusinessObjectDataReader(Of ImportMapSourceSystem)(Me, ImportMapSourceSystem.PropertyInformation()))
    End Function
#End Region

End Class
