' Helpers for the Compris POS import, plus the data types it fills. The XML readers take the first
' child of a node, put a fallback value into the ByRef argument when that fails, and send errors
' to AlertAndLogEvent. The date reader passes its text to ParseDateTimeWithTimeZone.
' SendValidationRecords reads day or cashier totals from a ComprisSite5 service, adjusts their
' quantities according to LiveLinkConfiguration, and writes three VALIDATION rows through AddRow
' from the shared SaleEvent. The other classes hold sale, event, statistic and time-punch data,
' map card numbers to card types by prefix, and sort files by name and then creation time.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Diagnostics
Imports System.Data.SqlClient
Imports System.Configuration
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities
Imports System.ComponentModel

Namespace MxCompris


    Partial Public Class Compris


        ''' <summary>
        ''' Reads the Value of the first child node, which for an element holding only text is that
        ''' text. A node with no children returns True and leaves DefaultValue in Value. Only an
        ''' exception, such as a Nothing node, returns False, and that case is logged as an error.
        ''' </summary>
        Private Function GetXmlChildValue(XmlElem As Xml.XmlNode, ByRef Value As String, Optional DefaultValue As String = "") As Boolean
            GetXmlChildValue = True
            Try
                If (XmlElem.HasChildNodes) Then
                    Value = XmlElem.ChildNodes(0).Value
                Else
                    Value = DefaultValue
                End If
            Catch ex As Exception
                Value = DefaultValue
                GetXmlChildValue = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetXmlChildValue(string)] - " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Uses InnerText where GetXmlChildValue uses Value, so a first child that is itself an
        ''' element gives its combined text rather than Nothing. Empty and failing input is handled
        ''' the same way as in GetXmlChildValue.
        ''' </summary>
        Private Function GetXmlChildInnerText(XmlElem As Xml.XmlNode, ByRef Value As String, Optional DefaultValue As String = "") As Boolean
            GetXmlChildInnerText = True
            'this function for the <D></D> and the contents between <D></D>
            Try
                If (XmlElem.HasChildNodes) Then
                    Value = XmlElem.ChildNodes(0).InnerText
                Else
                    Value = DefaultValue
                End If
            Catch ex As Exception
                Value = DefaultValue
                GetXmlChildInnerText = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetXmlChildInnerHtml(string)] - " & ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Any exception from ParseDateTimeWithTimeZone, including one raised by its own fallback
        ''' parse, is caught here. In that case Value becomes Nothing (Date.MinValue), the method
        ''' returns False, and the error is logged.
        ''' </summary>
        Private Function GetXmlChildValue(XmlElem As Xml.XmlNode, ByRef Value As Date) As Boolean
            GetXmlChildValue = True
            Try
                If (XmlElem.HasChildNodes) Then

                    Value = ParseDateTimeWithTimeZone(XmlElem.ChildNodes(0).Value)

                Else
                    Value = Nothing
                End If
            Catch ex As Exception
                Value = Nothing
                GetXmlChildValue = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetXmlChildValue(date)] - " & ex.Message)
            End Try
        End Function

        ' This parses full date/times that (may) include a timezone at the end. Both ".fff" miliseconds and "Z" timezone may or may not be in the string.
        ' +-HH:mm is the last 6 characters.
        Private Function ParseDateTimeWithTimeZone(fullDateTime As String) As Date

            ' default value in case we get the wrong format for any reason
            Dim parsedDate As DateTime
            ' Stays True only while the offset or yyyyMMdd path succeeds. Once it is False, the
            ' Finally block parses the whole string again instead.
            Dim returnValue As Boolean = True

            Try
                ' determine if timezone is present below (+hh:mm or -hh:mm)
                If fullDateTime.Length = "yyyy-MM-ddTHH:mm:ss.fff+HH:mm".Length Then
                    ' Applies only to the 29-character form. For "...T10:15:00.000+02:00",
                    ' timeZone is "+02:00" and dateTimePart is the 23 characters before it.
                    Dim timeZone = fullDateTime.Substring(fullDateTime.Length - "+HH:mm".Length, "+HH:mm".Length)
                    Dim dateTimePart = fullDateTime.Substring(0, fullDateTime.Length - "+HH:mm".Length)

                    ' split into Operator (-+), Hours (HH) and Minutes (mm)
                    Dim timeComponents = timeZone.Split({"+"c, "-"c, ":"c})
                    ' Splitting "+02:00" on '+', '-' and ':' gives "", "02" and "00". Index 1 is
                    ' the hours and index 2 the minutes, so any other count means the tail is not
                    ' a valid offset.
                    If timeComponents.Length <> 3 Then
                        AlertAndLogEvent(EventLogEntryType.Error, "Error: [ParseDateTimeWithTimeZone] - Invalid date format. Date=[{0}] Expected:[{1}]",
                                        fullDateTime, "yyyy-MM-ddTHH:mm:ss.fff+HH:mm")
                        returnValue = False
                        ' Exit Try still runs the Finally block, which is where the fallback parse
                        ' of the full string happens.
                        Exit Try
                    Else
                        Select Case timeZone(0)
                            Case "+"c
                                ' The offset is taken off to give UTC, which is then turned into
                                ' local time as the fallback Parse below does, so on a UTC
                                ' machine "...T10:15:00.000+02:00" becomes 08:15 and "-02:00"
                                ' becomes 12:15. Both parse with the current culture.
                                parsedDate = DateTime.Parse(dateTimePart)
                                parsedDate = parsedDate.AddHours(-CInt(timeComponents(1)))
                                parsedDate = parsedDate.AddMinutes(-CInt(timeComponents(2))).ToLocalTime()

                            ' Mirrors the '+' branch: a negative offset is added back to reach UTC
                            ' before the result is converted to local time.
                            Case "-"c
                                parsedDate = DateTime.Parse(dateTimePart)
                                parsedDate = parsedDate.AddHours(CInt(timeComponents(1)))
                                parsedDate = parsedDate.AddMinutes(CInt(timeComponents(2))).ToLocalTime()
                            ' Any other first character of the tail leaves parsedDate unset, so
                            ' the Finally block parses the whole string.
                            Case Else
                                returnValue = False
                        End Select

                    End If
                ElseIf fullDateTime.Length = "yyyyMMdd".Length Then
                    ' An 8-digit business date such as "20240102" has no time part. Passing
                    ' Nothing as the provider makes ParseExact use the current culture.
                    parsedDate = DateTime.ParseExact(fullDateTime, "yyyyMMdd", Nothing)
                Else
                    ' Other lengths, for example a string without milliseconds or one ending in
                    ' "Z", skip offset handling and rely on DateTime.Parse in the Finally block.
                    returnValue = False
                End If

            Catch ex As Exception
                AlertAndLogEvent(EventLogEntryType.Warning, "Warning: DateTime parsing caused exception (not applying time zone). Exception: {0}", ex.ToString())
                returnValue = False
            Finally
                ' The fallback also runs when a successful parse gave Date.MinValue. An exception
                ' raised here is not caught in this method and reaches the caller.
                If Not returnValue OrElse parsedDate = Nothing Then
                    parsedDate = DateTime.Parse(fullDateTime)
                End If
            End Try

            Return parsedDate
        End Function
        ''' <summary>
        ''' Returns True on success and False only after a caught exception. A node with no
        ''' children, or whose text is "none" or "n/a" in any letter case, gives DefaultValue.
        ''' </summary>
        Private Function GetXmlChildOperatorIdValue(XmlElem As Xml.XmlNode, ByRef Value As Integer, Optional DefaultValue As Integer = 0)
            GetXmlChildOperatorIdValue = True
            Try
                If (XmlElem.HasChildNodes AndAlso XmlElem.ChildNodes.Count > 0) Then
                    ' These marker strings are compared ignoring case, so "NONE" and "N/A" also
                    ' give DefaultValue.
                    If (String.Compare(XmlElem.ChildNodes(0).Value, "none", True) <> 0 _
                    AndAlso String.Compare(XmlElem.ChildNodes(0).Value, "n/a", True) <> 0) Then
                        If (Integer.TryParse(XmlElem.ChildNodes(0).Value, Value)) Then 'Just Return Value
                        Else
                            ' For text that is not an integer, the last ComprisOperatorIdLength
                            ' characters are kept and converted to Integer. With a length of 4,
                            ' "EMP0042" becomes "0042", which is 42. If the text is shorter than
                            ' that length, or the kept part is not numeric, an exception is thrown
                            ' and the catch below sets DefaultValue.
                            Value = XmlElem.ChildNodes(0).Value.Substring(XmlElem.ChildNodes(0).Value.Length - LiveLinkConfiguration.ComprisOperatorIdLength)
                        End If
                    Else
                        Value = DefaultValue
                    End If
                    GetXmlChildOperatorIdValue = True
                Else
                    Value = DefaultValue
                End If
            Catch ex As Exception
                Value = DefaultValue
                GetXmlChildOperatorIdValue = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [GetXmlChildOperatorIdValue(integer)] - " & ex.Message)
            End Try
        End Function


        ''' <summary>
        ''' Chooses which totals SendValidationRecords requests. The description attributes carry
        ''' the same strings it uses as entity event names.
        ''' </summary>
        Private Enum ValidationType As Short
            <EnumDescription("DayValidate")>
            DayValidation = 1
            <EnumDescription("CashierValidate")>
            CashierValidation = 2
        End Enum
        ''' <summary>
        ''' Returns True at once, doing nothing, when ComprisSendValidationRecords is off. Otherwise
        ''' it fetches totals, zeroes or flips quantities as configured, sums them, and adds one
        ''' VALIDATION row per amount. Any exception stops the work, is logged, and returns False.
        ''' Rows added through AddRow before the failure are not removed here.
        ''' </summary>
        Private Function SendValidationRecords(validationKind As ValidationType) As Boolean
            SendValidationRecords = True    'By Default it is true
            If LiveLinkConfiguration.ComprisSendValidationRecords = False Then
                Return True
            End If
            Try
                Dim siteWebService As New ComprisSite5()
                Dim totalsSet As DataSet
                Dim entityEventName As String
                If validationKind = ValidationType.DayValidation Then ' this is DAY validation
                    totalsSet = siteWebService.GetTotals(ConvertBusDateToDateString(SaleEvent.BusinessDate))
                    entityEventName = "DayValidate"
                Else 'this is CASHIER validation
                    ' This writes OperatorId back into SaleEvent.Operator.OperatorAMWSId, so later
                    ' code reading that field also sees the replacement value.
                    If SaleEvent.Operator.OperatorAMWSId = 0 Then
                        'Fall back to the operator id when no AMWS id is sent.
                        SaleEvent.Operator.OperatorAMWSId = SaleEvent.Operator.OperatorId
                    End If
                    ' Cashier totals are looked up by the event time and the operator's AMWS id.
                    ' Day totals, above, are looked up by the business date only.
                    totalsSet = siteWebService.GetCashierTotals(SaleEvent.Time, SaleEvent.Operator.OperatorAMWSId)
                    entityEventName = "CashierValidate"
                End If
                Dim comprisTotals As New List(Of ComprisSite5Total)
                If (Not totalsSet Is Nothing) Then
                    ' Only the first table is read. A dataset with no tables throws, which ends in
                    ' the catch and returns False.
                    For Each row As DataRow In totalsSet.Tables(0).Rows
                        Dim wsTotal As New ComprisSite5Total(row)
                        comprisTotals.Add(wsTotal)
                    Next
                End If


                'check configuration - save value
                For Each total As ComprisSite5Total In comprisTotals
                    ' Totals whose trimmed type equals ComprisExcludeTotalTypeFromTransactionCount
                    ' still add to the amounts, but add nothing to the quantity.
                    If Trim(total.TotalType) = LiveLinkConfiguration.ComprisExcludeTotalTypeFromTransactionCount Then
                        total.Quantity = 0
                    End If
                Next

                For Each total As ComprisSite5Total In comprisTotals
                    If Trim(total.SaleType) = "manager-void" Then

                        ' ComprisIncrementVoidsTransactionCount takes priority over
                        ' ComprisExcludeVoidsFromTransactionCount. With both off, a manager-void
                        ' quantity of 2 becomes -2, so together with a sale total of 5 the count
                        ' is 3.
                        If (LiveLinkConfiguration.ComprisIncrementVoidsTransactionCount) Then
                            'Increase Transaction Count for MV
                            total.Quantity *= 1
                        ElseIf (LiveLinkConfiguration.ComprisExcludeVoidsFromTransactionCount) Then
                            'Discard Transaction Count for MV
                            total.Quantity *= 0
                        Else
                            'Decrement Transaction Count for MV
                            total.Quantity *= -1
                        End If
                    End If
                Next


                ' Amounts are summed over all totals whatever their type, and quantity is the sum
                ' of the adjusted counts.
                Dim quantity As Integer = 0
                Dim amountDic As New Dictionary(Of String, Decimal)
                amountDic.Add("GrossSalesTotal", Decimal.Zero)
                amountDic.Add("NetSalesTotal", Decimal.Zero)
                amountDic.Add("TaxTotal", Decimal.Zero)
                For Each total As ComprisSite5Total In comprisTotals
                    amountDic("GrossSalesTotal") += total.GrossSalesTotal
                    amountDic("NetSalesTotal") += total.NetSalesTotal
                    amountDic("TaxTotal") += total.TaxTotal
                    quantity += total.Quantity
                Next
                ' Writes three rows, GrossSalesTotal, NetSalesTotal and TaxTotal. Each carries its
                ' own amount, but all three carry the same combined quantity.
                For Each kvp As KeyValuePair(Of String, Decimal) In amountDic
                    AddRow("VALIDATION", entityEventName, entityEventName, SaleEvent.TransactionId _
                            , SaleEvent.TerminalId, 0, SaleEvent.Time, kvp.Value, quantity, kvp.Key, 0, SaleEvent.Operator.OperatorId _
                            , SaleEvent.Operator.OperatorName, SaleEvent.Operator.ShiftId, False, Nothing, Nothing, False, "", -1L, SaleEvent.BusinessDate, Nothing)
                Next
            Catch ex As Exception
                ' A False result here, like a True one, only reports on the validation rows.
                SendValidationRecords = False
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [SendValidationRecords] - " & ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Overridable so a derived class can supply a different code for items, condiments and
        ''' meal deals. The base versions return Code unchanged.
        ''' </summary>
        Protected Overridable Function GetCode(item As SaleItem) As String
            Return item.Code
        End Function

        Protected Overridable Function GetCode(item As SaleCondiment) As String
            Return item.Code
        End Function

        Protected Overridable Function GetCode(item As SaleMealDeal) As String
            Return item.Code
        End Function

        ''' <summary>
        ''' Sends messages by severity. Information and SuccessAudit go to the trace log, Warning to
        ''' POSHelper.OnWarning, and Error and FailureAudit to POSHelper.OnError, all tagged with
        ''' EntityId.
        ''' </summary>
        Private Shared Sub AlertAndLogEvent(logType As EventLogEntryType, format As String, ParamArray args As Object())
            Select Case logType
                Case EventLogEntryType.Information, EventLogEntryType.SuccessAudit
                    ' String.Format runs only when arguments are given. A message built by
                    ' concatenation, such as one containing ex.Message, is therefore passed as is,
                    ' and braces inside it are not read as placeholders.
                    MxLogger.LogInformationToTrace(If(args.Length = 0, format, String.Format(format, args)))
                Case EventLogEntryType.Warning
                    POSHelper.OnWarning(EntityId, "LiveLink Compris POS Data Process Warning", If(args.Length = 0, format, String.Format(format, args)), String.Empty)
                Case EventLogEntryType.Error, EventLogEntryType.FailureAudit
                    POSHelper.OnError(EntityId, "LiveLink Compris POS Data Process Error", If(args.Length = 0, format, String.Format(format, args)), String.Empty)
            End Select
        End Sub

        ''' <summary>
        ''' Sorts file objects through late-bound Name and CreationTime members. It compares names
        ''' ignoring case, and for equal names puts the file created earlier first.
        ''' </summary>
        Public Class XmlFileComparer
            Implements IComparer

            Public Function Compare(File1 As Object, File2 As Object) As Integer Implements IComparer.Compare
                Dim returnValue As Long

                returnValue = (New CaseInsensitiveComparer).Compare(File1.Name, File2.Name)
                If returnValue = 0 Then
                    ' DateDiff gives File1's creation time minus File2's in seconds. File1 created
                    ' 30 seconds later gives 30, which is positive, so it sorts after File2.
                    returnValue = DateDiff(DateInterval.Second, File2.CreationTime, File1.CreationTime)
                End If

                Compare = CInt(returnValue)
            End Function

        End Class

    End Class


    ''' <summary>
    ''' Holds the card-type labels and the leading digits used to recognise them. MapEftCardType
    ''' overwrites an EFT detail's Type with one of these labels.
    ''' </summary>
    Public Class CreditCardType
        Public Const Amex As String = "AMEX"
        Public Const Visa As String = "VISA"
        Public Const MasterCard As String = "MASTERCARD"
        Public Const Diners As String = "DINERS"

        ''' <summary>
        ''' Lookups use Array.BinarySearch, so each prefix array must stay in ascending order, or
        ''' matches can be missed.
        ''' </summary>
        Public Shared AmexPrefix() As String = {"34", "37"}
        Public Shared VisaPrefix() As String = {"4"}
        Public Shared MasterCardPrefix() As String = {"51", "52", "53", "54", "55"}
        Public Shared DinersPrefix() As String = {"36"}

        ''' <summary>
        ''' Leaves gift cards alone, and leaves debit cards alone unless ComprisMapEftDebitCardType
        ''' is set. Prefixes are tested in the order Amex, MasterCard, Diners and then Visa on the
        ''' first digit alone. When ComprisAppendCardType is set, the original type is appended, so
        ''' a "credit-card" starting with "37" becomes "AMEX:credit-card". Exceptions are logged as
        ''' warnings, and the type is left as it was.
        ''' </summary>
        Public Shared Sub MapEftCardType(eftDetail As SaleEftDetail)
            Try
                If (eftDetail.Type = "gift-card") Then Return ' GiftCards have different prefixes and should not be mapped
                If (Not LiveLinkConfiguration.ComprisMapEftDebitCardType AndAlso eftDetail.Type = "debit-card") Then Return ' Check to see if we will use the ComprisMapEftDebitCardType option.
                Dim cardTypePostfix As String = ""
                If LiveLinkConfiguration.ComprisAppendCardType Then
                    cardTypePostfix = ":" & eftDetail.Type
                End If

                ' A number that is missing or shorter than two characters keeps its existing Type.
                If String.IsNullOrEmpty(eftDetail.CreditCardNumber) OrElse eftDetail.CreditCardNumber.Length < 2 Then Return
                Dim prefix As String = eftDetail.CreditCardNumber.Substring(0, 2)
                If String.IsNullOrEmpty(prefix) Then Return

                If Array.BinarySearch(Of String)(AmexPrefix, prefix) >= 0 Then
                    eftDetail.Type = Amex & cardTypePostfix
                ElseIf Array.BinarySearch(Of String)(MasterCardPrefix, prefix) >= 0 Then
                    eftDetail.Type = MasterCard & cardTypePostfix
                ElseIf Array.BinarySearch(Of String)(DinersPrefix, prefix) >= 0 Then
                    eftDetail.Type = Diners & cardTypePostfix
                ElseIf Array.BinarySearch(Of String)(VisaPrefix, prefix.Substring(0, 1)) >= 0 Then
                    eftDetail.Type = Visa & cardTypePostfix
                ElseIf eftDetail.CreditCardNumber = LiveLinkConfiguration.ComprisMobileEftMask Then
                    eftDetail.Type = "mobile-eft"
                End If
            Catch ex As Exception
                modLiveLink.LogEvent(EventLogEntryType.Warning, "Exception occurred mapping credit card number to credit card type. {0}", ex.ToString())
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Holds one statistics record: its terminal, store, dates, operators and an untyped list of
    ''' statistic entries. OpeningStatistic starts False, and both operators are created empty so
    ''' they are never Nothing on a new instance.
    ''' </summary>
    Public Class SaleStatsDetail
        Public TerminalId As Integer
        Public TerminalName As String
        Public StoreId As String
        Public SaleDate As String
        Public BusinessDate As String
        Public Time As Date
        Public TransactionId As Integer
        Public OpeningStatistic As Boolean = False
        Public [Operator] As New SaleOperator()
        Public SecurityOperator As New SaleOperator()
        Public Statistics As New ArrayList
    End Class

    ''' <summary>
    ''' One statistic line. The Boolean flags mark the levels it applies to, and Quantity and Amount
    ''' hold its values.
    ''' </summary>
    Public Class SaleStatistic
        Public Type As String
        Public Cashier As Boolean
        Public Till As Boolean
        Public Day As Boolean
        Public Week As Boolean
        Public Period As Boolean
        Public Category As String
        Public Name As String
        Public Quantity As Integer
        Public Amount As Double
        Public StatId As Integer
    End Class

    Public Class SiteDetails
        Inherits Object

        Public Property Name As String
        Public Property StoreNumber As String
        Public Property Address As String
        Public Property City As String
        Public Property State As String
        Public Property Zip As String
        Public Property PhoneNumber As String
        Public Property Manager As String
    End Class

    ''' <summary>
    ''' A clock event for an employee. RecordSubType turns its Type into a one-letter code, and
    ''' CreateSalesMainRecord builds a Sales row from it.
    ''' </summary>
    Public Class EventTimePunch
        Inherits Object

        Private _transactionID As Integer
        Private _type, _employeeName As String
        Private _employeeID As Integer
        Private _jobCode As String
        Private _inputMethod As Integer

        Public Property Type() As String
            <DebuggerStepThrough()>
            Get
                Return Me._type
            End Get
            <DebuggerStepThrough()>
            Set(value As String)
                Me._type = value
            End Set
        End Property

        Public Property EmployeeName() As String
            <DebuggerStepThrough()>
            Get
                Return Me._employeeName
            End Get
            <DebuggerStepThrough()>
            Set(value As String)
                Me._employeeName = value
            End Set
        End Property

        Public Property EmployeeID() As Integer
            <DebuggerStepThrough()>
            Get
                Return Me._employeeID
            End Get
            <DebuggerStepThrough()>
            Set(value As Integer)
                Me._employeeID = value
            End Set
        End Property

        Public Property JobCode() As String
            <DebuggerStepThrough()>
            Get
                Return Me._jobCode
            End Get
            <DebuggerStepThrough()>
            Set(value As String)
                Me._jobCode = value
            End Set
        End Property

        Public Property InputMethod() As Integer
            <DebuggerStepThrough()>
            Get
                Return Me._inputMethod
            End Get
            <DebuggerStepThrough()>
            Set(value As Integer)
                Me._inputMethod = value
            End Set
        End Property

        ''' <summary>
        ''' Maps in to "S", out to "E", and the two break types to "B" and "K", swapped when
        ''' ComprisBreakInBreakOutReverse is set. Any other type throws NotImplementedException, and
        ''' a Nothing type throws on ToLower.
        ''' </summary>
        Public ReadOnly Property RecordSubType() As String
            Get
                Select Case _type.ToLower
                    Case "in"
                        Return "S"
                    Case "out"
                        Return "E"
                    Case "break-in"
                        Return If(LiveLinkConfiguration.ComprisBreakInBreakOutReverse, "K", "B")
                    Case "break-out"
                        Return If(LiveLinkConfiguration.ComprisBreakInBreakOutReverse, "B", "K")
                    Case Else
                        Throw New NotImplementedException(String.Format("Time-Punch type:[{0}] not implemented", _type))
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Reads RecordSubType, so an unmapped punch type throws from here. The transaction date is
        ''' written as text in "dd-MMM-yyyy HH:mm:ss" form, using the current culture's month names.
        ''' </summary>
        Public Function CreateSalesMainRecord(entityID As Long, registerID As Integer, transactionDate As Date, businessDate As String) As Sales
            Dim parsedBD As Date = Date.MinValue
            ' The result is ignored. A business date that is not 8 digits in yyyyMMdd form leaves
            ' parsedBD at Date.MinValue.
            Date.TryParseExact(businessDate, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, parsedBD)
            Return New Sales(0, "T", 0, RecordSubType, entityID, registerID, transactionDate.ToString("dd-MMM-yyyy HH:mm:ss"), 1, 0, _employeeID, _employeeName, 0, 0, 0, _jobCode, 0, 0, 0, 0, String.Empty, Date.Now, _type, _transactionID, 0, Nothing, 0, parsedBD, 0, 0)
        End Function
    End Class

    ''' <summary>
    ''' Detail for a non-sale event. Operator, SecurityOperator, SiteInfo and TimePunch are created
    ''' up front, so callers can fill their members without checking for Nothing.
    ''' </summary>
    Public Class SaleEventDetail
        Implements IComprisDetail

        Public Source As String
        Public TypeCode As String
        Public Category As String
        Public TerminalName As String
        Public StoreId As String
        Public SaleDate As String
        Public BusinessDate As String
        Public TicketNumber As Integer
        Public IsTransaction As Boolean

        Public TransactionDate As Date
        Public Description As String
        Public Account As Integer
        Public DeptName As String
        Public DeptId As Integer
        Public DriverId As Integer

        Private _terminalId As Integer ' Lockout terminal
        Private _transactionId As Integer
        Private _orderUniqueId As String
        Private _operator As New SaleOperator
        Private _time As Date
        Private _amount As Double
        Private _requestedTotalAmount, _approvedTotalAmount As Decimal
        Private _securityOperator As New SaleOperator
        Public SiteInfo As New SiteDetails()
        Public TimePunch As New EventTimePunch()

        Public Property Amount() As Double Implements IComprisDetail.Amount
            Get
                Return Me._amount
            End Get
            Set(value As Double)
                Me._amount = value
            End Set
        End Property

        ''' <summary>
        ''' Always zero, since the event carries no tax of its own.
        ''' </summary>
        Public ReadOnly Property TaxAmount As Double Implements IComprisDetail.TaxAmount
            Get
                Return 0.0
            End Get
        End Property

        Public Property [Operator]() As SaleOperator Implements IComprisDetail.Operator
            Get
                Return _operator
            End Get
            Set(ByVal value As SaleOperator)
                _operator = value
            End Set
        End Property

        Public Property OrderUniqueId() As String Implements IComprisDetail.OrderUniqueId
            Get
                Return _orderUniqueId
            End Get
            Set(ByVal value As String)
                _orderUniqueId = value
            End Set
        End Property

        Public Property TerminalId() As Integer Implements IComprisDetail.TerminalId
            Get
                Return Me._terminalId
            End Get
            Set(ByVal value As Integer)
                _terminalId = value
            End Set
        End Property

        Public Property Time() As Date Implements IComprisDetail.Time
            Get
                Return _time
            End Get
            Set(ByVal value As Date)
                _time = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the BusinessDate string as given. When it is Nothing or empty, which VB's "=
        ''' Nothing" test treats alike, the date of Time in yyyy-MM-dd form is used instead.
        ''' </summary>
        Public ReadOnly Property BusinessDateString() As String Implements IComprisDetail.BusinessDateString
            Get
                Dim returnValue As String

                returnValue = Me.BusinessDate

                If (returnValue = Nothing) Then
                    returnValue = Me.Time.Date.ToString("yyyy-MM-dd")
                End If

                Return returnValue
            End Get
        End Property

        Public Property TransactionId() As Integer Implements IComprisDetail.TransactionId
            Get
                Return _transactionId
            End Get

            Set(ByVal value As Integer)
                _transactionId = value
            End Set
        End Property

        ''' <summary>
        ''' With no operator, returns the transaction id. Otherwise it joins Time as yyMMddHHmmss
        ''' with OperatorId and negates the result. Operator 42 gives the twelve time digits
        ''' followed by "42", a 14-digit number made negative.
        ''' </summary>
        Public ReadOnly Property OperatorUniqueTransactionID As Long
            Get
                If _operator Is Nothing Then
                    Return Me._transactionId
                Else
                    Try
                        ' More than seven operator-id digits overflow a Long, and a negative id
                        ' puts a '-' inside the digits. Either case makes CLng throw.
                        Return (CLng(String.Format("{0:yyMMddHHmmss}{1}", Me._time, Me._operator.OperatorId)) * -1)
                    Catch ex As Exception
                        ' In that case the negated operator id alone is returned, without the time
                        ' part.
                        Return Me._operator.OperatorId * (-1)
                    End Try
                End If
            End Get
        End Property

        Public Property RequestedTotalAmount() As Decimal
            Get
                Return Me._requestedTotalAmount
            End Get
            Set(ByVal value As Decimal)
                Me._requestedTotalAmount = value
            End Set
        End Property

        Public Property ApprovedTotalAmount() As Decimal
            Get
                Return Me._approvedTotalAmount
            End Get
            Set(ByVal value As Decimal)
                Me._approvedTotalAmount = value
            End Set
        End Property

        ' Only Used For Lockout Events When Opening a Cashiers Box
        Public Property SecurityOperator() As SaleOperator Implements IComprisDetail.SecurityOperator
            Get
                Return _securityOperator
            End Get
            Set(ByVal value As SaleOperator)
                _securityOperator = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' A parsed sale. Its totals, tax, items, meal deals, condiments, coupons, tenders and
    ''' surcharges are filled separately. Total, TaxDetail and the lists start non-Nothing, so
    ''' Amount and TaxAmount work on a fresh instance.
    ''' </summary>
    Public Class SaleDetail
        Implements IComprisDetail

        Public Type As String
        Public GuestCount As Integer
        Public RegularOrder As Boolean
        Public ItemVoidTransaction As Boolean
        Public ItemVoidStored As Boolean
        Public VoidClosed As Boolean
        Public CancelOrderDetail As Boolean
        Public InventoryDepleted As Boolean
        Public CarryOut As Boolean
        Public Training As Boolean
        Public TaxExempt As Boolean
        Public MealType As String
        Public SaleDate As String
        Public BusinessDate As Date
        Public Tax As Double
        Public ChangeAmount As Double
        Public TerminalName As String
        Public InvoiceNumber As String
        Public StoreId As String

        Private _terminalId As Integer
        Private _transactionId As Integer
        Private _orderUniqueId As String
        Private _operator As New SaleOperator
        Private _time As Date
        Private _securityOperator As New SaleOperator
        Public CheckId As Integer ' Assoicated checkId if present.
        Public AssociatedTransId As Integer

        Public DeliveryGridInfo As SaleDeliveryGrid
        Private _vatid As String
        ''' <summary>
        ''' Discount and DeliveryGridInfo are not created here and stay Nothing until assigned.
        ''' </summary>
        Public Discount As SaleDiscount
        Public Total As New SaleTotal

        'Tax break down
        Public TaxDetail As New SaleTaxDetail
        Public TaxDetailList As New List(Of SaleTaxDetail)

        Public Items As New List(Of SaleItem)
        Public MealDeals As New ArrayList
        Public Condiments As New ArrayList
        Public Coupons As New List(Of SaleCoupon)
        Public Tenders As New ArrayList
        Public SurchargeList As New List(Of SaleSurcharge)

        Public Property VatID As String
            Get
                Return Me._vatid
            End Get
            Set(ByVal value As String)
                Me._vatid = value
            End Set
        End Property

        ''' <summary>
        ''' When ComprisUseGrossSalesAmountForRefund is set, reads and writes go to GrossAmount.
        ''' Otherwise they go to Total.Amount.
        ''' </summary>
        Public Property Amount() As Double Implements IComprisDetail.Amount

            Get
                If (Brinofen.POS.Common.LiveLinkConfiguration.ComprisUseGrossSalesAmountForRefund) Then
                    Return Me.Total.GrossAmount
                Else
                    Return Me.Total.Amount
                End If
            End Get
            Set(ByVal value As Double)

                ' Amount is always written, and GrossAmount too when the flag is set, so a value
                ' read back after setting matches under either setting.
                If (Brinofen.POS.Common.LiveLinkConfiguration.ComprisUseGrossSalesAmountForRefund) Then
                    Me.Total.GrossAmount = value
                End If
                Me.Total.Amount = value

            End Set

        End Property
        ''' <summary>
        ''' Reads only the single TaxDetail, not the entries in TaxDetailList.
        ''' </summary>
        Public ReadOnly Property TaxAmount As Double Implements IComprisDetail.TaxAmount

            Get
                Return Me.TaxDetail.Amount
            End Get

        End Property

        Public Property [Operator]() As SaleOperator Implements IComprisDetail.Operator
            Get
                Return Me._operator
            End Get
            Set(ByVal value As SaleOperator)
                Me._operator = value
            End Set
        End Property

        Public Property OrderUniqueId() As String Implements IComprisDetail.OrderUniqueId
            Get
                Return _orderUniqueId
            End Get
            Set(ByVal value As String)
                _orderUniqueId = value
            End Set
        End Property

        Public Property TerminalId() As Integer Implements IComprisDetail.TerminalId
            Get
                Return _terminalId
            End Get
            Set(ByVal value As Integer)
                _terminalId = value
            End Set
        End Property

        Public Property Time() As Date Implements IComprisDetail.Time
            Get
                Return _time
            End Get
            Set(ByVal value As Date)
                _time = value
            End Set
        End Property

        ''' <summary>
        ''' A BusinessDate left at its default (Date.MinValue) falls back to the date part of Time.
        ''' Either way the result is formatted yyyy-MM-dd.
        ''' </summary>
        Public ReadOnly Property BusinessDateString() As String Implements IComprisDetail.BusinessDateString
            Get
                Dim returnValue As Date

                returnValue = Me.BusinessDate

                If (returnValue = Nothing) Then
                    returnValue = Me.Time.Date
                End If

                Return returnValue.ToString("yyyy-MM-dd")
            End Get
        End Property

        Public Property TransactionId() As Integer Implements IComprisDetail.TransactionId
            Get
                Return Me._transactionId
            End Get
            Set(ByVal value As Integer)
                _transactionId = value
            End Set
        End Property

        ' Only Used For DeliveryGrid Slips
        Public Property SecurityOperator() As SaleOperator Implements IComprisDetail.SecurityOperator
            Get
                Return _securityOperator
            End Get
            Set(ByVal value As SaleOperator)
                _securityOperator = value
            End Set
        End Property

    End Class
End Namespace
