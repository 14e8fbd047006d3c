''' <summary>
''' Holds an entity id, a period number and a fiscal-year string, loadable from the current row of
''' an IDataReader, an IDictionary, explicit values or another instance. Setters clear the cached
''' Items map so it is rebuilt from current fields, and the shared Empty instance holds the MinValue
''' values and an empty fiscal year.
''' </summary>
<System.Serializable()> _
Public Class OfflineSettings
    Inherits MxBusinessObject

#Region " Private Members "
    Private _entityId As Long
    Private _periodNo As Integer
    Private _fiscalYear As String
    Private _items As Generic.Dictionary(Of String, Object)
#End Region

#Region " Constructors "
    Public Sub New()

    End Sub

    Public Sub New(ByVal entityId As Long, ByVal periodNo As Integer, ByVal fiscalYear As String)
        _entityId = entityId
        _periodNo = periodNo
        _fiscalYear = fiscalYear
    End Sub

    ''' <summary>
    ''' Reads the reader's current record without calling Read, so the caller must already have
    ''' advanced it onto a row. With closeAfterRead left True the reader is closed afterwards, which
    ''' fits single-row results; OfflineSettingsList passes False so it can keep reading.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader,
                   Optional ByVal closeAfterRead As Boolean = True)
        _entityId = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "EntityId", Long.MinValue)
        _periodNo = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "PeriodNo", Integer.MinValue)
        ' FiscalYear is passed Nothing here, but String.Empty in the dictionary constructor and in
        ' Empty.
        _fiscalYear = Renvatec.Utilities.MxDataUtility.TryGetValueFromReader(reader, "FiscalYear", DirectCast(Nothing, String))

        If closeAfterRead = True Then
            reader.Close()
        End If

    End Sub

    Public Sub New(ByVal dictionary As IDictionary)
        _entityId = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "EntityId", Long.MinValue)
        _periodNo = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "PeriodNo", Integer.MinValue)
        _fiscalYear = Renvatec.Utilities.MxDataUtility.TryGetValueFromDictionary(dictionary, "FiscalYear", String.Empty)

    End Sub

    ''' <summary>
    ''' Copies through the setters into separate fields with a fresh cache; a Nothing source throws
    ''' on the first property read.
    ''' </summary>
    Public Sub New(ByVal source As OfflineSettings)
        EntityId = source.EntityId
        PeriodNo = source.PeriodNo
        FiscalYear = source.FiscalYear
    End Sub

#End Region

#Region " Public Properties "
    Public Property EntityId() As Long
        Get
            Return _entityId
        End Get
        Set(ByVal value As Long)
            _entityId = value
            _items = Nothing
        End Set
    End Property

    Public Property PeriodNo() As Integer
        Get
            Return _periodNo
        End Get
        Set(ByVal value As Integer)
            _periodNo = value
            _items = Nothing
        End Set
    End Property

    Public Property FiscalYear() As String
        Get
            Return _fiscalYear
        End Get
        Set(ByVal value As String)
            _fiscalYear = value
            _items = Nothing
        End Set
    End Property

#End Region

#Region " Generic Properties "
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Generic.Dictionary(Of String, Object)
        Get
            ' The cached map is handed out as the same object until a setter clears it.
            If _items Is Nothing Then
                _items = New Generic.Dictionary(Of String, Object)
                _items.Add("EntityId", _entityId)
                _items.Add("PeriodNo", _periodNo)
                _items.Add("FiscalYear", _fiscalYear)

            End If

            Return _items
        End Get
    End Property
#End Region

#Region " Empty Instance "
    Private Shared _empty As OfflineSettings
    Public Shared ReadOnly Property Empty() As OfflineSettings
        Get
            If _empty Is Nothing Then
                _empty = New OfflineSettings
                With _empty
                    _empty.EntityId = Long.MinValue
                    _empty.PeriodNo = Integer.MinValue
                    _empty.FiscalYear = String.Empty
                End With
            End If

            Return _empty
        End Get
    End Property
#End Region

End Class
