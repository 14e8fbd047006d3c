' Turns the presence of a DONE30 marker file in the import folder into day-close sales rows for
' the business date, and packs shift data into 64-bit transaction ids. ProcessDayClose finds the
' business date and skips work if a time-stamp record already exists. It then writes a header row,
' optional per-outlet tip rows from GetTipsSummary and a time-stamp row, all sharing one id built
' from the marker's write time, before MarkReadytoSend. WaitForEODToComplete and IsEOD use the
' same marker test, and every check ignores the marker when the grind folder is DATA.
Imports System.Text
Imports System.IO
Imports System.Xml
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common.modLiveLink
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities
Imports Brinofen.LiveLink.Interface
Imports Brinofen.Services.LiveLink

Partial Public Class AlohaV2

#Region " Internal declarations "


    ''' <summary>
    ''' Handlers receive a ProcessDateEventArgs describing the changed processing date.
    ''' </summary>
    Public Delegate Sub ProcessDateEventChangedEventHandler(sender As Object, args As ProcessDateEventArgs)

    Private Enum AlohaDrawerEvents As Integer
        DrawerOpen = 1
        DrawerClosed = 2
        CashierAssigned = 3
        CashierUnAssigned = 4
    End Enum

    ''' <summary>
    ''' Values are explicit integers, so their numbers, not their order, are what the code relies
    ''' on.
    ''' </summary>
    Private Enum AlohaRevenueType As Integer
        Sales = 1
        ExclusiveTaxes = 2
        InclusiveAndVendorTaxables = 3
        Guests = 4
        Checks = 5
    End Enum

    ''' <summary>
    ''' Only Tender (1) is used here: GetTipsSummary keeps only GNDTNDR rows whose TYPE column
    ''' equals it.
    ''' </summary>
    Private Enum AlohaTenderTypes As Integer
        Tender = 1
        Promotion = 2
        Comp = 3
        CategoryComp = 4
        CategoryPromotion = 5
        GiftCardPromotion = 6
        GiftCardComp = 7
        GiftCardCategoryComp = 8
        GiftCardCategoryPromotion = 9
        DeferredTipIfJobCodeDoesNotDeductTips = 10
        PaymentForCheckSplitsWithTipSalesDistribution = 11
        TaxExemptStatus = 12
    End Enum

    ''' <summary>
    ''' The numbering has gaps, so a new member needs its own explicit value rather than relying on
    ''' auto-numbering.
    ''' </summary>
    Private Enum AlohaTypes As Integer
        ExclusiveTaxes = 2
        Payments = 4
        Compliments = 5
        Promo = 6
        Covers = 10
        PettyCash = 15
        NonCollectedSurcharges = 16
        CollectedSurcharges = 17
        OrderModeCharges = 18
        CashierClose = 22
        TaxExclusive = 24
        TaxableSales = 25
        NetSales = 31
        Tax = 33
        AutoGratuityByCheckNumber = 34
        RefundByTender = 35
        RefundedTax = 36
        OverShort = 42
        Numberofchecks = 43
        PerpetualCheckCounterInformation = 44
        Rounding = 45
        NoSale = 47
        Guests = 49
        InclusiveTax = 54
        Cleared = 75
    End Enum

    Private Enum ComboModifier As Integer
        Normal = 2
        Complimentary = 3
        ChildItemUpsized = 14
        ChildItemSwapped = 15
        UpsizeToMedium = 16
        UpsizeToLarge = 17
    End Enum

    Private Enum Discounts As Integer
        Promo = 2
        Comp = 3
    End Enum

    Private Enum ModCodes As Integer
        [With] = 1
        No = 2
        Extra = 3
        Side = 4
        Message = 5
        [Sub] = 6
        [For] = 7
        Light = 14
        Heavy = 15
        Only = 16
        Half = 17
        Quarter = 18
        Add = 19
        Light2 = 20
        XOTS = 21
        Only2 = 23
        Included = 202
    End Enum

    Private Enum PettyCashType As Integer
        StartingFloat = 1
        PaidIn = 2
        PaidOut = 3
        DrawerSkim = 4
        Hardware = 10
        Stationary = 11
        Papers = 14
        FoodSupplies = 15
        Maintenaince = 16
        Other = 17
        OpsSupplies = 18
        StaffIncentive = 19
        EquipmentSupplies = 20
    End Enum

#End Region

#Region " Day Close "

    ''' <summary>
    ''' Runs at most once per business date, because an existing time-stamp record makes it return
    ''' before inserting anything. Any exception is logged and swallowed, so a failed run leaves
    ''' nothing marked ready and can be retried.
    ''' </summary>
    Private Sub ProcessDayClose()
        Dim finishedFile As String
        Dim dataDate As String
        Dim tsRecordType As String
        Dim tsSubType As String

        Try
            'does a done30 file exist?  if so then create TS record; ignore if data folder
            finishedFile = Path.Combine(_importFilePath, "DONE30")

            If File.Exists(finishedFile) AndAlso Not IsDataFolder() Then
                tsRecordType = EnumUtils(Of BusinessObjects.LiveLink.SalesRecordType).GetClassName(BusinessObjects.LiveLink.SalesRecordType.Time)
                tsSubType = DayCloseString
                dataDate = CurrentDOB

                ' Falls back to the INI only when no current business date is known.
                If String.IsNullOrEmpty(CurrentDOB) Then
                    'get the dob from aloha for the DONE30 file
                    '[IBERTECH]
                    'DOB=2011-12-19
                    Dim AlohaINI As String = Path.Combine(_importFilePath, "Aloha.ini")

                    ' GetPrivateProfileString fills this preallocated 20-character buffer in
                    ' place, so it must be padded first.
                    Dim sKey As String = Space(20)
                    GetPrivateProfileString("IBERTECH", "DOB", "", sKey, 20, AlohaINI)
                    ' Reads characters 0-1 as month, 3-4 as day and 6-9 as year, then reformats to
                    ' dd-MMM-yyyy. A shorter or differently laid out value throws here and is
                    ' caught below.
                    dataDate = Format(New DateTime(sKey.Substring(6, 4), sKey.Substring(0, 2), sKey.Substring(3, 2)), "dd-MMM-yyyy")
                End If

                'does the timeblock record exist
                If SalesMainService.CheckExists(EntityID, dataDate, tsRecordType, tsSubType) Then
                    Return
                End If

                ' The marker's write time, not the current time, stamps every row and seeds the
                ' shared transaction id.
                Dim fileDate As DateTime = File.GetLastWriteTime(finishedFile)

                Dim fileDateString As String = Format(fileDate, "dd-MMM-yyyy HH:mm:ss")

                ' One id ties the header, tip and time-stamp rows together as a single
                ' transaction.
                Dim tsId As Long = GetTransactionIDFromTime(fileDate)

                InsertRow("H", EnumUtils(Of HeaderRecordSubType).GetClassName(HeaderRecordSubType.DayClose), EnumUtils(Of HeaderRecordSubType).GetClassName(HeaderRecordSubType.DayClose), tsId, fileDateString, 0, 0, 0, String.Empty, String.Empty, 0, 0, 0, 0, dataDate, 0, 0, 0, "", Nothing)

                If LiveLinkConfiguration.AlohaGetTipsSummary Then
                    'add financial outlets too
                    Dim tipsByOutlet = GetTipsSummary()
                    For Each item In tipsByOutlet
                        InsertRow(EnumUtils(Of BusinessObjects.LiveLink.SalesRecordType).GetClassName(BusinessObjects.LiveLink.SalesRecordType.Financial), EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.Tips_Outlets), EnumUtils(Of FinancialRecordSubType).GetClassName(FinancialRecordSubType.Tips_Outlets), tsId, fileDateString, 0, item.Value, 0, String.Empty, item.Key, 0, 0, 0, 0, dataDate, 0, 0, 0, "", Nothing)
                    Next
                End If

                'create time stamp
                InsertRow(tsRecordType, tsSubType, tsSubType, tsId, fileDateString, 0, 0, 0, String.Empty, String.Empty, 0, 0, 0, 0, dataDate, 0, 0, 0, "", Nothing)

                ' Called only after all rows are inserted, so nothing is released before the
                ' time-stamp row exists.
                MarkReadytoSend()
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Process Day Close Exception: {0}", ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Returns a map from outlet name to summed tip amount for CurrentDOB. If an exception occurs,
    ''' the totals gathered so far are still returned.
    ''' </summary>
    Private Function GetTipsSummary() As Dictionary(Of String, Double)
        Dim tipsByOutlet = New Dictionary(Of String, Double)

        Try
            'sum tips by outlet name based on close date
            Dim outlet As String = String.Empty
            Dim criteriaBuider = New StringBuilder(256)
            criteriaBuider.AppendFormat("DATE = '{0}'", CurrentDOB)

            ' A non-positive configured id means no tender type is excluded.
            If LiveLinkConfiguration.AlohaExcludeTenderTypeID > 0 Then
                criteriaBuider.AppendFormat(" AND TYPE <> {0}", LiveLinkConfiguration.AlohaExcludeTenderTypeID)
            End If

            Dim result = GNDTNDR.Tables("GNDTNDR").Select(String.Format(criteriaBuider.ToString))

            If result IsNot Nothing Then
                For Each row In result
                    ' Promotions, comps and other non-tender rows carry no tips for this summary.
                    If CType(EvalNull(row("TYPE")), Double) = AlohaTenderTypes.Tender Then
                        ' All cash tenders are pooled under "Cash" whatever their name; other
                        ' tenders group by NAME1.
                        If EvalNull(row("CASH")) = "Y" Then
                            outlet = "Cash"
                        Else
                            outlet = EvalNull(row("NAME1"))
                        End If

                        ' A null TIP becomes "0", so rows without tips are skipped. For example,
                        ' cash tips 2.5 and 1.5 plus a "Card" tip of 3 give Cash=4 and Card=3.
                        Dim tipAmt As Double = EvalNull(row("TIP"), "0").ToString().Trim()
                        If tipAmt <> 0 Then
                            If tipsByOutlet.ContainsKey(outlet) Then
                                tipsByOutlet(outlet) += tipAmt
                            Else
                                tipsByOutlet.Add(outlet, tipAmt)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Get Tips Summary Exception: {0}", ex.ToString())
        End Try

        Return tipsByOutlet
    End Function

    ''' <summary>
    ''' True means the caller should hold off. For example, with a 10-minute setting and a marker
    ''' written 4 minutes ago, DateDiff gives 4 &lt; 10. DateDiff counts minute boundaries crossed,
    ''' so the wait can be up to a minute shorter than configured. A zero or negative setting
    ''' disables waiting.
    ''' </summary>
    Private Function WaitForEODToComplete() As Boolean
        If LiveLinkConfiguration.AlohaMinutesToWaitAfterEOD > 0 Then
            Dim finishedFile As String = Path.Combine(_importFilePath, "DONE30")

            'does a done30 file exist?  ignore if data folder
            If File.Exists(finishedFile) AndAlso Not IsDataFolder() Then
                Dim fileDate As DateTime = File.GetLastWriteTime(finishedFile)
                If DateDiff(DateInterval.Minute, fileDate, DateTime.Now) < LiveLinkConfiguration.AlohaMinutesToWaitAfterEOD Then
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same marker test as ProcessDayClose, with no time check.
    ''' </summary>
    Private Function IsEOD() As Boolean
        Dim finishedFile As String = Path.Combine(_importFilePath, "DONE30")

        'does a done30 file exist?  if so then return; ignore if data folder
        If File.Exists(finishedFile) AndAlso Not IsDataFolder() Then
            Return True
        End If

        Return False
    End Function

    Private Function SyncOnEOD() As Boolean
        Return LiveLinkConfiguration.AlohaSyncDataOnEOD
    End Function


    ''' <summary>
    ''' When the grind folder is named DATA in any letter case, every DONE30 check above treats the
    ''' day as not closed.
    ''' </summary>
    Private Function IsDataFolder() As Boolean
        Return String.Compare(_grindFolder, "DATA", System.StringComparison.OrdinalIgnoreCase) = 0
    End Function

#End Region

#Region " Transaction Ids "

    ''' <summary>
    ''' For example, open=True, operatorId=5 and shift=3 pack into bits 63 and 62 set, 3 in bits
    ''' 32-61 and 5 in bits 0-31, giving hex C000000300000005.
    ''' </summary>
    Public Shared Function GetTransactionIdForShift(open As Boolean, operatorId As Integer, typeAndShiftAndCheckOutNumber As Integer) As Long
        Dim dataA As Integer = GetDataAFromShiftId(typeAndShiftAndCheckOutNumber)
        Dim dataB As Integer = GetDataBFromOperatorId(operatorId)
        Return GetPattern1(open, dataA, dataB)
    End Function

    Private Shared Function GetDataAFromShiftId(shiftId As Integer) As Integer
        If (Not shiftId And 0) <> 0 Then
            Throw New ArgumentOutOfRangeException("shiftId", "LiveLink cannot handle fault tolerant shifts for terminals with IDs greater than 63")
        End If
        ' Keeps only the low 30 bits, so the value fits between the two flag bits and the operator
        ' half.
        Return shiftId And 1073741823
    End Function

    Private Shared Function GetDataBFromOperatorId(operatorId As Integer) As Integer
        Return operatorId
    End Function

    ''' <summary>
    ''' Bit 63 is always set from Long.MinValue, and bit 62 marks open. dataA occupies bits 32 and
    ''' up, and dataB fills the low 32 bits. CUInt throws OverflowException for a negative dataB, so
    ''' operator ids must be non-negative.
    ''' </summary>
    Private Shared Function GetPattern1(open As Boolean, dataA As Integer, dataB As Integer) As Long
        If (Not dataA And -1073741824) = 0 Then
            Throw New ArgumentOutOfRangeException()
        End If
        Dim result As Object = Long.MinValue
        If open Then
            result = result Or 4611686018427387904L
        End If
        result = result Or (CULng(dataA) << 32)
        result = result Or CUInt(dataB)
        Return CLng(result)
    End Function

    ''' <summary>
    ''' The Long inputs are narrowed with CInt before packing, so an operatorId outside the Int32
    ''' range throws OverflowException. Otherwise the bit layout is the same as
    ''' GetTransactionIdForShift.
    ''' </summary>
    Public Shared Function GetTransactionIdForShiftLong(open As Boolean, operatorId As Long, typeAndShiftAndCheckOutNumber As Long) As Long
        Dim dataA As Long = GetDataAFromShiftIdLong(typeAndShiftAndCheckOutNumber)
        Dim dataB As Long = GetDataBFromOperatorIdLong(operatorId)
        Return GetPattern1(open, CInt(dataA), CInt(dataB))
    End Function

    Private Shared Function GetDataAFromShiftIdLong(shiftId As Long) As Long
        If (Not shiftId And 0L) <> 0L Then
            Throw New ArgumentOutOfRangeException("shiftId", "LiveLink cannot handle fault tolerant shifts for terminals with IDs greater than 63")
        End If
        ' The same 30-bit mask as the Integer version.
        Return shiftId And 1073741823L
    End Function

    Private Shared Function GetDataBFromOperatorIdLong(operatorId As Long) As Long
        Return operatorId
    End Function

    ''' <summary>
    ''' Uses the same bit layout as GetPattern1, applied to Long inputs. CUInt still limits dataB to
    ''' 0 through UInt32.MaxValue.
    ''' </summary>
    Private Shared Function GetPattern1Long(open As Boolean, dataA As Long, dataB As Long) As Long
        If (Not dataA And -1073741824L) = 0L Then
            Throw New ArgumentOutOfRangeException()
        End If
        Dim result As Object = Long.MinValue
        If open Then
            result = result Or 4611686018427387904L
        End If
        result = result Or (CULng(dataA) << 32)
        result = result Or CUInt(dataB)
        Return CLng(result)
    End Function

#End Region

End Class


#Region " Delivery Grid Class "
''' <summary>
''' Plain data holder with public fields and no behaviour. AdditionalInfo may carry an XmlDocument
''' alongside the typed fields.
''' </summary>
Public Class SaleDeliveryGrid
    Public DeliveryTime As DateTime
    Public PromiseTime As DateTime
    Public DeliveryGrid As String
    Public DeliveryDuration As Integer
    Public NumberOfOrdersDispatched As Integer
    Public DispatchId As Integer
    Public OriginalClerkId As Long
    Public AdditionalInfo As XmlDocument
End Class

''' <summary>
''' None is 0, so an uninitialised value reads as no event.
''' </summary>
Public Enum AlohaListenerEvent As Integer
    None = 0
    EodStarted = 1
    EodCompleted = 2
End Enum
#End Region
