' Reads pipe-delimited point-of-sale export batches (headers, items, modifiers, pay glues,
' payments, drawer pulls and time punches) and writes them as rows into the tbSalesMain table.
' Process first copies each finished batch into a working folder. For each header file it then
' parses the record files in a fixed order into per-file collections: items need their headers,
' modifiers need the item-to-transaction map, and payments need the pay glues. Each parsed
' transaction, bleed, drawer pull and punch is checked against rows already stored and then
' inserted inside its own database transaction, opened by DBOpen and ended by DBClose. Export
' history, the clerk name cache, service mappings and field indexes are Shared, so they outlive a
' single instance and a single run.
#Region " Imports "

Imports RENVATEC.Utilities.RENVATECUtils
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common
Imports System.Windows.Forms

#End Region ' End Imports

''' <summary>
''' An instance holds the parse state for one batch at a time, and InitDataLists resets it. The
''' single SqlConnection is created once in the constructor and opened and closed again for every
''' unit of work, so no method may assume the connection is already open unless DBOpen was called
''' first.
''' </summary>
Public Class Intouch

#Region " Private Type Definitions "

    ''' <summary>
    ''' Class storing transaction information for the header of the current check in InTouch
    ''' </summary>
    Private Class Transaction

#Region " Transaction Members"

        ''' <summary>
        ''' Required store-based record number. It is the key in TransactionList and PayGlues, the
        ''' TransactionId written on every row of this transaction, and, together with BusinessDate,
        ''' the key CheckNewTransaction uses to find earlier uploads.
        ''' </summary>
        Public TransactionRecordNumber As Long

        ''' <summary>
        ''' Kept as raw text from the file. It is written to the header row's PLUCode column and
        ''' compared as text with PLUCode when looking for earlier uploads, so its format must stay
        ''' the same between runs.
        ''' </summary>
        Public BusinessDate As String
        ''' <summary>
        ''' Parsed with the format "HH:mm:ss MM/dd/yyyy" and possibly moved one day forward by the
        ''' constructor. It becomes the PollDate of every row. CheckNewTransaction compares it with
        ''' the stored PollDate to decide whether a resent header is an update.
        ''' </summary>
        Public CloseTime As DateTime
        ''' <summary>
        ''' Register written to every row. It may be replaced by OverrideTerminalId here, or by the
        ''' paying cashier's terminal in ProcessPayments.
        ''' </summary>
        Public TerminalId As Integer
        ''' <summary>
        ''' Used only when IntouchUseOverrideTerminalID is on and the value is above zero; a missing
        ''' column leaves it at 0, which never overrides.
        ''' </summary>
        Public OverrideTerminalId As Integer
        ''' <summary>
        ''' Clerk written to every row. ProcessPayments can replace both EmpId and EmpName with the
        ''' payment's cashier when IntouchUsePaymentCashier is on.
        ''' </summary>
        Public EmpId As Integer
        ''' <summary>
        ''' A non-empty name is also cached in the Shared _clerkIdNames so later cashier lookups for
        ''' the same EmpId skip SQL.
        ''' </summary>
        Public EmpName As String

        ''' <summary>
        ''' Read only when loyalty is enabled, and overwritten by the account number of a house
        ''' charge payment. It is passed as CustomerId on every row, and AddRowDB stores NULL when
        ''' it is empty.
        ''' </summary>
        Public LoyaltyCode As String
        ''' <summary>
        ''' Written into the header row's SequenceNo column, not into a sequence counter.
        ''' </summary>
        Public LoyaltyStatus As Integer
        Public LoyaltyCodeId As Integer

        ''' <summary>
        ''' Becomes the header's PollCount, multiplied by -1 for refunds that use the refund
        ''' multiplier.
        ''' </summary>
        Public GuestCount As Integer

        ''' <summary>
        ''' Total as exported. A negative value can turn the multiplier to -1, and a zero value can
        ''' switch to a calculated total when IntouchRefundUsingCalcOrderTotal is on.
        ''' </summary>
        Public OrderTotal As Decimal
        ''' <summary>
        ''' Sum of the three header tax columns. ProcessPayments later subtracts the TaxLiability of
        ''' any payment whose description matches IntouchDiscountPaymentKey, and AddTax writes the
        ''' result as the Tax row.
        ''' </summary>
        Public Tax As Decimal
        Public Discount As Decimal
        ''' <summary>
        ''' DiscountId and DiscountDescription go into the PLUCodeId and PLUCode of the
        ''' transaction-level discount row.
        ''' </summary>
        Public DiscountId As Integer
        Public DiscountDescription As String
        ''' <summary>
        ''' A VoidId above zero makes AddTransaction write only void rows for the order instead of a
        ''' sale.
        ''' </summary>
        Public VoidId As Integer
        Public VoidDescription As String
        ''' <summary>
        ''' Set by CheckNewTransaction through ByRef in ProcessHeaders. True means an older version
        ''' is already stored and must be reversed before this one is inserted.
        ''' </summary>
        Public VoidPreviousTransaction As Boolean

        ''' <summary>
        ''' Resolved from the profit center name through the mapping table, and written into the
        ''' header row's Flag column.
        ''' </summary>
        Public ServiceType As ServiceType

        ''' <summary>
        ''' Holds the order open timestamp. It also serves as the reference day for the other
        ''' time-of-day fields and for the after-midnight correction of CloseTime.
        ''' </summary>
        Public TimeOrderTotal As DateTime
        Public TimeFirstItem As DateTime
        Public TimeOrderServed As DateTime
        Public TimeLastItem As DateTime
        ''' <summary>
        ''' When this time is set, the transaction counts as ready at once, without waiting for the
        ''' configured period after close.
        ''' </summary>
        Public TimePrepVideoBump As DateTime

        ''' <summary>
        ''' Keyed by TransactionItemNumber. Generated combo parent rows use the negated item number,
        ''' so they never collide with real items. AddSale relies on meeting a Combo row before its
        ''' ComboItem rows when it walks Values.
        ''' </summary>
        Public Items As Dictionary(Of Long, Item) = New Dictionary(Of Long, Item)
        ''' <summary>
        ''' Payments joined through the pay glue file, in payment file order; AddPayments writes
        ''' them in that order.
        ''' </summary>
        Public Payments As List(Of Payment) = New List(Of Payment)

        ''' <summary>
        ''' Filled only from a house charge payment's account info; when it is non-empty,
        ''' AddCustomerInformation writes an M row.
        ''' </summary>
        Public CustomerFullName As String = Nothing

        ''' <summary>
        ''' Item tax totals per tax rate category, built in ProcessItems from non-voided items with
        ''' a non-zero quantity; AddTax writes one row per non-zero category.
        ''' </summary>
        Public TaxRateCategories As Dictionary(Of Integer, Decimal) = New Dictionary(Of Integer, Decimal)

#End Region ' End Transaction Members

#Region " Private Members"

        ''' <summary>
        ''' Uppercased profit center name mapped to ServiceType, passed in by the outer class;
        ''' GetServiceType reads it.
        ''' </summary>
        Private _serviceMappings As Dictionary(Of String, ServiceType)

#End Region ' End Private Members

#Region " Private Constants "

        ''' <summary>
        ''' Time text that means "no time recorded"; GetTimeValue treats it like an empty field and
        ''' returns the default.
        ''' </summary>
        Private Const NullTime As String = "00:00:00"

#End Region ' End Private Constants

#Region " Calculated Values "

        ''' <summary>
        ''' Read only when the calculated total applies; otherwise it stays 0.
        ''' </summary>
        Public OrderSubTotal As Decimal
        ''' <summary>
        ''' Its sign decides IsRefund, and its negation (less gift certificate sales) is the Refunds
        ''' row amount in AddRefund.
        ''' </summary>
        Public CalculatedOrderTotal As Decimal

        ''' <summary>
        ''' Read from column 45. AddRounding negates it, and it is reported as zero for refunds.
        ''' </summary>
        Public Rounding As Decimal

#End Region ' End Calculated Values

        ''' <summary>
        ''' Is this transaction ready to be processed. 
        ''' It is ready if the pre-bump video time has been set OR the close time 
        ''' is longer than the configured waiting period ago (filters out currently open checks)
        ''' </summary>
        Public ReadOnly Property IsReadyToProcess As Boolean
            Get
                ' Example: with a 15 minute waiting period and a close time of 10:00, the check
                ' becomes ready at 10:15, or at once if the prep video bump time was parsed.
                ' Headers that are not ready are skipped without being put in the skip list, so a
                ' later run can pick them up again.
                Return (TimePrepVideoBump > DateTime.MinValue) OrElse (CloseTime.AddMinutes(LiveLinkConfiguration.IntouchWaitingPeriodForValidTransaction) <= Date.Now)
            End Get
        End Property

        ''' <summary>
        ''' A missing required column raises MxException. A column that is present but not parseable
        ''' raises a parse exception from GetValue; ProcessHeaders catches both per line, logs them
        ''' and drops only that header.
        ''' </summary>
        Public Sub New(data As String, serviceMappings As Dictionary(Of String, ServiceType))

            ' Each Transaction keeps a reference to the mapping table; nothing here copies or
            ' changes it.
            _serviceMappings = serviceMappings

            ' A plain split on '|' with no quoting, so a field value that contains '|' shifts
            ' every later column.
            Dim lines As String() = data.Split("|"c)

            ' GetValue returns False only when the line has too few columns; otherwise it assigns
            ' the parsed value through ByRef.
            If Not (Intouch.GetValue(lines, HeaderIndex.TransactionRecordNumber, TransactionRecordNumber)) Then
                Throw New MxException(String.Format("Header record doesn't contain TransactionRecordNumber. Required field.{0}{0}Data=[{1}]", vbCrLf, data))
            End If

            ' BusinessDate is read as text, so any content, including an empty string, passes this
            ' check.
            If Not (Intouch.GetValue(lines, HeaderIndex.BusinessDate, BusinessDate)) Then
                Throw New MxException(String.Format("Header record doesn't contain BusinessDate. Required field.{0}{0}Data=[{1}]", vbCrLf, data))
            End If

            'OrderCloseTimestamp is an MX required field
            If Not (Intouch.GetValue(lines, HeaderIndex.OrderCloseTimestamp, CloseTime)) Then
                Throw New MxException(String.Format("Header record doesn't contain OrderCloseTimestamp. Required field.{0}{0}Data=[{1}]", vbCrLf, data))
            End If

            ' The open time is needed for the midnight correction that follows. Example: opened
            ' 23:30 and closed 00:15 with the same date stamp. The close is earlier than the open,
            ' and the close plus one day is 45 minutes after the open, which is under 12 hours, so
            ' the close moves one day forward. A close earlier than the open by more than 12 hours
            ' on that test is left alone.
            If Not (Intouch.GetValue(lines, HeaderIndex.OrderOpenTimestamp, TimeOrderTotal)) Then
                Throw New MxException(String.Format("Header record doesn't contain OrderCloseTimestamp. Required field.{0}{0}Data=[{1}]", vbCrLf, data))
            End If

            ' Adjustment for orders closed after midnight
            ' correct Close time
            If (CloseTime < TimeOrderTotal) AndAlso (DateDiff(Microsoft.VisualBasic.DateInterval.Hour, TimeOrderTotal, CloseTime.AddDays(1)) < 12) Then
                ' Add 24 hour
                CloseTime = CloseTime.AddDays(1)
            End If

            ' This is the raw terminal; it may be replaced further down by the override terminal.
            If Not (Intouch.GetValue(lines, HeaderIndex.TerminalID, TerminalId)) Then
                Throw New MxException(String.Format("Header record doesn't contain TerminalID. Required field.{0}{0}Data=[{1}]", vbCrLf, data))
            End If

            ' EmpId becomes ClerkId on all rows of the transaction.
            If Not (Intouch.GetValue(lines, HeaderIndex.OrderCreatorID, EmpId)) Then
                Throw New MxException(String.Format("Header record doesn't contain OrderCreatorID (EmpID). Required field.{0}{0}Data=[{1}]", vbCrLf, data))
            End If

            ' EmpName is text, so an empty name passes; only a missing column fails.
            If Not (Intouch.GetValue(lines, HeaderIndex.EmpName, EmpName)) Then
                Throw New MxException(String.Format("Header record doesn't contain EmpName. Required field.{0}{0}Data=[{1}]", vbCrLf, data))
            End If


            ' When loyalty is disabled, LoyaltyCode stays Nothing and LoyaltyStatus stays 0,
            ' unless a house charge payment sets the code later.
            If LiveLinkConfiguration.IntouchLoyaltyEnabled Then
                Intouch.GetValue(lines, HeaderIndex.LoyaltyCode, LoyaltyCode)
                ' The enum member spelled loyaltyStatus is used here as it stands.
                Intouch.GetValue(lines, HeaderIndex.loyaltyStatus, LoyaltyStatus)
            End If

            ' Optional fields from here on: a missing column leaves 0 or an empty string, but a
            ' present, non-numeric value such as an empty numeric column throws and loses the
            ' whole header.
            Intouch.GetValue(lines, HeaderIndex.NumberofGuests, GuestCount)

            Intouch.GetValue(lines, HeaderIndex.OrderTotal, OrderTotal)

            ' AddSale writes a single transaction-level discount only when this amount is non-zero
            ' and the description is non-empty; otherwise it writes discounts per item.
            Intouch.GetValue(lines, HeaderIndex.OrderDiscount, Discount)
            Intouch.GetValue(lines, HeaderIndex.OrderDiscountNumberRRN, DiscountId)
            Intouch.GetValue(lines, HeaderIndex.DiscountDescription, DiscountDescription)

            ' VoidId and VoidDescription drive the void branch of AddTransaction.
            Intouch.GetValue(lines, HeaderIndex.OrderVoidReasonRRN, VoidId)
            Intouch.GetValue(lines, HeaderIndex.VoidDescription, VoidDescription)

            ' This is set during AddTransactions
            VoidPreviousTransaction = False

            ' Each tax local defaults to 0 when its column is missing. Example: taxes 1.00, 0.50
            ' and a missing third give Tax = 1.50.
            Dim tax1 As Decimal = Nothing : Dim tax2 As Decimal = Nothing : Dim tax3 As Decimal = Nothing
            Intouch.GetValue(lines, HeaderIndex.OrderTax1, tax1)
            Intouch.GetValue(lines, HeaderIndex.OrderTax2, tax2)
            Intouch.GetValue(lines, HeaderIndex.OrderTax3, tax3)
            Tax = tax1 + tax2 + tax3

            ' A missing profit center column leaves the empty string, which has no mapping entry
            ' and therefore resolves to TakeOut.
            Dim serviceTypeName As String = String.Empty
            Intouch.GetValue(lines, HeaderIndex.ProfitCenterName, serviceTypeName)
            Me.ServiceType = Me.GetServiceType(serviceTypeName)

            ' All four service times share the same day as the order opened, and are moved a day
            ' forward when they fall after midnight. Empty or "00:00:00" values stay at
            ' DateTime.MinValue, so AddServiceTimes writes no row for them and IsReadyToProcess
            ' ignores an absent bump time.
            Intouch.GetTimeValue(lines, HeaderIndex.TimeFirstItem, TimeFirstItem, TimeOrderTotal, NullTime, DateTime.MinValue)
            Intouch.GetTimeValue(lines, HeaderIndex.TimeOrderServed, TimeOrderServed, TimeOrderTotal, NullTime, DateTime.MinValue)
            Intouch.GetTimeValue(lines, HeaderIndex.TimeLastItem, TimeLastItem, TimeOrderTotal, NullTime, DateTime.MinValue)
            Intouch.GetTimeValue(lines, HeaderIndex.TimePrepVideoBump, TimePrepVideoBump, TimeOrderTotal, NullTime, DateTime.MinValue)

            ' Read before the config check so the field always holds the exported value, even when
            ' the override is off.
            Intouch.GetValue(lines, HeaderIndex.OverrideTerminalID, OverrideTerminalId)
            If (LiveLinkConfiguration.IntouchUseOverrideTerminalID AndAlso OverrideTerminalId > 0) Then
                TerminalId = OverrideTerminalId
            End If

            ' Example: OrderTotal 0, subtotal 20.00, Tax 2.00 and Discount 3.00 give
            ' CalculatedOrderTotal 19.00. Otherwise the exported OrderTotal is used unchanged. Tax
            ' here is the header sum, before any reduction by a discount payment.
            If LiveLinkConfiguration.IntouchRefundUsingCalcOrderTotal AndAlso OrderTotal = Decimal.Zero Then
                Intouch.GetValue(lines, HeaderIndex.OrderSubTotal, OrderSubTotal)
                CalculatedOrderTotal = OrderSubTotal + Tax - Discount
            Else
                CalculatedOrderTotal = OrderTotal
            End If

            ' Rounding sits at column 45, past the value of HeaderIndex.Length, so shorter header
            ' lines simply leave it at 0.
            Intouch.GetValue(lines, HeaderIndex.Rounding, Rounding)

        End Sub

        ''' <summary>
        ''' Lookup is case-insensitive because both the stored keys and the probe are uppercased.
        ''' Any name without a mapping, including an empty one, yields TakeOut.
        ''' </summary>
        Private Function GetServiceType(serviceTypeMapping As String) As ServiceType

            If Me._serviceMappings.ContainsKey(serviceTypeMapping.ToUpper()) Then
                Return Me._serviceMappings(serviceTypeMapping.ToUpper())
            End If

            Return ServiceType.TakeOut

        End Function

    End Class

    ''' <summary>
    ''' Class storing the items associated with the current check in InTouch
    ''' </summary>
    <Serializable()> _
    Public Class Item

        ''' <summary>
        ''' Links the item to its header in TransactionList. ProcessItems also records it in
        ''' ItemNumToTransactionId for modifier lookup.
        ''' </summary>
        Public TransactionRecordNumber As Long
        ''' <summary>
        ''' Key of the item in Transaction.Items and the value modifiers refer to. ProcessItems adds
        ''' it to a dictionary, so a repeated number in one file throws for that line.
        ''' </summary>
        Public TransactionItemNumber As Long
        ''' <summary>
        ''' Read from the column chosen by the Shared ItemCodeIndex, which may differ from
        ''' ItemIndex.ItemCode when configured.
        ''' </summary>
        Public Code As Integer
        ''' <summary>
        ''' Read from the column chosen by ItemDescriptionIndex. It is the PLUCode of item rows and
        ''' is compared with the gift certificate PLU.
        ''' </summary>
        Public Description As String
        ''' <summary>
        ''' Used only as the amount of ItemVoid rows for voided items in AddSale.
        ''' </summary>
        Public ExtendedPrice As Decimal
        ''' <summary>
        ''' Unit price. For combo members ProcessItems subtracts the per-unit discount, and item
        ''' rows use Price * Quantity as their amount.
        ''' </summary>
        Public Price As Decimal
        ''' <summary>
        ''' A zero quantity means the item was deleted: no item row is written, but DeletionBefore
        ''' may still be reported.
        ''' </summary>
        Public Quantity As Decimal
        ''' <summary>
        ''' Sum of the three item tax columns, passed as ItemTax on the item row and totalled per
        ''' TaxRateCategory.
        ''' </summary>
        Public Tax As Decimal
        Public TaxRateCategory As Integer
        ''' <summary>
        ''' Item-level discount amount. It is written as a Discount row only when the transaction
        ''' has no transaction-level discount, and it is zeroed for combo members.
        ''' </summary>
        Public Discount As Decimal
        Public DiscountId As Integer
        Public DiscountDescription As String
        ''' <summary>
        ''' A non-zero VoidId makes AddSale write ItemVoid rows and keeps the item out of the tax
        ''' totals.
        ''' </summary>
        Public VoidId As Integer
        Public VoidDescription As String

        ''' <summary>
        ''' Defaults to Quantity when the column is missing, so DeletionBefore becomes 0.
        ''' </summary>
        Public OriginalQuantity As Decimal
        ''' <summary>
        ''' Quantity removed before the order closed. AddSale reports it as a DeletionBefore row
        ''' valued at Price * DeletionBefore.
        ''' </summary>
        Public DeletionBefore As Decimal

        ''' <summary>
        ''' Filled by ProcessModifiers after all items are read; a new list per item, so modifiers
        ''' are never shared between items.
        ''' </summary>
        Public Modifiers As List(Of Modifier) = New List(Of Modifier)
        ''' <summary>
        ''' Type number 1 marks a cover item, which yields a Covers row when
        ''' IntouchCalculateCoversFromItems is on.
        ''' </summary>
        Public TypeNumber As Integer
        Public ComboNumber As Integer
        Public ComboDescription As String
        ''' <summary>
        ''' A change in this value between two lines of the same transaction starts a new combo in
        ''' ProcessItems.
        ''' </summary>
        Public SeatNumberComboGroup As Integer
        ''' <summary>
        ''' Set by ProcessItems from ComboNumber and the combo-parent setting, then written as the
        ''' Flag of the item's rows; it also decides parent linking.
        ''' </summary>
        Public ComboItemType As ComboItemType = ComboItemType.NotComboItem

        ''' <summary>
        ''' Set only when the item type description equals IntouchNonSalesItemCategoryOption
        ''' exactly; AddItemDB then writes the NonSalesItem subtype.
        ''' </summary>
        Public NonSalesItem As Boolean = False

        ' This is used to be able to revert the modifying of the description, 
        ' in the Process Headers / Process Items phases.
        Public DefaultDescription As String

        ''' <summary>
        ''' The first four fields are required and raise MxException when their column is missing;
        ''' the rest fall back to defaults. A malformed value in any present numeric column throws,
        ''' and ProcessItems logs it and drops the line.
        ''' </summary>
        Public Sub New(Data As String)

            ' Item lines are split the same way as headers; the column count is not checked
            ' against ItemIndex.Length.
            Dim lines As String() = Data.Split("|"c)

            If Not (Intouch.GetValue(lines, ItemIndex.TransactionRecordNumber, TransactionRecordNumber)) Then
                Throw New MxException(String.Format("Item record doesn't contain TransactionRecordNumber. Required field.{0}{0}Data=[{1}]", vbCrLf, Data))
            End If

            If Not (Intouch.GetValue(lines, ItemIndex.TransactionItemNumber, TransactionItemNumber)) Then
                Throw New MxException(String.Format("Item record doesn't contain TransactionItemNumber. Required field.{0}{0}Data=[{1}]", vbCrLf, Data))
            End If

            ' ItemCodeIndex is Shared, so the last constructed Intouch instance decides which
            ' column every Item reads.
            If Not (Intouch.GetValue(lines, Intouch.ItemCodeIndex, Code)) Then
                Throw New MxException(String.Format("Item record doesn't contain item code. Required field.{0}{0}Data=[{1}]", vbCrLf, Data))
            End If

            If Not (Intouch.GetValue(lines, Intouch.ItemDescriptionIndex, Description)) Then
                Throw New MxException(String.Format("Item record doesn't contain item description. Required field.{0}{0}Data=[{1}]", vbCrLf, Data))
            End If

            ' The return value is ignored, so a missing column leaves DefaultDescription as an
            ' empty string.
            Intouch.GetValue(lines, ItemIndex.ItemDescription, DefaultDescription)

            Intouch.GetValue(lines, ItemIndex.ExtendedPrice, ExtendedPrice)

            Intouch.GetValue(lines, ItemIndex.ItemPrice, Price)

            Intouch.GetValue(lines, ItemIndex.ItemQuantity, Quantity)


            ' taxAmount is reused for all three columns. GetValue resets it to the default 0 when
            ' a column is missing, so no earlier value carries over into Tax.
            Dim taxAmount As Decimal = Nothing
            Intouch.GetValue(lines, ItemIndex.ItemTax1, taxAmount)
            Tax = taxAmount
            Intouch.GetValue(lines, ItemIndex.ItemTax2, taxAmount)
            Tax = Tax + taxAmount
            Intouch.GetValue(lines, ItemIndex.ItemTax3, taxAmount)
            Tax = Tax + taxAmount

            ' A missing category column leaves 0, which ProcessItems totals like any other
            ' category.
            Intouch.GetValue(lines, ItemIndex.ItemTaxRateCategory, TaxRateCategory)

            Intouch.GetValue(lines, ItemIndex.ItemDiscountAmount, Discount)

            Intouch.GetValue(lines, ItemIndex.ItemDiscountNumberRRN, DiscountId)
            Intouch.GetValue(lines, ItemIndex.DiscountName, DiscountDescription)

            Intouch.GetValue(lines, ItemIndex.ItemVoidReasonRRN, VoidId)
            Intouch.GetValue(lines, ItemIndex.VoidReasonDesc, VoidDescription)


            '// ComboNumber, ComboDescription, SeatNumberComboGroup
            Intouch.GetValue(lines, ItemIndex.ItemTypeNumber, TypeNumber)
            Intouch.GetValue(lines, ItemIndex.ComboNumber, ComboNumber)
            Intouch.GetValue(lines, ItemIndex.ComboDescription, ComboDescription)
            Intouch.GetValue(lines, ItemIndex.SeatNumberComboGroup, SeatNumberComboGroup)

            ' Example: OriginalQuantity 3 and Quantity 1 give DeletionBefore 2. A missing column
            ' returns False and the default, equal to Quantity, is assigned, so DeletionBefore is
            ' 0 either way.
            If Not (Intouch.GetValue(lines, ItemIndex.OriginalQuantity, OriginalQuantity, Quantity)) Then
                DeletionBefore = 0
            Else
                DeletionBefore = OriginalQuantity - Quantity
            End If

            ' The comparison is case-sensitive and exact. When the column is missing, itemTypeDesc
            ' is set to the empty string and the test fails unless the setting is empty as well.
            Dim itemTypeDesc As String
            If Intouch.GetValue(lines, ItemIndex.ItemTypeDescription, itemTypeDesc) AndAlso LiveLinkConfiguration.IntouchNonSalesItemCategoryOption = itemTypeDesc Then
                NonSalesItem = True
            End If

        End Sub

        ''' <summary>
        ''' Builds an item without parsing; the record numbers, combo data and modifiers stay at
        ''' their defaults.
        ''' </summary>
        Public Sub New(Code As Integer, Description As String, Price As Decimal, Quantity As Decimal, Tax As Decimal, Discount As Decimal, DiscountId As Integer, DiscountDescription As String, VoidId As Integer, VoidDescription As String)

            Me.Code = Code
            Me.Description = Description
            Me.Price = Price
            Me.Quantity = Quantity
            Me.Tax = Tax
            Me.Discount = Discount
            Me.DiscountId = DiscountId
            Me.DiscountDescription = DiscountDescription
            Me.VoidId = VoidId
            Me.VoidDescription = VoidDescription

        End Sub

        ''' <summary>
        ''' Create a deep copy of this Item
        ''' </summary>
        ''' <returns>A deep copy of this item</returns>
        Public Function Clone() As Item

            ' MemberwiseClone copies every value field; the string fields share the same immutable
            ' instances.
            Dim copy As Item = DirectCast(Me.MemberwiseClone(), Item)

            ' A fresh list keeps the copy's modifiers apart from the original's, because
            ' MemberwiseClone alone would share one list between both items.
            copy.Modifiers = New List(Of Modifier)

            For Each modifierRecord As Modifier In Me.Modifiers
                Dim modifierCopy As New Modifier(modifierRecord.Quantity, modifierRecord.Id, modifierRecord.Description)
                ' The three-argument Modifier constructor does not set TransactionItemNumber, so
                ' it is copied separately.
                modifierCopy.TransactionItemNumber = modifierRecord.TransactionItemNumber
                copy.Modifiers.Add(modifierCopy)
            Next

            Return copy

        End Function

    End Class

    ''' <summary>
    ''' Class storing the item modifiers associated with the current check in InTouch
    ''' </summary>
    <Serializable()> _
    Public Class Modifier

        ''' <summary>
        ''' Item number the modifier belongs to; ProcessModifiers resolves the transaction from it
        ''' through ItemNumToTransactionId.
        ''' </summary>
        Public TransactionItemNumber As Long
        ' Hot and Cold are reported with Quantities of .5H or .5C, discrete units with quantities of 1
        Public Quantity As Decimal
        ' Note that the MX Id is negative (e.g. Hot is -11)
        Public Id As Integer
        ''' <summary>
        ''' Read from the column chosen by ModifierDescriptionIndex; it becomes the PLUCode of the
        ''' modifier rows.
        ''' </summary>
        Public Description As String

        ''' <summary>
        ''' Unlike Item, the line must have exactly ModifierIndex.Length (13) columns, or
        ''' MxException is raised. All numeric columns are required and throw when malformed.
        ''' </summary>
        Public Sub New(Data As String)

            Dim lines As String() = Data.Split("|"c)

            If (lines.Length = ModifierIndex.Length) Then

                ' Parsing uses Globals.NumberCulture so decimal separators do not depend on the
                ' machine culture.
                TransactionItemNumber = Long.Parse(lines(ModifierIndex.TransactionItemNumber), Globals.NumberCulture)

                ' Id comes from the column chosen by the Shared ModifierCodeIndex
                ' (BaseModifierNumber by default).
                Id = Integer.Parse(lines(Intouch.ModifierCodeIndex), Globals.NumberCulture)
                ' InTouch reports the quantity as .5 for Hot or Cold modifiers that are $0
                Quantity = Decimal.Parse(lines(ModifierIndex.Quantity), Globals.NumberCulture)
                ' Description comes from ModifierDescriptionIndex (ModifierDescriptionExtended by
                ' default).
                Description = lines(Intouch.ModifierDescriptionIndex)

            Else

                Throw New MxException(String.Format("Item modifier record is an invalid length:[{0}]. Expected:[{1}]{2}{2}Data:[{3}]", lines.Length, ModifierIndex.Length, vbCrLf, Data))

            End If

        End Sub

        ''' <summary>
        ''' Used by Item.Clone; the item number is set afterwards by the caller.
        ''' </summary>
        Public Sub New(Quantity As Decimal, Id As Integer, Description As String)

            Me.Quantity = Quantity
            Me.Id = Id
            Me.Description = Description

        End Sub

    End Class

    ''' <summary>
    ''' Class storing the paid glues used to join payments to a transaction in InTouch
    ''' </summary>
    Public Class PayGlue

        ''' <summary>
        ''' Key in the PayGlues dictionary. A second glue with the same number in one file throws on
        ''' Add and is logged and skipped.
        ''' </summary>
        Public PaymentRecordNumber As Integer
        ''' <summary>
        ''' Transaction the payment belongs to; ProcessPayments accepts the match only when it is
        ''' above zero.
        ''' </summary>
        Public TransactionRecordNumber As Long

        ''' <summary>
        ''' The line must have exactly PayGlueIndex.Length (5) columns; both numbers are required
        ''' and throw when malformed.
        ''' </summary>
        Public Sub New(Data As String)

            Dim lines As String() = Data.Split("|"c)

            If (lines.Length = PayGlueIndex.Length) Then

                PaymentRecordNumber = Integer.Parse(lines(PayGlueIndex.PaymentRecordNumber), Globals.NumberCulture)
                TransactionRecordNumber = Long.Parse(lines(PayGlueIndex.TransactionRecordNumber), Globals.NumberCulture)

            Else

                Throw New MxException(String.Format("Pay glue record is an invalid length:[{0}]. Expected:[{1}]{2}{2}Data:[{3}]", lines.Length, PayGlueIndex.Length, vbCrLf, Data))

            End If

        End Sub

    End Class

    ''' <summary>
    ''' Class storing payments associated with the current check in InTouch
    ''' </summary>
    Public Class Payment

        ''' <summary>
        ''' Store-based number, looked up in PayGlues to join the payment to a transaction. It also
        ''' feeds UniquePaymentId.
        ''' </summary>
        Public PaymentRecordNumber As Integer
        ''' <summary>
        ''' Built from Time and PaymentRecordNumber by CreateUniqueId. Unglued bleeds use it as
        ''' their TransactionId, and it is checked against TransactionSkipList.
        ''' </summary>
        Public UniquePaymentId As Long
        ''' <summary>
        ''' Compared with PaymentType values: house charge, drawer skim, paid out and paid in take
        ''' special paths.
        ''' </summary>
        Public TypeCode As Integer
        Public Description As String
        ''' <summary>
        ''' Raw status text. AddPayments converts it numerically to PaymentStatus, and "5" (Voided)
        ''' skips the payment.
        ''' </summary>
        Public Status As String
        Public Settled As String
        Public CashierId As Integer
        Public TerminalNumber As Integer
        Public BusinessDate As String
        ''' <summary>
        ''' Parsed as "HH:mm:ss MM/dd/yyyy". A missing column leaves MinValue, and that value flows
        ''' into UniquePaymentId and into the PollDate of the payment rows.
        ''' </summary>
        Public Time As DateTime
        Public PaymentSubTotal As Decimal
        ''' <summary>
        ''' Amount of both rows that AddBleed writes for a bleed.
        ''' </summary>
        Public GrandTotal As Decimal
        Public TipsAmount As Decimal
        ''' <summary>
        ''' Amount of the payment row that AddPayments writes.
        ''' </summary>
        Public TenderedAmount As Decimal
        Public CreditCardType As String
        Public ExpirationDate As String
        Public CreditCardNumber As String
        Public ExternalChargeAccount As String
        Public ExternalChargeAccountInfo As String
        ''' <summary>
        ''' UnreturnedChange, CashChange and CashBack each add their own row in AddPayments when
        ''' non-zero.
        ''' </summary>
        Public UnreturnedChange As Decimal
        Public CashChange As Decimal
        Public GiftCertificateChange As Decimal
        Public DrawerPullNumber As Integer
        Public CashBack As Decimal
        ''' <summary>
        ''' Tax attached to a discount-as-payment. It is subtracted from the transaction tax and
        ''' written as a TaxRateDiscount row.
        ''' </summary>
        Public TaxLiability As Decimal

        ''' <summary>
        ''' PaymentRecordNumber and TypeCode are required; all others default when their column is
        ''' missing. UniquePaymentId is computed last because it depends on Time and
        ''' PaymentRecordNumber, which must be parsed first.
        ''' </summary>
        Public Sub New(Data As String)

            Dim lines As String() = Data.Split("|"c)

            If Not (Intouch.GetValue(lines, PaymentIndex.PaymentRecordNumber, PaymentRecordNumber)) Then
                Throw New MxException(String.Format("Payment record doesn't contain PaymentRecordNumber. Required field.{0}{0}Data=[{1}]", vbCrLf, Data))
            End If

            'PaymentPaytypecode is an MX required field
            If Not (Intouch.GetValue(lines, PaymentIndex.PaymentPaytypecode, TypeCode)) Then
                Throw New MxException(String.Format("Payment record doesn't contain PaymentTypeCode. Required field.{0}{0}Data=[{1}]", vbCrLf, Data))
            End If


            Intouch.GetValue(lines, PaymentIndex.PaymentTypeDescription, Description)
            Intouch.GetValue(lines, PaymentIndex.PaymentRecordStatus, Status)
            Intouch.GetValue(lines, PaymentIndex.Settled, Settled)
            Intouch.GetValue(lines, PaymentIndex.CashierID, CashierId)
            Intouch.GetValue(lines, PaymentIndex.TerminalNumber, TerminalNumber)
            Intouch.GetValue(lines, PaymentIndex.BusinessDate, BusinessDate)
            Intouch.GetValue(lines, PaymentIndex.PaymentTimestamp, Time)
            Intouch.GetValue(lines, PaymentIndex.PaymentSubTotal, PaymentSubTotal)
            Intouch.GetValue(lines, PaymentIndex.GrandTotal, GrandTotal)
            Intouch.GetValue(lines, PaymentIndex.TaxLiability, TaxLiability)
            Intouch.GetValue(lines, PaymentIndex.Tipsamount, TipsAmount)
            Intouch.GetValue(lines, PaymentIndex.TenderedAmount, TenderedAmount)
            Intouch.GetValue(lines, PaymentIndex.CreditCardType, CreditCardType)
            Intouch.GetValue(lines, PaymentIndex.ExpirationDate, ExpirationDate)
            Intouch.GetValue(lines, PaymentIndex.CCNumber, CreditCardNumber)
            Intouch.GetValue(lines, PaymentIndex.ExternalChargeAccountNum, ExternalChargeAccount)
            Intouch.GetValue(lines, PaymentIndex.ExternalChargeAccountInfo, ExternalChargeAccountInfo)
            Intouch.GetValue(lines, PaymentIndex.UnreturnedChange, UnreturnedChange)
            Intouch.GetValue(lines, PaymentIndex.CashChange, CashChange)
            Intouch.GetValue(lines, PaymentIndex.GiftCertificateChange, GiftCertificateChange)
            Intouch.GetValue(lines, PaymentIndex.DrawerPullNumber, DrawerPullNumber)
            Intouch.GetValue(lines, PaymentIndex.CashBack, CashBack)

            ' MX is robust at handling multiple transactions of bleeds and pay outs, and so we can have unique id with reference number
            UniquePaymentId = Intouch.CreateUniqueId(Me.Time, Me.PaymentRecordNumber, UniqueIdType.Payment)

        End Sub

        ''' <summary>
        ''' Builds a payment without parsing. UniquePaymentId is not computed, so it stays 0, and
        ''' GrandTotal, PaymentSubTotal, CashBack and TaxLiability stay 0.
        ''' </summary>
        Public Sub New(PaymentRecordNumber As Integer, TypeCode As Integer, Description As String, Status As String, Settled As String, CashierId As Integer, TerminalNumber As Integer, BusinessDate As String, Time As DateTime, TipsAmount As Decimal, TenderedAmount As Decimal, CreditCardType As String, ExpirationDate As String, CreditCardNumber As String, ExternalChargeAccount As String, ExternalChargeAccountInfo As String, UnreturnedChange As Decimal, CashChange As Decimal, GiftCertificateChange As Decimal, DrawerPullNumber As Integer)

            Me.PaymentRecordNumber = PaymentRecordNumber
            Me.TypeCode = TypeCode
            Me.Description = Description
            Me.Status = Status
            Me.Settled = Settled
            Me.CashierId = CashierId
            Me.TerminalNumber = TerminalNumber
            Me.BusinessDate = BusinessDate
            Me.Time = Time
            Me.TipsAmount = TipsAmount
            Me.TenderedAmount = TenderedAmount
            Me.CreditCardType = CreditCardType
            Me.ExpirationDate = ExpirationDate
            Me.CreditCardNumber = CreditCardNumber
            Me.ExternalChargeAccount = ExternalChargeAccount
            Me.ExternalChargeAccountInfo = ExternalChargeAccountInfo
            Me.UnreturnedChange = UnreturnedChange
            Me.CashChange = CashChange
            Me.GiftCertificateChange = GiftCertificateChange
            Me.DrawerPullNumber = DrawerPullNumber

        End Sub

    End Class

    ''' <summary>
    ''' Class storing drawer pull information in InTouch
    ''' </summary>
    Private Class DrawerPull

        ''' <summary>
        ''' BusinessDate and UnitNumber are kept as text; BusinessDate becomes the PLUCode of both
        ''' drawer pull rows.
        ''' </summary>
        Public BusinessDate As String
        Public UnitNumber As String

        ' Uniquely identifies this drawer pull entry
        Public UniquePullId As Long

        ''' <summary>
        ''' ProcessDrawerPulls requires this to be above zero. It is the key in DrawerPulls, so a
        ''' second pull with the same number in one file throws on Add and is logged.
        ''' </summary>
        Public PullRecordNumber As Integer
        ''' <summary>
        ''' Parsed as "HH:mm:ss MM/dd/yyyy". It is the PollDate of the pull rows and part of
        ''' UniquePullId.
        ''' </summary>
        Public PullDateTime As DateTime
        Public ReferenceNumber As Integer
        ''' <summary>
        ''' Decides the control record subtype and how PullFor is read in AddDrawerPulls.
        ''' </summary>
        Public PullType As DrawerPullType
        ''' <summary>
        ''' Holds an employee id for Emp and Store pulls and a terminal for Reg pulls.
        ''' </summary>
        Public PullFor As Integer
        Public TerminalID As Integer
        Public DrawerNumber As Integer
        Public BeginningCash As Decimal
        Public DrawerSkims As Decimal
        Public IdealCash As Decimal
        Public TaxLiability As Decimal
        Public UnreturnedChange As Decimal
        ''' <summary>
        ''' Amount of both the header and the control row written for the pull.
        ''' </summary>
        Public TotalSales As Decimal


        ''' <summary>
        ''' The line must have exactly DrawerPullIndex.Length (28) columns. Every parsed numeric
        ''' column is required, so one malformed value throws and ProcessDrawerPulls drops the line.
        ''' </summary>
        Public Sub New(Data As String)

            Dim lines As String() = Data.Split("|"c)

            If (lines.Length = DrawerPullIndex.Length) Then

                Me.BusinessDate = lines(DrawerPullIndex.BusinessDate)
                Me.UnitNumber = lines(DrawerPullIndex.UnitNumber)
                Me.PullRecordNumber = Integer.Parse(lines(DrawerPullIndex.PullRecordNumber), Globals.NumberCulture)
                ' A Nothing provider makes ParseExact use the current culture; the fixed digit
                ' format leaves little room for culture differences.
                Me.PullDateTime = DateTime.ParseExact(lines(DrawerPullIndex.PullDateTime), "HH:mm:ss MM/dd/yyyy", Nothing)
                Me.ReferenceNumber = Integer.Parse(lines(DrawerPullIndex.ReferenceNumber), Globals.NumberCulture)
                ' Based on operator, not on value
                Me.PullFor = Integer.Parse(lines(DrawerPullIndex.PullFor), Globals.NumberCulture)
                Me.TerminalID = Integer.Parse(lines(DrawerPullIndex.TerminalID), Globals.NumberCulture)
                Me.DrawerNumber = Integer.Parse(lines(DrawerPullIndex.DrawerNumber), Globals.NumberCulture)
                Me.BeginningCash = Decimal.Parse(lines(DrawerPullIndex.BeginningCash), Globals.NumberCulture)
                Me.DrawerSkims = Decimal.Parse(lines(DrawerPullIndex.DrawerSkims), Globals.NumberCulture)
                Me.IdealCash = Decimal.Parse(lines(DrawerPullIndex.IdealCash), Globals.NumberCulture)
                Me.TaxLiability = Decimal.Parse(lines(DrawerPullIndex.TaxLiability), Globals.NumberCulture)
                Me.UnreturnedChange = Decimal.Parse(lines(DrawerPullIndex.UnreturnedChange), Globals.NumberCulture)
                Me.TotalSales = Decimal.Parse(lines(DrawerPullIndex.TotalSales), Globals.NumberCulture)

                ' Enum.Parse ignores case and accepts either a member name such as "Store" or its
                ' number such as "2"; any other text throws.
                Me.PullType = [Enum].Parse(GetType(DrawerPullType), lines(DrawerPullIndex.PullType), True)

            Else

                Throw New MxException(String.Format("Drawer pull record is an invalid length:[{0}]. Expected:[{1}]{2}{2}Data:[{3}]", lines.Length, DrawerPullIndex.Length, vbCrLf, Data))

            End If

            ' MX is robust at handling multiple transactions of bleeds and pay outs, and so we can have unique id with reference number
            UniquePullId = Intouch.CreateUniqueId(Me.PullDateTime, Me.PullRecordNumber, UniqueIdType.DrawerPull)

        End Sub

        ''' <summary>
        ''' Builds a pull without parsing; UniquePullId is not computed here and stays 0.
        ''' </summary>
        Public Sub New(BusinessDate As String, UnitNumber As String, PullRecordNumber As Integer, PullDateTime As DateTime, ReferenceNumber As Integer, PullType As String, PullFor As Integer, TerminalID As Integer, DrawerNumber As Integer, BeginningCash As Decimal, DrawerSkims As Decimal, IdealCash As Decimal, TaxLiability As Decimal, UnreturnedChange As Decimal, TotalSales As Decimal)

            Me.BusinessDate = BusinessDate
            Me.UnitNumber = UnitNumber
            Me.PullRecordNumber = PullRecordNumber
            Me.PullDateTime = PullDateTime
            Me.ReferenceNumber = ReferenceNumber

            Me.PullFor = PullFor
            Me.TerminalID = TerminalID
            Me.DrawerNumber = DrawerNumber
            Me.BeginningCash = BeginningCash
            Me.DrawerSkims = DrawerSkims
            Me.IdealCash = IdealCash
            Me.TaxLiability = TaxLiability
            Me.UnreturnedChange = UnreturnedChange
            Me.TotalSales = TotalSales

            Me.PullType = [Enum].Parse(GetType(DrawerPullType), PullType, True)

        End Sub

    End Class

    ''' <summary>
    ''' Class storing the time records associated with the InTouch time file
    ''' </summary>
    Private Class Attendance

        ''' <summary>
        ''' Becomes ClerkId on the attendance row and is part of the duplicate check.
        ''' </summary>
        Public EmployeeNumber As Integer
        ''' <summary>
        ''' Stored as "Last, First", the ClerkName written and compared by CheckNewAttendance.
        ''' </summary>
        Public Name As String
        Public JobCode As Integer
        Public PunchTime As DateTime
        ''' <summary>
        ''' Type, Status and Break are converted from numeric text in the file.
        ''' </summary>
        Public Type As PunchType
        Public Status As PunchStatus
        Public Break As BreakType

        ''' <summary>
        ''' The line must have exactly AttendanceIndex.Length (22) columns, or MxException is
        ''' raised.
        ''' </summary>
        Public Sub New(Data As String)

            Dim lines As String() = Data.Split("|"c)

            If (lines.Length = AttendanceIndex.Length) Then

                EmployeeNumber = Integer.Parse(lines(AttendanceIndex.EmployeeNumber), Globals.NumberCulture)

                Name = String.Format("{0}, {1}", lines(AttendanceIndex.EmployeeLastName), lines(AttendanceIndex.EmployeeFirstName))

                JobCode = Integer.Parse(lines(AttendanceIndex.JobCode), Globals.NumberCulture)

                ' Combines the calendar date column with the punch time. Example: a date in
                ' MM/dd/yyyy form and "18:23:16" give text of the form "MM/dd/yyyy 18:23:16",
                ' parsed exactly with the current culture.
                PunchTime = DateTime.ParseExact(String.Format("{0} {1}", lines(AttendanceIndex.CalenderDate), lines(AttendanceIndex.PunchTimestamp)), "MM/dd/yyyy HH:mm:ss", Nothing)

                ' CType from String to an enum converts numeric text: "1" gives PunchIn and "2"
                ' gives PunchOut, while non-numeric text throws InvalidCastException and
                ' ProcessAttendance drops the line.
                Type = CType(lines(AttendanceIndex.PunchType), PunchType)

                Status = CType(lines(AttendanceIndex.PunchRecordStatus), PunchStatus)

                Break = CType(lines(AttendanceIndex.BreakFlag), BreakType)

            Else

                Throw New MxException(String.Format("Attendance record is an invalid length:[{0}]. Expected:[{1}]{2}{2}Data:[{3}]", lines.Length, AttendanceIndex.Length, vbCrLf, Data))

            End If

        End Sub

        ''' <summary>
        ''' Builds a punch from separate values with the same name format and date layout as the
        ''' parsing constructor.
        ''' </summary>
        Public Sub New(EmployeeNumber As Integer, FirstName As String, LastName As String, JobCode As Integer, CalendarDate As String, PunchTime As String, Type As PunchType, Status As PunchStatus, Break As BreakType)

            Me.EmployeeNumber = EmployeeNumber
            Me.Name = String.Format("{0}, {1}", LastName, FirstName)
            Me.JobCode = JobCode
            Me.PunchTime = DateTime.ParseExact(String.Format("{0} {1}", CalendarDate, PunchTime), "MM/dd/yyyy HH:mm:ss", Nothing)
            Me.Type = Type
            Me.Status = Status
            Me.Break = Break

        End Sub

    End Class

