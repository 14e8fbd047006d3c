Imports RENVATEC.Utilities

''' <summary>
''' The clock-in or the clock-out of one RMS time card. RMS.GetTimeCards makes one for TimeIn with
''' the start-shift subtype and, once the card is closed, one for TimeOut with the end-shift one.
''' </summary>
Public Class RMSTimeCard
    Implements IRMSData

#Region "Member Variables"
    Private _timeCardId As Long
    Private _cashierId As Integer
    Private _cashierName As String
    Private _registerId As Integer
    Private _hours As Decimal
    Private _time As DateTime
    Private _subType As String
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
            Return _timeCardId
        End Get
    End Property

    Public ReadOnly Property Time() As DateTime Implements IRMSData.Time
        Get
            Return _time
        End Get
    End Property

    Public ReadOnly Property Type() As RMS.RMSType Implements IRMSData.Type
        Get
            Return RMS.RMSType.TimeCard
        End Get
    End Property
#End Region

#Region "Constructor"
    Public Sub New(data As DataRow, time As DateTime, subType As String)
        _timeCardId = MxDataUtility.LongValue(data("ID"))
        _cashierId = MxDataUtility.IntegerValue(data("CashierID"), 0)
        _cashierName = MxDataUtility.StringValue(data("Name"), String.Empty)
        _registerId = MxDataUtility.IntegerValue(data("RegisterID"), 0)
        _hours = MxDataUtility.DecimalValue(data("Hours"), 0)
        _time = time
        _subType = subType
    End Sub
#End Region

#Region "Interface Implementation"
    ''' <summary>
    ''' A clock event is matched by clerk, subtype and time, so one already sent is not written again.
    ''' The clock-out row carries the card's hours.
    ''' </summary>
    Public Function Insert() As Boolean Implements IRMSData.Insert

        If RMS.CheckExists(RMS.RecordType.TimeAttendance, _subType, _cashierId, _cashierName, _time) Then Return True

        RMS.AddRowDB(RMS.RecordType.TimeAttendance, _subType, _timeCardId, _registerId, _time, _cashierId, _cashierName,
                     0, If(_subType = RMS.RecordSubType.EndShift, _hours, 0), String.Empty, 0, 0, Nothing, 0, "", Nothing)

        Return True

    End Function
#End Region

End Class
