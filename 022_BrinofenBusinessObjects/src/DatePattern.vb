' Describes a recurring date rule (daily, weekly, monthly, yearly or periodic) and tests single
' dates against it. MatchesDate first rejects dates outside StartDate to EndDate, then dispatches
' on Frequency to one check per frequency; the monthly and yearly checks share
' MatchesDayInWeekOfMonth. The weekly check and weekday-based monthly rules read WeekDays, which
' is parsed from the '#'-separated DaysOfWeek string. Two lazy caches, _weekDays and the Items
' dictionary, are cleared by property setters so that they are rebuilt on their next read.
' Instances come from explicit values, a data reader row or a dictionary, and Empty supplies a
' shared placeholder.
Option Strict On

Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports Brinofen.Common
Imports RENVATEC.Utilities

<Serializable()> Public Class DatePattern
    Inherits MxBusinessObject

#Region "Enums"
    Public Enum FrequencyType
        Daily = 0
        Weekly = 1
        Monthly = 2
        Yearly = 3
        Periodically = 4
    End Enum

    Public Enum WeekInMonth
        Ignore = -1
        First = 0
        Second = 1
        Third = 2
        Fourth = 3
        Last = 4
    End Enum
#End Region

#Region "Private Fields"
    ''' <summary>
    ''' Cached parse of DaysOfWeek; Nothing means it must be rebuilt on the next read.
    ''' </summary>
    Private _weekDays() As Integer
    Private _datePatternID As Long
    Private _frequency As FrequencyType
    Private _interval As Integer
    Private _offSet As WeekInMonth
    Private _monthDay As Integer
    Private _dateMonth As Integer
    Private _occurences As Integer
    Private _startDate As Date
    Private _endDate As Date
    Private _daysOfWeek As String
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Day numbers compared with testDate.DayOfWeek cast to Integer, so 0 is Sunday and 6 is
    ''' Saturday.
    ''' </summary>
    Public Property WeekDays() As Integer()
        Get
            If _weekDays Is Nothing Then
                ' Each '#'-separated entry must parse as an integer, or Integer.Parse throws;
                ' "1#3#5" becomes {1, 3, 5}.
                Dim sa As String() = (DaysOfWeek.Split("#"c))
                Dim daysOfWeekArray(sa.Length - 1) As Integer
                For i As Integer = 0 To sa.Length - 1
                    daysOfWeekArray(i) = Integer.Parse(sa(i))
                Next i
                _weekDays = daysOfWeekArray
            End If
            Return _weekDays
        End Get
        Set(value As Integer())
            Dim sb As New System.Text.StringBuilder
            For Each dayOfWeek As Integer In value
                ' Writes a '#' only between entries, so {1, 3, 5} becomes "1#3#5" with no leading
                ' separator.
                sb.AppendFormat("{0}{1}", IIf(sb.Length = 0, "", "#"), dayOfWeek)
            Next
            ' Assigning DaysOfWeek nulls _weekDays, so the array has to be stored after this line,
            ' not before.
            DaysOfWeek = sb.ToString
            ' Keeps the caller's array itself, so later changes to that array show in WeekDays
            ' without updating DaysOfWeek.
            _weekDays = value
        End Set
    End Property

    ''' <summary>
    ''' Returns whether the given date matches this DatePattern.
    ''' </summary>
    Public Function MatchesDate(ByVal testDate As Date) As Boolean
        ' Only the date parts of StartDate and EndDate bound the range, so the pattern's own times
        ' of day do not narrow it.
        If testDate < StartDate.Date Then Return False
        If testDate > EndDate.Date Then Return False

        Select Case Frequency
            Case FrequencyType.Daily
                Return DailyMatch(testDate)
            Case FrequencyType.Monthly
                Return MonthlyMatch(testDate)
            Case FrequencyType.Weekly
                Return WeeklyMatch(testDate)
            Case FrequencyType.Yearly
                Return YearlyMatch(testDate)
            Case FrequencyType.Periodically
                Return PeriodicallyMatch(testDate)
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Matches every Interval days counted from StartDate: with Interval 3 and a start on the 1st,
    ''' the 1st, 4th and 7th match. Interval must be non-zero, because Mod by zero throws.
    ''' </summary>
    Private Function DailyMatch(ByVal testDate As Date) As Boolean
        Return (testDate - StartDate.Date).Days Mod Interval = 0
    End Function

    Private Function MonthlyMatch(ByVal testDate As Date) As Boolean
        ' Month counts are flattened to Year * 12 + Month so the difference spans year ends. Start
        ' January, Interval 2: March gives 2, which matches, and April gives 3, which does not.
        If ((testDate.Year * 12 + testDate.Month) - (StartDate.Year * 12 + StartDate.Month)) Mod Interval <> 0 Then Return False
        Return MatchesDayInWeekOfMonth(testDate)
    End Function

    Private Function WeeklyMatch(ByVal testDate As Date) As Boolean
        ' \ binds tighter than Mod, so this is the week number since StartDate Mod Interval. Weeks
        ' are 7-day blocks from StartDate, not calendar weeks.
        If (testDate - StartDate.Date).Days \ 7 Mod Interval <> 0 Then Return False
        ' Within a matching week, only the weekdays listed in WeekDays match.
        Return Array.IndexOf(WeekDays, CType(testDate.DayOfWeek, Integer)) <> -1
    End Function

    Private Function YearlyMatch(ByVal testDate As Date) As Boolean
        ' Every Interval years from StartDate's year, limited to the month DateMonth, then the
        ' same day rule as the monthly case.
        If (testDate.Year - StartDate.Year) Mod Interval <> 0 Then Return False
        If testDate.Month <> DateMonth Then Return False
        Return MatchesDayInWeekOfMonth(testDate)
    End Function

    Private Function PeriodicallyMatch(ByVal testDate As Date) As Boolean
        ' Periodic patterns never match any date.
        Return False
    End Function

    Private Function MatchesDayInWeekOfMonth(ByVal testDate As Date) As Boolean
        ' Int32.MaxValue stands for the last day of the month, whatever its length (28 to 31).
        If MonthDay = Int32.MaxValue Then 'max
            Return testDate.Day = Date.DaysInMonth(testDate.Year, testDate.Month)
        ElseIf MonthDay <> -1 Then
            Return testDate.Day = MonthDay
        ElseIf Array.IndexOf(WeekDays, CType(testDate.DayOfWeek, Integer)) = -1 Then
            Return False
        ElseIf OffSet = WeekInMonth.Last Then
            ' Last means one of the final seven days. In a 31-day month, days 25 to 31 qualify.
            Return ((Date.DaysInMonth(testDate.Year, testDate.Month) - testDate.Day) < 7)
        Else
            'return true if testDate falls within the week (7-day week only) corresponding to the OffSet.
            Return (testDate.Day >= ((OffSet * 7) + 1) AndAlso testDate.Day < (((OffSet + 1) * 7) + 1))
        End If
    End Function
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Each setter below also clears _items, so Items never returns values from before a change.
    ''' </summary>
    Public Property DatePatternID() As Long
        Get
            Return _datePatternID
        End Get
        Set(ByVal Value As Long)
            _datePatternID = Value
            _items = Nothing
        End Set
    End Property
    Public Property Frequency() As FrequencyType
        Get
            Return _frequency
        End Get
        Set(ByVal Value As FrequencyType)
            _frequency = Value
            _items = Nothing
        End Set
    End Property
    Public Property Interval() As Integer
        Get
            Return _interval
        End Get
        Set(ByVal Value As Integer)
            _interval = Value
            _items = Nothing
        End Set
    End Property
    Public Property OffSet() As WeekInMonth
        Get
            Return _offSet
        End Get
        Set(ByVal Value As WeekInMonth)
            _offSet = Value
            _items = Nothing
        End Set
    End Property
    Public Property MonthDay() As Integer
        Get
            Return _monthDay
        End Get
        Set(ByVal Value As Integer)
            _monthDay = Value
            _items = Nothing
        End Set
    End Property
    Public Property DateMonth() As Integer
        Get
            Return _dateMonth
        End Get
        Set(ByVal Value As Integer)
            _dateMonth = Value
            _items = Nothing
        End Set
    End Property
    Public Property Occurences() As Integer
        Get
            Return _occurences
        End Get
        Set(ByVal Value As Integer)
            _occurences = Value
            _items = Nothing
        End Set
    End Property
    Public Property StartDate() As Date
        Get
            Return _startDate
        End Get
        Set(ByVal Value As Date)
            _startDate = Value
            _items = Nothing
        End Set
    End Property
    Public Property EndDate() As Date
        Get
            Return _endDate
        End Get
        Set(ByVal Value As Date)
            _endDate = Value
            _items = Nothing
        End Set
    End Property
    Public Property DaysOfWeek() As String
        Get
            Return _daysOfWeek
        End Get
        Set(ByVal Value As String)
            _daysOfWeek = Value
            ' Clears the parsed WeekDays cache as well as Items, so the next WeekDays read parses
            ' the new string.
            _weekDays = Nothing
            _items = Nothing
        End Set
    End Property
#End Region

#Region " Constructors "
    Public Sub New()
    End Sub
    Public Sub New(ByVal datePatternID As Long, _
                   ByVal frequency As FrequencyType, _
                   ByVal interval As Integer, _
                   ByVal offSet As WeekInMonth, _
                   ByVal monthDay As Integer, _
                   ByVal dateMonth As Integer, _
                   ByVal occurences As Integer, _
                   ByVal startDate As Date, _
                   ByVal endDate As Date, _
                   ByVal daysOfWeek As String)

        ' Fields are assigned directly. The caches need no reset here because they still start as
        ' Nothing.
        _datePatternID = datePatternID
        _frequency = frequency
        _interval = interval
        _offSet = offSet
        _monthDay = monthDay
        _dateMonth = dateMonth
        _occurences = occurences
        _startDate = startDate
        _endDate = endDate
        _daysOfWeek = daysOfWeek
    End Sub
    ''' <summary>
    ''' The reader is closed after reading unless False is passed, so a caller stepping through
    ''' several rows must pass False.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, Optional ByVal closeAfterRead As Boolean = True)
        _datePatternID = MxDataUtility.TryGetValueFromReader(reader, "DatePatternID", Long.MinValue)
        _frequency = MxDataUtility.TryGetValueFromReader(reader, "Frequency", FrequencyType.Daily)
        _interval = MxDataUtility.TryGetValueFromReader(reader, "Interval", Integer.MinValue)
        _offSet = MxDataUtility.TryGetValueFromReader(reader, "OffSet", WeekInMonth.First)
        _monthDay = MxDataUtility.TryGetValueFromReader(reader, "MonthDay", Integer.MinValue)
        _dateMonth = MxDataUtility.TryGetValueFromReader(reader, "DateMonth", Integer.MinValue)
        _occurences = MxDataUtility.TryGetValueFromReader(reader, "Occurences", Integer.MinValue)
        _startDate = MxDataUtility.TryGetValueFromReader(reader, "StartDate", MxConstants.DATETIME_NULL)
        _endDate = MxDataUtility.TryGetValueFromReader(reader, "EndDate", MxConstants.DATETIME_NULL)
        ' Falls back to Nothing here, while the dictionary constructor falls back to String.Empty.
        _daysOfWeek = MxDataUtility.TryGetValueFromReader(reader, "DaysOfWeek", CStr(Nothing))
        If closeAfterRead Then reader.Close()
    End Sub
    Public Sub New(ByVal dictionary As IDictionary)
        _datePatternID = MxDataUtility.TryGetValueFromDictionary(dictionary, "DatePatternID", Long.MinValue)
        _frequency = MxDataUtility.TryGetValueFromDictionary(dictionary, "Frequency", FrequencyType.Daily)
        _interval = MxDataUtility.TryGetValueFromDictionary(dictionary, "Interval", Integer.MinValue)
        _offSet = MxDataUtility.TryGetValueFromDictionary(dictionary, "OffSet", WeekInMonth.First)
        _monthDay = MxDataUtility.TryGetValueFromDictionary(dictionary, "MonthDay", Integer.MinValue)
        _dateMonth = MxDataUtility.TryGetValueFromDictionary(dictionary, "DateMonth", Integer.MinValue)
        _occurences = MxDataUtility.TryGetValueFromDictionary(dictionary, "Occurences", Integer.MinValue)
        _startDate = MxDataUtility.TryGetValueFromDictionary(dictionary, "StartDate", MxConstants.DATETIME_NULL)
        _endDate = MxDataUtility.TryGetValueFromDictionary(dictionary, "EndDate", MxConstants.DATETIME_NULL)
        _daysOfWeek = MxDataUtility.TryGetValueFromDictionary(dictionary, "DaysOfWeek", String.Empty)
    End Sub

