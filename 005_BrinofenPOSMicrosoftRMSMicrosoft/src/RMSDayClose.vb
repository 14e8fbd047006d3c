' Turns one closed register batch, read from a data row, into day-close records in the RMS tables.
' The constructor copies the row's columns into fields. Insert then writes a header row followed
' by a Control row of the DayClose subtype, and both rows are keyed by the batch number and
' closing time. ID and Time report that same pair, so callers and the existence check see one
' identity.
Imports RENVATEC.Utilities

Public Class RMSDayClose
    Implements IRMSData

#Region "Member Variables"
    ''' <summary>
    ''' Read with IntegerValue but held as a Long. It keys both written rows and is passed again as
    ''' the control row's eleventh argument.
    ''' </summary>
    Private _batchNumber As Long
    ' ReSharper disable once NotAccessedField.Local
    Private _openingTime As DateTime
    Private _closingTime As DateTime
    Private _registerId As Integer
    Private _lastUpdated As DateTime
    Private _sales As Decimal
    Private _added As Boolean = False
#End Region

#Region "Public Properties"
    Public Property Added() As Boolean Implements IRMSData.Added
        Get
            Return _added
        End Get
        Set(value As Boolean)
            _added = value
        End Set
    End Property

    Public ReadOnly Property ID() As Long Implements IRMSData.ID
        Get
            Return _batchNumber
        End Get
    End Property

    Public ReadOnly Property Time() As DateTime Implements IRMSData.Time
        Get
            Return _closingTime
        End Get
    End Property

    Public ReadOnly Property Type() As RMS.RMSType Implements IRMSData.Type
        Get
            Return RMS.RMSType.DayClose
        End Get
    End Property
#End Region

#Region "Constructor"
    Public Sub New(data As DataRow)
        _batchNumber = MxDataUtility.IntegerValue(data("BatchNumber"))
        _openingTime = MxDataUtility.DateTimeValue(data("OpeningTime"))
        _closingTime = MxDataUtility.DateTimeValue(data("ClosingTime"))
        _registerId = MxDataUtility.IntegerValue(data("RegisterID"))
        ' Used only as text in the control row. The format there uses MMM, which gives the current
        ' culture's abbreviated month name rather than a month number.
        _lastUpdated = MxDataUtility.DateTimeValue(data("LastUpdated"))
        ' Becomes the amount on the control row; the header row carries 0 in that position.
        _sales = MxDataUtility.DecimalValue(data("Sales"))
    End Sub
#End Region

#Region "Interface Implementation"
    Public Function Insert() As Boolean Implements IRMSData.Insert

        ' Only a header with this batch number and closing time is looked for. When one is
        ' reported, both AddRowDB calls are skipped and True is still returned.
        If RMS.CheckExists(RMS.RecordType.Header, _batchNumber, _closingTime) Then Return True

        'Header
        RMS.AddRowDB(RMS.RecordType.Header,
                     System.String.Empty,
                     _batchNumber,
                     _registerId,
                     _closingTime,
                     0,
                     System.String.Empty,
                     0,
                     0,
                     System.String.Empty,
                     0,
                     0,
                     Nothing,
                     0,
                     "",
                     Nothing)

        'Add control
        RMS.AddRowDB(RMS.RecordType.Control,
                     RMS.RecordSubType.DayClose,
                     _batchNumber,
                     _registerId,
                     _closingTime,
                     0,
                     System.String.Empty,
                     _sales,
                     0,
                     _lastUpdated.ToString("yyyy-MMM-dd HH:mm:ss"),
                     _batchNumber,
                     0,
                     Nothing,
                     0,
                     "",
                     Nothing)

        ' True is the result on every path, whether the rows were written or skipped.
        Return True

    End Function
#End Region

#Region "Object Creation"
#End Region

End Class