#End Region ' End Private Type Definitions

#Region " Private Constants "

    ''' <summary>
    ''' All files of one export batch share a base name and differ only in these extensions.
    ''' </summary>
    Private Const HeaderExtension As String = ".MMH"
    Private Const ItemExtension As String = ".MMI"
    Private Const ModifierExtension As String = ".MMM"
    Private Const PaymentExtension As String = ".MMP"
    Private Const PayGlueExtension As String = ".MMG"
    Private Const TimeExtension As String = ".MMT"
    Private Const DrawerPullExtension As String = ".MMD"
    ''' <summary>
    ''' Header files are the entry point: each header found marks one batch to copy and process.
    ''' </summary>
    Private Const DataFileMask As String = "*.MMH"
    Private Const TimeFileMask As String = "*.MMT"
    ''' <summary>
    ''' Appended to a base name. ".*" matches every file of that batch; ".MM?" matches only the
    ''' record files whose extension starts with MM plus one character.
    ''' </summary>
    Private Const AllFilesMask As String = ".*"
    Private Const AllMMFilesMask As String = ".MM?"
    ''' <summary>
    ''' Subfolder of the export path where batches are copied before parsing, so the source files
    ''' are not read while they are being rewritten.
    ''' </summary>
    Private Const WorkingFolder As String = "MxWorking"

    ''' <summary>
    ''' RecordSubType text of "F" rows. TaxRateCategory is used as a prefix followed by the category
    ''' number.
    ''' </summary>
    Private Class FinancialRecordType
        Public Const [Void] As String = "Void"
        Public Const ItemVoid As String = "ItemVoid"
        Public Const Discount As String = "Discount"
        Public Const DiscountRefund As String = "DiscountRefund"
        Public Const Tax As String = "Tax"
        Public Const TaxRateCategory As String = "TaxRateCategory"
        Public Const Payment As String = "Payment"
        Public Const Refunds As String = "Refunds"
        Public Const Cash As String = "Cash"
        Public Const CreditCard As String = "CreditCard"
        Public Const DebitCard As String = "DebitCard"
        Public Const DrawerSkim As String = "DrawerSkim"
        Public Const PaidOut As String = "PaidOut"
        Public Const PaidIn As String = "PaidIn"
        Public Const GiftCertificate As String = "GiftCertificate"
        Public Const GiftCertificateSold As String = "GiftCertificateSold"
        Public Const AccountCharge As String = "AccountCharge"
        Public Const DeletionBefore As String = "DeletionBefore"
        Public Const BeginningTillAmount As String = "BeginningTillAmount"
        Public Const TipPaidOut As String = "TipPaidOut"
        Public Const NoSale As String = "NoSale"
        Public Const VIPDiscountCard As String = "VIPDiscountCard"
        Public Const TaxRateDiscount As String = "TaxRateDiscount"
        Public Const Rounding As String = "Rounding"
    End Class

    ''' <summary>
    ''' RecordSubType text of "C" rows: drawer closes and covers.
    ''' </summary>
    Private Class ControlRecordType
        Public Const CashierClose As String = "CashierClose"
        'Unsure about what fields are required
        Public Const RegisterClose As String = "RegisterClose"
        Public Const StoreClose As String = "StoreClose"
        Public Const Covers As String = "Covers"
    End Class

    ''' <summary>
    ''' RecordSubType text of "S" rows, each carrying one service timestamp in PLUCode.
    ''' </summary>
    Private Class ServiceRecordType
        Public Const OrderTotal As String = "OrderTotal"
        Public Const OrderTendered As String = "OrderTendered"
        Public Const FirstItem As String = "FirstItem"
        Public Const OrderServed As String = "OrderServed"
        Public Const LastItem As String = "LastItem"
        Public Const PrepVideoBump As String = "PrepVideoBump"
    End Class

    ''' <summary>
    ''' RecordSubType of an "I" row for a non-sales item.
    ''' </summary>
    Private Class ItemRecordType
        Public Const NonSalesItem As String = "NonSalesItem"
    End Class

#End Region ' End Private Constants

#Region " Private Members "

    ''' <summary>
    ''' Created once. DBOpen and CheckNewTransaction open it and DBClose closes it, so only one of
    ''' them may have it open at a time.
    ''' </summary>
    Private DBConnection As SqlClient.SqlConnection
    ''' <summary>
    ''' Set by DBOpen. AddRowDB, LookupCashierName, CheckNewAttendance and VoidPreviousTransaction
    ''' enlist their commands in it, so they must run between DBOpen and DBClose.
    ''' </summary>
    Private DBTransaction As SqlClient.SqlTransaction
    ''' <summary>
    ''' Kept alongside the connection object built from it.
    ''' </summary>
    Private DBConnectionString As String

    ' Transaction keyed by store based transaction record number
    Private TransactionList As Dictionary(Of Long, Transaction)
    ' List of transaction ids to skip
    Private TransactionSkipList As List(Of Long)

    ''' <summary>
    ''' Item number to transaction number, filled for every item line, even for transactions that
    ''' are skipped, so ProcessModifiers can tell skipped items from unknown ones.
    ''' </summary>
    Private ItemNumToTransactionId As Dictionary(Of Long, Long)
    ' Store based payment record number to TransactionRecordNumber
    Private PayGlues As Dictionary(Of Integer, Long)
    ''' <summary>
    ''' Only unglued drawer skim, paid out and paid in payments land here; AddBleeds turns each into
    ''' its own transaction.
    ''' </summary>
    Private Payments As List(Of Payment)
    ''' <summary>
    ''' Pulls that passed both duplicate checks, keyed by PullRecordNumber.
    ''' </summary>
    Private DrawerPulls As Dictionary(Of Integer, DrawerPull)

    ' entity details
    Private _entityId As Integer

    ' Mapping of Supported Service Types
    Private Shared _serviceMappings As Dictionary(Of String, ServiceType)
    ''' <summary>
    ''' Replaced with a new list for every time file in Process.
    ''' </summary>
    Private AttendanceList As List(Of Attendance)

    ''' <summary>
    ''' A value of zero or less turns off DeleteArchivedFiles.
    ''' </summary>
    Private DaysBeforeArchivesObsolete As Integer
    ''' <summary>
    ''' When True, GetDataFiles does not run the export executable and only picks up files that are
    ''' already there.
    ''' </summary>
    Private AutomatedExport As Boolean
    ''' <summary>
    ''' Gates both parsing and importing of the drawer pull file, and whether it is archived.
    ''' </summary>
    Private DrawerPullsEnabled As Boolean

    Private DataExportExe As String
    Private DataExportFilePath As String
    ''' <summary>
    ''' Path of the working folder, built in the constructor from the export path and WorkingFolder.
    ''' </summary>
    Private workingExportPath As String
    ''' <summary>
    ''' Base name of the batch being processed. Every Process* method opens its file from it, so it
    ''' must be set before they run.
    ''' </summary>
    Private DataFileName As String
    Private DataFileList() As System.IO.FileInfo
    Private TimeFileList() As System.IO.FileInfo

#End Region ' End Private Members

#Region " Mapping Intouch Fields To Values "

    ''' <summary>
    ''' Columns used when no field name is configured; MapFieldToIndex falls back to them.
    ''' </summary>
    Private Const DefaultItemCodeIndex As ItemIndex = ItemIndex.ItemCode
    Private Const DefaultItemDescriptionIndex As ItemIndex = ItemIndex.ItemDescription

    Private Const DefaultModifierCodeIndex As ModifierIndex = ModifierIndex.BaseModifierNumber
    Private Const DefaultModifierDescriptionIndex As ModifierIndex = ModifierIndex.ModifierDescriptionExtended

    ''' <summary>
    ''' Shared, so every Item and Modifier parsed in the process reads the columns chosen by the
    ''' most recently constructed instance.
    ''' </summary>
    Private Shared ItemCodeIndex As ItemIndex
    Private Shared ItemDescriptionIndex As ItemIndex

    Private Shared ModifierCodeIndex As ModifierIndex
    Private Shared ModifierDescriptionIndex As ModifierIndex

#End Region ' End Mapping Intouch Fields To Values

