' Holds the figures of one banking slip: a date, two names and twenty-four decimal amounts, from
' takings and over/short differences to counts by denomination and totals. An instance is filled
' from constructor arguments, from the current row of an IDataReader, from an IDictionary keyed by
' property name, or by copying another slip. The Items override exposes the same values as a
' dictionary that is built on first read and kept in _items. Every property setter clears _items,
' so the next read rebuilds it from the fields. Empty returns one shared instance whose date and
' amounts hold the same sentinels the reading constructors fall back to.
Imports System.Xml.Serialization

Imports System.Data
Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities

''' <summary>
''' A cash register renders an account statement for each employee at each shift change
''' It displays the Banking Slip, where the Shift Runner reads out the total of each cash value in the cash register and takes a Witness's signature.
''' </summary>
<Serializable()> _
Public Class BankingSlip
    Inherits MxBusinessObject

    ''' <summary>
    ''' Backing fields for the 27 properties. Visual Basic ignores case, so _Date and _date name the
    ''' same field. Inside this class, the constructors write these fields directly, and only the
    ''' copy constructor and Empty go through the setters.
    ''' </summary>
    Private _date As DateTime
    Private _shiftRunner As String
    Private _witness As String
    Private _shiftTakings As Decimal
    Private _luncheonVouchers As Decimal
    Private _chickenCheques As Decimal
    Private _cheques As Decimal
    Private _creditCards As Decimal
    Private _paidOut As Decimal
    Private _netCashTakings As Decimal
    Private _shiftBankings As Decimal
    Private _closingTillCashOverShort As Decimal
    Private _openingTillCashOverShort As Decimal
    Private _floatCashOverShort As Decimal
    Private _totalCashOverShort As Decimal
    ''' <summary>
    ''' Amounts per denomination. Under the parameterless constructor they start at 0, but when a
    ''' reader or dictionary yields no value for one of them it becomes Decimal.MinValue instead.
    ''' </summary>
    Private _maj50 As Decimal
    Private _maj20 As Decimal
    Private _maj10 As Decimal
    Private _maj5 As Decimal
    Private _maj2 As Decimal
    Private _maj1 As Decimal
    Private _min50 As Decimal
    Private _min20 As Decimal
    Private _silver As Decimal
    Private _bronze As Decimal
    Private _totalCash As Decimal
    Private _grandTotal As Decimal

    ''' <summary>
    ''' Every property follows this pattern: store the value, then drop the dictionary held in
    ''' _items so Items is rebuilt on its next read. Without the reset, Items would keep returning
    ''' values from before the change; for example, a reassigned Date would still show the previous
    ''' shift's date.
    ''' </summary>
    Public Property [Date] As DateTime
        Get
            Return _date
        End Get
        Set(value As DateTime)
            _date = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Names are stored as given, with no trimming or checks. Whether an absent name is Nothing or
    ''' String.Empty depends on which constructor filled the slip.
    ''' </summary>
    Public Property ShiftRunner As String
        Get
            Return _shiftRunner
        End Get
        Set(value As String)
            _shiftRunner = value
            _items = Nothing
        End Set
    End Property

    Public Property Witness As String
        Get
            Return _witness
        End Get
        Set(value As String)
            _witness = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Amounts use Decimal, so cash sums such as 0.10 + 0.20 stay exactly 0.30 instead of picking
    ''' up binary rounding error.
    ''' </summary>
    Public Property ShiftTakings As Decimal
        Get
            Return _shiftTakings
        End Get
        Set(value As Decimal)
            _shiftTakings = value
            _items = Nothing
        End Set
    End Property

    Public Property LuncheonVouchers As Decimal
        Get
            Return _luncheonVouchers
        End Get
        Set(value As Decimal)
            _luncheonVouchers = value
            _items = Nothing
        End Set
    End Property

    Public Property ChickenCheques As Decimal
        Get
            Return _chickenCheques
        End Get
        Set(value As Decimal)
            _chickenCheques = value
            _items = Nothing
        End Set
    End Property

    Public Property Cheques As Decimal
        Get
            Return _cheques
        End Get
        Set(value As Decimal)
            _cheques = value
            _items = Nothing
        End Set
    End Property

    Public Property CreditCards As Decimal
        Get
            Return _creditCards
        End Get
        Set(value As Decimal)
            _creditCards = value
            _items = Nothing
        End Set
    End Property

    Public Property PaidOut As Decimal
        Get
            Return _paidOut
        End Get
        Set(value As Decimal)
            _paidOut = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Stored as supplied. The class does not derive it from takings, vouchers, cheques, cards or
    ''' paid-out amounts.
    ''' </summary>
    Public Property NetCashTakings As Decimal
        Get
            Return _netCashTakings
        End Get
        Set(value As Decimal)
            _netCashTakings = value
            _items = Nothing
        End Set
    End Property

    Public Property ShiftBankings As Decimal
        Get
            Return _shiftBankings
        End Get
        Set(value As Decimal)
            _shiftBankings = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' The over/short figures are stored unchanged. TotalCashOverShort is not recalculated from the
    ''' closing-till, opening-till and float parts.
    ''' </summary>
    Public Property ClosingTillCashOverShort As Decimal
        Get
            Return _closingTillCashOverShort
        End Get
        Set(value As Decimal)
            _closingTillCashOverShort = value
            _items = Nothing
        End Set
    End Property

    Public Property OpeningTillCashOverShort As Decimal
        Get
            Return _openingTillCashOverShort
        End Get
        Set(value As Decimal)
            _openingTillCashOverShort = value
            _items = Nothing
        End Set
    End Property

    Public Property FloatCashOverShort As Decimal
        Get
            Return _floatCashOverShort
        End Get
        Set(value As Decimal)
            _floatCashOverShort = value
            _items = Nothing
        End Set
    End Property

    Public Property TotalCashOverShort As Decimal
        Get
            Return _totalCashOverShort
        End Get
        Set(value As Decimal)
            _totalCashOverShort = value
            _items = Nothing
        End Set
    End Property

    Public Property Maj50 As Decimal
        Get
            Return _maj50
        End Get
        Set(value As Decimal)
            _maj50 = value
            _items = Nothing
        End Set
    End Property

    Public Property Maj20 As Decimal
        Get
            Return _maj20
        End Get
        Set(value As Decimal)
            _maj20 = value
            _items = Nothing
        End Set
    End Property

    Public Property Maj10 As Decimal
        Get
            Return _maj10
        End Get
        Set(value As Decimal)
            _maj10 = value
            _items = Nothing
        End Set
    End Property

    Public Property Maj5 As Decimal
        Get
            Return _maj5
        End Get
        Set(value As Decimal)
            _maj5 = value
            _items = Nothing
        End Set
    End Property

    Public Property Maj2 As Decimal
        Get
            Return _maj2
        End Get
        Set(value As Decimal)
            _maj2 = value
            _items = Nothing
        End Set
    End Property

    Public Property Maj1 As Decimal
        Get
            Return _maj1
        End Get
        Set(value As Decimal)
            _maj1 = value
            _items = Nothing
        End Set
    End Property

    Public Property Min50 As Decimal
        Get
            Return _min50
        End Get
        Set(value As Decimal)
            _min50 = value
            _items = Nothing
        End Set
    End Property

    Public Property Min20 As Decimal
        Get
            Return _min20
        End Get
        Set(value As Decimal)
            _min20 = value
            _items = Nothing
        End Set
    End Property

    Public Property Silver As Decimal
        Get
            Return _silver
        End Get
        Set(value As Decimal)
            _silver = value
            _items = Nothing
        End Set
    End Property

    Public Property Bronze As Decimal
        Get
            Return _bronze
        End Get
        Set(value As Decimal)
            _bronze = value
            _items = Nothing
        End Set
    End Property

    ''' <summary>
    ''' TotalCash and GrandTotal are plain stored values as well. A caller that changes a
    ''' denomination amount must update them itself if they are to stay consistent.
    ''' </summary>
    Public Property TotalCash As Decimal
        Get
            Return _totalCash
        End Get
        Set(value As Decimal)
            _totalCash = value
            _items = Nothing
        End Set
    End Property

    Public Property GrandTotal As Decimal
        Get
            Return _grandTotal
        End Get
        Set(value As Decimal)
            _grandTotal = value
            _items = Nothing
        End Set
    End Property


    ''' <summary>
    ''' Leaves every field at its type default: Date at DateTime.MinValue, both names Nothing and
    ''' all amounts 0. This differs from Empty, whose amounts are Decimal.MinValue.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>Initializes a new instance with all properties.</summary>
    Public Sub New(ByVal [date] As DateTime,
                   ByVal shiftRunner As String,
                   ByVal witness As String,
                   ByVal shiftTakings As Decimal,
                   ByVal luncheonVouchers As Decimal,
                   ByVal chickenCheques As Decimal,
                   ByVal cheques As Decimal,
                   ByVal creditCards As Decimal,
                   ByVal paidOut As Decimal,
                   ByVal netCashTakings As Decimal,
                   ByVal shiftBankings As Decimal,
                   ByVal closingTillCashOverShort As Decimal,
                   ByVal openingTillCashOverShort As Decimal,
                   ByVal floatCashOverShort As Decimal,
                   ByVal totalCashOverShort As Decimal,
                   ByVal maj50 As Decimal,
                   ByVal maj20 As Decimal,
                   ByVal maj10 As Decimal,
                   ByVal maj5 As Decimal,
                   ByVal maj2 As Decimal,
                   ByVal maj1 As Decimal,
                   ByVal min50 As Decimal,
                   ByVal min20 As Decimal,
                   ByVal silver As Decimal,
                   ByVal bronze As Decimal,
                   ByVal totalCash As Decimal,
                   ByVal grandTotal As Decimal)

        ' Arguments go straight to the fields in declaration order, bypassing the setters. _items
        ' is still Nothing at this point, so Items builds from these values on its first read.
        _Date = [date]
        _ShiftRunner = shiftRunner
        _Witness = witness
        _ShiftTakings = shiftTakings
        _LuncheonVouchers = luncheonVouchers
        _ChickenCheques = chickenCheques
        _Cheques = cheques
        _CreditCards = creditCards
        _PaidOut = paidOut
        _NetCashTakings = netCashTakings
        _ShiftBankings = shiftBankings
        _ClosingTillCashOverShort = closingTillCashOverShort
        _OpeningTillCashOverShort = openingTillCashOverShort
        _FloatCashOverShort = floatCashOverShort
        _TotalCashOverShort = totalCashOverShort
        _Maj50 = maj50
        _Maj20 = maj20
        _Maj10 = maj10
        _Maj5 = maj5
        _Maj2 = maj2
        _Maj1 = maj1
        _Min50 = min50
        _Min20 = min20
        _Silver = silver
        _Bronze = bronze
        _TotalCash = totalCash
        _GrandTotal = grandTotal
    End Sub

    ''' <summary>Initializes a new instance using the specified data reader.</summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        ' Does not call Read, so it takes values from whichever row the reader is positioned on.
        ' Each column is looked up by the property's name with a fallback:
        ' MxConstants.DATETIME_NULL for Date, Nothing for the two names and Decimal.MinValue for
        ' amounts. For example, if no value comes back for Silver, Silver becomes Decimal.MinValue
        ' (-79228162514264337593543950335) rather than 0.
        _Date = MxDataUtility.TryGetValueFromReader(Of DateTime)(reader, "Date", MxConstants.DATETIME_NULL)
        _ShiftRunner = MxDataUtility.TryGetValueFromReader(Of String)(reader, "ShiftRunner", Nothing)
        _Witness = MxDataUtility.TryGetValueFromReader(Of String)(reader, "Witness", Nothing)
        _ShiftTakings = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "ShiftTakings", Decimal.MinValue)
        _LuncheonVouchers = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "LuncheonVouchers", Decimal.MinValue)
        _ChickenCheques = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "ChickenCheques", Decimal.MinValue)
        _Cheques = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Cheques", Decimal.MinValue)
        _CreditCards = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "CreditCards", Decimal.MinValue)
        _PaidOut = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "PaidOut", Decimal.MinValue)
        _NetCashTakings = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "NetCashTakings", Decimal.MinValue)
        _ShiftBankings = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "ShiftBankings", Decimal.MinValue)
        _ClosingTillCashOverShort = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "ClosingTillCashOverShort", Decimal.MinValue)
        _OpeningTillCashOverShort = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "OpeningTillCashOverShort", Decimal.MinValue)
        _FloatCashOverShort = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "FloatCashOverShort", Decimal.MinValue)
        _TotalCashOverShort = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "TotalCashOverShort", Decimal.MinValue)
        _Maj50 = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Maj50", Decimal.MinValue)
        _Maj20 = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Maj20", Decimal.MinValue)
        _Maj10 = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Maj10", Decimal.MinValue)
        _Maj5 = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Maj5", Decimal.MinValue)
        _Maj2 = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Maj2", Decimal.MinValue)
        _Maj1 = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Maj1", Decimal.MinValue)
        _Min50 = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Min50", Decimal.MinValue)
        _Min20 = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Min20", Decimal.MinValue)
        _Silver = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Silver", Decimal.MinValue)
        _Bronze = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "Bronze", Decimal.MinValue)
        _TotalCash = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "TotalCash", Decimal.MinValue)
        _GrandTotal = MxDataUtility.TryGetValueFromReader(Of Decimal)(reader, "GrandTotal", Decimal.MinValue)


        ' Closing is on by default, which suits reading a single slip. When iterating many rows,
        ' pass False so the reader stays open for the next Read.
        If closeAfterRead Then
            reader.Close()
        End If
    End Sub


    Public Sub New(ByVal dictionary As IDictionary)
        ' Uses the same keys and the same date and amount fallbacks as the reader constructor. The
        ' two names are the exception: here they fall back to String.Empty instead of Nothing, so
        ' a test of a name against Nothing gives different results depending on the source.
        _Date = MxDataUtility.TryGetValueFromDictionary(Of DateTime)(dictionary, "Date", MxConstants.DATETIME_NULL)
        _ShiftRunner = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "ShiftRunner", String.Empty)
        _Witness = MxDataUtility.TryGetValueFromDictionary(Of String)(dictionary, "Witness", String.Empty)
        _ShiftTakings = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "ShiftTakings", Decimal.MinValue)
        _LuncheonVouchers = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "LuncheonVouchers", Decimal.MinValue)
        _ChickenCheques = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "ChickenCheques", Decimal.MinValue)
        _Cheques = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Cheques", Decimal.MinValue)
        _CreditCards = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "CreditCards", Decimal.MinValue)
        _PaidOut = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "PaidOut", Decimal.MinValue)
        _NetCashTakings = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "NetCashTakings", Decimal.MinValue)
        _ShiftBankings = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "ShiftBankings", Decimal.MinValue)
        _ClosingTillCashOverShort = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "ClosingTillCashOverShort", Decimal.MinValue)
        _OpeningTillCashOverShort = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "OpeningTillCashOverShort", Decimal.MinValue)
        _FloatCashOverShort = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "FloatCashOverShort", Decimal.MinValue)
        _TotalCashOverShort = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "TotalCashOverShort", Decimal.MinValue)
        _Maj50 = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Maj50", Decimal.MinValue)
        _Maj20 = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Maj20", Decimal.MinValue)
        _Maj10 = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Maj10", Decimal.MinValue)
        _Maj5 = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Maj5", Decimal.MinValue)
        _Maj2 = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Maj2", Decimal.MinValue)
        _Maj1 = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Maj1", Decimal.MinValue)
        _Min50 = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Min50", Decimal.MinValue)
        _Min20 = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Min20", Decimal.MinValue)
        _Silver = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Silver", Decimal.MinValue)
        _Bronze = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "Bronze", Decimal.MinValue)
        _TotalCash = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "TotalCash", Decimal.MinValue)
        _GrandTotal = MxDataUtility.TryGetValueFromDictionary(Of Decimal)(dictionary, "GrandTotal", Decimal.MinValue)
    End Sub

    ''' <summary>Initializes a new instance created from copying an existing one.</summary>
    Public Sub New(ByVal source As BankingSlip)
        ' Copies through the properties rather than the fields, so each assignment also clears
        ' _items and the new slip never shares the source's dictionary. Passing Nothing as source
        ' raises a NullReferenceException on the first access.
        Me.Date = source.Date
        Me.ShiftRunner = source.ShiftRunner
        Me.Witness = source.Witness
        Me.ShiftTakings = source.ShiftTakings
        Me.LuncheonVouchers = source.LuncheonVouchers
        Me.ChickenCheques = source.ChickenCheques
        Me.Cheques = source.Cheques
        Me.CreditCards = source.CreditCards
        Me.PaidOut = source.PaidOut
        Me.NetCashTakings = source.NetCashTakings
        Me.ShiftBankings = source.ShiftBankings
        Me.ClosingTillCashOverShort = source.ClosingTillCashOverShort
        Me.OpeningTillCashOverShort = source.OpeningTillCashOverShort
        Me.FloatCashOverShort = source.FloatCashOverShort
        Me.TotalCashOverShort = source.TotalCashOverShort
        Me.Maj50 = source.Maj50
        Me.Maj20 = source.Maj20
        Me.Maj10 = source.Maj10
        Me.Maj5 = source.Maj5
        Me.Maj2 = source.Maj2
        Me.Maj1 = source.Maj1
        Me.Min50 = source.Min50
        Me.Min20 = source.Min20
        Me.Silver = source.Silver
        Me.Bronze = source.Bronze
        Me.TotalCash = source.TotalCash
        Me.GrandTotal = source.GrandTotal
    End Sub

    ' private field
    Private _items As Dictionary(Of String, Object)

    ''' <summary>Gets a dictionary representation with property names as keys.</summary>
    <XmlIgnore()>
    Public Overrides ReadOnly Property Items As System.Collections.Generic.Dictionary(Of String, Object)
        Get
            ' Built once on first read and then reused until a setter clears it. The values are
            ' boxed copies taken at build time. Editing the returned dictionary therefore changes
            ' nothing in the fields. After a later setter call, a dictionary returned earlier
            ' keeps the old values while Items hands out a new one.
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                ' Keys match the property names and the names the reader and dictionary
                ' constructors look up, giving 27 entries. Dictionary.Add throws on a repeated
                ' key, so each name may appear only once here.
                _items.Add("Date", _Date)
                _items.Add("ShiftRunner", _ShiftRunner)
                _items.Add("Witness", _Witness)
                _items.Add("ShiftTakings", _ShiftTakings)
                _items.Add("LuncheonVouchers", _LuncheonVouchers)
                _items.Add("ChickenCheques", _ChickenCheques)
                _items.Add("Cheques", _Cheques)
                _items.Add("CreditCards", _CreditCards)
                _items.Add("PaidOut", _PaidOut)
                _items.Add("NetCashTakings", _NetCashTakings)
                _items.Add("ShiftBankings", _ShiftBankings)
                _items.Add("ClosingTillCashOverShort", _ClosingTillCashOverShort)
                _items.Add("OpeningTillCashOverShort", _OpeningTillCashOverShort)
                _items.Add("FloatCashOverShort", _FloatCashOverShort)
                _items.Add("TotalCashOverShort", _TotalCashOverShort)
                _items.Add("Maj50", _Maj50)
                _items.Add("Maj20", _Maj20)
                _items.Add("Maj10", _Maj10)
                _items.Add("Maj5", _Maj5)
                _items.Add("Maj2", _Maj2)
                _items.Add("Maj1", _Maj1)
                _items.Add("Min50", _Min50)
                _items.Add("Min20", _Min20)
                _items.Add("Silver", _Silver)
                _items.Add("Bronze", _Bronze)
                _items.Add("TotalCash", _TotalCash)
                _items.Add("GrandTotal", _GrandTotal)
            End If
            ' Callers receive the stored instance itself, not a copy, so two reads with no setter
            ' call in between return the same object.
            Return _items
        End Get
    End Property

    ' private field
    Private Shared _empty As BankingSlip
    ''' <summary>Returns an empty instance of BankingSlip.</summary>
    Public Shared ReadOnly Property [Empty] As BankingSlip
        Get
            ' Created on first access and then returned as the same shared instance to every
            ' caller. Its properties remain settable, so a change made through one caller is seen
            ' by all later ones.
            If _empty Is Nothing Then
                _empty = New BankingSlip
                With _empty
                    ' Assigned through the setters, which also clear _items. The date and amounts
                    ' use the same sentinels the reading constructors fall back to. Both names are
                    ' String.Empty here, which matches the dictionary constructor but not the
                    ' reader one, where they fall back to Nothing.
                    .Date = MxConstants.DATETIME_NULL
                    .ShiftRunner = String.Empty
                    .Witness = String.Empty
                    .ShiftTakings = Decimal.MinValue
                    .LuncheonVouchers = Decimal.MinValue
                    .ChickenCheques = Decimal.MinValue
                    .Cheques = Decimal.MinValue
                    .CreditCards = Decimal.MinValue
                    .PaidOut = Decimal.MinValue
                    .NetCashTakings = Decimal.MinValue
                    .ShiftBankings = Decimal.MinValue
                    .ClosingTillCashOverShort = Decimal.MinValue
                    .OpeningTillCashOverShort = Decimal.MinValue
                    .FloatCashOverShort = Decimal.MinValue
                    .TotalCashOverShort = Decimal.MinValue
                    .Maj50 = Decimal.MinValue
                    .Maj20 = Decimal.MinValue
                    .Maj10 = Decimal.MinValue
                    .Maj5 = Decimal.MinValue
                    .Maj2 = Decimal.MinValue
                    .Maj1 = Decimal.MinValue
                    .Min50 = Decimal.MinValue
                    .Min20 = Decimal.MinValue
                    .Silver = Decimal.MinValue
                    .Bronze = Decimal.MinValue
                    .TotalCash = Decimal.MinValue
                    .GrandTotal = Decimal.MinValue
                End With
            End If
            Return _empty
        End Get
    End Property

End Class