#End Region

#Region " MxBusinessObject Overrides "

    ''' <summary>
    ''' Lazily built snapshot of the fields, keyed by the same names the reader and dictionary
    ''' constructors use.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)

    ''' <summary>
    ''' XmlIgnore keeps this derived dictionary out of XML serialization.
    ''' </summary>
    <XmlIgnore()> Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            If _items Is Nothing Then
                _items = New Dictionary(Of String, Object)
                _items.Add("DatePatternID", _datePatternID)
                _items.Add("Frequency", _frequency)
                _items.Add("Interval", _interval)
                _items.Add("OffSet", _offSet)
                _items.Add("MonthDay", _monthDay)
                _items.Add("DateMonth", _dateMonth)
                _items.Add("Occurences", _occurences)
                _items.Add("StartDate", _startDate)
                _items.Add("EndDate", _endDate)
                _items.Add("DaysOfWeek", _daysOfWeek)
            End If
            Return _items
        End Get
    End Property
    Private Shared _empty As DatePattern
    ''' <summary>
    ''' One shared instance, created on first access. Its values are set through the property
    ''' setters, so DaysOfWeek is String.Empty rather than Nothing.
    ''' </summary>
    Public Shared Shadows ReadOnly Property Empty() As DatePattern
        Get
            If _empty Is Nothing Then
                _empty = New DatePattern()
                With _empty
                    .DatePatternID = Long.MinValue
                    .Frequency = FrequencyType.Daily
                    .Interval = Integer.MinValue
                    .OffSet = WeekInMonth.First
                    .MonthDay = Integer.MinValue
                    .DateMonth = Integer.MinValue
                    .Occurences = Integer.MinValue
                    .StartDate = MxConstants.DATETIME_NULL
                    .EndDate = MxConstants.DATETIME_NULL
                    .DaysOfWeek = String.Empty
                End With
            End If
            Return _empty
        End Get
    End Property
#End Region


End Class