#Region " Constructors "

    ''' <summary>
    ''' Every configuration step runs inside one Try. If a step throws, it is only logged, and the
    ''' later steps, such as field mapping, are left undone with their old values.
    ''' </summary>
    Public Sub New(ConnectionString As String, ExportExe As String, ExportFilePath As String,
                   EntityID As Integer, ServiceTypeMappings As String, Optional AutomatedExport As Boolean = False,
                   Optional DrawerPullsEnabled As Boolean = False,
                   Optional ItemCodeField As String = "", Optional ItemDescriptionField As String = "",
                   Optional ModifierCodeField As String = "", Optional ModifierDescriptionField As String = "",
                   Optional DaysBeforeArchivesObsolete As Integer = 30)

        Try
            DBConnectionString = ConnectionString
            ' Only creates the connection; it is opened later per unit of work.
            DBConnection = New SqlClient.SqlConnection(DBConnectionString)
            DataExportExe = ExportExe
            DataExportFilePath = ExportFilePath
            ' The working folder is derived from the export path and is created by GetDataFiles if
            ' it is missing.
            workingExportPath = System.IO.Path.Combine(ExportFilePath, WorkingFolder)
            _entityId = EntityID

            Me.AutomatedExport = AutomatedExport
            Me.DrawerPullsEnabled = DrawerPullsEnabled
            Me.DaysBeforeArchivesObsolete = DaysBeforeArchivesObsolete

            ' The mappings are built only once per process; later instances keep the first
            ' instance's table whatever they pass in.
            PrepareServiceTypeMappings(ServiceTypeMappings)

            ' Field names are matched case-insensitively against the enum members. An empty name
            ' keeps the default column, and an unknown name logs a warning and keeps it too.
            ItemCodeIndex = MapFieldToIndex(ItemCodeField, DefaultItemCodeIndex)
            ItemDescriptionIndex = MapFieldToIndex(ItemDescriptionField, DefaultItemDescriptionIndex)

            ModifierCodeIndex = MapFieldToIndex(ModifierCodeField, DefaultModifierCodeIndex)
            ModifierDescriptionIndex = MapFieldToIndex(ModifierDescriptionField, DefaultModifierDescriptionIndex)
        Catch ex As Exception
            ' The exception is only logged, so the caller still receives a possibly
            ' half-configured instance.
            LogEvent("Exception: [Intouch] - Error instantiating Intouch class. Error=" & ex.Message, EventLogEntryType.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Must run before each header file so that one batch's records never mix with the next;
    ''' Process calls it at the top of every batch.
    ''' </summary>
    Private Sub InitDataLists()

        TransactionList = New Dictionary(Of Long, Transaction)
        TransactionSkipList = New List(Of Long)

        ItemNumToTransactionId = New Dictionary(Of Long, Long)
        PayGlues = New Dictionary(Of Integer, Long)
        Payments = New List(Of Payment)
        DrawerPulls = New Dictionary(Of Integer, DrawerPull)

    End Sub

#End Region ' End Constructors

#Region " Private Methods "

    ''' <summary>
    ''' Builds the Shared table from text such as "Delivery=DLV;EatIn=DINE", which maps the profit
    ''' center keys "DLV" to Delivery and "DINE" to EatIn. The left side is a ServiceType member
    ''' name; the right side is the profit center name, stored uppercased.
    ''' </summary>
    Private Sub PrepareServiceTypeMappings(serviceTypeMappings As String)

        ' Skipped when the table already exists, so a mapping string passed in later is ignored.
        If Intouch._serviceMappings Is Nothing Then

            Intouch._serviceMappings = New Dictionary(Of String, ServiceType)()

            ' A Nothing mapping string would throw here; the exception reaches the constructor's
            ' catch and leaves an empty table.
            For Each serviceMapping In serviceTypeMappings.Split(";"c)

                Dim mapping As String() = serviceMapping.Split("="c)
                ' Entries without exactly one '=', including the empty entry after a trailing ';',
                ' are skipped silently.
                If mapping.Length <> 2 Then
                    Continue For
                End If

                Try
                    ' The enum name is matched case-insensitively. A repeated profit center key
                    ' overwrites the earlier one, so the last entry wins.
                    Intouch._serviceMappings(mapping(1).ToUpper()) = CType([Enum].Parse(GetType(ServiceType), mapping(0), True), ServiceType)
                Catch ae As ArgumentException
                    ' An unknown service type name is logged as a warning and only that entry is
                    ' dropped.
                    MxLogger.LogWarning(MxLogger.LogCategory.General, MxLogger.EventId.None, 0, "Intouch service mappings in configuration file are invalid.", Nothing, "{0} is not a valid key, (value is {1}), Error: {2}", mapping(0), mapping(1), ae)
                End Try
            Next

        End If

    End Sub

    ''' <summary>
    ''' Generic over the index enums. Enum.Parse ignores case and also accepts numeric text, so "3"
    ''' maps to the member with value 3. Any parse failure logs a warning and returns the default.
    ''' </summary>
    Public Function MapFieldToIndex(Of T)(Field As String, DefaultFieldIndex As T) As T

        Try

            If String.IsNullOrEmpty(Field) Then
                Return DefaultFieldIndex
            Else
                Return [Enum].Parse(GetType(T), Field, True)
            End If

        Catch ex As Exception

            LogEvent(EventLogEntryType.Warning, "Failed to map field:[{0}] to a correct field index. Using default field:[{1}].{2}{2}Exception: {3}", New Object() {Field, DefaultFieldIndex.ToString(), vbCrLf, ex.Message})

            Return DefaultFieldIndex

        End Try

    End Function

#End Region ' End Private Methods

    ' latest InTouch export
    Private Shared _fileExportInfo As SortedDictionary(Of String, ExportInfo) = New SortedDictionary(Of String, ExportInfo)

    ' Cache of cashier ID names to minimize SQL lookups
    Private Shared _clerkIdNames As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)

    ' Date time of the latest InTouch export completed
    Private Shared _latestIntouchExport As DateTime = DateTime.MinValue

    ''' <summary>
    ''' Remembers, per batch base name, the header's last write time and the combined file hash of
    ''' the last copy that was accepted. PrepareFilesForImport uses it to skip unchanged batches.
    ''' </summary>
    Public Structure ExportInfo

        Public Sub New(lastModified As DateTime, hash As String)
            Me.HeaderLastModified = lastModified
            Me.BatchHash = hash
        End Sub

        ''' <summary>
        ''' Compared with the current header write time to detect an unchanged batch.
        ''' </summary>
        Public HeaderLastModified As DateTime
        ''' <summary>
        ''' Compared with a fresh copy's hash so that a batch rewritten with identical content is
        ''' not imported again.
        ''' </summary>
        Public BatchHash As String

    End Structure

    ''' <summary>
    ''' Write time of the newest header accepted in this process; it is only moved forward, never
    ''' back.
    ''' </summary>
    Public ReadOnly Property LatestInTouchExport As DateTime
        Get
            Return _latestIntouchExport
        End Get
    End Property

    ''' <summary>
    ''' Get the latest data from InTouch. 
    ''' The Data files are kept in the InTouch installation directory. 
    ''' This copies these files to the working folder which the settings in the setup database and MX setup utility point to.
    ''' </summary>
    Private Function GetDataFiles() As Boolean

        ' Any False result makes Process stop before touching any batch.
        Dim bReturn As Boolean = True

        Try

            ' Exit Try leaves the Try block with bReturn already False.
            If DataExportFilePath = String.Empty Then

                LogEvent("Error: No data file path set", EventLogEntryType.Error)
                bReturn = False
                Exit Try

            End If

            ' A missing export folder is an error, but a missing working folder is created below.
            If Not (System.IO.Directory.Exists(DataExportFilePath)) Then

                LogEvent("Error: Data file path=[" & DataExportFilePath & "] does not exist", EventLogEntryType.Error)
                bReturn = False
                Exit Try

            End If

            If Not (System.IO.Directory.Exists(workingExportPath)) Then
                System.IO.Directory.CreateDirectory(workingExportPath)
            End If

            ' With Wait set to True, Shell blocks until the export program ends; a non-zero result
            ' is only logged, and files already present are still processed.
            If Not AutomatedExport Then

                If Shell("""" & DataExportExe & """", AppWinStyle.MinimizedFocus, True) <> 0 Then
                    LogEvent("Error: Data export utility=[" & DataExportExe & "] failed", EventLogEntryType.Error)
                End If

            End If

            ' Check for existing files. 
            For Each fileName As String In System.IO.Directory.GetFiles(DataExportFilePath, DataFileMask)
                ' Each header in the export folder is handed over by base name.
                ' PrepareFilesForImport copies the batch to the working folder, or deletes its
                ' working copies when it should not be imported.
                PrepareFilesForImport(System.IO.Path.GetFileNameWithoutExtension(fileName))
            Next fileName

            ' Lists the header files left in the working folder after the copy step; only these
            ' batches are parsed by Process.
            DataFileList = New System.IO.DirectoryInfo(workingExportPath).GetFiles(DataFileMask)

            ' Time files come along with the ".MM?" copy of their batch and are listed separately
            ' because they take their own loop in Process.
            TimeFileList = New System.IO.DirectoryInfo(workingExportPath).GetFiles(TimeFileMask)

        Catch ex As Exception

            bReturn = False
            LogEvent("Exception: [GetDataFiles] - " & ex.Message, EventLogEntryType.Error)

        End Try

        Return bReturn
    End Function

    ''' <summary>
    ''' Deletes files with the specfied mask from a directory
    ''' </summary>
    ''' <param name="folderName">The directory from which the files are to be deleted</param>
    ''' <param name="mask">The mask to match the files against before deleting</param>
    Private Sub DeleteFilesInFolder(folderName As String, mask As String)
        ' Deletes only files, not subfolders, in that folder that match the mask; any IO error
        ' goes up to the caller.
        For Each fileName As String In System.IO.Directory.GetFiles(folderName, mask)
            System.IO.File.Delete(fileName)
        Next
    End Sub

    ''' <summary>
    ''' Generates a MD5 hash for the specified file
    ''' </summary>
    ''' <param name="exportFile">The file to generate the hash for</param>
    ''' <returns>The hash for the specified file</returns>
    Private Function MD5Hash(exportFile As String) As String
        ' The returned text is the hash bytes read as ASCII; callers only compare it for equality
        ' with other values made the same way.
        Dim hashValue As Byte()

        Using md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
            ' Opened read-only; a file locked for reading throws to the caller.
            Using fileStream As New IO.FileStream(exportFile, IO.FileMode.Open, IO.FileAccess.Read)
                hashValue = md5.ComputeHash(fileStream)
            End Using
        End Using

        Return (New System.Text.ASCIIEncoding).GetString(hashValue)
    End Function

    ''' <summary>
    ''' Generates a MD5 hash for a group of related files in a folder
    ''' </summary>
    ''' <param name="folderName">The multiple files folder on to generate the hash on</param>
    ''' <param name="mask">The mask used for selecting the group of the related files</param>
    ''' <returns>The hash </returns>
    Private Function FilesHash(folderName As String, mask As String) As String

        ' Any error, such as a file vanishing between listing and reading, returns Nothing, and
        ' PrepareFilesForImport treats Nothing as a mismatch to retry.
        Try
            'Adds the MD5 hash of each file together into a giant stream which is then
            'MD5 hashed to quickly compare against other directories or zip files
            Dim hashStream As New System.Text.StringBuilder()

            Dim fileContent As System.Text.ASCIIEncoding
            ' Per-file hashes are appended in the order GetFiles returns them. Both folders are
            ' listed with the same mask, so equal file sets normally produce equal text.
            For Each fileName As String In System.IO.Directory.GetFiles(folderName, mask)
                hashStream.Append(MD5Hash(fileName))
            Next

            fileContent = New System.Text.ASCIIEncoding

            Using md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
                ' Hashing the concatenated hashes reduces the whole batch to one value for a
                ' single comparison.
                Dim hashValue As Byte() = md5.ComputeHash(fileContent.GetBytes(hashStream.ToString()))
                Return fileContent.GetString(hashValue)
            End Using

        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Remove the files of older exports, keeping the latest
    ''' </summary>
    Public Sub DeleteOldExportFiles()

        ' With a single entry nothing is deleted, so the only known batch keeps its files.
        If _fileExportInfo.Count > 1 Then

            ' The copy lets entries be removed from _fileExportInfo inside the loop without
            ' changing the collection being walked.
            Dim ftd(_fileExportInfo.Count - 1) As KeyValuePair(Of String, ExportInfo)
            _fileExportInfo.CopyTo(ftd, 0)

            ' Leave the last file (latest)
            For intIndex = 0 To ftd.Length - 2

                Try
                    ' Deletes every file of the older batch from the export folder, leaving only
                    ' the batch that sorts last by name. A failure for one batch is ignored and
                    ' the loop goes on.
                    DeleteFilesInFolder(DataExportFilePath, ftd(intIndex).Key & AllFilesMask)
                    ' History entries are dropped only for the oldest ones beyond the newest 29.
                    ' Example: with 35 entries, indexes 0 to 5 satisfy 35 - index >= 30 and are
                    ' forgotten, while indexes 6 to 33 keep their ExportInfo so unchanged batches
                    ' are still recognised.
                    If (ftd.Length - intIndex) >= 30 Then
                        _fileExportInfo.Remove(ftd(intIndex).Key)
                    End If
                Catch ex As Exception
                End Try

            Next
        End If

    End Sub

    ''' <summary>
    ''' Copy the files of an InTouch data export into the working folder once they are complete
    ''' </summary>
    Private Sub PrepareFilesForImport(fileNameWithoutExtension As String)

        ' Both paths are base names without an extension; the extension constants are appended as
        ' needed.
        Dim headerFile As String = System.IO.Path.Combine(DataExportFilePath, fileNameWithoutExtension)
        Dim importFile As String = System.IO.Path.Combine(workingExportPath, fileNameWithoutExtension)

        'Dont copy files that are already exist
        If ((System.IO.File.Exists(headerFile & HeaderExtension)) _
            AndAlso (_fileExportInfo.ContainsKey(fileNameWithoutExtension) AndAlso _
            _fileExportInfo(fileNameWithoutExtension).HeaderLastModified = System.IO.File.GetLastWriteTime(headerFile & HeaderExtension))) Then

            'Only delete existing data files
            DeleteFilesInFolder(workingExportPath, fileNameWithoutExtension & AllFilesMask)

        Else

            ' Up to 10 copy attempts with one second pauses. If none succeeds, the working copies
            ' are deleted after the loop and the batch waits for the next run.
            For intAttemptsIndex As Int16 = 1 To 10

                'Only delete existing data files
                DeleteFilesInFolder(workingExportPath, fileNameWithoutExtension & AllFilesMask)

                ' Cleared when any file is locked, so a partly copied batch is never checked.
                Dim doImport As Boolean = True
                Dim timeStampCheckExtension As String
                ' Copy InTouch files to the working path
                For Each tmpFileName As String In System.IO.Directory.GetFiles(DataExportFilePath, fileNameWithoutExtension & AllMMFilesMask)
                    ' File.Copy without overwrite is used because the working copies of this batch
                    ' were deleted just before.
                    Try
                        System.IO.File.Copy(tmpFileName, System.IO.Path.Combine(workingExportPath, System.IO.Path.GetFileName(tmpFileName)))
                    Catch iEx As System.IO.IOException

                        ' Sleep if the file is currently in use
                        System.Threading.Thread.Sleep(1000)
                        ' A locked source file usually means the export is still being written;
                        ' the attempt is abandoned and the next one starts from an empty working
                        ' set.
                        doImport = False
                        Exit For
                    End Try
                Next

                ' The header is accepted only when both the header and the configured time-stamp
                ' check file were copied, and the copied header is not newer than the source check
                ' file.
                If doImport Then

                    ' The check file's extension comes from configuration and is used with a
                    ' leading dot.
                    timeStampCheckExtension = "." & LiveLinkConfiguration.IntouchTimeStampCheckFile

                    'Check the timestamp directly from time file.
                    'We presume that the data file is a mirror of the time stamp check file. 
                    If (System.IO.File.Exists(importFile & HeaderExtension)) _
                        AndAlso (System.IO.File.Exists(importFile & timeStampCheckExtension)) _
                        AndAlso (System.IO.File.GetLastWriteTime(importFile & HeaderExtension) <= System.IO.File.GetLastWriteTime(headerFile & timeStampCheckExtension)) Then

                        ' Since the header, and time-stamp check file are copied; 
                        Dim lastImportedBatchHash As String = String.Empty
                        ' An unknown batch keeps the empty string, which never equals a computed
                        ' hash.
                        If _fileExportInfo.ContainsKey(fileNameWithoutExtension) Then lastImportedBatchHash = _fileExportInfo(fileNameWithoutExtension).BatchHash

                        ' Hashing both folders confirms the copies match the source at this
                        ' moment; any difference means the source changed during the copy.
                        Dim workingDirectoryHash As String = FilesHash(workingExportPath, fileNameWithoutExtension & AllMMFilesMask)
                        Dim dataDirectoryHash As String = FilesHash(DataExportFilePath, fileNameWithoutExtension & AllMMFilesMask)

                        ' A mismatch or a hash failure waits a second and retries, starting again
                        ' from an empty working set.
                        If (workingDirectoryHash Is Nothing OrElse dataDirectoryHash Is Nothing OrElse workingDirectoryHash <> dataDirectoryHash) Then
                            ' wait for all files to get proper copied: till original and save file are not equal
                            System.Threading.Thread.Sleep(1000)
                        Else

                            ' The working copy's write time is stored; the skip test at the top of
                            ' this method compares it with the source header's write time.
                            Dim headerModifiedAt As DateTime = System.IO.File.GetLastWriteTime(importFile & HeaderExtension)

                            ' Stored before the duplicate test, so even a batch with identical
                            ' content gets its new write time recorded and is skipped quickly next
                            ' run.
                            _fileExportInfo(fileNameWithoutExtension) = New ExportInfo(headerModifiedAt, workingDirectoryHash)

                            ' Note: If the backup hash is correct, Do not override the latest time
                            If (lastImportedBatchHash = workingDirectoryHash) Then Exit For

                            ' Delete the old export file no more needed
                            DeleteOldExportFiles()

                            ' _latestIntouchExport only moves forward. Example: accepting a header
                            ' stamped 09:00 after one stamped 10:00 leaves 10:00.
                            If (headerModifiedAt > _latestIntouchExport) Then
                                _latestIntouchExport = headerModifiedAt
                            End If

                            ' Leaving here keeps the working copies, so this batch is one of the
                            ' files Process will parse.
                            Exit Sub
                        End If

                    Else

                        ' wait for all files to get proper copied: both original and save file are copied but not ready         
                        System.Threading.Thread.Sleep(1000)

                    End If

                End If

            Next

            'Only delete existing data files
            DeleteFilesInFolder(workingExportPath, fileNameWithoutExtension & AllFilesMask)
        End If

    End Sub

    ''' <summary>
    ''' Archive the specified file from the working directory into "Archive" or "Errors" 
    ''' folders in the Brinofen export folder.
    ''' </summary>
    ''' <param name="FileName">Filename to archive (will get date stamped in new folder)</param>
    ''' <param name="FolderName">"Archive" or "Errors" folder</param>
    ''' <returns>True on success</returns>
    Private Function ArchiveDataFile(FileName As String, FolderName As String) As Boolean

        ' These files are written overtop each other, so archive them between each run
        ManageFiles.ArchiveFile(System.IO.Path.Combine(workingExportPath, FileName),
                                ManageFiles.ArchiveFolderStyle.SingleRootFolderWithDate,
                                ManageFiles.ArchiveFileNameStyle.AppendDateOrNumber,
                                FolderName)

    End Function

    ''' <summary>
    ''' Deletes date-named archive subfolders older than the configured number of days. It returns
    ''' False when the folder is missing or the feature is off, and True once the scan has run.
    ''' </summary>
    Private Function DeleteArchivedFiles(FolderName As String) As Boolean

        If String.IsNullOrEmpty(FolderName) Then Return False

        ' Archive folders are looked up under the working folder.
        Dim folderPath As String = System.IO.Path.Combine(workingExportPath, FolderName)

        If (String.IsNullOrEmpty(folderPath)) OrElse Not (System.IO.Directory.Exists(folderPath)) Then
            Return False
        End If

        If DaysBeforeArchivesObsolete <= 0 Then Return False

        Dim datCheck As DateTime = Now
        datCheck = datCheck.AddDays(-DaysBeforeArchivesObsolete)
        ' Converting through ToShortDateString drops the time of day, so the cutoff is midnight.
        ' Example: with 30 days, a folder named for 31 days ago is deleted and one named for
        ' exactly 30 days ago is kept.
        Dim datCheckDate As Date = CDate(datCheck.ToShortDateString)

        ' The trailing backslash makes GetDirectoryName return folderPath itself, so this lists
        ' the subfolders of the archive folder.
        For Each dir As System.IO.DirectoryInfo In New System.IO.DirectoryInfo(System.IO.Path.GetDirectoryName(folderPath & "\")).GetDirectories
            Try
                ' Only all-digit names that parse as yyyyMMdd are considered; other numeric or
                ' non-numeric folders are left alone.
                If IsNumeric(dir.Name) Then
                    Dim folderdate As DateTime
                    If DateTime.TryParseExact(dir.Name, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, folderdate) Then
                        If folderdate < datCheckDate Then
                            dir.Delete(True)
                        End If
                    End If
                    ' DoEvents lets pending Windows Forms messages run between deletions so the UI
                    ' stays responsive.
                    Application.DoEvents()
                End If
            Catch ex As Exception
                ' A folder that cannot be deleted is logged, and the scan continues with the next
                ' one.
                LogEvent(EventLogEntryType.Error, "Exception: Deleting old archive directory:[{0}]{1}{1}Exception: {2}", dir.FullName, vbCrLf, ex.ToString())
            End Try
        Next

        Return True

    End Function

#Region " Main Process Method "

    ''' <summary>
    ''' Main processing method. Calls all other methods
    ''' </summary>
    ''' <returns>True if successful, False+ if the entire transaction should be rolled back</returns>
    Public Function Process() As Boolean

        ' Stays True when single batches fail; it becomes False only when the data files cannot be
        ' fetched or an exception escapes the loops.
        Dim success As Boolean = True

        Try

            ' Nothing else runs without a fresh file list, and in that case the archives are not
            ' pruned either.
            If Not (GetDataFiles()) Then

                success = False

                Return success

            End If

            ' These locals are shared by both loops and are reassigned for every file.
            Dim fileFolder As String
            Dim fileInfo As System.IO.FileInfo
            Dim transactionSuccess As Boolean
            Dim drawerPullsSuccess As Boolean
            'For each data file
            For Each fileInfo In DataFileList

                ' Each batch has its own Try, so one failing batch does not stop the others.
                Try

                    ' DataFileName is the instance field every Process* and Add* step reads to
                    ' find its files.
                    DataFileName = System.IO.Path.GetFileNameWithoutExtension(fileInfo.Name)

                    ' Transactions and drawer pulls are archived separately, so a drawer pull
                    ' failure alone still archives the other files under Archive.
                    transactionSuccess = True
                    drawerPullsSuccess = True

                    ' Clears the previous batch's dictionaries before any parsing.
                    InitDataLists()

                    ' Process all records associated with the data file into the class members above
                    If Not (ProcessHeaders()) Then

                        ' A failing parse step means its file could not be opened or read; the
                        ' batch stops here and its files go to Errors.
                        LogEvent("[Process] - (Intouch) - ProcessHeaders() failed", EventLogEntryType.Error)

                        transactionSuccess = False

                        ' Continue For still runs the Finally block below, which archives the
                        ' batch.
                        Continue For

                    End If

                    ' DoEvents lets pending Windows Forms messages run between the stages.
                    Application.DoEvents()


                    ' Items are parsed after headers because each item is attached to a header
                    ' already in TransactionList.
                    If Not (ProcessItems()) Then

                        LogEvent("[Process] - (Intouch) - ProcessItems() failed", EventLogEntryType.Error)

                        transactionSuccess = False

                        Continue For

                    End If

                    Application.DoEvents()


                    ' Modifiers need ItemNumToTransactionId and the item objects, so they run
                    ' after ProcessItems.
                    If Not (ProcessModifiers()) Then

                        LogEvent("[Process] - (Intouch) - ProcessModifiers() failed", EventLogEntryType.Error)

                        transactionSuccess = False

                        Continue For

                    End If

                    Application.DoEvents()

                    ' Paid Glues represent individual payments in accounts in Payments records
                    ' PayGlues collects Payment Record Numbers (store-based) and relates them to a TransactionRecordNumber (store-based).
                    If Not (ProcessPayGlue()) Then

                        ' PayGlues must be complete before ProcessPayments, which joins each
                        ' payment to a transaction through it.
                        LogEvent("[Process] - (Intouch) - ProcessPayGlue() failed", EventLogEntryType.Error)

                        transactionSuccess = False

                        Continue For

                    End If

                    Application.DoEvents()


                    ' Payments fill Transaction.Payments and the unglued bleed list consumed by
                    ' AddBleeds.
                    If Not (ProcessPayments()) Then

                        LogEvent("[Process] - (Intouch) - ProcessPayments() failed", EventLogEntryType.Error)

                        transactionSuccess = False

                        Continue For

                    End If

                    Application.DoEvents()

                    ' Drawer pulls are parsed only when enabled, and their duplicate checks add
                    ' ids to TransactionSkipList.
                    If DrawerPullsEnabled Then
                        If Not (ProcessDrawerPulls()) Then

                            LogEvent("[Process] - (Intouch) - ProcessDrawerPulls() failed", EventLogEntryType.Error)

                            transactionSuccess = False

                            Continue For

                        End If

                        Application.DoEvents()
                    End If


                    ' Export data (when transactions are complete)

                    '-----------------------------------------------
                    ' Transaction Stage
                    '-----------------------------------------------
                    If Not (AddTransactions()) Then

                        ' Database writes start only after every file of the batch is parsed, so
                        ' all items, modifiers and payments are attached first.
                        LogEvent("[Process] - (Intouch) - AddTransactions() failed", EventLogEntryType.Error)

                        transactionSuccess = False

                        Continue For

                    End If

                    '-----------------------------------------------
                    ' Bleed Stage
                    '-----------------------------------------------
                    If Not (AddBleeds()) Then

                        ' Bleeds are written after the transactions; a failure archives the batch
                        ' under Errors.
                        LogEvent("[Process] - (Intouch) - AddBleeds() failed", EventLogEntryType.Error)

                        transactionSuccess = False

                        Continue For

                    End If

                    '-----------------------------------------------
                    ' Drawer Pull Stage
                    '-----------------------------------------------
                    If DrawerPullsEnabled AndAlso Not (AddDrawerPulls()) Then

                        ' A drawer pull failure does not skip anything else; it only sends the
                        ' drawer pull file to Errors.
                        LogEvent("[Process] - (Intouch) - AddDrawerPulls() failed", EventLogEntryType.Error)

                        ' Only the .MMD file is affected; the other files keep the transaction
                        ' outcome.
                        drawerPullsSuccess = False

                    End If

                Catch exInner As System.Exception

                    ' An unexpected exception is logged and marks the batch as failed, but the
                    ' loop goes on with the next batch.
                    LogEvent(EventLogEntryType.Error, "Exception: [Process] - (Intouch) - {0}", exInner.ToString())

                    transactionSuccess = False

                Finally

                    'No need for the export to commit on error
                    'success is managed by AddXXX
                    If Not String.IsNullOrEmpty(DataFileName) Then

                        ' The folder name is passed to ArchiveDataFile, which files each working
                        ' file under "Archive" or "Errors".
                        fileFolder = If(transactionSuccess, "Archive", "Errors")

                        ' These files are written overtop each other, so archive them between each run
                        ArchiveDataFile(DataFileName & HeaderExtension, fileFolder)
                        ' Every record file of the batch is archived, whether or not it took part
                        ' in the failing step.
                        ArchiveDataFile(DataFileName & ItemExtension, fileFolder)
                        ArchiveDataFile(DataFileName & ModifierExtension, fileFolder)
                        ArchiveDataFile(DataFileName & PayGlueExtension, fileFolder)
                        ArchiveDataFile(DataFileName & PaymentExtension, fileFolder)

                        ' The drawer pull file is archived only when drawer pulls are enabled;
                        ' otherwise it stays in the working folder until the final cleanup deletes
                        ' it.
                        If DrawerPullsEnabled Then

                            ' This folder follows drawerPullsSuccess, independent of how the
                            ' transactions went.
                            fileFolder = If(drawerPullsSuccess, "Archive", "Errors")
                            ArchiveDataFile(DataFileName & DrawerPullExtension, fileFolder)

                        End If

                    End If

                End Try

            Next

            ' Time files are handled after all data batches, each in its own Try, with its own
            ' archive decision.
            For Each fileInfo In TimeFileList

                Try

                    ' Reusing DataFileName lets ProcessAttendance find the .MMT file by base name.
                    DataFileName = System.IO.Path.GetFileNameWithoutExtension(fileInfo.Name)

                    transactionSuccess = True


                    ' A new list per file keeps punches from different files apart.
                    AttendanceList = New List(Of Attendance)

                    ' The punches are parsed first and inserted only when the whole file was read.
                    If ProcessAttendance() Then

                        Application.DoEvents()

                        ' Export Time Attendance that occured today
                        If Not (AddAllAttendance()) Then

                            LogEvent("[Process] - (Intouch) - AddAllAttendance() failed", EventLogEntryType.Error)

                            transactionSuccess = False

                        End If

                    Else

                        ' The log text names ProcessTime, which is the ProcessAttendance step
                        ' above.
                        LogEvent("[Process] - (Intouch) - ProcessTime() failed", EventLogEntryType.Error)

                        transactionSuccess = False

                    End If

                Catch exInner As System.Exception

                    ' This is called for each file to process, so keep going
                    LogEvent(EventLogEntryType.Error, "Exception: [Process] - (Intouch Attendance) - {0}", exInner.ToString())

                    transactionSuccess = False

                Finally

                    'No need for the export to commit on error
                    'success is managed by AddXXX
                    If Not String.IsNullOrEmpty(DataFileName) Then

                        ' Only the time file is archived in this loop.
                        fileFolder = If(transactionSuccess, "Archive", "Errors")

                        ' These files are written overtop each other, so archive them between each run
                        ArchiveDataFile(DataFileName & TimeExtension, fileFolder)

                    End If

                End Try

            Next


        Catch ex As System.Exception

            ' Only exceptions outside the per-file blocks reach here, for example one thrown while
            ' listing files.
            LogEvent("Exception: [Process] - (Intouch) - " & ex.Message, EventLogEntryType.Error)

            success = False

        End Try

        ' Archive pruning runs after every pass, even when the pass failed.
        DeleteArchivedFiles("Archive")
        DeleteArchivedFiles("Errors")

        Try
            ' Clears the top level of the working folder only; archive subfolders stay. Errors
            ' here are ignored.
            DeleteFilesInFolder(workingExportPath, "*.*")
        Catch
        End Try

        Return success

    End Function


#End Region ' End " Main Process Method "

#Region " Process Methods "

    ''' <summary>
    ''' Reads the header file line by line, keeps transactions that are ready and not yet imported
    ''' in their current form, and lists those already stored in TransactionSkipList. Returns False
    ''' only when the file itself cannot be opened or read.
    ''' </summary>
    Private Function ProcessHeaders() As Boolean

        Dim bReturn As Boolean = True
        Dim sr As System.IO.StreamReader = Nothing

        Try

            ' Read in the Headers
            Dim fs As System.IO.FileStream = System.IO.File.OpenRead(System.IO.Path.Combine(workingExportPath, DataFileName & HeaderExtension))
            ' The reader wraps the stream, so closing it in Finally also closes the file.
            sr = New System.IO.StreamReader(fs)

            ' Reading stops at the first empty line or at end of file, so an empty line in the
            ' middle ends the file early.
            Dim data As String = sr.ReadLine()

            ' Each line has its own Try, so one bad header is logged and the rest are still read.
            Do While Not (String.IsNullOrEmpty(data))

                Try

                    ' The Shared mapping table is passed to every Transaction.
                    Dim transactionRecord As Transaction = New Transaction(data, _serviceMappings)

                    ' Checks that are still open are neither added nor skipped, so items and
                    ' modifiers for them only log "no order" messages.
                    If transactionRecord.IsReadyToProcess Then

                        ' Check if the transaction record already exists in MX
                        If (CheckNewTransaction(transactionRecord.TransactionRecordNumber, transactionRecord.BusinessDate, transactionRecord.CloseTime, transactionRecord.VoidPreviousTransaction)) Then
                            ' CheckNewTransaction has just set VoidPreviousTransaction through
                            ' ByRef, and AddTransaction reads it. A repeated record number in one
                            ' file throws here and that header is dropped by the catch.
                            TransactionList.Add(transactionRecord.TransactionRecordNumber, transactionRecord)

                            ' Caching the name here lets later cashier lookups for this EmpId skip
                            ' the database.
                            If Not (String.IsNullOrEmpty(transactionRecord.EmpName)) Then
                                _clerkIdNames(transactionRecord.EmpId) = transactionRecord.EmpName
                            End If
                        Else
                            ' Items, modifiers and payments for a skipped transaction then stay
                            ' quiet instead of logging "no order" messages.
                            TransactionSkipList.Add(transactionRecord.TransactionRecordNumber)
                        End If

                    End If

                Catch ex As Exception

                    ' Only the current line is lost; the loop reads on.
                    LogEvent(EventLogEntryType.Error, "Exception: [ProcessHeaders] - {0}", ex.ToString())

                End Try

                ' The next line is read here, outside the inner Try, so a bad line cannot cause an
                ' endless loop.
                data = sr.ReadLine

            Loop

        Catch ex As System.Exception

            LogEvent("Exception: [ProcessHeaders] - " & ex.Message, EventLogEntryType.Error)

            bReturn = False

        Finally

            ' Runs even when opening failed, so the reader is closed whenever it was created.
            If (sr IsNot Nothing) Then sr.Close()

        End Try

        Return bReturn

    End Function

    ''' <summary>
    ''' Attaches each item to its transaction, marks combo parents and members, moves combo
    ''' discounts into the price and totals item tax per category. Per-line errors are logged and
    ''' skipped; only a file error returns False.
    ''' </summary>
    Private Function ProcessItems() As Boolean

        Dim success As Boolean = True
        Dim sr As System.IO.StreamReader = Nothing

        Try

            ' The item file of the current batch is opened from the working folder by
            ' DataFileName.
            Dim fs As System.IO.FileStream = System.IO.File.OpenRead(System.IO.Path.Combine(workingExportPath, DataFileName & ItemExtension))

            sr = New System.IO.StreamReader(fs)

            ' The same empty-line rule as in ProcessHeaders ends the file.
            Dim data As String = sr.ReadLine()
            Dim transactionRecord As Transaction
            ' Starting at -1 makes the first line always count as a new transaction, and the first
            ' combo group as a new group.
            Dim lastTransactionRecordNumber As Long = -1
            Dim lastSeatNumberComboGroup As Integer = -1

            Do While Not (String.IsNullOrEmpty(data))

                Try

                    Dim isNewTransaction As Boolean
                    Dim isNewComboGroup As Boolean

                    ' Item record numbers are transaction based
                    Dim itemRecord As New Item(data)

                    ' Combo detection relies on items of one transaction being next to each other
                    ' in the file.
                    isNewTransaction = (itemRecord.TransactionRecordNumber <> lastTransactionRecordNumber)
                    isNewComboGroup = (itemRecord.SeatNumberComboGroup <> lastSeatNumberComboGroup)

                    ' Added before the transaction lookup, so items of skipped transactions are
                    ' mapped too. A repeated item number throws here and the whole line is
                    ' dropped.
                    ItemNumToTransactionId.Add(itemRecord.TransactionItemNumber, itemRecord.TransactionRecordNumber)

                    ' Lookup corresponding transaction in our local cache transaction list by StoreUnique record id and insert item into the Item list
                    If (TransactionList.TryGetValue(itemRecord.TransactionRecordNumber, transactionRecord)) AndAlso (Not (transactionRecord Is Nothing)) Then

                        ' Marks the first member as the combo parent when no separate parent row
                        ' is generated.
                        Dim isComboParent As Boolean = False

                        ' A new combo starts with a new transaction or a new combo group
                        If itemRecord.ComboNumber > 0 AndAlso (isNewTransaction Or (Not isNewTransaction And isNewComboGroup)) Then

                            ' When enabled, a zero-priced copy of the first member becomes the
                            ' parent. Example: ComboNumber 7 on item 105 gives a parent with Code
                            ' -7 and key -105, while the member itself is still added as a
                            ' ComboItem.
                            If LiveLinkConfiguration.IntouchComboParentItemEnabled Then

                                ' Add a parent item for the combo
                                Dim comboItem As Item = itemRecord.Clone()
                                ' The negative code keeps generated combo codes apart from real
                                ' item codes.
                                comboItem.Code = -comboItem.ComboNumber
                                ' The parent's description is either the negative code as text or
                                ' the combo description, depending on configuration.
                                comboItem.Description = If(LiveLinkConfiguration.IntouchComboCodeAsDescriptionEnabled, comboItem.Code.ToString(), comboItem.ComboDescription)
                                ' The parent carries no money; price, discount and tax stay on the
                                ' members.
                                comboItem.Price = Decimal.Zero
                                comboItem.Discount = Decimal.Zero
                                comboItem.Tax = Decimal.Zero
                                ' The negated item number cannot collide with a real, positive
                                ' item number in Items.
                                comboItem.TransactionItemNumber = -comboItem.TransactionItemNumber
                                ' Marking it as Combo makes AddSale record its row id as parentID
                                ' for the members that follow.
                                comboItem.ComboItemType = ComboItemType.Combo
                                ' Added before the member, so AddSale meets the parent first.
                                transactionRecord.Items.Add(comboItem.TransactionItemNumber, comboItem)

                            Else

                                ' The first item of the combo is the parent
                                isComboParent = True

                            End If

                        End If

                        ' Every line with a combo number gets a combo type, whether or not it
                        ' started the combo.
                        If itemRecord.ComboNumber > 0 Then

                            ' Only without generated parents does the first member itself become
                            ' Combo; all other members are ComboItem.
                            If isComboParent Then
                                itemRecord.ComboItemType = ComboItemType.Combo
                            Else
                                itemRecord.ComboItemType = ComboItemType.ComboItem
                            End If

                            ' Combo discounts are moved into the item price
                            If itemRecord.Quantity <> Decimal.Zero Then
                                ' Example: Price 5.00, Quantity 2 and Discount 1.00 give Price
                                ' 4.50, and Discount becomes 0. A zero quantity skips the division
                                ' but still clears the discount.
                                itemRecord.Price -= itemRecord.Discount / itemRecord.Quantity
                            End If
                            ' Clearing it keeps AddSale from writing a separate discount row for
                            ' combo members.
                            itemRecord.Discount = Decimal.Zero

                        End If

                        ' Total the taxes per tax rate category
                        If itemRecord.VoidId = 0 AndAlso itemRecord.Quantity <> Decimal.Zero Then

                            ' Voided and deleted items are left out of the category totals, so
                            ' AddTax only reports tax on sold items.
                            If transactionRecord.TaxRateCategories.ContainsKey(itemRecord.TaxRateCategory) Then
                                transactionRecord.TaxRateCategories(itemRecord.TaxRateCategory) += itemRecord.Tax
                            Else
                                transactionRecord.TaxRateCategories.Add(itemRecord.TaxRateCategory, itemRecord.Tax)
                            End If

                        End If

                        ' The real item goes in under its own number, where ProcessModifiers looks
                        ' it up.
                        transactionRecord.Items.Add(itemRecord.TransactionItemNumber, itemRecord)

                        ' Transaction is a class, so the items were already added through
                        ' transactionRecord; this line stores the same reference again.
                        TransactionList(itemRecord.TransactionRecordNumber) = transactionRecord

                    ElseIf Not (TransactionSkipList.Contains(itemRecord.TransactionRecordNumber)) Then

                        ' Only transactions neither loaded nor skipped are reported, such as
                        ' headers that were still open.
                        LogEvent(EventLogEntryType.Warning, "Warning: [ProcessItems] - No order for transaction number [{0}]", itemRecord.TransactionRecordNumber)

                    End If

                    ' Updated for every parsed line, including items of skipped transactions, so
                    ' combo boundaries follow the file order.
                    lastTransactionRecordNumber = itemRecord.TransactionRecordNumber
                    lastSeatNumberComboGroup = itemRecord.SeatNumberComboGroup

                Catch ex As Exception

                    ' A bad item line is logged and the loop continues with the next line.
                    LogEvent(EventLogEntryType.Error, "Exception: [ProcessItems] - {0}", ex.ToString())

                End Try

                data = sr.ReadLine()

            Loop

        Catch ex As System.Exception

            LogEvent("Exception: [ProcessItems] - " & ex.Message, EventLogEntryType.Error)

            success = False

        Finally

            If sr IsNot Nothing Then sr.Close()

        End Try

        Return success

    End Function

    ''' <summary>
    ''' Attaches each modifier to its item through ItemNumToTransactionId; modifiers of skipped
    ''' transactions are dropped quietly. Returns False only when the file cannot be read.
    ''' </summary>
    Private Function ProcessModifiers() As Boolean

        Dim bReturn As Boolean = True
        Dim sr As System.IO.StreamReader = Nothing

        Try

            ' The modifier file of the current batch is opened from the working folder by
            ' DataFileName.
            Dim fs As System.IO.FileStream = System.IO.File.OpenRead(System.IO.Path.Combine(workingExportPath, DataFileName & ModifierExtension))

            sr = New System.IO.StreamReader(fs)

            Dim data As String = sr.ReadLine()

            Do While Not (String.IsNullOrEmpty(data))

                Try

                    Dim itemRecord As Item
                    Dim transactionRecord As Transaction
                    ' The constructor throws unless the line has exactly 13 columns; the inner
                    ' catch logs the line.
                    Dim modifierRecord As New Modifier(data)

                    ' Stays 0 when the item number is unknown, and that 0 is what the skip-list
                    ' test and the error message below use.
                    Dim transactionRecordNumber As Long = 0

                    'Find the transaction number from the shared dictionary linking Items and Transactions
                    If ItemNumToTransactionId.TryGetValue(modifierRecord.TransactionItemNumber, transactionRecordNumber) AndAlso (transactionRecordNumber > 0) Then

                        ' An item mapped to a transaction that was not loaded, such as a skipped
                        ' one, drops the modifier without a message.
                        If TransactionList.TryGetValue(transactionRecordNumber, transactionRecord) AndAlso (transactionRecord IsNot Nothing) Then

                            ' The lookup uses the real item number; generated combo parents live
                            ' under negative keys and never get modifiers.
                            If transactionRecord.Items.TryGetValue(modifierRecord.TransactionItemNumber, itemRecord) AndAlso (itemRecord IsNot Nothing) Then

                                ' Modifiers keep file order, which is the order AddSale writes
                                ' them in.
                                itemRecord.Modifiers.Add(modifierRecord)

                                ' Item is a class, so the modifier is already on the stored item;
                                ' this store keeps the same reference.
                                transactionRecord.Items(modifierRecord.TransactionItemNumber) = itemRecord

                            Else

                                ' The item number is mapped, but the item is not in the
                                ' transaction.
                                LogEvent(EventLogEntryType.Error, "Error: [ProcessModifiers] -  Transaction ID={0}. No item record for item transaction number {1}", transactionRecordNumber, modifierRecord.TransactionItemNumber)

                            End If

                            ' Make sure we set the transaction type on exit
                            TransactionList(transactionRecordNumber) = transactionRecord

                        End If

                    ElseIf Not TransactionSkipList.Contains(transactionRecordNumber) Then

                        ' Reached when the item number was never mapped, so the number logged is
                        ' the initial 0.
                        LogEvent(EventLogEntryType.Error, "Error: [ProcessModifiers] -  No order for transaction number {0}", transactionRecordNumber)

                    End If

                Catch ex As Exception

                    LogEvent(EventLogEntryType.Error, "Exception: [ProcessModifiers] - {0}", ex.ToString())

                End Try

                data = sr.ReadLine()

            Loop

        Catch ex As System.Exception

            LogEvent("Exception: [ProcessModifiers] - " & ex.Message, EventLogEntryType.Error)

            bReturn = False

        Finally
            If (sr IsNot Nothing) Then sr.Close()
        End Try

        Return bReturn
    End Function

    ''' <summary>
    ''' Builds the map from payment record number to transaction number. Each line must have exactly
    ''' five columns; bad lines are logged and skipped.
    ''' </summary>
    Private Function ProcessPayGlue() As Boolean

        Dim bReturn As Boolean = True
        Dim sr As System.IO.StreamReader = Nothing

        Try
            ' Read in the Headers
            Dim fs As System.IO.FileStream = System.IO.File.OpenRead(System.IO.Path.Combine(workingExportPath, DataFileName & PayGlueExtension))
            ' The pay glue file of the current batch is read the same way as the other record
            ' files.
            sr = New System.IO.StreamReader(fs)

            Dim data As String = sr.ReadLine()

            Do While Not (String.IsNullOrEmpty(data))
                Try

                    Dim paymentRecord As Intouch.PayGlue = New Intouch.PayGlue(data)

                    ' A repeated payment record number throws on Add, and only the later line is
                    ' lost.
                    PayGlues.Add(paymentRecord.PaymentRecordNumber, paymentRecord.TransactionRecordNumber)

                Catch ex As Exception

                    LogEvent(EventLogEntryType.Error, "Exception: [ProcessPayGlue] - {0}", ex.ToString())

                End Try

                data = sr.ReadLine
            Loop
        Catch ex As System.Exception
            LogEvent("Exception: [ProcessPayGlue] - " & ex.Message, EventLogEntryType.Error)
            bReturn = False
        Finally
            If (sr IsNot Nothing) Then sr.Close()
        End Try

        Return bReturn
    End Function

    ''' <summary>
    ''' Process the payments that will be tied to the transactions
    ''' </summary>
    ''' <returns></returns>
    Private Function ProcessPayments() As Boolean

        Dim bReturn As Boolean = True
        Dim sr As System.IO.StreamReader = Nothing

        Try

            ' Read in the Headers
            Dim fs As System.IO.FileStream = System.IO.File.OpenRead(System.IO.Path.Combine(workingExportPath, DataFileName & PaymentExtension))
            ' The payment file of the current batch is opened from the working folder by
            ' DataFileName.
            sr = New System.IO.StreamReader(fs)

            Dim data As String = sr.ReadLine()

            Do While Not (String.IsNullOrEmpty(data))

                Try

                    Dim transactionRecord As Transaction
                    ' A payment line missing a required column throws and is skipped.
                    Dim paymentRecord As Intouch.Payment = New Intouch.Payment(data)
                    ' Stays 0 when there is no glue, which sends the payment to the bleed branch.
                    Dim transactionRecordNumber As Long = 0

                    ' Match payment to a transaction that exists in MX
                    If (PayGlues.TryGetValue(paymentRecord.PaymentRecordNumber, transactionRecordNumber)) AndAlso (transactionRecordNumber > 0) Then

                        ' Find the transaction by TransactionRecordNumber
                        If (TransactionList.TryGetValue(transactionRecordNumber, transactionRecord)) AndAlso (transactionRecord IsNot Nothing) Then

                            ' Tie some payments to the cashier
                            If LiveLinkConfiguration.IntouchUsePaymentCashier AndAlso paymentRecord.CashierId > 0 Then
                                ' The paying cashier's terminal and id replace the header's, so
                                ' every row of the transaction is credited to the payment's
                                ' cashier.
                                transactionRecord.TerminalId = paymentRecord.TerminalNumber
                                transactionRecord.EmpId = paymentRecord.CashierId
                                ' LookupCashierName runs its query inside DBTransaction, so a
                                ' short database transaction is opened and committed around it.
                                DBOpen()
                                ' The result comes from the name cache or from the latest stored
                                ' header for that clerk, and is empty when neither has one.
                                transactionRecord.EmpName = Me.LookupCashierName(paymentRecord)
                                DBClose()
                            End If

                            ' The match ignores case. A payment that is really a discount takes
                            ' its tax liability off the transaction tax; AddPayments writes the
                            ' matching TaxRateDiscount row.
                            If Not String.IsNullOrEmpty(LiveLinkConfiguration.IntouchDiscountPaymentKey) AndAlso LiveLinkConfiguration.IntouchDiscountPaymentKey.ToLower() = paymentRecord.Description.ToLower() Then
                                ' Tax is reduced once for each matching payment.
                                transactionRecord.Tax -= paymentRecord.TaxLiability
                            End If

                            ' Add this payment to the MX transaction object
                            transactionRecord.Payments.Add(paymentRecord)

                            ' Loyalty Customer Info and Linked Data Lookup

                            If (paymentRecord.TypeCode = PaymentType.HouseCharge) Then

                                ' A house charge supplies the customer id and name. A later house
                                ' charge on the same transaction overwrites earlier values.
                                transactionRecord.LoyaltyCode = paymentRecord.ExternalChargeAccount
                                ' A non-empty name here makes AddCustomerInformation write a
                                ' customer row.
                                transactionRecord.CustomerFullName = paymentRecord.ExternalChargeAccountInfo

                            End If

                            ' Save the MX transaction object
                            TransactionList(transactionRecordNumber) = transactionRecord

                        End If


                    ElseIf ((paymentRecord.TypeCode = PaymentType.DrawerSkim _
                                Or paymentRecord.TypeCode = PaymentType.PaidOut _
                                Or paymentRecord.TypeCode = PaymentType.PaidIn) _
                            And Not TransactionSkipList.Contains(paymentRecord.UniquePaymentId)) Then

                        ' Paid Outs survive even jobs that happen overlap, which save these payments for an outer bracket to be added soon as the Paid Glues for them comes in at a later time
                        Payments.Add(paymentRecord)

                    End If

                Catch ex As Exception

                    ' A bad payment line is logged and the loop goes on.
                    LogEvent(EventLogEntryType.Error, "Exception: [ProcessPayments] - {0}", ex.ToString())

                End Try

                data = sr.ReadLine
            Loop
        Catch ex As System.Exception
            LogEvent("Exception: [ProcessPayments] - " & ex.Message, EventLogEntryType.Error)
            bReturn = False
        Finally
            If (sr IsNot Nothing) Then sr.Close()
        End Try

        Return bReturn

    End Function

    ''' <summary>
    ''' In future, check if a unique ID based on pull time and reference number already exists in the system 
    ''' </summary>
    ''' <param name="drawerPullRecord"></param>
    ''' <returns></returns>
    ''' <remarks>This is possible to do once unique ids are available</remarks>
    Private Function TempCheckUniqueId(drawerPullRecord As DrawerPull) As Boolean

        ' This method is temporary to check uniqueness based on PullRecordNumber
        ' This may change when unique ID is available from Intouch

        With drawerPullRecord
            ' Checks a second id built with the Payment prefix from the same time and number. Both
            ' this id and UniquePullId must be absent from stored headers before the pull is kept.
            Return CheckNewTransaction(CreateUniqueId(.PullDateTime, .PullRecordNumber, UniqueIdType.Payment), .PullDateTime)
        End With

    End Function

    ''' <summary>
    ''' Parses drawer pulls and keeps only those absent from stored headers. Pulls already stored
    ''' are added to TransactionSkipList by their unique id.
    ''' </summary>
    Private Function ProcessDrawerPulls() As Boolean

        Dim bReturn As Boolean = True
        Dim sr As System.IO.StreamReader = Nothing

        Try

            ' The drawer pull file of the current batch is opened from the working folder by
            ' DataFileName.
            Dim fs As System.IO.FileStream = System.IO.File.OpenRead(System.IO.Path.Combine(workingExportPath, DataFileName & DrawerPullExtension))
            sr = New System.IO.StreamReader(fs)

            Dim data As String = sr.ReadLine()

            Do While Not (String.IsNullOrEmpty(data))

                Try

                    ' The constructor throws unless the line has exactly 28 columns, so the inner
                    ' catch drops it.
                    Dim drawerPullRecord As DrawerPull = New DrawerPull(data)

                    ' The next line is read before Continue Do, because this path skips the read
                    ' at the bottom of the loop.
                    If TransactionSkipList.Contains(drawerPullRecord.UniquePullId) Then
                        data = sr.ReadLine()
                        Continue Do
                    End If

                    ' A pull record number of zero or less is logged as an error and not imported.
                    If (drawerPullRecord.PullRecordNumber > 0) Then

                        ' Check if the transaction record already exists in MX
                        If (CheckNewTransaction(drawerPullRecord.UniquePullId, drawerPullRecord.PullDateTime)) Then

                            ' This prevents a duplicate ID causing DB update locks on AddRowDB
                            If (TempCheckUniqueId(drawerPullRecord)) Then

                                ' A pull whose second id is already stored is dropped without
                                ' entering the skip list.
                                DrawerPulls.Add(drawerPullRecord.PullRecordNumber, drawerPullRecord)

                            End If

                        Else
                            ' The unique id goes on the skip list, so a repeated line for the same
                            ' pull later in the file is skipped early.
                            TransactionSkipList.Add(drawerPullRecord.UniquePullId)
                        End If

                    Else

                        ' Logs the rejected record number.
                        LogEvent(EventLogEntryType.Error, "Error: [ProcessDrawerPulls] -  Invalid drawer pull record number:[{0}]", drawerPullRecord.PullRecordNumber)

                    End If

                Catch ex As Exception

                    ' A bad pull line is logged and parsing goes on.
                    LogEvent(EventLogEntryType.Error, "Exception: [ProcessDrawerPulls] - {0}", ex.ToString())

                End Try

                data = sr.ReadLine()

            Loop

        Catch ex As System.Exception

            LogEvent("Exception: [ProcessDrawerPulls] - " & ex.Message, EventLogEntryType.Error)

            bReturn = False

        Finally

            If sr IsNot Nothing Then sr.Close()

        End Try

        Return bReturn

    End Function


    ''' <summary>
    ''' Process the time attendance records
    ''' </summary>
    ''' <returns></returns>
    Private Function ProcessAttendance() As Boolean

        Dim bReturn As Boolean = True
        Dim sr As System.IO.StreamReader = Nothing

        Try

            ' The .MMT file of the current base name is opened from the working folder.
            Dim fs As System.IO.FileStream = System.IO.File.OpenRead(System.IO.Path.Combine(workingExportPath, DataFileName & TimeExtension))

            sr = New System.IO.StreamReader(fs)

            Dim data As String = sr.ReadLine()

            Do While Not (String.IsNullOrEmpty(data))

                Try

                    ' The Attendance constructor validates the column count and parses the punch
                    ' time.
                    AttendanceList.Add(New Attendance(data))

                Catch ex As Exception

                    ' A bad punch line is logged and the next line is read.
                    LogEvent(EventLogEntryType.Error, "Exception: [ProcessAttendance] - {0}", ex.ToString())

                End Try

                data = sr.ReadLine()

            Loop

        Catch ex As System.Exception

            LogEvent("Exception: [ProcessAttendance] - " & ex.Message, EventLogEntryType.Error)

            bReturn = False

        Finally

            If sr IsNot Nothing Then sr.Close()

        End Try

        Return bReturn

    End Function

#End Region ' End Process Methods

#Region " Transaction Methods "

    ''' <summary>
    ''' Loop through parsed transactions and import them into MX
    ''' </summary>
    ''' <returns></returns>
    Private Function AddTransactions() As Boolean
        Dim success As Boolean = True

        Try

            ' Add all the transactions in the Export
            ' Use the item after SQL success rather than before
            For Each TransactionRecord As Transaction In TransactionList.Values

                ' A header with neither items nor payments is only logged and not written.
                If TransactionRecord.Items.Count <= 0 AndAlso TransactionRecord.Payments.Count <= 0 Then
                    LogEvent(EventLogEntryType.Warning, "Warning: [AddTransactions] - Transaction has no items or payments. Skipping TransactionID:[{0}]", TransactionRecord.TransactionRecordNumber)
                    Continue For
                End If

                ' Starts the database transaction used by every AddRowDB call for this order; its
                ' result is not checked.
                DBOpen()

                ' Adding discounts, rolling back any created records on failure
                Dim commit As Boolean
                ' AddTransaction also returns False for an order with no payments when
                ' IntouchProcessPaymentWithNoDetail is off. That rolls back only this order, but
                ' it still sends the batch to Errors.
                If AddTransaction(TransactionRecord) Then
                    commit = True
                Else
                    success = False
                    commit = False
                End If

                Application.DoEvents()
                ' Commits or rolls back and always closes the connection, so the next order starts
                ' clean.
                DBClose(commit)
            Next

        Catch ex As System.Exception
            success = False
            LogEvent("Exception: [AddTransactions] - " & ex.Message, EventLogEntryType.Error)
        End Try

        Return success

    End Function

    ''' <summary>
    ''' Add a single transaction
    ''' </summary>
    ''' <param name="TransactionRecord"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddTransaction(TransactionRecord As Transaction) As Boolean

        ' Version 0 for a first upload; raised when an earlier version has to be reversed.
        Dim transactionVersion As Integer = 0
        ' Shared row counter passed ByRef to the helpers, so each one goes on from the last number
        ' used.
        Dim sequenceNo As Integer = 1
        ' Receives the identity of the last inserted row through AddRowDB's ByRef parameter.
        Dim salesMainId As Long = 0
        ' Identity of the most recent Combo row; ComboItem rows that follow point their ParentId
        ' at it.
        Dim parentID As Long = 0 ' Parent link, used for Modifiers
        ' Set by AddSale: True means discounts are written per item, False means one
        ' transaction-level discount was written.
        Dim ItemDiscounts As Boolean

        ' Refunds are returns (negative transaction)
        Dim multiplier As Int16 = If(TransactionRecord.OrderTotal < 0 AndAlso LiveLinkConfiguration.IntouchRefundMethod = 1, -1, 1)

        ' The multiplier above is -1 only when OrderTotal is negative and IntouchRefundMethod is 1
        ' (RefundItem); for example OrderTotal -12.50 under that method turns the counts of
        ' guests, taxes and payments negative. Under every other setting it is 1.
        Dim result As Boolean = True
        Try

            ' // Void the previous transaction if we need to
            If TransactionRecord.VoidPreviousTransaction Then

                ' This is also where we handle existing versions of the transaction
                If (Not (VoidPreviousTransaction(TransactionRecord.TransactionRecordNumber, transactionVersion))) Then

                    ' When the reversal fails, nothing new is written and the caller rolls back.
                    result = False
                    Exit Try

                End If
                ' VoidPreviousTransaction writes the reversal at the stored version + 1 and
                ' returns that number. This increment puts the new rows one higher. Example:
                ' stored version 0 gives reversal rows at 1 and new rows at 2.
                transactionVersion += 1
            End If

            ' A header void code writes only void rows, and the function returns from inside this
            ' branch.
            If (TransactionRecord.VoidId > 0) Then

                ' This transaction record only has a void code on the header
                '-----------------------------------------------
                ' Header Start
                '-----------------------------------------------
                If Not (AddRowDB(RecordType:="H",
                                 RecordSubType:="",
                                 SubTypeDescription:="",
                                 TransactionId:=TransactionRecord.TransactionRecordNumber,
                                 RegisterId:=TransactionRecord.TerminalId,
                                 CustomerId:=TransactionRecord.LoyaltyCode,
                                 PollDate:=TransactionRecord.CloseTime,
                                 PollAmount:=TransactionRecord.OrderTotal,
                                 PollCount:=0,
                                 PLUCode:=TransactionRecord.BusinessDate,
                                 PLUCodeId:=0,
                                 ClerkId:=TransactionRecord.EmpId,
                                 ClerkName:=TransactionRecord.EmpName,
                                 ApplyTax:=0,
                                 ItemTax:=0,
                                 SequenceNo:=TransactionRecord.LoyaltyStatus,
                                 TransactionVersion:=transactionVersion,
                                 Flag:=TransactionRecord.ServiceType)) Then

                    ' A failed void header ends the method with False and no further rows.
                    result = False
                    Exit Try

                End If
                '-----------------------------------------------
                ' Header End
                '-----------------------------------------------

                ' A void recorded as reducing a single amount
                If LiveLinkConfiguration.IntouchCombineVoidItemTotals Then

                    '-----------------------------------------------
                    ' Void Start
                    '-----------------------------------------------
                    If Not (AddRowDB(RecordType:="F",
                                     RecordSubType:=FinancialRecordType.Void,
                                     SubTypeDescription:=FinancialRecordType.Void,
                                     TransactionId:=TransactionRecord.TransactionRecordNumber,
                                     RegisterId:=TransactionRecord.TerminalId,
                                     CustomerId:=TransactionRecord.LoyaltyCode,
                                     PollDate:=TransactionRecord.CloseTime,
                                     PollAmount:=TransactionRecord.OrderTotal,
                                     PollCount:=1,
                                     PLUCode:=TransactionRecord.BusinessDate,
                                     PLUCodeId:=0,
                                     ClerkId:=TransactionRecord.EmpId,
                                     ClerkName:=TransactionRecord.EmpName,
                                     ApplyTax:=0,
                                     ItemTax:=0,
                                     SequenceNo:=TransactionRecord.LoyaltyStatus,
                                     TransactionVersion:=transactionVersion,
                                     Flag:=TransactionRecord.ServiceType)) Then

                        ' The single Void row carries the whole order total with count 1; items
                        ' are not written.
                        result = False
                        Exit Try

                    End If
                    '-----------------------------------------------
                    ' Void End
                    '-----------------------------------------------
                    Return result

                End If

                ' // Add each item as void
                Dim itemRecord As Item
                ' Each item, including deleted and already voided ones, gets an ItemVoid row.
                ' Example: Price 4.00, Quantity 2, Discount 1.00 and Tax 0.50 give an amount of
                ' 6.50.
                For Each itemRecord In TransactionRecord.Items.Values

                    ' Void the items from the original transaction to fix inventory
                    '-----------------------------------------------
                    ' Item Void Start
                    '-----------------------------------------------
                    If Not (AddRowDB("F",
                                     FinancialRecordType.ItemVoid,
                                     FinancialRecordType.ItemVoid,
                                     TransactionRecord.TransactionRecordNumber,
                                     TransactionRecord.TerminalId,
                                     TransactionRecord.LoyaltyCode,
                                     TransactionRecord.CloseTime,
                                     (itemRecord.Price * itemRecord.Quantity) - itemRecord.Discount - itemRecord.Tax,
                                     itemRecord.Quantity,
                                     itemRecord.Description,
                                     itemRecord.Code,
                                     TransactionRecord.EmpId,
                                     TransactionRecord.EmpName,
                                     0,
                                     0,
                                     sequenceNo,
                                     transactionVersion,
                                     itemRecord.ComboItemType,
                                     salesMainId,
                                     IIf(itemRecord.ComboItemType = ComboItemType.ComboItem, parentID, 0))) Then

                        ' Any failed item row ends the method with False, so the caller rolls back
                        ' the whole order.
                        result = False
                        Exit Try

                    End If
                    '-----------------------------------------------
                    ' Item Void End
                    '-----------------------------------------------
                    ' Reset link
                    If itemRecord.ComboItemType = ComboItemType.Combo Then
                        ' salesMainId was just set by AddRowDB through ByRef, so the combo members
                        ' that follow link to this parent row.
                        parentID = salesMainId
                    End If

                    ' Increase sequence
                    sequenceNo += 1

                Next
                ' Done
                Return result

            End If

            ' Check if we are processing the transaction with no payment
            If Not (LiveLinkConfiguration.IntouchProcessPaymentWithNoDetail) AndAlso (TransactionRecord.Payments.Count <= 0) Then

                ' Returns False without writing anything; see the note in AddTransactions about
                ' how this affects the batch.
                Return False

            End If

            '-----------------------------------------------
            ' Header Start
            '-----------------------------------------------
            If Not (AddRowDB(RecordType:="H",
                             RecordSubType:="",
                             SubTypeDescription:="",
                             TransactionId:=TransactionRecord.TransactionRecordNumber,
                             RegisterId:=TransactionRecord.TerminalId,
                             CustomerId:=TransactionRecord.LoyaltyCode,
                             PollDate:=TransactionRecord.CloseTime,
                             PollAmount:=TransactionRecord.OrderTotal,
                             PollCount:=CInt(TransactionRecord.GuestCount * multiplier),
                             PLUCode:=TransactionRecord.BusinessDate,
                             PLUCodeId:=0,
                             ClerkId:=TransactionRecord.EmpId,
                             ClerkName:=TransactionRecord.EmpName,
                             ApplyTax:=0,
                             ItemTax:=0,
                             SequenceNo:=TransactionRecord.LoyaltyStatus,
                             TransactionVersion:=transactionVersion,
                             Flag:=TransactionRecord.ServiceType)) Then

                ' Without a header row no detail rows are written.
                result = False
                Exit Try

            End If
            '-----------------------------------------------
            ' Header End
            '-----------------------------------------------

            If IsRefund(TransactionRecord) Then
                ' // Add each item as a refund
                If Not AddRefund(TransactionRecord, transactionVersion, sequenceNo, salesMainId, parentID, ItemDiscounts, multiplier) Then
                    ' Refunds are chosen by CalculatedOrderTotal < 0, which is not the same test
                    ' as the multiplier's.
                    result = False
                    Exit Try
                End If
            Else
                ' // Add each item as a sale
                If Not AddSale(TransactionRecord, sequenceNo, transactionVersion, salesMainId, parentID, ItemDiscounts, multiplier) Then
                    result = False
                    Exit Try
                End If
            End If


            ' // Add taxes
            If Not AddTax(TransactionRecord, sequenceNo, transactionVersion, multiplier) Then
                ' Tax comes after the items so its sequence numbers follow theirs.
                result = False
                Exit Try
            End If

            ' // Add payments
            If Not AddPayments(TransactionRecord, sequenceNo, transactionVersion, multiplier) Then
                ' Payments follow the tax rows and continue the same sequence.
                result = False
                Exit Try
            End If

            ' // Add customer information if present
            If Not AddCustomerInformation(TransactionRecord, sequenceNo, transactionVersion) Then
                ' The customer row reuses the current sequence number and does not move it on.
                result = False
                Exit Try
            End If

            ' // Add the service times
            If Not AddServiceTimes(TransactionRecord, sequenceNo, transactionVersion) Then
                ' All service time rows share the current sequence number.
                result = False
                Exit Try
            End If

            ' // Add rounding (final)
            If Not AddRounding(TransactionRecord, sequenceNo, transactionVersion, multiplier) Then
                ' Rounding is last; a failure here only sets result, since nothing follows.
                result = False
            End If

        Catch ex As System.Exception

            ' Any exception makes the whole order roll back.
            result = False
            LogEvent("Exception: [AddTransaction] - " & ex.Message, EventLogEntryType.Error)

        End Try

        Return result

    End Function

    ''' <summary>
    ''' Uses the calculated total, so an exported total of 0 can still count as a refund when the
    ''' calculated total is negative.
    ''' </summary>
    Private Function IsRefund(TransactionRecord As Transaction) As Boolean
        Return TransactionRecord.CalculatedOrderTotal < 0
    End Function

    ''' <summary>
    ''' Add tax information to transaction
    ''' </summary>
    Private Function AddTax(transactionRecord As Transaction, ByRef sequenceNo As Integer, ByRef transactionVersion As Integer, multiplier As Int16) As Boolean
        ' Taxes from Intouch
        ' Process each category
        Dim ratesCategoryId As Integer
        ' One row per category with non-zero tax, then one overall Tax row. Each row moves the
        ' sequence on by one.
        Dim ratesAmount As Decimal
        ' Category ids become part of the subtype. Example: category 2 gives RecordSubType
        ' "TaxRateCategory2".
        For Each ratesCategoryId In transactionRecord.TaxRateCategories.Keys
            ' Reset before each lookup, so nothing from the previous category carries over.
            ratesAmount = 0D
            ratesAmount = transactionRecord.TaxRateCategories(ratesCategoryId)
            ' Add if the tax is not zero
            If ratesAmount <> 0D Then
                '-----------------------------------------------
                ' TaxRateCategory Start
                '-----------------------------------------------
                If Not (AddRowDB(RecordType:="F",
                                 RecordSubType:=String.Format("{0}{1}", FinancialRecordType.TaxRateCategory, ratesCategoryId),
                                 SubTypeDescription:=String.Format("{0}{1}", FinancialRecordType.TaxRateCategory, ratesCategoryId),
                                 TransactionId:=transactionRecord.TransactionRecordNumber,
                                 RegisterId:=transactionRecord.TerminalId,
                                 CustomerId:=transactionRecord.LoyaltyCode,
                                 PollDate:=transactionRecord.CloseTime,
                                 PollAmount:=ratesAmount,
                                 PollCount:=1 * multiplier,
                                 PLUCode:=String.Empty,
                                 PLUCodeId:=0,
                                 ClerkId:=transactionRecord.EmpId,
                                 ClerkName:=transactionRecord.EmpName,
                                 ApplyTax:=0,
                                 ItemTax:=0,
                                 SequenceNo:=sequenceNo,
                                 TransactionVersion:=transactionVersion,
                                 Flag:=0)) Then

                    ' A failed category row ends the method before the total row is written.
                    Return False
                End If
                '-----------------------------------------------
                ' TaxRateCategory End
                '-----------------------------------------------
                sequenceNo += 1
            End If
        Next
        '-----------------------------------------------
        ' Tax Start
        '-----------------------------------------------
        If Not (AddRowDB(RecordType:="F",
                         RecordSubType:=FinancialRecordType.Tax,
                         SubTypeDescription:=FinancialRecordType.Tax,
                         TransactionId:=transactionRecord.TransactionRecordNumber,
                         RegisterId:=transactionRecord.TerminalId,
                         CustomerId:=transactionRecord.LoyaltyCode,
                         PollDate:=transactionRecord.CloseTime,
                         PollAmount:=transactionRecord.Tax,
                         PollCount:=1 * multiplier,
                         PLUCode:=String.Empty,
                         PLUCodeId:=0,
                         ClerkId:=transactionRecord.EmpId,
                         ClerkName:=transactionRecord.EmpName,
                         ApplyTax:=0,
                         ItemTax:=0,
                         SequenceNo:=sequenceNo,
                         TransactionVersion:=transactionVersion,
                         Flag:=0)) Then

            ' The overall Tax row is written even when the tax is zero.
            Return False
        End If
        '-----------------------------------------------
        ' Tax End
        '-----------------------------------------------
        sequenceNo += 1
        ' The counter has already moved past the Tax row.
        Return True
    End Function

    ''' <summary>
    ''' Writes the sale body: either one transaction-level discount or per-item discounts, then each
    ''' item with its void, discount, cover, modifier and deletion rows. salesMainID and parentID
    ''' are updated through ByRef so combo members and modifiers link to their parent rows.
    ''' </summary>
    Private Function AddSale(transactionRecord As Transaction, ByRef SequenceNo As Integer, ByRef transactionVersion As Integer, ByRef salesMainID As Long, ByRef parentID As Long, ByRef itemDiscounts As Boolean, multiplier As Int16) As Boolean
        ' // See if we are doing item level discounts, or auto discounts
        If transactionRecord.Discount <> Decimal.Zero AndAlso Not (String.IsNullOrEmpty(transactionRecord.DiscountDescription)) Then
            '-----------------------------------------------
            ' Discount Start
            '-----------------------------------------------
            If Not (AddRowDB(RecordType:="F",
                             RecordSubType:=FinancialRecordType.Discount,
                             SubTypeDescription:=FinancialRecordType.Discount,
                             TransactionId:=transactionRecord.TransactionRecordNumber,
                             RegisterId:=transactionRecord.TerminalId,
                             CustomerId:=transactionRecord.LoyaltyCode,
                             PollDate:=transactionRecord.CloseTime,
                             PollAmount:=transactionRecord.Discount,
                             PollCount:=1 * multiplier,
                             PLUCode:=transactionRecord.DiscountDescription,
                             PLUCodeId:=transactionRecord.DiscountId,
                             ClerkId:=transactionRecord.EmpId,
                             ClerkName:=transactionRecord.EmpName,
                             ApplyTax:=0,
                             ItemTax:=0,
                             SequenceNo:=0,
                             TransactionVersion:=transactionVersion,
                             Flag:=0,
                             parentId:=0)) Then

                ' A failed discount row ends the sale with False.
                Return False
            End If
            '-----------------------------------------------
            ' Discount End
            '-----------------------------------------------
            itemDiscounts = False

            ' Discount rows pass SequenceNo 0 to the row itself but still move the shared counter
            ' on.
            SequenceNo += 1
        Else
            ' No transaction-level discount, so discounts are written per item below.
            itemDiscounts = True
        End If
        ' Item counter
        Dim transactionItemId As Long = 0
        ' // Add each item as a sale, this will also add covers, modifiers
        Dim itemRecord As Item
        ' Modifiers link to transactionItemId, which holds the last item row's identity; the loop
        ' relies on each item's rows being written before its modifiers.
        For Each itemRecord In transactionRecord.Items.Values

            ' // Add the item
            If itemRecord.VoidId <> 0 Then

                '-----------------------------------------------
                ' Item Void Start
                '-----------------------------------------------
                If Not (AddRowDB(RecordType:="F",
                                 RecordSubType:=FinancialRecordType.ItemVoid,
                                 SubTypeDescription:=FinancialRecordType.ItemVoid,
                                 TransactionId:=transactionRecord.TransactionRecordNumber,
                                 RegisterId:=transactionRecord.TerminalId,
                                 CustomerId:=transactionRecord.LoyaltyCode,
                                 PollDate:=transactionRecord.CloseTime,
                                 PollAmount:=itemRecord.ExtendedPrice,
                                 PollCount:=itemRecord.Quantity,
                                 PLUCode:=itemRecord.Description,
                                 PLUCodeId:=itemRecord.Code,
                                 ClerkId:=transactionRecord.EmpId,
                                 ClerkName:=transactionRecord.EmpName,
                                 ApplyTax:=0,
                                 ItemTax:=0,
                                 SequenceNo:=SequenceNo,
                                 TransactionVersion:=transactionVersion,
                                 Flag:=itemRecord.ComboItemType,
                                 salesMainId:=salesMainID,
                                 parentId:=IIf(itemRecord.ComboItemType = ComboItemType.ComboItem, parentID, 0))) Then

                    ' A voided item is written as ItemVoid using its extended price; no sale row,
                    ' discount or deletion follows for it.
                    Return False
                End If
                '-----------------------------------------------
                ' Item Void End
                '-----------------------------------------------
                ' Reset link
                If itemRecord.ComboItemType = ComboItemType.Combo Then
                    ' A voided combo parent still becomes the parent of the members after it.
                    parentID = salesMainID
                End If

                ' The modifiers of a voided item continue the same counter.
                SequenceNo += 1
                ' // Add the modifiers
                Dim modifierRecord As Modifier
                ' Each modifier of a voided item gets a zero-amount ItemVoid row with its own
                ' quantity.
                For Each modifierRecord In itemRecord.Modifiers
                    '-----------------------------------------------
                    ' Modifier Void Start
                    '-----------------------------------------------
                    If Not (AddRowDB(RecordType:="F",
                                     RecordSubType:=FinancialRecordType.ItemVoid,
                                     SubTypeDescription:=FinancialRecordType.ItemVoid,
                                     TransactionId:=transactionRecord.TransactionRecordNumber,
                                     RegisterId:=transactionRecord.TerminalId,
                                     CustomerId:=transactionRecord.LoyaltyCode,
                                     PollDate:=transactionRecord.CloseTime,
                                     PollAmount:=0,
                                     PollCount:=modifierRecord.Quantity,
                                     PLUCode:=modifierRecord.Description,
                                     PLUCodeId:=modifierRecord.Id,
                                     ClerkId:=transactionRecord.EmpId,
                                     ClerkName:=transactionRecord.EmpName,
                                     ApplyTax:=0,
                                     ItemTax:=0,
                                     SequenceNo:=SequenceNo,
                                     TransactionVersion:=transactionVersion,
                                     Flag:=itemRecord.ComboItemType,
                                     salesMainId:=salesMainID,
                                     parentId:=IIf(itemRecord.ComboItemType = ComboItemType.ComboItem, parentID, 0))) Then

                        ' A failed modifier void ends the sale with False.
                        Return False
                    End If
                    '-----------------------------------------------
                    ' Modifier Void End
                    '-----------------------------------------------

                    SequenceNo += 1
                Next
                ' Go to the next item
                Continue For
            End If
            ' // Only add the item if there is no deletion
            If itemRecord.Quantity <> Decimal.Zero Then

                ' The amount is Price * Quantity; combo members already carry their per-unit
                ' discount in Price.
                If Not (AddItemDB(transactionRecord,
                                  itemRecord.Price * itemRecord.Quantity,
                                  itemRecord.Quantity,
                                  itemRecord.Description,
                                  itemRecord.Code,
                                  itemRecord.Tax,
                                  SequenceNo,
                                  transactionVersion,
                                  salesMainID,
                                  itemRecord.ComboItemType,
                                  parentID,
                                  itemRecord.NonSalesItem,
                                  isModifierItem:=False)) Then
                    ' A failed item row ends the sale with False.
                    Return False
                End If

                ' Combo is always followed by Combo Item
                ' Reset link
                If itemRecord.ComboItemType = ComboItemType.Combo Then
                    ' salesMainID now holds this Combo row's identity, so the ComboItem rows after
                    ' it use it as their ParentId.
                    parentID = salesMainID
                End If

                ' Link the modifiers to this item
                transactionItemId = salesMainID


                ' The counter moves on after the item row and before its discounts.
                SequenceNo += 1
                ' Do we have a sales discount?
                If itemRecord.Discount <> Decimal.Zero Then

                    ' Item discounts are written only when no transaction-level discount was
                    ' written.
                    If (itemDiscounts) Then

                        ' An item whose DefaultDescription contains the configured VIP text gets
                        ' an extra VIPDiscountCard row as well as the normal Discount row below.
                        If itemRecord.DefaultDescription.Contains(LiveLinkConfiguration.IntouchVIPDiscount) Then
                            '-----------------------------------------------
                            ' VIP Discount Start
                            '-----------------------------------------------
                            If Not (AddRowDB(RecordType:="F",
                                             RecordSubType:=FinancialRecordType.VIPDiscountCard,
                                             SubTypeDescription:=FinancialRecordType.VIPDiscountCard,
                                             TransactionId:=transactionRecord.TransactionRecordNumber,
                                             RegisterId:=transactionRecord.TerminalId,
                                             CustomerId:=transactionRecord.LoyaltyCode,
                                             PollDate:=transactionRecord.CloseTime,
                                             PollAmount:=itemRecord.Discount,
                                             PollCount:=1 * multiplier,
                                             PLUCode:=itemRecord.DiscountDescription,
                                             PLUCodeId:=itemRecord.Code,
                                             ClerkId:=transactionRecord.EmpId,
                                             ClerkName:=transactionRecord.EmpName,
                                             ApplyTax:=0,
                                             ItemTax:=0,
                                             SequenceNo:=0,
                                             TransactionVersion:=transactionVersion,
                                             Flag:=itemRecord.ComboItemType,
                                             salesMainId:=salesMainID,
                                             parentId:=IIf(itemRecord.ComboItemType = ComboItemType.ComboItem, parentID, 0))) Then

                                ' A failed VIP row ends the sale with False.
                                Return False
                            End If
                            '-----------------------------------------------
                            ' VIP Discount End
                            '-----------------------------------------------
                            SequenceNo += 1
                            ' Restore the original description
                            itemRecord.DiscountDescription = itemRecord.DefaultDescription
                        End If

                        '-----------------------------------------------
                        ' Discount Start
                        '-----------------------------------------------
                        If Not (AddRowDB(RecordType:="F",
                                         RecordSubType:=FinancialRecordType.Discount,
                                         SubTypeDescription:=FinancialRecordType.Discount,
                                         TransactionId:=transactionRecord.TransactionRecordNumber,
                                         RegisterId:=transactionRecord.TerminalId,
                                         CustomerId:=transactionRecord.LoyaltyCode,
                                         PollDate:=transactionRecord.CloseTime,
                                         PollAmount:=itemRecord.Discount,
                                         PollCount:=1 * multiplier,
                                         PLUCode:=itemRecord.DiscountDescription,
                                         PLUCodeId:=itemRecord.Code,
                                         ClerkId:=transactionRecord.EmpId,
                                         ClerkName:=transactionRecord.EmpName,
                                         ApplyTax:=0,
                                         ItemTax:=0,
                                         SequenceNo:=0,
                                         TransactionVersion:=transactionVersion,
                                         Flag:=itemRecord.ComboItemType,
                                         salesMainId:=salesMainID,
                                         parentId:=IIf(itemRecord.ComboItemType = ComboItemType.ComboItem, parentID, 0))) Then

                            ' A failed item discount ends the sale with False.
                            Return False
                        End If
                        '-----------------------------------------------
                        ' Discount End
                        '-----------------------------------------------
                        SequenceNo += 1
                    End If
                End If

                ' Do we want the covers to be calculated from heads per item, we'll report all the covers the check started with
                If LiveLinkConfiguration.IntouchCalculateCoversFromItems AndAlso itemRecord.TypeNumber = 1 Then
                    ' Now add Covers (item type 1)
                    '-----------------------------------------------
                    ' Covers Start
                    '-----------------------------------------------
                    If Not (AddRowDB(RecordType:="C",
                                     RecordSubType:=ControlRecordType.Covers,
                                     SubTypeDescription:=ControlRecordType.Covers,
                                     TransactionId:=transactionRecord.TransactionRecordNumber,
                                     RegisterId:=transactionRecord.TerminalId,
                                     CustomerId:=transactionRecord.LoyaltyCode,
                                     PollDate:=transactionRecord.CloseTime,
                                     PollAmount:=Decimal.Zero,
                                     PollCount:=itemRecord.Quantity,
                                     PLUCode:=itemRecord.Description,
                                     PLUCodeId:=itemRecord.Code,
                                     ClerkId:=transactionRecord.EmpId,
                                     ClerkName:=transactionRecord.EmpName,
                                     ApplyTax:=0,
                                     ItemTax:=0,
                                     SequenceNo:=0,
                                     TransactionVersion:=transactionVersion,
                                     Flag:=0)) Then

                        ' The Covers row counts the item quantity as guests, with no amount.
                        Return False
                    End If
                    '-----------------------------------------------
                    ' Covers End
                    '-----------------------------------------------
                    SequenceNo += 1

                    ' End adding covers if we have them
                End If

                ' // Add the modifiers
                Dim modifierRecord As Modifier
                ' Modifiers are written as "IM" rows with no amount or tax, and their ParentId is
                ' the item row just written.
                For Each modifierRecord In itemRecord.Modifiers
                    '-----------------------------------------------
                    ' Modifier Start
                    '-----------------------------------------------
                    If Not (AddItemDB(transactionRecord,
                                      Decimal.Zero,
                                      modifierRecord.Quantity,
                                      modifierRecord.Description,
                                      modifierRecord.Id,
                                      Decimal.Zero,
                                      SequenceNo,
                                      transactionVersion,
                                      salesMainID,
                                      itemRecord.ComboItemType,
                                      transactionItemId,
                                      False,
                                      True)) Then

                        ' A failed modifier row ends the sale with False.
                        Return False
                    End If
                    '-----------------------------------------------
                    ' Modifier End
                    '-----------------------------------------------
                    SequenceNo += 1
                Next
            End If

            ' // Finally add deletions before
            If itemRecord.DeletionBefore <> Decimal.Zero AndAlso LiveLinkConfiguration.IntouchRefundMethod <> RefundMethod.RefundItem AndAlso transactionRecord.OrderTotal >= 0 Then
                '-----------------------------------------------
                ' Deletion Before Start
                '-----------------------------------------------
                If Not (AddRowDB(RecordType:="F",
                                 RecordSubType:=FinancialRecordType.DeletionBefore,
                                 SubTypeDescription:=FinancialRecordType.DeletionBefore,
                                 TransactionId:=transactionRecord.TransactionRecordNumber,
                                 RegisterId:=transactionRecord.TerminalId,
                                 CustomerId:=transactionRecord.LoyaltyCode,
                                 PollDate:=transactionRecord.CloseTime,
                                 PollAmount:=itemRecord.Price * itemRecord.DeletionBefore,
                                 PollCount:=itemRecord.DeletionBefore,
                                 PLUCode:=String.Empty,
                                 PLUCodeId:=0,
                                 ClerkId:=transactionRecord.EmpId,
                                 ClerkName:=transactionRecord.EmpName,
                                 ApplyTax:=0,
                                 ItemTax:=0,
                                 SequenceNo:=0,
                                 TransactionVersion:=transactionVersion,
                                 Flag:=0)) Then

                    ' DeletionBefore rows are written only for non-negative exported totals when
                    ' the refund method is not RefundItem. Example: Price 3.00 with DeletionBefore
                    ' 2 gives an amount of 6.00 and a count of 2.
                    Return False
                End If
                '-----------------------------------------------
                ' Deletion Before End
                '-----------------------------------------------

                SequenceNo += 1
            End If
        Next
        ' Every item and every extra row was written.
        Return True
    End Function


    ''' <summary>
    ''' Writes a refund. Under NotSet it writes discount, cover and gift certificate rows per item;
    ''' under RefundItem it repeats the full sale through AddSale. Both end with one Refunds row
    ''' worth the negated calculated total less the price of gift certificates sold.
    ''' </summary>
    Private Function AddRefund(transactionRecord As Transaction, transactionVersion As Integer, ByRef sequenceNo As Integer, ByRef salesMainId As Long, ByRef parentId As Long, ByRef ItemDiscounts As Boolean, multiplier As Int16) As Boolean
        ' // Monthly sales categories
        Dim giftCertificateSoldPLU As String = LiveLinkConfiguration.IntouchGiftCertificateSoldPLU
        ' The gift certificate record type and subtype are set only for the rows written below.
        Dim giftCertificateRecordType As String
        Dim giftCertificateRecordSubType As String
        ' Price of the gift certificate items found, taken off the Refunds amount.
        Dim giftCertificateSoldAmount As Decimal = 0D
        ' // If we are doing refunds by setting the discount first...
        Dim discountRecordSubType As String = FinancialRecordType.DiscountRefund
        ' Reused as the loop variable in both branches.
        Dim itemRecord As Item
        ' Set once a transaction-level discount refund is written, which then stops the per-item
        ' ones.
        Dim refundDiscountAdded As Boolean = False
        ' Any other refund method writes only the final Refunds row.
        Select Case LiveLinkConfiguration.IntouchRefundMethod
            ' NotSet writes no item rows, only discounts, covers and gift certificate rows.
            Case RefundMethod.NotSet
                ' Handle refunds using original Refunds code which ignore the Discount, will "remove the GC line from refunds OrderTotal",
                ' but also seems to add then back 2 lines with Cash and GC redemptions.
                ' Add a discount as a refund
                If transactionRecord.Discount <> Decimal.Zero AndAlso Not (String.IsNullOrEmpty(transactionRecord.DiscountDescription)) Then
                    '-----------------------------------------------
                    ' Discount Refund Start
                    '-----------------------------------------------
                    If Not (AddRowDB(RecordType:="F",
                                     RecordSubType:=FinancialRecordType.DiscountRefund,
                                     SubTypeDescription:=FinancialRecordType.DiscountRefund,
                                     TransactionId:=transactionRecord.TransactionRecordNumber,
                                     RegisterId:=transactionRecord.TerminalId,
                                     CustomerId:=transactionRecord.LoyaltyCode,
                                     PollDate:=transactionRecord.CloseTime,
                                     PollAmount:=transactionRecord.Discount,
                                     PollCount:=1,
                                     PLUCode:=transactionRecord.DiscountDescription,
                                     PLUCodeId:=transactionRecord.DiscountId,
                                     ClerkId:=transactionRecord.EmpId,
                                     ClerkName:=transactionRecord.EmpName,
                                     ApplyTax:=0,
                                     ItemTax:=0,
                                     SequenceNo:=0,
                                     TransactionVersion:=transactionVersion,
                                     Flag:=0,
                                     parentId:=0)) Then

                        ' A failed discount refund ends the refund with False.
                        Return False
                    End If
                    '-----------------------------------------------
                    ' Discount Refund End
                    '-----------------------------------------------
                    sequenceNo += 1
                    ' Stops per-item discount refunds, so the discount is not counted twice.
                    refundDiscountAdded = True
                End If
                ' Only items with a quantity that are not voided get discount and cover rows; the
                ' gift certificate check below looks at every item.
                For Each itemRecord In transactionRecord.Items.Values
                    ' // Only add the item if there is no deletion
                    If itemRecord.Quantity <> Decimal.Zero AndAlso itemRecord.VoidId = 0 Then
                        ' Only add discount as refund if we do not have the discounts at transaction level
                        If Not (refundDiscountAdded) AndAlso itemRecord.Discount <> Decimal.Zero Then
                            '-----------------------------------------------
                            ' Discount Refund Start
                            '-----------------------------------------------
                            If Not (AddRowDB(RecordType:="F",
                                             RecordSubType:=discountRecordSubType,
                                             SubTypeDescription:=discountRecordSubType,
                                             TransactionId:=transactionRecord.TransactionRecordNumber,
                                             RegisterId:=transactionRecord.TerminalId,
                                             CustomerId:=transactionRecord.LoyaltyCode,
                                             PollDate:=transactionRecord.CloseTime,
                                             PollAmount:=itemRecord.Discount,
                                             PollCount:=1,
                                             PLUCode:=itemRecord.DiscountDescription,
                                             PLUCodeId:=itemRecord.Code,
                                             ClerkId:=transactionRecord.EmpId,
                                             ClerkName:=transactionRecord.EmpName,
                                             ApplyTax:=0,
                                             ItemTax:=0,
                                             SequenceNo:=0,
                                             TransactionVersion:=transactionVersion,
                                             Flag:=itemRecord.ComboItemType)) Then

                                ' A failed item discount refund ends the refund with False.
                                Return False
                            End If
                            '-----------------------------------------------
                            ' Discount Refund End
                            '-----------------------------------------------
                            sequenceNo += 1
                        End If
                        ' Do we want the covers to be calculated from heads per item, we'll report all the covers the check started with
                        If LiveLinkConfiguration.IntouchCalculateCoversFromItems AndAlso itemRecord.TypeNumber = 1 Then
                            ' Now add Covers (item type 1)
                            '-----------------------------------------------
                            ' Covers Start
                            '-----------------------------------------------
                            If Not (AddRowDB(RecordType:="C",
                                             RecordSubType:=ControlRecordType.Covers,
                                             SubTypeDescription:=ControlRecordType.Covers,
                                             TransactionId:=transactionRecord.TransactionRecordNumber,
                                             RegisterId:=transactionRecord.TerminalId,
                                             CustomerId:=transactionRecord.LoyaltyCode,
                                             PollDate:=transactionRecord.CloseTime,
                                             PollAmount:=Decimal.Zero,
                                             PollCount:=itemRecord.Quantity,
                                             PLUCode:=itemRecord.Description,
                                             PLUCodeId:=itemRecord.Code,
                                             ClerkId:=transactionRecord.EmpId,
                                             ClerkName:=transactionRecord.EmpName,
                                             ApplyTax:=0,
                                             ItemTax:=0,
                                             SequenceNo:=0,
                                             TransactionVersion:=transactionVersion,
                                             Flag:=0)) Then

                                ' A failed Covers row ends the refund with False.
                                Return False
                            End If
                            '-----------------------------------------------
                            ' Covers End
                            '-----------------------------------------------
                            sequenceNo += 1
                            ' End adding covers if we have them
                        End If
                    End If
                    ' // Track GCs
                    If (Not String.IsNullOrEmpty(giftCertificateSoldPLU) AndAlso ((itemRecord.Description.Trim.ToLower() = giftCertificateSoldPLU.Trim.ToLower()))) Then
                        ' The gift certificate test matches on the trimmed description, ignoring
                        ' case.
                        giftCertificateRecordType = "F"
                        ' The gift certificate subtype is set just before its row.
                        giftCertificateRecordSubType = FinancialRecordType.GiftCertificateSold

                        '-----------------------------------------------
                        ' Gift Certificate Sold Start
                        '-----------------------------------------------
                        If Not (AddRowDB(RecordType:=giftCertificateRecordType,
                                         RecordSubType:=giftCertificateRecordSubType,
                                         SubTypeDescription:=giftCertificateRecordSubType,
                                         TransactionId:=transactionRecord.TransactionRecordNumber,
                                         RegisterId:=transactionRecord.TerminalId,
                                         CustomerId:=transactionRecord.LoyaltyCode,
                                         PollDate:=transactionRecord.CloseTime,
                                         PollAmount:=(itemRecord.Price * -1),
                                         PollCount:=(itemRecord.Quantity * multiplier),
                                         PLUCode:=itemRecord.Description,
                                         PLUCodeId:=itemRecord.Code,
                                         ClerkId:=transactionRecord.EmpId,
                                         ClerkName:=transactionRecord.EmpName,
                                         ApplyTax:=0,
                                         ItemTax:=0,
                                         SequenceNo:=0,
                                         TransactionVersion:=transactionVersion,
                                         Flag:=0)) Then

                            ' A failed gift certificate row ends the refund with False.
                            Return False
                        End If
                        '-----------------------------------------------
                        ' Gift Certificate Sold End
                        '-----------------------------------------------
                        sequenceNo += 1


                        ' Example: two 25.00 certificate lines add 50.00, which is taken off the
                        ' Refunds amount.
                        giftCertificateSoldAmount += itemRecord.Price
                    End If

                Next
            ' RefundItem writes the items as a sale again with the same multiplier, then only
            ' totals the gift certificate prices.
            Case RefundMethod.RefundItem
                ' We handle refunds by "Refund item by adding back the items in the original order to remove the value from the OrderTotal"
                ' Reproduce sales exactly to reverse, as per day of the transaction.
                ' Addback the discount
                discountRecordSubType = FinancialRecordType.Discount
                ' Handle Refund by reversing each item
                If Not (AddSale(transactionRecord, sequenceNo, transactionVersion, salesMainId, parentId, ItemDiscounts, multiplier)) Then
                    ' Any failure inside AddSale ends the refund with False.
                    Return False
                End If
                ' Gift certificates are matched by description, the same way as in the NotSet
                ' branch.
                For Each itemRecord In transactionRecord.Items.Values
                    ' // Track GCs
                    If (Not String.IsNullOrEmpty(giftCertificateSoldPLU) AndAlso ((itemRecord.Description.Trim.ToLower() = giftCertificateSoldPLU.Trim.ToLower()))) Then
                        ' Add GC back to refunds total to negate effect in GC sales
                        giftCertificateSoldAmount += itemRecord.Price
                    End If
                Next
        End Select
        '-----------------------------------------------
        ' Refunds Start
        '-----------------------------------------------
        If Not (AddRowDB(RecordType:="F",
                         RecordSubType:=FinancialRecordType.Refunds,
                         SubTypeDescription:=FinancialRecordType.Refunds,
                         TransactionId:=transactionRecord.TransactionRecordNumber,
                         RegisterId:=transactionRecord.TerminalId,
                         CustomerId:=transactionRecord.LoyaltyCode,
                         PollDate:=transactionRecord.CloseTime,
                         PollAmount:=(transactionRecord.CalculatedOrderTotal * -1) - giftCertificateSoldAmount,
                         PollCount:=1,
                         PLUCode:=String.Empty,
                         PLUCodeId:=0,
                         ClerkId:=transactionRecord.EmpId,
                         ClerkName:=transactionRecord.EmpName,
                         ApplyTax:=0,
                         ItemTax:=0,
                         SequenceNo:=sequenceNo,
                         TransactionVersion:=transactionVersion,
                         Flag:=0)) Then

            ' Example: CalculatedOrderTotal -40.00 with 10.00 of gift certificates gives a Refunds
            ' amount of 30.00.
            Return False
        End If
        '-----------------------------------------------
        ' Refunds End
        '-----------------------------------------------
        sequenceNo += 1

        ' The counter has moved past the Refunds row.
        Return True
    End Function

    ''' <summary>
    ''' Chooses the record type of an item row and the parent to link. Gift certificates win over
    ''' modifiers, and modifiers win over plain items. The row identity is passed back through
    ''' salesMainId.
    ''' </summary>
    Private Function AddItemDB(transactionRecord As Transaction, pollAmount As Decimal, pollCount As Decimal, description As String, pluCodeId As Integer, itemTax As Decimal, sequenceNo As Integer, transactionVersion As Integer, ByRef salesMainId As Long, itemComboType As Intouch.ComboItemType, parentId As Long, nonSalesItem As Boolean, isModifierItem As Boolean) As Boolean
        ' A gift certificate item is recognised by its description alone, so a modifier with that
        ' name is written as a gift certificate too.
        Dim giftCertificateSoldPLU As String = LiveLinkConfiguration.IntouchGiftCertificateSoldPLU
        ' The trimmed texts are compared without regard to case; an empty setting disables the
        ' match.
        Dim isGiftCertificateSold As Boolean = Not String.IsNullOrEmpty(giftCertificateSoldPLU) AndAlso (description.Trim.ToLower = giftCertificateSoldPLU.Trim.ToLower)
        Dim recordType As String
        Dim recordSubType As String
        ' Stays 0, which AddRowDB stores as a NULL ParentId, unless the row is a ComboItem or a
        ' modifier.
        Dim transactionItemId As Long = 0

        ' Example: a description equal to the configured gift certificate PLU gives an "F" row
        ' with subtype GiftCertificateSold.
        If isGiftCertificateSold Then
            recordType = "F"
            recordSubType = FinancialRecordType.GiftCertificateSold
        ElseIf isModifierItem Then
            recordType = "IM"
            recordSubType = String.Empty
        Else
            ' Plain items use record type "I", with subtype NonSalesItem when flagged.
            recordType = "I"
            recordSubType = If(nonSalesItem, ItemRecordType.NonSalesItem, String.Empty)
        End If

        ' Combo members link to their combo parent row, and modifiers to their item row; both
        ' arrive through parentId.
        If itemComboType = Intouch.ComboItemType.ComboItem OrElse isModifierItem Then
            transactionItemId = parentId
        End If

        ' The combo type is written as Flag, and salesMainId is passed ByRef so the caller learns
        ' the new row's identity.
        Return AddRowDB(recordType,
                        recordSubType,
                        recordSubType,
                        transactionRecord.TransactionRecordNumber,
                        transactionRecord.TerminalId,
                        transactionRecord.LoyaltyCode,
                        transactionRecord.CloseTime,
                        pollAmount,
                        pollCount,
                        description,
                        pluCodeId,
                        transactionRecord.EmpId,
                        transactionRecord.EmpName,
                        0,
                        itemTax,
                        sequenceNo,
                        transactionVersion,
                        itemComboType,
                        salesMainId,
                        transactionItemId)
    End Function

    ''' <summary>
    ''' Writes each non-voided payment as one or more "F" rows, using the payment's own terminal and
    ''' time, and moves the shared sequence on. Returns False at the first failed row.
    ''' </summary>
    Private Function AddPayments(TransactionRecord As Transaction, ByRef SequenceNo As Integer, TransactionVersion As Integer, multiplier As Int16) As Boolean

        ' recordSubType is set again for every payment.
        Dim paymentRecord As Payment, recordSubType As String

        ' Now process payments.

        For Each paymentRecord In TransactionRecord.Payments

            ' Intouch's Voided Payment have an empty StoreUniquePaymentID and are empty PayAmount due to INT is able to allow backward payment,
            ' but MX simply discard Canceled Payments and Transactions


            If (CType(paymentRecord.Status, PaymentStatus) = PaymentStatus.Voided) Then

                ' A voided payment writes nothing. The Status text is converted numerically, so
                ' non-numeric status text throws and rolls back the whole order.
                Continue For

            Else

                ' House charge, drawer skim and paid out get their own subtypes; every other type
                ' is a plain Payment.
                Select Case paymentRecord.TypeCode
                    Case PaymentType.HouseCharge
                        recordSubType = FinancialRecordType.AccountCharge
                    Case PaymentType.DrawerSkim
                        ' Extra drawer skim
                        recordSubType = FinancialRecordType.DrawerSkim
                    Case PaymentType.PaidOut
                        recordSubType = FinancialRecordType.PaidOut
                    Case Else
                        recordSubType = FinancialRecordType.Payment
                End Select

                ' A discount given as a payment
                If Not (String.IsNullOrEmpty(LiveLinkConfiguration.IntouchDiscountPaymentKey)) AndAlso LiveLinkConfiguration.IntouchDiscountPaymentKey.ToLower() = paymentRecord.Description.ToLower() Then

                    ' A discount-as-payment is written as a TaxRateDiscount row holding its tax
                    ' liability, and its main row uses the Discount subtype.
                    recordSubType = FinancialRecordType.Discount

                    '-----------------------------------------------
                    ' Discount Start
                    '-----------------------------------------------
                    If Not (AddRowDB(RecordType:="F",
                                     RecordSubType:=FinancialRecordType.TaxRateDiscount,
                                     SubTypeDescription:=FinancialRecordType.TaxRateDiscount,
                                     TransactionId:=TransactionRecord.TransactionRecordNumber,
                                     RegisterId:=paymentRecord.TerminalNumber,
                                     CustomerId:=TransactionRecord.LoyaltyCode,
                                     PollDate:=paymentRecord.Time,
                                     PollAmount:=paymentRecord.TaxLiability,
                                     PollCount:=1 * multiplier,
                                     PLUCode:=String.Empty,
                                     PLUCodeId:=0,
                                     ClerkId:=TransactionRecord.EmpId,
                                     ClerkName:=TransactionRecord.EmpName,
                                     ApplyTax:=0,
                                     ItemTax:=0,
                                     SequenceNo:=SequenceNo,
                                     TransactionVersion:=TransactionVersion,
                                     Flag:=0)) Then

                        ' A failed TaxRateDiscount row ends the method with False.
                        Return False
                    End If
                    '-----------------------------------------------
                    ' Discount End
                    '-----------------------------------------------
                    SequenceNo += 1


                End If
                'Put Credit Card info here
                If Not (String.IsNullOrEmpty(paymentRecord.CreditCardType)) Then
                    '-----------------------------------------------
                    ' Payment Start
                    '-----------------------------------------------
                    If Not (AddRowDB(RecordType:="F",
                                     RecordSubType:=recordSubType,
                                     SubTypeDescription:=recordSubType,
                                     TransactionId:=TransactionRecord.TransactionRecordNumber,
                                     RegisterId:=paymentRecord.TerminalNumber,
                                     CustomerId:=TransactionRecord.LoyaltyCode,
                                     PollDate:=paymentRecord.Time,
                                     PollAmount:=paymentRecord.TenderedAmount,
                                     PollCount:=1 * multiplier,
                                     PLUCode:=paymentRecord.Description & " " & paymentRecord.CreditCardType,
                                     PLUCodeId:=paymentRecord.TypeCode,
                                     ClerkId:=TransactionRecord.EmpId,
                                     ClerkName:=TransactionRecord.EmpName,
                                     ApplyTax:=0,
                                     ItemTax:=0,
                                     SequenceNo:=SequenceNo,
                                     TransactionVersion:=TransactionVersion,
                                     Flag:=0)) Then

                        ' Card payments add the card type to the description in PLUCode.
                        Return False
                    End If
                    '-----------------------------------------------
                    ' Payment End
                    '-----------------------------------------------
                Else
                    '-----------------------------------------------
                    ' Payment Start
                    '-----------------------------------------------
                    If Not (AddRowDB(RecordType:="F",
                                     RecordSubType:=recordSubType,
                                     SubTypeDescription:=recordSubType,
                                     TransactionId:=TransactionRecord.TransactionRecordNumber,
                                     RegisterId:=paymentRecord.TerminalNumber,
                                     CustomerId:=TransactionRecord.LoyaltyCode,
                                     PollDate:=paymentRecord.Time,
                                     PollAmount:=paymentRecord.TenderedAmount,
                                     PollCount:=1 * multiplier,
                                     PLUCode:=paymentRecord.Description,
                                     PLUCodeId:=paymentRecord.TypeCode,
                                     ClerkId:=TransactionRecord.EmpId,
                                     ClerkName:=TransactionRecord.EmpName,
                                     ApplyTax:=0,
                                     ItemTax:=0,
                                     SequenceNo:=SequenceNo,
                                     TransactionVersion:=TransactionVersion,
                                     Flag:=0)) Then

                        ' A failed payment row ends the method with False.
                        Return False
                    End If
                    '-----------------------------------------------
                    ' Payment End
                    '-----------------------------------------------
                End If
                ' One step for the main payment row, whichever branch wrote it.
                SequenceNo += 1

                ' Cash change is written as a negative row with the same subtype. Example: 20.00
                ' tendered with 3.50 change gives rows of +20.00 and -3.50.
                If Not (paymentRecord.CashChange = 0) Then
                    '-----------------------------------------------
                    ' Cash Change Start
                    '-----------------------------------------------
                    If Not (AddRowDB(RecordType:="F",
                                     RecordSubType:=recordSubType,
                                     SubTypeDescription:=recordSubType,
                                     TransactionId:=TransactionRecord.TransactionRecordNumber,
                                     RegisterId:=paymentRecord.TerminalNumber,
                                     CustomerId:=TransactionRecord.LoyaltyCode,
                                     PollDate:=paymentRecord.Time,
                                     PollAmount:=paymentRecord.CashChange * -1,
                                     PollCount:=1 * multiplier,
                                     PLUCode:=paymentRecord.Description,
                                     PLUCodeId:=paymentRecord.TypeCode,
                                     ClerkId:=TransactionRecord.EmpId,
                                     ClerkName:=TransactionRecord.EmpName,
                                     ApplyTax:=0,
                                     ItemTax:=0,
                                     SequenceNo:=SequenceNo,
                                     TransactionVersion:=TransactionVersion,
                                     Flag:=0)) Then

                        ' A failed change row ends the method with False.
                        Return False
                    End If
                    '-----------------------------------------------
                    ' Cash Change End
                    '-----------------------------------------------
                    SequenceNo += 1
                End If


                ' Unreturned change is negated too, with a count of 0 and the configured suffix
                ' added to its description.
                If Not (paymentRecord.UnreturnedChange = 0) Then
                    '-----------------------------------------------
                    ' Unreturned Change Start
                    '-----------------------------------------------
                    If Not (AddRowDB(RecordType:="F",
                                     RecordSubType:=recordSubType,
                                     SubTypeDescription:=recordSubType,
                                     TransactionId:=TransactionRecord.TransactionRecordNumber,
                                     RegisterId:=paymentRecord.TerminalNumber,
                                     CustomerId:=TransactionRecord.LoyaltyCode,
                                     PollDate:=paymentRecord.Time,
                                     PollAmount:=paymentRecord.UnreturnedChange * -1,
                                     PollCount:=0,
                                     PLUCode:=paymentRecord.Description & LiveLinkConfiguration.IntouchChangeDescriptionExtension,
                                     PLUCodeId:=paymentRecord.TypeCode,
                                     ClerkId:=TransactionRecord.EmpId,
                                     ClerkName:=TransactionRecord.EmpName,
                                     ApplyTax:=0,
                                     ItemTax:=0,
                                     SequenceNo:=SequenceNo,
                                     TransactionVersion:=TransactionVersion,
                                     Flag:=0)) Then

                        ' A failed unreturned change row ends the method with False.
                        Return False
                    End If
                    '-----------------------------------------------
                    ' Unreturned Change End
                    '-----------------------------------------------
                    SequenceNo += 1
                End If


                ' Cash back is written as a positive amount with count 1 and a " : CashBack"
                ' suffix on its description.
                If Not (paymentRecord.CashBack = 0) Then
                    '-----------------------------------------------
                    ' CashBack Start
                    '-----------------------------------------------
                    If Not (AddRowDB(RecordType:="F",
                                     RecordSubType:=recordSubType,
                                     SubTypeDescription:=recordSubType,
                                     TransactionId:=TransactionRecord.TransactionRecordNumber,
                                     RegisterId:=paymentRecord.TerminalNumber,
                                     CustomerId:=TransactionRecord.LoyaltyCode,
                                     PollDate:=paymentRecord.Time,
                                     PollAmount:=paymentRecord.CashBack,
                                     PollCount:=1,
                                     PLUCode:=paymentRecord.Description & " : " & "CashBack",
                                     PLUCodeId:=paymentRecord.TypeCode,
                                     ClerkId:=TransactionRecord.EmpId,
                                     ClerkName:=TransactionRecord.EmpName,
                                     ApplyTax:=0,
                                     ItemTax:=0,
                                     SequenceNo:=SequenceNo,
                                     TransactionVersion:=TransactionVersion,
                                     Flag:=0)) Then

                        ' A failed cash back row ends the method with False.
                        Return False
                    End If
                End If

            End If

        Next

        ' All payments were written or skipped as void.
        Return True
    End Function

    ''' <summary>
    ''' Writes the closing Rounding row. The counter is moved on first, so this row's number is one
    ''' past the last number used.
    ''' </summary>
    Private Function AddRounding(transactionRecord As Transaction, ByRef sequenceNo As Integer, ByRef transactionVersion As Integer, multiplier As Int16) As Boolean
        ' Add sequence
        sequenceNo += 1

        ' Example: Rounding 0.02 with multiplier 1 gives -0.02. Refunds always report 0, but the
        ' row is still written.
        Dim roundingAmount As Decimal = (transactionRecord.Rounding * -1) * multiplier
        ' Reporting rounding total against refunds causes an imbalance
        If (IsRefund(transactionRecord)) Then roundingAmount = 0D
        '-----------------------------------------------
        ' Rounding Start
        '-----------------------------------------------
        If Not (AddRowDB(RecordType:="F",
                         RecordSubType:=FinancialRecordType.Rounding,
                         SubTypeDescription:=FinancialRecordType.Rounding,
                         TransactionId:=transactionRecord.TransactionRecordNumber,
                         RegisterId:=transactionRecord.TerminalId,
                         CustomerId:=String.Empty,
                         PollDate:=transactionRecord.CloseTime,
                         PollAmount:=roundingAmount,
                         PollCount:=1 * multiplier,
                         PLUCode:=String.Empty,
                         PLUCodeId:=0,
                         ClerkId:=transactionRecord.EmpId,
                         ClerkName:=transactionRecord.EmpName,
                         ApplyTax:=0,
                         ItemTax:=0,
                         SequenceNo:=sequenceNo,
                         TransactionVersion:=transactionVersion,
                         Flag:=0)) Then
            ' A failed rounding row returns False, which makes the caller roll back.
            Return False
        End If
        '-----------------------------------------------
        ' Rounding End
        '-----------------------------------------------

        Return True
    End Function

    ''' <summary>
    ''' Writes one "M" row with the customer's full name when a house charge supplied one; the
    ''' sequence counter is not moved on.
    ''' </summary>
    Private Function AddCustomerInformation(TransactionRecord As Transaction, ByRef SequenceNo As Integer, TransactionVersion As Integer) As Boolean

        ' The With block reads every value from the transaction record.
        With TransactionRecord
            ' No name, no row; the method still returns True.
            If Not (String.IsNullOrEmpty(.CustomerFullName)) Then
                '-----------------------------------------------
                ' Customer Info Start
                '-----------------------------------------------
                If Not (AddRowDB(RecordType:="M",
                                 RecordSubType:=CustomerInfoRecordSubType.FullName.ToString,
                                 SubTypeDescription:=.CustomerFullName,
                                 TransactionId:=.TransactionRecordNumber,
                                 RegisterId:=.TerminalId,
                                 CustomerId:=.LoyaltyCode,
                                 PollDate:=.CloseTime,
                                 PollAmount:=Decimal.Zero,
                                 PollCount:=Decimal.Zero,
                                 PLUCode:=.CustomerFullName,
                                 PLUCodeId:=0,
                                 ClerkId:=.EmpId,
                                 ClerkName:=.EmpName,
                                 ApplyTax:=0,
                                 ItemTax:=0,
                                 SequenceNo:=SequenceNo,
                                 TransactionVersion:=TransactionVersion,
                                 Flag:=0)) Then

                    ' A failed customer row returns False.
                    Return False
                End If
                '-----------------------------------------------
                ' Customer Info End
                '-----------------------------------------------
            End If
        End With

        ' Also reached when there is no customer name.
        Return True
    End Function

    ''' <summary>
    ''' Writes one "S" row for each service time that was recorded, with the timestamp formatted as
    ''' "yyyy-MMM-dd HH:mm:ss" in PLUCode. All rows share the current sequence number, which is not
    ''' moved on.
    ''' </summary>
    Private Function AddServiceTimes(TransactionRecord As Transaction, ByRef SequenceNo As Integer, TransactionVersion As Integer) As Boolean

        ' Every time is taken from the transaction record.
        With TransactionRecord

            ' A DateTime.MinValue time means it was absent or "00:00:00" in the file, and no row
            ' is written.
            If (.TimeFirstItem <> DateTime.MinValue) Then
                '-----------------------------------------------
                ' First Item Start
                '-----------------------------------------------
                If Not (AddRowDB(RecordType:="S",
                                 RecordSubType:=ServiceRecordType.FirstItem,
                                 SubTypeDescription:=ServiceRecordType.FirstItem,
                                 TransactionId:=.TransactionRecordNumber,
                                 RegisterId:=.TerminalId,
                                 CustomerId:=.LoyaltyCode,
                                 PollDate:=.CloseTime,
                                 PollAmount:=Decimal.Zero,
                                 PollCount:=Decimal.Zero,
                                 PLUCode:=.TimeFirstItem.ToString("yyyy-MMM-dd HH:mm:ss"),
                                 PLUCodeId:=0,
                                 ClerkId:=.EmpId,
                                 ClerkName:=.EmpName,
                                 ApplyTax:=0,
                                 ItemTax:=0,
                                 SequenceNo:=SequenceNo,
                                 TransactionVersion:=TransactionVersion,
                                 Flag:=0)) Then

                    ' A failed service time row returns False, which makes the caller roll back.
                    Return False
                End If
                '-----------------------------------------------
                ' First Item End
                '-----------------------------------------------
            End If

            ' Last item time, when recorded.
            If (.TimeLastItem <> DateTime.MinValue) Then
                '-----------------------------------------------
                ' Last Item Start
                '-----------------------------------------------
                If Not (AddRowDB(RecordType:="S",
                                 RecordSubType:=ServiceRecordType.LastItem,
                                 SubTypeDescription:=ServiceRecordType.LastItem,
                                 TransactionId:=.TransactionRecordNumber,
                                 RegisterId:=.TerminalId,
                                 CustomerId:=.LoyaltyCode,
                                 PollDate:=.CloseTime,
                                 PollAmount:=Decimal.Zero,
                                 PollCount:=Decimal.Zero,
                                 PLUCode:=.TimeLastItem.ToString("yyyy-MMM-dd HH:mm:ss"),
                                 PLUCodeId:=0,
                                 ClerkId:=.EmpId,
                                 ClerkName:=.EmpName,
                                 ApplyTax:=0,
                                 ItemTax:=0,
                                 SequenceNo:=SequenceNo,
                                 TransactionVersion:=TransactionVersion,
                                 Flag:=0)) Then

                    Return False
                End If
                '-----------------------------------------------
                ' Last Item End
                '-----------------------------------------------
            End If

            ' The OrderTotal row carries the order open timestamp held in TimeOrderTotal.
            If (.TimeOrderTotal <> DateTime.MinValue) Then
                '-----------------------------------------------
                ' Order Total Start
                '-----------------------------------------------
                If Not (AddRowDB(RecordType:="S",
                                 RecordSubType:=ServiceRecordType.OrderTotal,
                                 SubTypeDescription:=ServiceRecordType.OrderTotal,
                                 TransactionId:=.TransactionRecordNumber,
                                 RegisterId:=.TerminalId,
                                 CustomerId:=.LoyaltyCode,
                                 PollDate:=.CloseTime,
                                 PollAmount:=Decimal.Zero,
                                 PollCount:=Decimal.Zero,
                                 PLUCode:=.TimeOrderTotal.ToString("yyyy-MMM-dd HH:mm:ss"),
                                 PLUCodeId:=0,
                                 ClerkId:=.EmpId,
                                 ClerkName:=.EmpName,
                                 ApplyTax:=0,
                                 ItemTax:=0,
                                 SequenceNo:=SequenceNo,
                                 TransactionVersion:=TransactionVersion,
                                 Flag:=0)) Then

                    Return False
                End If
                '-----------------------------------------------
                ' Order Total End
                '-----------------------------------------------
            End If

            ' CloseTime is a required header field, so this OrderTendered row is always written
            ' for parsed headers.
            If (.CloseTime <> DateTime.MinValue) Then
                '-----------------------------------------------
                ' Order Tendered Start
                '-----------------------------------------------
                If Not (AddRowDB(RecordType:="S",
                                 RecordSubType:=ServiceRecordType.OrderTendered,
                                 SubTypeDescription:=ServiceRecordType.OrderTendered,
                                 TransactionId:=.TransactionRecordNumber,
                                 RegisterId:=.TerminalId,
                                 CustomerId:=.LoyaltyCode,
                                 PollDate:=.CloseTime,
                                 PollAmount:=Decimal.Zero,
                                 PollCount:=Decimal.Zero,
                                 PLUCode:=.CloseTime.ToString("yyyy-MMM-dd HH:mm:ss"),
                                 PLUCodeId:=0,
                                 ClerkId:=.EmpId,
                                 ClerkName:=.EmpName,
                                 ApplyTax:=0,
                                 ItemTax:=0,
                                 SequenceNo:=SequenceNo,
                                 TransactionVersion:=TransactionVersion,
                                 Flag:=0)) Then

                    Return False
                End If
                '-----------------------------------------------
                ' Order Tendered End
                '-----------------------------------------------
            End If

            ' Prep video bump time, when recorded.
            If (.TimePrepVideoBump <> DateTime.MinValue) Then
                '-----------------------------------------------
                ' Prep Video Bump Start
                '-----------------------------------------------
                If Not (AddRowDB(RecordType:="S",
                                 RecordSubType:=ServiceRecordType.PrepVideoBump,
                                 SubTypeDescription:=ServiceRecordType.PrepVideoBump,
                                 TransactionId:=.TransactionRecordNumber,
                                 RegisterId:=.TerminalId,
                                 CustomerId:=.LoyaltyCode,
                                 PollDate:=.CloseTime,
                                 PollAmount:=Decimal.Zero,
                                 PollCount:=Decimal.Zero,
                                 PLUCode:=.TimePrepVideoBump.ToString("yyyy-MMM-dd HH:mm:ss"),
                                 PLUCodeId:=0,
                                 ClerkId:=.EmpId,
                                 ClerkName:=.EmpName,
                                 ApplyTax:=0,
                                 ItemTax:=0,
                                 SequenceNo:=SequenceNo,
                                 TransactionVersion:=TransactionVersion,
                                 Flag:=0)) Then

                    Return False
                End If
                '-----------------------------------------------
                ' Prep Video Bump End
                '-----------------------------------------------
            End If

            ' Order served time, when recorded.
            If (.TimeOrderServed <> DateTime.MinValue) Then
                '-----------------------------------------------
                ' Order Served Start
                '-----------------------------------------------
                If Not (AddRowDB(RecordType:="S",
                                 RecordSubType:=ServiceRecordType.OrderServed,
                                 SubTypeDescription:=ServiceRecordType.OrderServed,
                                 TransactionId:=.TransactionRecordNumber,
                                 RegisterId:=.TerminalId,
                                 CustomerId:=.LoyaltyCode,
                                 PollDate:=.CloseTime,
                                 PollAmount:=Decimal.Zero,
                                 PollCount:=Decimal.Zero,
                                 PLUCode:=.TimeOrderServed.ToString("yyyy-MMM-dd HH:mm:ss"),
                                 PLUCodeId:=0,
                                 ClerkId:=.EmpId,
                                 ClerkName:=.EmpName,
                                 ApplyTax:=0,
                                 ItemTax:=0,
                                 SequenceNo:=SequenceNo,
                                 TransactionVersion:=TransactionVersion,
                                 Flag:=0)) Then

                    Return False
                End If
                '-----------------------------------------------
                ' Order Served End
                '-----------------------------------------------
            End If

        End With

        ' Every recorded time was written.
        Return True
    End Function

#End Region ' End Transaction Methods 

#Region " Bleed Methods "

    ''' <summary>
    ''' Loop through parsed payments and import "bleed" transactions based on payments with PaymentTypeCode in (PaymentType.PaidOut, PaymentType.PaidIn,
    ''' PaymentType.DrawerSkim) into MX
    ''' </summary>
    ''' <returns></returns>
    Private Function AddBleeds() As Boolean

        ' Stays True when single bleeds fail their insert; only an exception makes it False.
        Dim success As Boolean = True

        'Exporting payments into a header transaction
        Try

            ' Only unglued drawer skim, paid out and paid in payments are in this list.
            For Each paymentRecord As Payment In Payments

                ' Guards against Nothing entries in the list.
                If paymentRecord Is Nothing Then Continue For

                Dim recordSubType As String

                ' Picks the subtype of the bleed's financial row; any other payment type is
                ' skipped.
                Select Case paymentRecord.TypeCode
                    Case PaymentType.PaidOut
                        ' Types are static at this point, so no need to calculate them
                        recordSubType = FinancialRecordType.PaidOut
                    Case PaymentType.PaidIn
                        recordSubType = FinancialRecordType.PaidIn
                    Case PaymentType.DrawerSkim
                        recordSubType = FinancialRecordType.DrawerSkim
                    Case Else
                        ' Can't add payments at the top level (good for covers etc)
                        Continue For
                End Select

                ' Set by CheckNewTransaction when a stored header with this id has an earlier
                ' PollDate.
                Dim transactionChanged As Boolean = False

                ' Check if the transaction record already exists in MX, then add it - 
                ' sometimes a record is resent with an older timestamp, 
                ' so make sure we check the timestamps of previous transactions
                ' Use Payment.StoreUniquePaymentID instead of PaymentRecordNumber as PaymentRecordNumber is unique per BusinessDate not Transaction
                If (CheckNewTransaction(paymentRecord.UniquePaymentId, paymentRecord.BusinessDate, paymentRecord.Time, transactionChanged)) Then

                    ' A changed bleed is only logged, and none of its rows are written.
                    If transactionChanged Then

                        ' Do not void a transaction that has already been modified
                        ' should never happen as the txn id should be updated
                        LogEvent(EventLogEntryType.Warning, "Warning: [AddBleeds] - Payment record [{0}] of type [{1}] has changed. Not voiding, using original details.", paymentRecord.PaymentRecordNumber, recordSubType)

                    Else

                        ' This is the initial add
                        DBOpen()

                        ' Each bleed has its own database transaction, so a failed one rolls back
                        ' only its own rows.
                        Dim commitData As Boolean = True

                        ' AddBleed writes a header row and a financial row under UniquePaymentId.
                        If Not (AddBleed(paymentRecord, recordSubType)) Then

                            commitData = False

                        End If

                        ' Commits or rolls back this bleed and closes the connection before the
                        ' next duplicate check opens it.
                        DBClose(commitData)
                    End If

                Else
                    ' Stored bleeds go on the skip list by their unique id.
                    TransactionSkipList.Add(paymentRecord.UniquePaymentId)
                End If

            Next

        Catch ex As System.Exception

            ' An exception stops the remaining bleeds of this batch.
            success = False

            LogEvent(EventLogEntryType.Error, "Exception: [AddBleeds] - {0}", ex.ToString())

        End Try

        Return success

    End Function

    ''' <summary>
    ''' Use previous sales records to find the employee name that made the order session/job
    ''' </summary>
    ''' <param name="paymentRecord">payment to look up CashierID for</param>
    ''' <returns>Employee name or String.Empty</returns>
    ''' <remarks></remarks>
    Private Function LookupCashierName(paymentRecord As Payment) As String
        ' Looks up by the payment's cashier, with its time and unique id for logging.
        Return LookupCashierName(paymentRecord.CashierId, paymentRecord.Time, paymentRecord.UniquePaymentId)
    End Function

    ''' <summary>
    ''' Use previous sales records to find the employee name that made the order session/job
    ''' </summary>
    ''' <param name="drawerPullRecord">Drawer pull to look up CashierID for</param>
    ''' <returns>Employee name or String.Empty</returns>
    ''' <remarks></remarks>
    Private Function LookupCashierName(drawerPullRecord As DrawerPull) As String

        ' Emp and Store pulls carry an employee id in PullFor; Reg pulls carry a terminal, so no
        ' name is looked up.
        With drawerPullRecord

            ' Any other pull type gets an empty name.
            Select Case .PullType

                ' The Emp pull looks up the employee in PullFor.
                Case DrawerPullType.Emp

                    ' Pull for an Employee is when the employee enters the Sales Center,
                    ' or the kiosk
                    Return LookupCashierName(.PullFor, .PullDateTime, .UniquePullId)

                ' The Store pull also looks up the employee in PullFor.
                Case DrawerPullType.Store

                    ' Regular drawer pull for the store. When the drawer count is completed
                    ' This gets data about the emp that actually scanned the drawer count
                    Return LookupCashierName(.PullFor, .PullDateTime, .UniquePullId)

            End Select

        End With

        ' Reg pulls get an empty name.
        Return String.Empty

    End Function

    ''' <summary>
    ''' Use previous sales records to find the employee name that made the order session/job
    ''' </summary>
    ''' <param name="clerkId">CashierID to look up</param>
    ''' <returns>Employee name or String.Empty</returns>
    ''' <remarks></remarks>
    Private Function LookupCashierName(clerkId As Integer, transactionTime As DateTime, transactionId As Long) As String

        ' Names come first from the Shared cache, filled by headers and earlier lookups; the cache
        ' lives for the whole process.
        If _clerkIdNames.ContainsKey(clerkId) Then

            Return _clerkIdNames(clerkId)

        End If

        ' Builds a query for the newest stored header of this clerk with a non-empty name.
        Dim sql As New Text.StringBuilder

        ' The Cashier for the Payment is the employee that made / was logged into the Order session/job
        ' It's also possible, moments before a new order (PollDate), the employee was logged into a job
        ' And that it wasn't finished before the new order, and was not finished
        sql.Append("SELECT TOP 1 ClerkName FROM [tbSalesMain] WITH (NOLOCK) ")
        ' Any header later than one day before the event qualifies; there is no upper bound, so a
        ' newer header counts too.
        sql.Append("WHERE CONVERT(DATETIME, PollDate) > DATEADD(day, -1, @PollDate) ")
        sql.Append("AND RecordType = 'H' ")
        sql.Append("AND ClerkId = @ClerkId ")
        sql.Append("AND ISNULL(ClerkName, '') <> '' ")
        ' The highest SalesMainId is taken as the newest header.
        sql.Append("ORDER BY SalesMainId DESC ")

        ' A failed query returns an empty name instead of throwing.
        Try

            ' The command joins DBTransaction, so this overload must run between DBOpen and
            ' DBClose.
            Using cmd As New SqlClient.SqlCommand(sql.ToString(), DBConnection, DBTransaction)

                ' The time is sent as invariant-culture text, and the query converts the stored
                ' PollDate for the comparison.
                cmd.Parameters.AddWithValue("@PollDate", transactionTime.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture))
                cmd.Parameters.AddWithValue("@ClerkID", clerkId)

                ' A missing row or a NULL result becomes the empty string.
                Dim clerkName As String = MxDataUtility.StringValue(cmd.ExecuteScalar(), String.Empty)

                ' Empty results are not cached, so the next call for this clerk queries again.
                If Not (String.IsNullOrEmpty(clerkName)) Then
                    _clerkIdNames(clerkId) = clerkName
                End If

                ' The name found, or an empty string.
                Return clerkName

            End Using

        Catch ex As Exception

            ' Logs the id of the record being looked up and returns an empty name.
            LogEvent("Exception: [LookupCashierName] - Failed for transactionId=" & transactionId & " - " & ex.Message, EventLogEntryType.Error)

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Add bleeds to the data - (Handles Pay in, Pay out, Drawer skim)
    ''' </summary>
    ''' <param name="Payment"></param>
    ''' <returns></returns>
    Private Function AddBleed(Payment As Payment, RecordSubType As String) As Boolean

        ' Becomes False when the financial row fails or an exception is thrown.
        Dim success As Boolean = True

        Try

            ' Bleeds are always written as version 0; changed bleeds are filtered out earlier, in
            ' AddBleeds.
            Dim transactionVersion As Integer = 0

            ' Runs inside the database transaction opened by AddBleeds.
            Dim clerkName As String = LookupCashierName(Payment)

            ' Create an empty parent record
            If Not (AddRowDB(RecordType:="H",
                             RecordSubType:=String.Empty,
                             SubTypeDescription:=String.Empty,
                             TransactionId:=Payment.UniquePaymentId,
                             RegisterId:=Payment.TerminalNumber,
                             CustomerId:=Nothing,
                             PollDate:=Payment.Time,
                             PollAmount:=Payment.GrandTotal, ' Original
                             PollCount:=Decimal.Zero,
                             PLUCode:=Payment.BusinessDate,
                             PLUCodeId:=0,
                             ClerkId:=Payment.CashierId,
                             ClerkName:=clerkName,
                             ApplyTax:=0,
                             ItemTax:=0,
                             SequenceNo:=0,
                             TransactionVersion:=transactionVersion,
                             Flag:=0)) Then

                ' Without the header row, the financial row is not written and the caller rolls
                ' back.
                Return False

            End If


            ' Create the Bleed description record with a financial rec
            If Not (AddRowDB(RecordType:="F",
                             RecordSubType:=RecordSubType,
                             SubTypeDescription:=RecordSubType,
                             TransactionId:=Payment.UniquePaymentId,
                             RegisterId:=Payment.TerminalNumber,
                             CustomerId:=Nothing,
                             PollDate:=Payment.Time,
                             PollAmount:=Payment.GrandTotal, ' Original 
                             PollCount:=Decimal.Zero,
                             PLUCode:=Payment.BusinessDate,
                             PLUCodeId:=0,
                             ClerkId:=Payment.CashierId,
                             ClerkName:=clerkName,
                             ApplyTax:=0,
                             ItemTax:=0,
                             SequenceNo:=0,
                             TransactionVersion:=transactionVersion,
                             Flag:=0)) Then

                ' Only this failure reaches the end with success False; the header is rolled back
                ' by the caller.
                success = False

            End If

        Catch ex As System.Exception

            success = False

            ' Exceptions are logged, and the caller rolls back.
            LogEvent(EventLogEntryType.Error, "Exception: [AddBleed] - {0}", ex.ToString())

        End Try

        Return success

    End Function

#End Region ' End Bleed Methods

#Region " Drawer Pull Methods "

    ''' <summary>
    ''' Import drawer pulls into MX
    ''' </summary>
    ''' <returns></returns>
    Private Function AddDrawerPulls() As Boolean

        ' Becomes False if any pull fails, but the loop goes on with the rest.
        Dim success As Boolean = True

        Try

            Dim drawerPullRecord As DrawerPull

            ' Each kept pull becomes a header row and a control row under UniquePullId, inside its
            ' own database transaction.
            For Each drawerPullRecord In DrawerPulls.Values

                ' Guards against Nothing entries.
                If (drawerPullRecord Is Nothing) Then
                    Continue For
                End If

                ' Holds the subtype and the clerk and terminal chosen for each pull type.
                Dim recordSubType As String = String.Empty
                Dim clerkId As Integer = 0
                Dim terminalId As Integer = 0

                ' clerk name can be blank for some types
                Select Case drawerPullRecord.PullType

                    ' An employee close credits the employee in PullFor on the pull's own
                    ' terminal.
                    Case DrawerPullType.Emp
                        ' Cashier drawer close
                        clerkId = drawerPullRecord.PullFor
                        terminalId = drawerPullRecord.TerminalID
                        recordSubType = ControlRecordType.CashierClose
                    ' A register close has no clerk; PullFor holds the register number.
                    Case DrawerPullType.Reg
                        clerkId = 0
                        terminalId = drawerPullRecord.PullFor
                        recordSubType = ControlRecordType.RegisterClose
                    ' A store close credits the employee in PullFor on the pull's terminal.
                    Case DrawerPullType.Store
                        clerkId = drawerPullRecord.PullFor
                        terminalId = drawerPullRecord.TerminalID
                        recordSubType = ControlRecordType.StoreClose
                    ' No other pull type is written.
                    Case Else
                        Continue For
                End Select


                ' Get the drawer pull name - we need to open the db to do a select statement
                Dim cashierName As String

                ' Cleared by any failed insert, which rolls back both rows of this pull.
                Dim commit As Boolean = True
                ' Opened before the name lookup because LookupCashierName runs its query inside
                ' DBTransaction.
                DBOpen()

                ' Reg pulls get an empty name without a query.
                cashierName = LookupCashierName(drawerPullRecord)

                ' The header row carries TotalSales and BusinessDate; the control row below
                ' repeats them with the close subtype.
                If Not (AddRowDB(RecordType:="H",
                                 RecordSubType:=String.Empty,
                                 SubTypeDescription:=String.Empty,
                                 TransactionId:=drawerPullRecord.UniquePullId,
                                 RegisterId:=terminalId,
                                 CustomerId:=Nothing,
                                 PollDate:=drawerPullRecord.PullDateTime,
                                 PollAmount:=drawerPullRecord.TotalSales,
                                 PollCount:=Decimal.Zero,
                                 PLUCode:=drawerPullRecord.BusinessDate,
                                 PLUCodeId:=0,
                                 ClerkId:=clerkId,
                                 ClerkName:=cashierName,
                                 ApplyTax:=0,
                                 ItemTax:=0,
                                 SequenceNo:=0,
                                 TransactionVersion:=0,
                                 Flag:=0)) Then

                    ' Rollback
                    commit = False
                    success = False

                Else

                    ' Insert control record
                    If Not (AddRowDB(RecordType:="C",
                                     RecordSubType:=recordSubType,
                                     SubTypeDescription:=recordSubType,
                                     TransactionId:=drawerPullRecord.UniquePullId,
                                     RegisterId:=terminalId,
                                     CustomerId:=Nothing,
                                     PollDate:=drawerPullRecord.PullDateTime,
                                     PollAmount:=drawerPullRecord.TotalSales,
                                     PollCount:=Decimal.Zero,
                                     PLUCode:=drawerPullRecord.BusinessDate,
                                     PLUCodeId:=0,
                                     ClerkId:=clerkId,
                                     ClerkName:=cashierName,
                                     ApplyTax:=0,
                                     ItemTax:=0,
                                     SequenceNo:=0,
                                     TransactionVersion:=0,
                                     Flag:=0)) Then

                        ' Rollback
                        commit = False
                        success = False

                    End If
                End If

                ' Commits or rolls back this pull and closes the connection.
                DBClose(commit)

            Next


        Catch ex As System.Exception

            success = False

            LogEvent(EventLogEntryType.Error, "Exception: [AddDrawerPulls] - {0}", ex.ToString())

        End Try

        Return success

    End Function

    ''' <summary>
    ''' Builds a 19-digit id: the type prefix, then yyMMddHHmmss, then the last five digits of the
    ''' record number. Example: Payment prefix 20 and record 42 end in "00042". Record 123456 keeps
    ''' "23456", so numbers five digits apart at the same second give the same id.
    ''' </summary>
    Private Shared Function CreateUniqueId(transactionDate As DateTime, recordNumber As Integer, idType As UniqueIdType) As Long

        ' The result is a Long, not a string.
        Dim uniqueRecordId As Long = 0

        Try

            Dim fiveDigitId As String

            ' Pads to at least five characters; a negative number keeps its minus sign, for
            ' example -5 becomes "000-5".
            fiveDigitId = recordNumber.ToString.PadLeft(5, "0"c)

            ' Keeps only the last five characters when the number is longer.
            fiveDigitId = fiveDigitId.Substring(fiveDigitId.Length - 5, 5)

            ' A minus sign in the five characters makes the Long conversion throw, which leads to
            ' the fallback below.
            uniqueRecordId = CType(String.Format("{0}{1:yyMMddHHmmss}{2}", CShort(idType), transactionDate, fiveDigitId), Long)

        Catch ex As Exception

            LogEvent(EventLogEntryType.Error, "Exception occurred creating unique ID for transaction date:[{0:yyyy-MMM-dd HH:mm:ss}] record number:[{1}]. Using record number by default. {2}", transactionDate, recordNumber, ex)

            ' The fallback returns the bare record number, which lacks the prefix and the time.
            uniqueRecordId = recordNumber

        End Try

        Return uniqueRecordId

    End Function

#End Region ' End Drawer Pull Methods

#Region " Field Parsing Methods "

    ''' <summary>
    ''' Every GetValue overload returns False and the default only when the line has too few
    ''' columns. A present value is parsed and throws when malformed, for example an empty numeric
    ''' column.
    ''' </summary>
    Private Shared Function GetValue(data As String(), index As Integer, ByRef value As Short, Optional defaultValue As Short = 0) As Boolean

        If data.Length >= index + 1 Then
            value = Short.Parse(data(index), Globals.NumberCulture)
        Else
            value = defaultValue
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Integer columns are parsed with Globals.NumberCulture.
    ''' </summary>
    Private Shared Function GetValue(data As String(), index As Integer, ByRef value As Integer, Optional defaultValue As Integer = 0) As Boolean

        If data.Length >= index + 1 Then
            value = Integer.Parse(data(index), Globals.NumberCulture)
        Else
            value = defaultValue
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Long is used for record and item numbers.
    ''' </summary>
    Private Shared Function GetValue(data As String(), index As Integer, ByRef value As Long, Optional defaultValue As Long = 0) As Boolean

        If data.Length >= index + 1 Then
            value = Long.Parse(data(index), Globals.NumberCulture)
        Else
            value = defaultValue
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Decimal amounts are parsed with Globals.NumberCulture, so the decimal separator follows that
    ''' setting.
    ''' </summary>
    Private Shared Function GetValue(data As String(), index As Integer, ByRef value As Decimal, Optional defaultValue As Decimal = 0D) As Boolean

        If data.Length >= index + 1 Then
            value = Decimal.Parse(data(index), Globals.NumberCulture)
        Else
            value = defaultValue
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Text columns are copied as they are, including empty strings; only a missing column gives
    ''' the default.
    ''' </summary>
    Private Shared Function GetValue(data As String(), index As Integer, ByRef value As String, Optional defaultValue As String = "") As Boolean

        If data.Length >= index + 1 Then
            value = data(index)
        Else
            value = defaultValue
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' A missing column leaves value as it was, because this overload has no default. A present
    ''' value must match "HH:mm:ss MM/dd/yyyy" exactly.
    ''' </summary>
    Private Shared Function GetValue(data As String(), index As Integer, ByRef value As DateTime) As Boolean

        If data.Length >= index + 1 Then
            value = DateTime.ParseExact(data(index), "HH:mm:ss MM/dd/yyyy", Nothing)
        Else
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Read a time of day on the day the order was opened (or the day after for orders passing midnight)
    ''' </summary>
    Private Shared Function GetTimeValue(data As String(), index As Integer, ByRef value As DateTime, openTime As DateTime, nullTimeValue As String, Optional defaultValue As DateTime = Nothing) As Boolean

        ' Turns a bare time of day into a full DateTime on the order's open date, returning False
        ' and the default for missing, empty, null-time or unparseable values.
        If data.Length >= index + 1 Then

            ' Holds the time-of-day text of the requested column.
            Dim timeValue As String = data(index)

            ' An empty field or the null-time text counts as "not recorded".
            If String.IsNullOrEmpty(timeValue) OrElse timeValue = nullTimeValue Then
                value = defaultValue
                Return False
            End If

            ' The open date is appended so the bare time parses as a full timestamp; unlike
            ' GetValue, a bad value returns False instead of throwing.
            If Not DateTime.TryParseExact(data(index) & " " & openTime.ToString("MM/dd/yyyy"), "HH:mm:ss MM/dd/yyyy", Nothing, Globalization.DateTimeStyles.None, value) Then
                value = defaultValue
                Return False
            End If

            ' Times after midnight belong to the next day
            If value < openTime AndAlso DateDiff(DateInterval.Hour, openTime, value.AddDays(1)) < 12 Then
                ' Example: opened 23:50 and first item at 00:20 with the same date stamp. The time
                ' is earlier than the open, and plus one day it is 30 minutes after the open,
                ' under 12 hours, so it moves to the next day.
                value = value.AddDays(1)
            End If

        Else
            value = defaultValue
            Return False
        End If

        Return True

    End Function

#End Region ' End Field Parsing Methods

#Region " Attendance Methods "

#Region " Local Constants "

    ''' <summary>
    ''' Indexes into the InTouch attendance data file
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum AttendanceIndex
        BusinessDate = 0                '// InTouch Date from Which Order Starts
        UnitNumber = 1                  '// 1 if SC, 2 if NS
        EmployeeAccessID = 2            '// 4-digit ID; Empoyee can type this in to punch
        EmployeeNickname = 3            '// This is used on the InTouch Label
        EmployeeNumber = 4              '// 9-digit Employee number (Primary Diff)
        EmployeeFirstName = 5           '// First Name
        EmployeeLastName = 6            '// Last Name
        EmployeeSocialSecurityNumber = 7 '// Employee's SSN
        PunchType = 8                   '// 1 if Punch In, 2 if Punch Out
        JobCode = 9                     '// This is the Job Code used
        PunchTimestamp = 10             '// Formated as 18:23:16 (military time)
        PunchRecordStatus = 11          '// 1=Valid, 2=Replaced, 3=ManagerEdited
        BreakFlag = 12                  '// 1=Unpaid Break, 2=Paid Break
        PunchSource = 13                '// How did the employee acquire job code? (could be REX or another source)
        ModifiedUserID = 14             '// If it was manager edited, what is the manager's number?
        ModifiedReason = 15             '// If it was manager edited, why?
        ModifiedTimestamp = 16          '// If it was manager edited, when?
        TipsDeclared = 17               '// Tips entered by employee in tip pooling
        SalesGenerated = 18             '// Amount of sales employee rang
        EmployeePayrollCode = 19        '// Alternate Payroll Code
        EditDescription = 20            '// used with field 15
        CalenderDate = 21               '// Calendar Date in US Date format
        ''' <summary>
        ''' The Attendance constructor requires exactly this column count.
        ''' </summary>
        Length = 22                     '// Number of columns
    End Enum

    ''' <summary>
    ''' Converted from the break flag text by CType; values other than 0 to 2 still convert but
    ''' match no member.
    ''' </summary>
    Private Enum BreakType
        RegularPunch = 0
        UnPaidBreak = 1
        PaidBreak = 2
    End Enum

    ''' <summary>
    ''' Written as the Flag column of item rows, and drives parent linking in AddSale and AddItemDB.
    ''' </summary>
    <Serializable()> _
    Public Enum ComboItemType
        NotComboItem = 0
        Combo = 1
        ComboItem = 2
    End Enum

    ''' <summary>
    ''' Indexes into the InTouch drawer pull data file
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum DrawerPullIndex
        BusinessDate = 0
        UnitNumber = 1
        PullRecordNumber = 2
        PullDateTime = 3
        ReferenceNumber = 4
        PullType = 5
        PullFor = 6
        TerminalID = 7
        DrawerNumber = 8
        BeginningCash = 9
        DrawerSkims = 10
        IdealCash = 11
        TaxLiability = 12
        UnreturnedChange = 13
        ExternalCharges = 14
        VoucherCharges = 15
        LCUAdjust = 16
        CreditCardPayments = 17
        Receivables = 18
        GiftCertificateReturns = 19
        ChargeTips = 20
        GiftCertificateChange = 21
        TotalTax = 22
        VoucherChange = 23
        CashPayments = 24
        CashBack = 25
        TotalSales = 26
        ChargeTipsPaid = 27
        ''' <summary>
        ''' The DrawerPull constructor requires exactly this column count.
        ''' </summary>
        Length = 28
    End Enum

    ''' <summary>
    ''' Enum.Parse in DrawerPull accepts these names or numbers, ignoring case.
    ''' </summary>
    Private Enum DrawerPullType
        Emp = 0
        Reg = 1
        Store = 2
    End Enum


    ''' <summary>
    ''' Header record total column numbers (44-45)
    ''' Added 6.0
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum HeaderIndex
        BusinessDate = 0
        UnitNumber = 1
        OrderNumber = 2
        OrderStatus = 3
        OrderStatusDesc = 4
        OrderOpenTimestamp = 5
        OrderCloseTimestamp = 6
        TerminalID = 7
        OrderCreatorID = 8
        OrderProfitCenter = 9
        ProfitCenterName = 10
        OrderSubTotal = 11
        OrderDiscount = 12
        OrderTax1 = 13
        OrderTax2 = 14
        OrderTax3 = 15
        OrderSurCharge = 16
        OrderTotal = 17
        OrderBalance = 18
        OrderDiscountNumberRRN = 19
        DiscountDescription = 20
        OrderVoidReasonRRN = 21
        VoidDescription = 22
        OrderFrequentDinerNumber = 23
        OrderVoidUserID = 24
        TaxExempt = 25
        TableNumber = 26
        NumberofGuests = 27
        DeliveringDriverID = 28
        PromisedTime = 29
        TransactionRecordNumber = 30
        CheckType = 31
        CheckTypeDesc = 32
        OrderReOpenUserID = 33
        TimeFirstItem = 34
        TimeOrderServed = 35
        TimeNotUsed = 36
        TimeLastItem = 37
        TimePrepVideoBump = 38
        EmpName = 39
        LoyaltyCode = 40
        loyaltyStatus = 41
        DepleteInventory = 42
        OverrideTerminalID = 43
        ''' <summary>
        ''' Header lines are not checked against this count; Rounding is read from the column after
        ''' it when present.
        ''' </summary>
        Length = 44
        Rounding = 45
    End Enum

    ''' <summary>
    ''' Indexes into the InTouch item data file
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum ItemIndex
        BusinessDate = 0
        UnitNumber = 1
        ItemCode = 2
        ItemASCIIcode = 3
        ItemDescription = 4
        ItemQuantity = 5
        ItemPrice = 6
        ItemDiscountNumberRRN = 7
        DiscountName = 8
        ItemDiscountAmount = 9
        ItemVoidUserID = 10
        ItemVoidReasonRRN = 11
        VoidReasonDesc = 12
        ItemTaxRateCategory = 13
        ItemTax1 = 14
        ItemTax2 = 15
        ItemTax3 = 16
        ItemTaxOption = 17
        TransactionRecordNumber = 18
        TransactionItemNumber = 19
        ItemCategoryNumber = 20
        ItemCategoryDesc = 21
        ItemTypeNumber = 22
        ItemTypeDescription = 23
        ComboNumber = 24
        ComboDescription = 25
        SeatNumberComboGroup = 26
        ExtendedPrice = 27
        VoidDepleteInventory = 28
        DiscountVehicle = 29
        OriginalQuantity = 30
        ''' <summary>
        ''' The Item constructor does not check this count; columns missing from shorter lines get
        ''' defaults.
        ''' </summary>
        Length = 31
    End Enum

    ''' <summary>
    ''' Indexes into the InTouch item modifier data file
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum ModifierIndex
        BusinessDate = 0
        UnitNumber = 1
        ModifierASCIICode = 2
        ModifierDescriptionExtended = 3
        ModifierCodeExtended = 4
        TransactionItemNumber = 5
        Quantity = 6
        BaseModifierNumber = 7
        BaseModifierDescription = 8
        ItemCategoryNumber = 9
        ItemCategoryDesc = 10
        ItemTypeNumber = 11
        ItemTypeDesc = 12
        ''' <summary>
        ''' The Modifier constructor requires exactly this column count.
        ''' </summary>
        Length = 13
    End Enum

    ''' <summary>
    ''' ToString on these members gives "S" or "E", written as the RecordSubType of punch rows.
    ''' </summary>
    Private Enum MxPunchType
        S = CType(PunchType.PunchIn, Integer)
        E = CType(PunchType.PunchOut, Integer)
    End Enum

    ''' <summary>
    ''' Indexes into the InTouch paid glue data file
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum PayGlueIndex
        BusinessDate = 0
        UnitNumber = 1
        TransactionRecordNumber = 2
        PaymentRecordNumber = 3
        PayGlueRecordNumber = 4
        ''' <summary>
        ''' The PayGlue constructor requires exactly this column count.
        ''' </summary>
        Length = 5
    End Enum

    ''' <summary>
    ''' Indexes into the InTouch payment data file
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum PaymentIndex
        BusinessDate = 0
        UnitNumber = 1
        PaymentPaytypecode = 2
        PaymentRecordStatus = 3
        CashierID = 4
        PaymentTimestamp = 5
        PaymentSubTotal = 6
        Tipsamount = 7
        GrandTotal = 8
        TenderedAmount = 9
        CashedOutFlag = 10
        DrawerPullNumber = 11
        CreditCardType = 12
        ExpirationDate = 13
        CCNumber = 14
        ExternalChargeAccountNum = 15
        ExternalChargeAccountInfo = 16
        TaxLiability = 17
        UnreturnedChange = 18
        CashChange = 19
        GiftCertificateChange = 20
        PaymentRecordNumber = 21
        PaymentTypeDescription = 22
        TerminalNumber = 23
        Settled = 24 ' ON= Withdrawl; OFF= Canceled
        BatchNumber = 25
        CashBack = 26
        ''' <summary>
        ''' The Payment constructor does not check this count; columns missing from shorter lines
        ''' get defaults.
        ''' </summary>
        Length = 27
    End Enum

    ''' <summary>
    ''' Status text "5" converts to Voided, and AddPayments skips such payments.
    ''' </summary>
    Private Enum PaymentStatus
        Valid = 1
        Voided = 5
    End Enum

    ''' <summary>
    ''' TypeCode values compared in ProcessPayments, AddPayments and AddBleeds.
    ''' </summary>
    Private Enum PaymentType
        Cash = 1
        CreditCard = 2
        PaidOut = 3
        GiftCertificate = 4
        HouseCharge = 5
        PaidIn = 6
        BeginningTillAmount = 8
        DrawerSkim = 10
        TipPaidOut = 17
        DebitCard = 19
        NoSale = 20
    End Enum

    ''' <summary>
    ''' ProfitCenter - Added 5.7.3
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum ProfitCentre
        TakeOut = 0
        DineIn = 3
    End Enum

    ''' <summary>
    ''' Numeric record status text converts by position: 1 Valid, 2 Replaced, 3 ManagerEdited.
    ''' </summary>
    Private Enum PunchStatus
        NotSet
        ValidRecord
        ReplacedRecord
        ManagerEdited
    End Enum

    ''' <summary>
    ''' 1 and 2 from the file become PunchIn and PunchOut; anything else makes AddAttendance log a
    ''' warning and write nothing.
    ''' </summary>
    Private Enum PunchType
        NotSet
        PunchIn
        PunchOut
    End Enum

    ''' <summary>
    ''' Compared with IntouchRefundMethod. The multiplier in AddTransaction tests the number 1,
    ''' which is RefundItem.
    ''' </summary>
    Private Enum RefundMethod
        NotSet
        RefundItem
    End Enum

    ''' <summary>
    ''' Supported service types sent by Intouch stored in tbSalesmain.ServiceId column
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum ServiceType
        ''' <summary>
        ''' The member names on the left of each configured mapping entry must match these, ignoring
        ''' case.
        ''' </summary>
        TakeOut = 0
        PickUp = 1
        Delivery = 2
        EatIn = 3
        DriveThru = 4
    End Enum

    ''' <summary>
    ''' The values become the first two digits of ids from CreateUniqueId.
    ''' </summary>
    Private Enum UniqueIdType As Short
        DrawerPull = 10
        Payment = 20
    End Enum

#End Region ' End Local Constants

    ''' <summary>
    ''' Add the attendance records read from the time files
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddAllAttendance() As Boolean

        ' Becomes False if any punch fails, but every punch is still tried.
        Dim success As Boolean = True
        Try
            ' Each punch has its own database transaction, so CheckNewAttendance and AddRowDB run
            ' inside it.
            For Each attendanceRecord As Attendance In AttendanceList

                ' The result of DBOpen is not checked; a failure shows up as an exception in the
                ' commands that follow.
                DBOpen()
                ' If this succeeds then we commit
                Dim commit As Boolean
                ' A punch that already exists returns True without writing, so it is committed as
                ' a no-op.
                If AddAttendance(attendanceRecord) Then
                    commit = True
                Else
                    success = False
                    commit = False
                End If

                ' Close the database - this commits
                DBClose(commit)

                ' DoEvents lets pending Windows Forms messages run between punches.
                Application.DoEvents()
            Next
        Catch ex As System.Exception
            LogEvent("Exception: [AddAttendance] - " & ex.Message, EventLogEntryType.Error)
            success = False
        End Try
        Return success
    End Function


    ''' <summary>
    ''' Writes one "T" row per new punch, with subtype "S" for punch in or "E" for punch out. The
    ''' duplicate check matches time, name, id and subtype.
    ''' </summary>
    Private Function AddAttendance(AttendanceRecord As Attendance) As Boolean
        Dim success As Boolean = True
        Try
            ' Stays empty only when Type is neither punch in nor punch out, and then the method
            ' exits before any query.
            Dim recordSubType As String = String.Empty
            ' Maps PunchIn to "S" and PunchOut to "E".
            Select Case AttendanceRecord.Type
                Case PunchType.PunchIn
                    recordSubType = MxPunchType.S.ToString
                Case PunchType.PunchOut
                    recordSubType = MxPunchType.E.ToString
                Case Else
                    ' NotSet and unknown values are logged and reported as failures.
                    LogEvent(EventLogEntryType.Warning, "Failed to convert attendance to type:[{0}] to a start or end of shift", AttendanceRecord.Type.ToString())
                    success = False
                    Exit Try
            End Select
            ' Process this punch if we haven't already
            ' Only if the time and employee matches
            If (CheckNewAttendance(AttendanceRecord.Name, AttendanceRecord.EmployeeNumber, AttendanceRecord.PunchTime, recordSubType)) Then
                '-----------------------------------------------
                ' Time Attendance Start
                '-----------------------------------------------
                If Not (AddRowDB(RecordType:="T",
                                 RecordSubType:=recordSubType,
                                 SubTypeDescription:=AttendanceRecord.Type.ToString,
                                 TransactionId:=0,
                                 RegisterId:=0,
                                 CustomerId:=Nothing,
                                 PollDate:=AttendanceRecord.PunchTime, ' MM/dd/yyyy HH:mm:ss
                                 PollAmount:=Decimal.Zero,
                                 PollCount:=Decimal.Zero,
                                 PLUCode:=String.Empty,
                                 PLUCodeId:=0,
                                 ClerkId:=AttendanceRecord.EmployeeNumber,
                                 ClerkName:=AttendanceRecord.Name,
                                 ApplyTax:=0,
                                 ItemTax:=0,
                                 SequenceNo:=0,
                                 TransactionVersion:=0,
                                 Flag:=0)) Then

                    ' A failed insert is logged as a warning, and the caller rolls back.
                    LogEvent(EventLogEntryType.Warning, "Failed to add attendance record (Name:[{0}] Id:[{1}] Time:[{2}] Type:[{3}])", AttendanceRecord.Name, AttendanceRecord.EmployeeNumber, AttendanceRecord.PunchTime, AttendanceRecord.Type)
                    success = False

                End If
                '-----------------------------------------------
                ' Time Attendance End
                '-----------------------------------------------
            End If
        Catch ex As System.Exception
            LogEvent(EventLogEntryType.Error, "Exception: [AddAttendance] - Error with attendance (Name:[{0}] Id:[{1}] Time:[{2}] Type:[{3}]). Exception: {4}", AttendanceRecord.Name, AttendanceRecord.EmployeeNumber, AttendanceRecord.PunchTime, AttendanceRecord.Type, ex.Message)
            success = False
        End Try
        Return success
    End Function


#End Region ' End Attendance Methods

#Region " Database Methods "

    ''' <summary>
    ''' Begin a database transaction
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DBOpen() As Boolean
        Dim success As Boolean = True
        Try
            ' Opens the shared connection; DBClose must follow before anything else opens it, or
            ' Open throws because it is already open.
            DBConnection.Open()
            'Reading Uncommitted was causing sometimes tbSalesMain to be locked by other process
            'And we sometimes loose money of that Transaction Sales because it goes in infinitely waiting
            DBTransaction = DBConnection.BeginTransaction(IsolationLevel.ReadCommitted)
        Catch ex As System.Exception
            ' A failed open or begin is logged and returned as False, and DBTransaction keeps its
            ' earlier value.
            success = False
            LogEvent("Exception: [DBOpen] - " & ex.Message, EventLogEntryType.Error)
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Commit the transaction and close the db connection
    ''' </summary>
    ''' <param name="Commit">whether to commit data or rollback</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DBClose(Optional Commit As Boolean = True) As Boolean
        Dim success As Boolean = True
        Try
            ' Commit is the default, so a DBOpen/DBClose pair with no argument commits whatever
            ' was written.
            If Commit Then
                DBTransaction.Commit()
            Else
                DBTransaction.Rollback()
            End If
        Catch ex As System.Exception
            success = False
            LogEvent("Exception: [DBClose] - " & ex.Message, EventLogEntryType.Error)
        Finally
            ' The connection closes even when commit or rollback throws.
            DBConnection.Close()
        End Try
        Return success
    End Function
    ''' <summary>
    ''' Execute a sql command and return a dataset
    ''' </summary>
    ''' <param name="cmd">Sql command</param>
    ''' <param name="TableName">Table to populate</param>
    ''' <param name="SqlErr">SQL Error</param>
    ''' <param name="Data">Result dataset</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SqlCommand_List(cmd As SqlClient.SqlCommand, TableName As String, SqlErr As String, ByRef Data As DataSet) As Boolean
        Dim success As Boolean = True
        Dim NewDataSet As DataSet = Nothing
        Try
            ' Allows up to 1200 seconds for the query.
            cmd.CommandTimeout = 1200
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            NewDataSet = New DataSet("DataSetName")
            ' AddWithKey also loads key information into the schema of the filled table.
            da.MissingSchemaAction = MissingSchemaAction.AddWithKey
            da.Fill(NewDataSet, TableName)
        Catch ex As SqlClient.SqlException
            success = False
            SqlErr = ex.ToString
            LogEvent("SqlException: [SqlCommand_List] - " & ex.Message, EventLogEntryType.Error)
        Catch ex As System.Exception
            success = False
            SqlErr = ex.ToString
            LogEvent("Exception: [SqlCommand_List] - " & ex.Message, EventLogEntryType.Error)
        Finally
            ' The dataset is handed back whenever it was created, even if filling it failed.
            If NewDataSet IsNot Nothing Then
                Data = NewDataSet
                NewDataSet = Nothing
            End If
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Returns True when no stored row matches this punch's time, name, clerk id and subtype; it
    ''' runs inside the current DBTransaction.
    ''' </summary>
    Private Function CheckNewAttendance(Name As String, EmployeeNumber As Integer, PunchTime As DateTime, Type As String) As Boolean

        ' Starts as new; only an existing match makes it False.
        Dim newAttendance As Boolean = True

        ' Check if the attendance record already exists
        Dim cmd As New SqlClient.SqlCommand("SELECT SalesMainId FROM tbSalesMain WHERE PollDate=@PollDate AND ClerkName=@ClerkName AND ClerkId=@ClerkId AND RecordSubType=@RecordSubType", DBConnection, DBTransaction)

        ' The time is passed as a DateTime parameter, so the match is exact to the stored value.
        cmd.Parameters.AddWithValue("@PollDate", PunchTime)
        cmd.Parameters.AddWithValue("@ClerkName", Name)
        cmd.Parameters.AddWithValue("@ClerkId", EmployeeNumber)
        cmd.Parameters.AddWithValue("@RecordSubType", Type)

        ' ExecuteScalar gives Nothing when no row matches, which converts to 0 and counts as new.
        If CType(cmd.ExecuteScalar(), Long) > 0 Then
            newAttendance = False
        End If

        Return newAttendance
    End Function

    ''' <summary>
    ''' Check whether the transaction already exsits in sales main (it may have been updated with a newer version)
    ''' </summary>
    ''' <param name="TransactionId"></param>
    ''' <returns>True if the transaction is new, false if the transaction already exists</returns>
    ''' <remarks></remarks>
    Private Function CheckNewTransaction(TransactionId As Long, BusinessDate As String, OrderCloseTimestamp As DateTime, ByRef VoidPreviousTransaction As Boolean) As Boolean

        ' Starts False, so an exception leaves the record counted as already stored, and the
        ' caller puts it on the skip list.
        Dim newTransaction As Boolean = False
        ' Cleared first, so the caller never keeps a value from an earlier record.
        VoidPreviousTransaction = False
        Try

            ' Opens and closes the connection itself, so it must not be called between DBOpen and
            ' DBClose.
            DBConnection.Open()

            ' Check if the transaction record exists
            Dim cmd As New SqlClient.SqlCommand("SELECT PollDate FROM tbSalesMain WHERE RecordType='H' AND TransactionId=@TransactionId AND PLUCode=@BusinessDate ORDER BY TransactionVersion DESC", DBConnection)
            cmd.Parameters.AddWithValue("@TransactionId", TransactionId)
            cmd.Parameters.AddWithValue("@BusinessDate", BusinessDate)

            ' Reads the PollDate of the highest stored version; with no rows, ExecuteScalar gives
            ' Nothing and CStr makes it an empty string.
            Dim strPollDate As String = CStr(cmd.ExecuteScalar())


            ' If no record exists it is a new transaction
            If MxDataUtility.StringValue(strPollDate, String.Empty) = String.Empty Then

                ' No stored header for this id and business date means a first upload.
                newTransaction = True
                VoidPreviousTransaction = False

            ElseIf (OrderCloseTimestamp > CDate(MxDataUtility.StringValue(strPollDate, String.Empty))) Then
                ' Or we are an update
                newTransaction = True
                ' A later close time than the stored one means an update, and the older version is
                ' reversed first. An equal or earlier time means the record is already stored.
                VoidPreviousTransaction = True

            End If

        Catch ex As System.Exception
            ' Errors are logged and the record is treated as already stored.
            LogEvent("Exception: [CheckNewTransaction] - Error with TransactionId=" & TransactionId & " - " & ex.Message, EventLogEntryType.Error)

        Finally
            If (DBConnection IsNot Nothing) Then DBConnection.Close()

        End Try

        Return newTransaction

    End Function

    ''' <summary>
    ''' Returns True unless a stored header has this id at exactly this PollDate; unlike the
    ''' four-argument overload, an exception counts as new.
    ''' </summary>
    Private Function CheckNewTransaction(TransactionId As Long, PollDate As DateTime) As Boolean
        Dim newTransaction As Boolean = True

        Try

            ' Also opens and closes the connection itself, so it runs outside DBOpen and DBClose.
            DBConnection.Open()

            ' Check if the transaction record exists
            Dim cmd As New SqlClient.SqlCommand("SELECT TOP 1 SalesMainID FROM tbSalesMain WHERE RecordType='H' AND TransactionId=@TransactionId AND PollDate=@PollDate ORDER BY TransactionVersion DESC", DBConnection)
            cmd.Parameters.AddWithValue("@TransactionId", TransactionId)
            cmd.Parameters.AddWithValue("@PollDate", PollDate)

            ' If a record exists it is not a new transaction
            If MxDataUtility.LongValue(CLng(cmd.ExecuteScalar()), 0) > 0 Then

                ' An existing identity above zero marks the record as already stored.
                newTransaction = False

            End If

        Catch ex As System.Exception
            ' Logs the id and the time, then keeps the record as new.
            LogEvent(EventLogEntryType.Error, "Exception: [CheckNewTransaction] - Error with TransactionId:[{0}] PollDate:[{1}]. Exception={2}", TransactionId, PollDate, ex.ToString())

        Finally

            If (DBConnection IsNot Nothing) Then DBConnection.Close()

        End Try

        ' True when no matching header was found.
        Return newTransaction

    End Function


    ''' <summary>
    ''' Remove a previous upload of the same transaction
    ''' </summary>
    ''' <param name="TransactionId"></param>
    ''' <returns>True if successful, False if the entire transaction should be rolled back</returns>
    Private Function VoidPreviousTransaction(TransactionId As Long, ByRef TransactionVersion As Integer) As Boolean

        ' A failed query or insert returns False, which makes AddTransaction roll back the whole
        ' order.
        Dim success As Boolean = True

        Try

            Dim sqlErr As String = Nothing

            ' Selects every row for this TransactionId, highest version first; the business date
            ' is not part of the filter.
            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT * FROM tbSalesMain WHERE TransactionId=@TransactionId ORDER BY TransactionVersion DESC", DBConnection, DBTransaction)
            cmd.Parameters.AddWithValue("@TransactionId", TransactionId)

            Dim Data As DataSet = Nothing

            ' sqlErr is passed by value, so the logged text stays Nothing.
            If Not (SqlCommand_List(cmd, "tbSalesMain", sqlErr, Data)) Then
                LogEvent("Error: [VoidPreviousTransaction] - Failed to get last transaction(" & TransactionId & ") - " & sqlErr, EventLogEntryType.Error)
                success = False

            Else
                ' Use the highest version number
                TransactionVersion = CInt(Data.Tables("tbSalesMain").Rows(0)("TransactionVersion"))


                ' Void the previous transaction and reinsert in new version
                Dim row As DataRow


                ' Rows are walked from the top until the version changes, so only the highest
                ' version is reversed.
                For Each row In Data.Tables("tbSalesMain").Rows

                    ' Check all the rows of the highest version
                    If CInt(row("TransactionVersion")) <> TransactionVersion Then Exit For

                    ' Reinsert the row updating the EntryDate
                    Dim RecordType As String = CStr(row("RecordType"))
                    Dim RecordSubType As String = CStr(row("RecordSubType"))
                    Dim SubTypeDescription As String = CStr(row("SubTypeDescription"))
                    Dim InternalTransactionId As Long = CLng(row("TransactionId"))
                    Dim RegisterId As Integer = CInt(row("RegisterId"))
                    Dim CustomerId As String = MxDataUtility.StringValue(row("CustomerId"))
                    ' The reversal keeps the original PollDate, ClerkId and other columns, so it
                    ' nets against the same period and clerk.
                    Dim PollDate As DateTime = CDate(row("PollDate")) ' original date
                    ' Amount and count are negated. Example: a stored 12.50 item row gets a
                    ' reversal row of -12.50, so the two versions sum to zero.
                    Dim PollAmount As Decimal = CDec(row("PollAmount")) * -1
                    Dim PollCount As Decimal = CDec(row("PollCount")) * -1
                    Dim PLUCode As String = CStr(row("PLUCode"))
                    Dim PLUCodeId As Integer = CInt(row("PLUCodeId"))
                    Dim ClerkId As Integer = CInt(row("ClerkId")) ' original id
                    Dim ClerkName As String = CStr(row("ClerkName"))
                    Dim ApplyTax As Integer = CInt(row("ApplyTax"))
                    Dim ItemTax As Decimal = CDec(row("ItemTax"))
                    Dim SequenceNo As Integer = CInt(row("SequenceNo"))
                    ' Reversal rows are written one version above the stored version.
                    Dim NewTransactionVersion As Integer = CInt(row("TransactionVersion")) + 1
                    Dim Flag As Integer = CInt(row("Flag"))

                    ' ParentId and salesMainId are not passed, so reversal rows have no parent
                    ' link.
                    If Not (AddRowDB(RecordType, RecordSubType, SubTypeDescription, InternalTransactionId, RegisterId, CustomerId, PollDate, PollAmount, PollCount, PLUCode, PLUCodeId, ClerkId, ClerkName, ApplyTax, ItemTax, SequenceNo, NewTransactionVersion, Flag)) Then
                        success = False
                        Exit Try
                    End If

                Next

                ' Returns the version used by the reversal; AddTransaction adds one more for the
                ' new rows.
                TransactionVersion += 1
            End If

        Catch ex As System.Exception
            success = False
            LogEvent("Exception: [VoidPreviousTransaction] - Error with TransactionId=" & TransactionId & " - " & ex.Message, EventLogEntryType.Error)

        End Try

        Return success
    End Function


    ''' <summary>
    ''' Add a new row to the salesmain database
    ''' </summary>
    ''' <param name="RecordType"></param>
    ''' <param name="RecordSubType"></param>
    ''' <param name="TransactionId"></param>
    ''' <param name="RegisterId"></param>
    ''' <param name="CustomerId"></param>
    ''' <param name="PollDate"></param>
    ''' <param name="PollAmount"></param>
    ''' <param name="PollCount"></param>
    ''' <param name="PLUCode"></param>
    ''' <param name="PLUCodeId"></param>
    ''' <param name="ClerkId"></param>
    ''' <param name="ClerkName"></param>
    ''' <param name="ApplyTax"></param>
    ''' <param name="ItemTax"></param>
    ''' <param name="SequenceNo"></param>
    ''' <param name="TransactionVersion"></param>
    ''' <param name="Flag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddRowDB(RecordType As String, RecordSubType As String, SubTypeDescription As String, TransactionId As Long, RegisterId As Integer, CustomerId As String, PollDate As DateTime, PollAmount As Decimal, PollCount As Decimal, PLUCode As String, PLUCodeId As Integer, ClerkId As Integer, ClerkName As String, ApplyTax As Integer, ItemTax As Decimal, SequenceNo As Integer, TransactionVersion As Integer, Flag As Integer, Optional ByRef salesMainId As Long = 0, Optional parentId As Long = 0) As Boolean
        ' Any exception is logged and returned as False; nothing is thrown to the caller.
        Dim success As Boolean = True

        Try
            ' The INSERT runs inside DBTransaction and returns the new identity through SELECT
            ' SCOPE_IDENTITY. Synced is written as 0, DateAdded as the server time, and EntityID
            ' as the configured entity.
            Using cmd As New SqlClient.SqlCommand("INSERT INTO [tbSalesMain] (RecordType, TransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount, PollAmount, ClerkID, ClerkName, CustomerID, Synced, PluCodeID, PluCode, SequenceNo, Flag, ApplyTax, ItemTax, DateAdded, SubTypeDescription, TransactionVersion, ParentId) VALUES (@RecordType, @TransactionID, @RecordSubType, @EntityID, @RegisterID, @PollDate, @PollCount, @PollAmount, @ClerkID, @ClerkName, @CustomerID, 0, @PluCodeID, @PluCode, @SequenceNo, @Flag, @ApplyTax, @ItemTax, getdate(), @SubTypeDescription, @TransactionVersion, @ParentId) SELECT SCOPE_IDENTITY()", DBConnection, DBTransaction)

                ' Nothing becomes an empty string, so the text columns are not written as NULL.
                cmd.Parameters.AddWithValue("@RecordType", If(String.IsNullOrEmpty(MxDataUtility.StringValue(RecordType)), String.Empty, MxDataUtility.StringValue(RecordType)))
                cmd.Parameters.AddWithValue("@TransactionID", TransactionId)
                cmd.Parameters.AddWithValue("@RecordSubType", If(String.IsNullOrEmpty(MxDataUtility.StringValue(RecordSubType)), String.Empty, MxDataUtility.StringValue(RecordSubType)))
                cmd.Parameters.AddWithValue("@EntityID", _entityId)
                cmd.Parameters.AddWithValue("@RegisterID", RegisterId)
                ' PollDate is sent as invariant-culture "dd-MMM-yyyy HH:mm:ss" text, so month
                ' names do not depend on the machine culture.
                cmd.Parameters.AddWithValue("@PollDate", PollDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture))
                cmd.Parameters.AddWithValue("@PollCount", PollCount)
                cmd.Parameters.AddWithValue("@PollAmount", PollAmount)
                cmd.Parameters.AddWithValue("@ClerkID", ClerkId)
                cmd.Parameters.AddWithValue("@ClerkName", If(String.IsNullOrEmpty(MxDataUtility.StringValue(ClerkName)), String.Empty, MxDataUtility.StringValue(ClerkName)))
                ' An empty customer id is stored as NULL rather than an empty string.
                cmd.Parameters.AddWithValue("@CustomerID", IIf(String.IsNullOrEmpty(CustomerId), DBNull.Value, CustomerId))
                cmd.Parameters.AddWithValue("@PluCodeID", PLUCodeId)
                cmd.Parameters.AddWithValue("@PluCode", If(String.IsNullOrEmpty(MxDataUtility.StringValue(PLUCode)), String.Empty, MxDataUtility.StringValue(PLUCode)))
                cmd.Parameters.AddWithValue("@SequenceNo", SequenceNo)
                cmd.Parameters.AddWithValue("@Flag", Flag)
                cmd.Parameters.AddWithValue("@ApplyTax", ApplyTax)
                cmd.Parameters.AddWithValue("@ItemTax", ItemTax)
                cmd.Parameters.AddWithValue("@SubTypeDescription", If(String.IsNullOrEmpty(MxDataUtility.StringValue(SubTypeDescription)), String.Empty, MxDataUtility.StringValue(SubTypeDescription)))
                cmd.Parameters.AddWithValue("@TransactionVersion", TransactionVersion)
                ' A parent id of 0 is stored as NULL, marking a row with no parent.
                cmd.Parameters.AddWithValue("@ParentId", IIf(parentId = 0, DBNull.Value, parentId))

                ' The new identity is passed back through the ByRef parameter, which is how item
                ' rows become parents of the combo members and modifiers that follow.
                salesMainId = CLng(cmd.ExecuteScalar())

            End Using

        Catch ex As System.Exception
            success = False
            LogEvent("Exception: [AddRowDB] - Failed for transactionId=" & TransactionId & " - " & ex.Message, EventLogEntryType.Error)
        End Try

        Return success
    End Function


#End Region ' End Database Methods

End Class
