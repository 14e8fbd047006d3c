' Carries one cash drop or paid-out event, built from a data row, and writes it to the RMS tables
' as a header row plus one Control row. The constructor copies the row's columns into fields that
' the read-only properties expose. Insert uses ReasonType to pick the control subtype: BankDrop
' gives DrawerSkim and PaidOut gives PaidOut. Both rows share the event's ID, register, time and
' cashier, and a stored header is checked for first so an event already written is passed over.
Imports RENVATEC.Utilities

Public Class RMSDropPayout
    Implements IRMSData

#Region "Member Variables"
    ''' <summary>
    ''' Read from the ID column. It serves as the IRMSData ID and as the key for the existence check
    ''' and for both written rows.
    ''' </summary>
    Private _dropPayoutId As Long
    Private _registerId As Integer
    Private _cashierId As Integer
    Private _cashierName As String
    Private _time As DateTime
    Private _amount As Decimal
    Private _comment As String
    Private _reasonCodeId As Integer
    Private _reasonDescription As String
    Private _reasonType As Integer
    Private _added As Boolean = False

#End Region

#Region "Constructor"
    Public Sub New(data As DataRow)

        _dropPayoutId = MxDataUtility.IntegerValue(data("ID"))
        _registerId = MxDataUtility.IntegerValue(data("RegisterID"))
        _cashierId = MxDataUtility.IntegerValue(data("CashierID"))
        _cashierName = MxDataUtility.StringValue(data("Name"))
        _time = MxDataUtility.DateTimeValue(data("Time"))
        _amount = MxDataUtility.DecimalValue(data("Amount"))
        _comment = MxDataUtility.StringValue(data("Comment"))
        _reasonCodeId = MxDataUtility.IntegerValue(data("ReasonCodeID"))
        _reasonDescription = MxDataUtility.StringValue(data("Description"))
        ' Compared against DropReasonType in Insert; any value other than 8 or 9 produces no rows
        ' at all.
        _reasonType = MxDataUtility.IntegerValue(data("ReasonType"))

    End Sub
#End Region

#Region "Enums"
    ''' <summary>
    ''' These values are matched against the ReasonType column. A row with ReasonType 8 goes out
    ''' with a DrawerSkim control row, and one with 9 goes out with a PaidOut control row.
    ''' </summary>
    Public Enum DropReasonType As Integer
        BankDrop = 8
        PaidOut = 9
    End Enum
#End Region

#Region "Public Properties"
    Public ReadOnly Property ID() As Long Implements IRMSData.ID
        Get
            Return _dropPayoutId
        End Get
    End Property

    Public ReadOnly Property RegisterId() As Integer
        Get
            Return _registerId
        End Get
    End Property

    Public ReadOnly Property CashierId() As Integer
        Get
            Return _cashierId
        End Get
    End Property

    Public ReadOnly Property CashierName() As String
        Get
            Return _cashierName
        End Get
    End Property

    Public ReadOnly Property Time() As DateTime Implements IRMSData.Time
        Get
            Return _time
        End Get
    End Property

    Public ReadOnly Property Amount() As Decimal
        Get
            Return _amount
        End Get
    End Property

    Public ReadOnly Property Comment() As String
        Get
            Return _comment
        End Get
    End Property

    Public ReadOnly Property ReasonCodeId() As Integer
        Get
            Return _reasonCodeId
        End Get
    End Property

    Public ReadOnly Property ReasonDescription() As String
        Get
            Return _reasonDescription
        End Get
    End Property

    Public ReadOnly Property ReasonType() As Integer
        Get
            Return _reasonType
        End Get
    End Property

    Public Property Added() As Boolean Implements IRMSData.Added
        Get
            Return _added
        End Get
        Set(value As Boolean)
            _added = value
        End Set
    End Property
#End Region

    Public ReadOnly Property Type() As RMS.RMSType Implements IRMSData.Type
        Get
            Return RMS.RMSType.DropPayout
        End Get
    End Property

#Region "Interface Implementation"
    Public Function Insert() As Boolean Implements IRMSData.Insert

        ' A header found for this ID and time means the event is already stored, so True is
        ' returned and neither branch runs.
        If RMS.CheckExists(RMS.RecordType.Header, _dropPayoutId, _time) Then Return True

        ' For ReasonType 7, for example, no Case matches, so nothing is written and Insert still
        ' returns True.
        Select Case _reasonType
            Case RMSDropPayout.DropReasonType.BankDrop
                ' Unlike the day-close header, this header carries the cashier's ID and name
                ' alongside a zero amount.
                RMS.AddRowDB(RMS.RecordType.Header,
                             System.String.Empty,
                             _dropPayoutId,
                             _registerId,
                             _time,
                             _cashierId,
                             _cashierName,
                             0,
                             0,
                             System.String.Empty,
                             0,
                             0,
                             Nothing,
                             0,
                             "",
                             Nothing)
                ' The control row carries the drop amount, the reason's description and the reason
                ' code ID, with 1 in both integer slots around them.
                RMS.AddRowDB(RMS.RecordType.Control,
                             RMS.RecordSubType.DrawerSkim,
                             _dropPayoutId,
                             _registerId,
                             _time,
                             _cashierId,
                             _cashierName,
                             _amount,
                             1,
                             _reasonDescription,
                             _reasonCodeId,
                             1,
                             Nothing,
                             0,
                             "",
                             Nothing)
            ' Writes the same two rows as the BankDrop branch; only the control subtype differs.
            Case RMSDropPayout.DropReasonType.PaidOut
                RMS.AddRowDB(RMS.RecordType.Header,
                             System.String.Empty,
                             _dropPayoutId,
                             _registerId,
                             _time,
                             _cashierId,
                             _cashierName,
                             0,
                             0,
                             System.String.Empty,
                             0,
                             0,
                             Nothing,
                             0,
                             "",
                             Nothing)
                RMS.AddRowDB(RMS.RecordType.Control,
                             RMS.RecordSubType.PaidOut,
                             _dropPayoutId,
                             _registerId,
                             _time,
                             _cashierId,
                             _cashierName,
                             _amount,
                             1,
                             _reasonDescription,
                             _reasonCodeId,
                             1,
                             Nothing,
                             0,
                             "",
                             Nothing)
        End Select

        ' True is returned whether rows were written, the event was already stored, or the reason
        ' type matched no case, so the result does not show which of these happened.
        Return True

    End Function
#End Region

#Region "Object Creation"
#End Region


End Class
