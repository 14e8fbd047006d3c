' Turns the GNDSALE, GCHKINFO, GNDTURN and order DataSets of the current check into LiveLink sales
' records by passing derived counts, amounts and text columns to InsertRow. The records cover
' headers, taxes, covers, refunds, rounding, operator shift, GST invoice numbers, deletions and
' delivery details. Most methods filter their table by CurrentCheck and CurrentDOB, with DOB
' quoted and CHECK unquoted, and pass CurrentTransactionTime, CurrentEmployee, CurrentRegisterID
' and CurrentTransactionVersion along; these methods read those members but never set them. Most
' methods catch and log exceptions through LogEvent rather than rethrowing, so one failing record
' does not stop the others. Several return early unless a LiveLinkConfiguration switch is on, and
' ReplacePOSTransactionID sets a field instead of inserting.
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.Common
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.modLiveLink
Imports RENVATEC.Utilities

Partial Public Class AlohaV2

#Region "Insert Methods"
    ''' <summary>
    ''' Writes one DeletionsBeforePrint financial record from the first GNDSALE row of type 75 for
    ''' the current check and business date; with no such row nothing is written, and COUNT and
    ''' AMOUNT are passed on as read from the row.
    ''' </summary>
    Private Sub InsertDeletionsBefore()
        Try
            Dim filterString As String = String.Format("CHECK = {0} AND TYPE = {1} AND DOB = '{2}'", CurrentCheck, 75, CurrentDOB)
            Dim rows() As DataRow = GNDSALE.Tables("GNDSALE").Select(filterString)
            If (rows IsNot Nothing) AndAlso (rows.Length > 0) Then
                Dim gndsaleRow As DataRow = rows(0) 'one row selected, if present get values

                Dim amount As Object = gndsaleRow("AMOUNT")
                Dim count As Object = gndsaleRow("COUNT")

                ' The same subtype name fills both the descriptor and action arguments; a False
                ' result from InsertRow is logged here, while exceptions go to the Catch below.
                If Not InsertRow(EnumUtils(Of BusinessObjects.LiveLink.SalesRecordType).GetClassName(BusinessObjects.LiveLink.SalesRecordType.Financial),
                        EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.DeletionsBeforePrint),
                        EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.DeletionsBeforePrint),
                        CurrentCheck, CurrentTransactionTime, count, amount, CurrentEmployee, CurrentEmployeeName, String.Empty, 0, CurrentRegisterID, 0, 0, CurrentDOB, , , CurrentTransactionVersion) Then
                    LogEvent(EventLogEntryType.Error, "Insert DeletionsBefore from GNDSALE: Failed to insert record for check=[{0}], transaction time=[{1}]", CurrentCheck, CurrentTransactionTime)
                End If
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert DeletionsBefore Exception: {0}", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fills deliveryGridInfo.AdditionalInfo with the serialized delivery details. On an order ID
    ''' below zero, or one with no order header row, it returns before serializing, so
    ''' AdditionalInfo stays as the caller left it and InsertDeliveryInfo writes nothing.
    ''' </summary>
    Private Sub GetDeliveryInfo(ByRef deliveryGridInfo As SaleDeliveryGrid)
        ' deliveryInfo is declared As Object, so the property assignments below are late-bound and
        ' resolved at run time.
        Dim deliveryInfo As Object = New mx.businessobjects.livelink.MxDelivery()

        Try
            Dim OrderID As String = GetATOOrderID()
            If OrderID < 0 Then
                Return
            End If

            Dim filterString As String
            filterString = String.Format("OrderID = {0}", OrderID)
            ' Only the first header row for the order is read; its OrderAddressID and GuestID
            ' drive the three lookups that follow.
            Dim rows() As DataRow = HISTORICALORDERHEADER.Tables("HISTORICALORDERHEADER").Select(filterString)
            Dim OrderAddressID As String
            Dim GuestID As String

            'HISTORICALORDERHEADER
            If (rows IsNot Nothing) AndAlso (rows.Length > 0) Then
                deliveryInfo.DeliveryName = rows(0)("OrderName")
                deliveryInfo.Notes = rows(0)("OrderNotes")

                ' The DBNull checks keep CStr from failing; if the text does not parse, TryParse
                ' writes DateTime.MinValue into the time.
                If Not IsDBNull(rows(0)("ScheduledFulfillmentTime")) Then
                    Date.TryParse(CStr(rows(0)("ScheduledFulfillmentTime")), deliveryGridInfo.PromiseTime)
                End If

                If Not IsDBNull(rows(0)("ActualFulfillmentTime")) Then
                    Date.TryParse(CStr(rows(0)("ActualFulfillmentTime")), deliveryGridInfo.DeliveryTime)
                End If

                OrderAddressID = rows(0)("OrderAddressID")
                GuestID = rows(0)("GuestID")
            Else
                Return
            End If

            'ORDERADDRESS
            filterString = String.Format("OrderAddressID = {0}", OrderAddressID)
            ' The address, guest-address and guest lookups are independent: a missing row leaves
            ' those fields unset but still lets serialization run.
            rows = ORDERADDRESS.Tables("ORDERADDRESS").Select(filterString)
            If (rows IsNot Nothing) AndAlso (rows.Length > 0) Then
                deliveryInfo.DeliveryAddress1 = rows(0)("AddressLine1")
                deliveryInfo.DeliveryAddress2 = rows(0)("AddressLine2")
                deliveryInfo.DeliveryAddress3 = ""
                deliveryInfo.DeliveryCity = rows(0)("City")
                deliveryInfo.DeliveryState = rows(0)("State")
                deliveryInfo.DeliveryZip = rows(0)("Zip")
            End If

            'ADDRESS
            filterString = String.Format("GuestID = {0}", GuestID)
            rows = ADDRESS.Tables("ADDRESS").Select(filterString)
            If (rows IsNot Nothing) AndAlso (rows.Length > 0) Then
                ' Grid joins the guest's two address lines with a single space, e.g. lines "A" and
                ' "B" give "A B".
                deliveryInfo.Grid = rows(0)("AddressLine1") + " " + rows(0)("AddressLine2")
            End If

            'GUEST
            filterString = String.Format("GuestID = {0}", GuestID)
            ' The GUEST lookup reuses the same GuestID filter as the ADDRESS lookup above.
            rows = GUEST.Tables("GUEST").Select(filterString)
            If (rows IsNot Nothing) AndAlso (rows.Length > 0) Then
                deliveryInfo.DeliveryPhone = rows(0)("PrimaryPhoneNumber")
                deliveryInfo.DeliveryEmail = rows(0)("EmailAddress")
            End If
        Catch ex As Exception
            ' The exception is logged and swallowed, so whatever fields were set before the
            ' failure are still serialized below.
            LogEvent(EventLogEntryType.Error, "Get Delivery Info Exception: {0}", ex.ToString)
        End Try

        ' Runs after the Try block, so it is reached on success and after a logged exception, but
        ' not after the early returns.
        Dim serializer As Object = New Brinofen.Common.Serialization.SerializationHelper()
        ' This serialized document is what InsertDeliveryInfo later reads through InnerXml.
        deliveryGridInfo.AdditionalInfo = serializer.SerializeToXmlDocument(deliveryInfo)
    End Sub

    ''' <summary>
    ''' Writes one SaleDelivery record whose extra XML argument carries the serialized delivery
    ''' details; it runs only when delivery capture is enabled and an ATO connection string is
    ''' configured, and logs an error when that string is empty.
    ''' </summary>
    Private Sub InsertDeliveryInfo()
        If Not LiveLinkConfiguration.AlohaCaptureDeliveryInformation Then
            Return
        End If

        If LiveLinkConfiguration.AlohaATOConnectionString = "" Then
            LogEvent(EventLogEntryType.Error, "AlohaATOConnectionString configuration was not specified", "")
            Return
        End If

        Dim deliveryGridInfo As New SaleDeliveryGrid()
        GetDeliveryInfo(deliveryGridInfo)

        ' A Nothing AdditionalInfo means GetDeliveryInfo stopped before serializing; count and
        ' value are zero because the record carries only the XML.
        If deliveryGridInfo.AdditionalInfo IsNot Nothing Then
            If Not InsertRow(EnumUtils(Of BusinessObjects.LiveLink.SalesRecordType).GetClassName(BusinessObjects.LiveLink.SalesRecordType.SaleDelivery),
                Nothing, Nothing, CurrentCheck, CurrentTransactionTime, 0, 0.0, CurrentEmployee, CurrentEmployeeName, "", 0, CurrentRegisterID, 0, 0, CurrentDOB, , , CurrentTransactionVersion, , deliveryGridInfo.AdditionalInfo.InnerXml) Then
                LogEvent(EventLogEntryType.Error, "Insert DeliveryInfo from ATO: Failed to insert record for check=[{0}], transaction time=[{1}]", CurrentCheck, CurrentTransactionTime)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets ReplacedPOSTransactionID from the Name column of the first GNDTURN row for the current
    ''' check and date, only when the order-number setting is on.
    ''' </summary>
    Private Sub ReplacePOSTransactionID()
        If Not LiveLinkConfiguration.AlohaUseOrderNumberForPOSTransactionID Then
            Exit Sub
        End If

        Try
            ' Reset first so a value from an earlier check never carries over when no row is
            ' found, the name is empty, or the lookup throws.
            ReplacedPOSTransactionID = 0

            Dim filterString As String = String.Format("CHECK = {0} AND DOB = '{1}'", CurrentCheck, CurrentDOB)
            Dim rows() As DataRow = GNDTURN.Tables("GNDTURN").Select(filterString)

            If (rows IsNot Nothing) AndAlso (rows.Length > 0) Then
                Dim value As Object = rows(0)("Name")
                If Not String.IsNullOrEmpty(value) Then
                    ReplacedPOSTransactionID = value
                End If
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Replace POSTransactionID Exception: {0}", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes GST invoice number records from the GCHKINFO attribute rows of the current check;
    ''' nothing is written when the setting is off or no attribute rows exist.
    ''' </summary>
    Private Sub InsertGSTInvoiceNumber()
        If Not LiveLinkConfiguration.AlohaCaptureGSTInvoiceNumber Then
            Exit Sub
        End If

        Try
            Dim filterString As String = String.Format("CHECKID = {0} AND DOB = '{1}'", CurrentCheck, CurrentDOB)
            Dim rows() As DataRow = GCHKINFO.Tables("GCHKINFO").Select(filterString)

            If (rows IsNot Nothing) AndAlso (rows.Length > 0) Then
                Dim originalInvoiceNumber As String = ""
                Dim reversalInvoiceNumber As String = ""

                ' Rows are matched by ATTNAME; if an attribute appears more than once, the last
                ' row's ATTTEXT wins, and other attribute names are ignored.
                For Each row In rows
                    Select Case (EvalNull(row("ATTNAME")))
                        Case "ORIINVNO"
                            originalInvoiceNumber = EvalNull(row("ATTTEXT"))
                        Case "REVINVNO"
                            reversalInvoiceNumber = EvalNull(row("ATTTEXT"))
                    End Select
                Next

                ' This record is written whenever any GCHKINFO row exists, with
                ' originalInvoiceNumber in column 1 even if it stayed empty.
                If Not InsertRow(EnumUtils(Of BusinessObjects.LiveLink.SalesRecordType).GetClassName(BusinessObjects.LiveLink.SalesRecordType.Financial),
                        EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.GSTInvoiceNumber),
                        EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.GSTInvoiceNumber),
                        CurrentCheck, CurrentTransactionTime, 0, 0.0, CurrentEmployee, CurrentEmployeeName, originalInvoiceNumber, 0, CurrentRegisterID, 0, 0, CurrentDOB, , , CurrentTransactionVersion) Then
                    LogEvent(EventLogEntryType.Error, "Insert GSTInvoiceNumber from GCHKINFO: Failed to insert record for check=[{0}], transaction time=[{1}]", CurrentCheck, CurrentTransactionTime)
                End If

                ' The refund record is added only when a REVINVNO value was found, so a check
                ' yields one or two records.
                If String.IsNullOrEmpty(reversalInvoiceNumber) = False Then
                    If Not InsertRow(EnumUtils(Of BusinessObjects.LiveLink.SalesRecordType).GetClassName(BusinessObjects.LiveLink.SalesRecordType.Financial),
                            EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.GSTInvoiceNumberRefund),
                            EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.GSTInvoiceNumberRefund),
                            CurrentCheck, CurrentTransactionTime, 0, 0.0, CurrentEmployee, CurrentEmployeeName, reversalInvoiceNumber, 0, CurrentRegisterID, 0, 0, CurrentDOB, , , CurrentTransactionVersion) Then
                        LogEvent(EventLogEntryType.Error, "Insert GSTInvoiceNumberRefund from GCHKINFO: Failed to insert record for check=[{0}], transaction time=[{1}]", CurrentCheck, CurrentTransactionTime)
                    End If
                End If
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert GST Invoice Number Exception: {0}", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the "H" header record with salesType as both descriptor and action; the result is
    ''' False only when an exception was caught, since the Boolean returned by InsertRow is not
    ''' consulted.
    ''' </summary>
    Private Function InsertHeader(ByVal salesType As String) As Boolean
        Dim returnVal As Boolean = True
        Try
            InsertRow("H", salesType, salesType, CurrentCheck, CurrentTransactionTime, 0, 0.0, CurrentEmployee, CurrentEmployeeName, String.Empty, 0, CurrentRegisterID, 0, 0, CurrentDOB, , , CurrentTransactionVersion)
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert Header Exception: {0}", ex.ToString)
            returnVal = False
        End Try

        Return returnVal

    End Function

    ''' <summary>
    ''' Inserts tax records for the primary tax type and, when the additional tax type setting is
    ''' nonzero, makes a second pass for that type over the same check; itemRows is handed on
    ''' unchanged.
    ''' </summary>
    Private Sub InsertTax(ByVal itemRows As DataRow())
        InsertTaxByType(LiveLinkConfiguration.AlohaTaxTypeID, itemRows)
        If Not LiveLinkConfiguration.AlohaAdditionalTaxTypeID = 0 Then
            InsertTaxByType(LiveLinkConfiguration.AlohaAdditionalTaxTypeID, itemRows)
        End If
    End Sub

    ''' <summary>
    ''' Writes an OperatorShift record whose count, value and column 2 all hold one number built
    ''' from the shift and the checkout number.
    ''' </summary>
    Private Sub InsertOperatorShift()
        Try
            Dim rows() As DataRow
            Dim rowsGNDSALE() As DataRow
            Dim orderHour As Integer
            Dim shiftData, checkoutNumber As Integer
            Dim gndsaleRow As DataRow

            ' First choice is the check's first GNDSALE row of type 4, which supplies SHIFT and,
            ' when not null, TYPEID2 as the checkout number.
            rowsGNDSALE = GNDSALE.Tables("GNDSALE").Select(String.Format("CHECK = {0} AND TYPE = {1} AND DOB = '{2}'", CurrentCheck, 4, CurrentDOB))
            If (rowsGNDSALE IsNot Nothing) AndAlso (rowsGNDSALE.Length > 0) Then
                gndsaleRow = rowsGNDSALE(0)
                shiftData = gndsaleRow("SHIFT")
                If Not gndsaleRow("TYPEID2") Is DBNull.Value Then
                    checkoutNumber = gndsaleRow("TYPEID2")
                End If
            Else
                LogEvent(EventLogEntryType.Information, "Insert OperatorShift from GNDSALE: No payment records for check=[{0}], dob=[{1}]", CurrentCheck, CurrentDOB)

                ' Fallback: the first GNDSALE row of the check gives the order time and shift, and
                ' GetCheckoutNumber derives the checkout number from the matching TIME row.
                rowsGNDSALE = GNDSALE.Tables("GNDSALE").Select(String.Format("CHECK = {0} AND DOB = '{1}'", CurrentCheck, CurrentDOB))
                If (rowsGNDSALE IsNot Nothing) AndAlso (rowsGNDSALE.Length > 0) Then
                    Dim orderTime As DateTime

                    orderTime = GetEventTime(rowsGNDSALE(0), "DOB", "ORDERHOUR", "ORDERMIN", "")
                    shiftData = rowsGNDSALE(0)("SHIFT")

                    ' TIME rows are matched by date, employee and SHIFT_ID equal to SHIFT minus
                    ' one; with no match checkoutNumber stays 0 and the record is skipped below.
                    rows = TIME.Tables(0).Select(String.Format("DATE = '{0}' AND EMPLOYEE = '{1}' AND SHIFT_ID='{2}'",
                        CurrentDOB, CurrentEmployee, shiftData - 1))
                    If (rows IsNot Nothing) AndAlso (rows.Length > 0) Then
                        Dim timeIn As DateTime
                        Dim timeOut As DateTime

                        timeIn = GetEventTime(rows(0), "SYSDATEIN", "INHOUR", "INMINUTE", "")
                        timeOut = GetEventTime(rows(0), "SYSDATEOUT", "OUTHOUR", "OUTMINUTE", "")
                        checkoutNumber = GetCheckoutNumber(shiftData, timeIn, timeOut, orderTime)
                    End If
                End If
            End If

            ' Both parts must be nonzero; either one left at its default 0 leads to the error log
            ' instead of an insert.
            If shiftData <> 0 And checkoutNumber <> 0 Then
                ' The checkout number is padded to three digits and appended to the shift, e.g.
                ' shift 2 and checkout 7 give "2007", which converts to 2007; a checkout above 999
                ' is appended unpadded.
                orderHour = CType(String.Format("{0}{1}", shiftData, checkoutNumber.ToString().PadLeft(3, "0"c)), Integer)

                If Not InsertRow("C",
                    "OperatorShift",
                    "OperatorShift",
                    CurrentCheck, CurrentTransactionTime, orderHour, orderHour, CurrentEmployee, CurrentEmployeeName, "OperatorShift", orderHour, CurrentRegisterID, 0, 0, CurrentDOB, , , CurrentTransactionVersion) Then
                    LogEvent(EventLogEntryType.Error, "Insert OperatorShift from GNDSALE: Failed to insert record for check=[{0}], transaction time=[{1}]", CurrentCheck, CurrentTransactionTime)
                End If
            Else
                LogEvent(EventLogEntryType.Error, "Insert OperatorShift from GNDSALE: No shift record found to insert for check=[{0}], dob=[{1}], shiftid=[{2}], checkout=[{3}]", CurrentCheck, CurrentDOB, shiftData, checkoutNumber)
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert Operator Shift from GNDSALE. Exception: {0}", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one tax record per GNDSALE row of the given type for the check, with count 0 and the
    ''' row's AMOUNT, passed through EvalNull with a "0" default, as the value.
    ''' </summary>
    Private Sub InsertTaxByType(ByVal taxType As Integer, ByVal itemRows As DataRow())
        Try
            Dim rowsGNDSALE() As DataRow
            Dim amount As Double
            Dim description As String
            Dim gndsaleRow As DataRow

            rowsGNDSALE = GNDSALE.Tables("GNDSALE").Select(String.Format("CHECK = {0} AND TYPE = {1} AND DOB = '{2}'", CurrentCheck, taxType, CurrentDOB))

            ' Select returns an empty array when nothing matches, in which case the loop inserts
            ' nothing.
            If (rowsGNDSALE IsNot Nothing) Then
                Dim taxOption As Integer

                For Each gndsaleRow In rowsGNDSALE
                    Dim count As Integer = 0
                    amount = EvalNull(gndsaleRow("AMOUNT"), "0")

                    ' The test reads the primary tax type setting, not the taxType argument, so
                    ' rows of the additional tax type also get TYPEID and a TAX description
                    ' whenever the primary type is 2 or 33.
                    If LiveLinkConfiguration.AlohaTaxTypeID = 2 OrElse LiveLinkConfiguration.AlohaTaxTypeID = 33 Then
                        'AlohaTaxTypeID can have value of YS type codes 
                        'or Quantum type codes
                        taxOption = EvalNull(gndsaleRow("TYPEID"), "0")
                        description = GetTaxDescription(taxOption)
                    Else
                        taxOption = 0
                        description = String.Empty
                    End If

                    ' In that case TYPEID goes to column 2 and the TAX name to column 1; otherwise
                    ' they are 0 and empty.
                    If Not InsertRow("F",
                        "T",
                        "TaxAmount",
                        CurrentCheck, CurrentTransactionTime, count, amount, CurrentEmployee, CurrentEmployeeName, description, taxOption, CurrentRegisterID, 0, 0, CurrentDOB, , , CurrentTransactionVersion) Then
                        LogEvent(EventLogEntryType.Error, "Insert Tax Error: Failed to insert tax record for check=[{0}], transaction time=[{1}]", CurrentCheck, CurrentTransactionTime)
                    End If
                Next
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert Tax Exception: {0}", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the NAME of the first TAX row with the given ID, or an empty string when none
    ''' matches; it has no Try, so a failing lookup surfaces in the caller's handler, such as the
    ''' Catch in InsertTaxByType.
    ''' </summary>
    Private Function GetTaxDescription(ByVal taxID As Integer) As String
        Dim taxDescription As String = String.Empty

        Dim filterString As String = String.Format("ID = {0}", taxID)
        Dim rows() As DataRow = TAX.Tables("TAX").Select(filterString)
        If (rows IsNot Nothing) AndAlso (rows.Length > 0) Then
            taxDescription = EvalNull(rows(0)("NAME"))
        End If

        Return taxDescription
    End Function

    ''' <summary>
    ''' Looks up a modifier code by USERNUMBER and returns its DESC, or an empty string when MODCODE
    ''' is not loaded or no row matches.
    ''' </summary>
    Private Function GetModCodeDescription(ByVal modCodeID As Integer) As String
        Dim modcodeDescription As String = String.Empty

        If MODCODE IsNot Nothing Then
            Dim filterString As String = String.Format("USERNUMBER = {0}", modCodeID)
            Dim rows() As DataRow = MODCODE.Tables("MODCODE").Select(filterString)
            If (rows IsNot Nothing) AndAlso (rows.Length > 0) Then
                modcodeDescription = EvalNull(rows(0)("DESC"))
            End If
        End If

        Return modcodeDescription
    End Function

    ''' <summary>
    ''' Always writes one Covers record for the check, whose count is the largest COUNT among its
    ''' type 10 GNDSALE rows rather than their sum; e.g. counts 2 and 4 give 4.
    ''' </summary>
    Private Sub InsertCovers()
        Try
            Dim coverRows() As DataRow
            Dim coverRow As DataRow
            Dim coverCount As Integer = 0

            coverRows = GNDSALE.Tables("GNDSALE").Select(String.Format("DOB = '{0}' AND CHECK = {1} AND TYPE={2}", CurrentDOB, CurrentCheck, 10))

            If coverRows IsNot Nothing Then
                For Each coverRow In coverRows
                    If coverRow("COUNT") > coverCount Then
                        coverCount = coverRow("COUNT")
                    End If
                Next
            End If

            ' When no cover count was found and the refund cover count setting is nonzero, a check
            ' with any type 35 or 36 row takes that setting as its count; otherwise 0 is written.
            If coverCount = 0 Then
                If Not LiveLinkConfiguration.AlohaRefundTransactionCoverCount = 0 Then
                    coverRows = GNDSALE.Tables("GNDSALE").Select(String.Format("DOB = '{0}' AND CHECK = {1} AND (TYPE={2} OR TYPE={3})", CurrentDOB, CurrentCheck, 35, 36))
                    If coverRows IsNot Nothing AndAlso coverRows.Length > 0 Then
                        coverCount = LiveLinkConfiguration.AlohaRefundTransactionCoverCount
                    End If
                End If
            End If

            InsertRow("F",
                "R",
                "Covers",
                CurrentCheck, CurrentTransactionTime, coverCount, 0.0, CurrentEmployee, CurrentEmployeeName, String.Empty, 0, CurrentRegisterID, 0, 0, CurrentDOB, , , CurrentTransactionVersion)
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert Covers Exception: {0}", ex.ToString)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Writes one Rounding record per GNDSALE row of type 45 for the check, with the row's AMOUNT
    ''' as value; the InsertRow results are not checked.
    ''' </summary>
    Private Sub InsertRounding()
        Try
            Dim rowsGNDSALE() As DataRow

            rowsGNDSALE = GNDSALE.Tables("GNDSALE").Select(String.Format("DOB = '{0}' AND CHECK = {1} AND TYPE={2}", CurrentDOB, CurrentCheck, 45))

            Dim eventType As String = "F"
            Dim description As String = "Rounding"
            If rowsGNDSALE IsNot Nothing Then
                For Each gndsaleRow As DataRow In rowsGNDSALE
                    ' The amount is read as Double with a 0.0 default, held as Decimal, and
                    ' converted back to Double for InsertRow.
                    Dim roundingAmount As Decimal = MxDataUtility.TryGetValueFromRow(Of Double)(gndsaleRow, "AMOUNT", 0.0)

                    InsertRow(eventType, description, description, CurrentCheck, CurrentTransactionTime, 0, Convert.ToDouble(roundingAmount), CurrentEmployee, CurrentEmployeeName, String.Empty, 0, CurrentRegisterID, 0, 0, CurrentDOB, Nothing, Nothing, CurrentTransactionVersion)
                Next
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert Rounding Exception: {0}", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a single Refund record for a check that has any type 35 or 36 row, summing the
    ''' amounts of the two types separately.
    ''' </summary>
    Private Sub InsertRefunds()
        Try
            Dim rowsGNDSALE() As DataRow
            Dim refundFullAmount As Decimal = 0.0
            Dim refundCheckTotalAmount As Decimal = 0.0
            Dim refundsCount As Short = 0
            Dim lineType As Short = -1
            rowsGNDSALE = GNDSALE.Tables("GNDSALE").Select(String.Format("DOB = '{0}' AND CHECK = {1} AND (TYPE={2} OR TYPE={3})", CurrentDOB, CurrentCheck, 35, 36))
            If rowsGNDSALE IsNot Nothing AndAlso rowsGNDSALE.Length > 0 Then
                For Each gndsaleRow As DataRow In rowsGNDSALE
                    ' A row whose TYPE can't be read gets -1 and is skipped.
                    lineType = Convert.ToInt16(MxDataUtility.TryGetValueFromRow(Of Decimal)(gndsaleRow, "TYPE", -1.0))
                    If lineType >= 0 Then
                        If lineType = 35 Then 'full refund
                            refundFullAmount += MxDataUtility.TryGetValueFromRow(Of Decimal)(gndsaleRow, "AMOUNT", 0.0)
                            refundsCount += 1
                        Else 'refund items total
                            refundCheckTotalAmount += MxDataUtility.TryGetValueFromRow(Of Decimal)(gndsaleRow, "AMOUNT", 0.0)
                        End If
                    End If
                Next

                ' Taking absolute values makes the sign depend only on the refund-positive
                ' setting, not on the sign in the source rows; e.g. type 35 amounts -5 and -3 plus
                ' a type 36 amount -8 give count 2, full amount 8 and items total 8, so with the
                ' setting off smap is -2, val -8 and column 3 -8.
                refundFullAmount = Math.Abs(refundFullAmount)
                refundCheckTotalAmount = Math.Abs(refundCheckTotalAmount)

                ' The count covers type 35 rows only; if only type 36 rows exist, smap and val are
                ' 0 while column 3 still carries the items total.
                InsertRow("F", 'eventtype
                        "R", 'descriptor
                        "Refund", 'action
                        CurrentCheck, 'checknum
                        CurrentTransactionTime, 'time
                        IIf(LiveLinkConfiguration.AlohaRefundPositive, refundsCount, -refundsCount), 'smap
                        IIf(LiveLinkConfiguration.AlohaRefundPositive, refundFullAmount, -refundFullAmount), 'val
                        CurrentEmployee, 'employee
                        CurrentEmployeeName, 'employeename
                        "Refund", 'column 1
                        0, 'column 2
                        CurrentRegisterID, 'register
                        0, 0, 'menu item id, modifier code id
                        CurrentDOB,
                        IIf(LiveLinkConfiguration.AlohaRefundPositive, refundCheckTotalAmount, -refundCheckTotalAmount), 'column 3 holds amount refund items only
                        0.0,
                        CurrentTransactionVersion)
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Insert Refund Exception: {0}", ex.ToString)
        End Try
    End Sub

End Class
