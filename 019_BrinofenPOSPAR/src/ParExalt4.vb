Imports Brinofen.POS.Common
Imports System.Data.SqlClient
Imports RENVATEC.Utilities
Imports RENVATEC.Utilities.MxDataUtility
Imports System.Text.RegularExpressions

''' <summary>
''' Turns one packet of register journal messages into staged rows of tbSalesMain. A packet is
''' first parsed fully into a DataTransaction and then written; rows are staged at
''' TemporarySynced and promoted in CloseDB. One instance shares its connection, transaction id
''' and sequence number across calls, so calls must not overlap.
''' </summary>
Public Class ParExalt4
    Implements IPar

    Public Event RecordImported As IPar.RecordImportedEventHandler Implements IPar.RecordImported
    Public Event RecordSkipped As IPar.RecordSkippedEventHandler Implements IPar.RecordSkipped

    Private Delegate Function MessageHandler(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean

    ''' <summary>
    ''' Filled once in the constructor; message types not listed here are ignored.
    ''' </summary>
    Private messageHandlers As New Dictionary(Of MessageType, MessageHandler) ' Keyed collection of message handling methods.

    Private cache As TransactionCache
    ''' <summary>
    ''' Set by ImportStart. When False the cache is neither read nor written.
    ''' </summary>
    Private useCache As Boolean
    Private transaction As SqlTransaction
    Private connection As SqlConnection
    Private connectionString As String
    Private entityId As Integer
    ''' <summary>
    ''' Id of the transaction being written. It is reset to 0 for each packet and set to each
    ''' id in turn by CloseDB.
    ''' </summary>
    Private transactionID As Long = 0
    ''' <summary>
    ''' Every transaction id taken for the current packet, promoted or removed by CloseDB.
    ''' </summary>
    Private transactionIDs As New List(Of Long)
    ''' <summary>
    ''' Row number within the current transaction, restarted by rows that ask for it and raised
    ''' after every insert.
    ''' </summary>
    Private sequenceNo As Integer = 0

    'Transitional enum until a method of determining register Id mode is established
    Private Enum RegisterIdMode
        START_ORDER_TLD_transitionalmode
        REGISTER_NUMBER
    End Enum

    Private _globalRegisterIdMode As RegisterIdMode = RegisterIdMode.REGISTER_NUMBER
    ''' <summary>
    ''' SalesMainID of the RegisterModeCheck row, or -1 when no limit applies. It is used only
    ''' in transitional mode.
    ''' </summary>
    Private _registerModeHighWaterMark As Long = -1

    Private _version As PosVersion

#Region "Data Elements"

    ''' <summary>
    ''' Separates message lines within one packet. CR LF pairs are removed before splitting.
    ''' </summary>
    Private Const lineDivider As Char = "|"
    Private Const messageDivider As Char = ","
    ''' <summary>
    ''' Prefixed to the journal's year, which CreateDateTime pads to three digits.
    ''' </summary>
    Private Const Millenium As String = "2"

    Private Class RecordType
        Public Const Header As String = "H"
        Public Const Item As String = "I"
        Public Const Financial As String = "F"
        Public Const Control As String = "C"
        Public Const Service As String = "S"
    End Class

    ''' <summary>
    ''' This class supplies the record type names for all financial records.
    ''' </summary>
    Private Class RecordSubType
        Public Const StartOfBusiness As String = "StartOfBusiness"
        Public Const EndOfBusiness As String = "EndOfBusiness"
        Public Const ShiftClose As String = "ShiftClose"
        Public Const CashierClose As String = "CashierClose"
        Public Const DrawerPull As String = "DrawerPull"
        Public Const PaidOut As String = "PaidOut"
        Public Const MiscIncome As String = "MiscellaneousIncome"
        Public Const TaxAmount As String = "TaxAmount"
        Public Const Rounding As String = "Rounding"
        Public Const Discount As String = "Discount"
        Public Const Free As String = "Free"
        Public Const DeletionBefore As String = "DeletionBefore"
        Public Const DeletionAfter As String = "DeletionAfter"
        Public Const PromoDeletionBefore As String = "PromoDeletionBefore"
        Public Const PromoDeletionAfter As String = "PromoDeletionAfter"
        Public Const VoucherExcess As String = "VoucherExcess"
        Public Const LoyaltyCard As String = "LoyaltyCard"
        Public Const PostCode As String = "PostCode"
        Public Const Training As String = "Training"
        Public Const Payment As String = "Payment"
        Public Const CashOut As String = "CashOut"
        Public Const GiftCertificateSold As String = "GiftCertificateSold"
        Public Const GiftCertificateRedeemed As String = "GiftCertificateRedeemed"
        Public Const PromoGiftCertificateSold As String = "PromoGiftCertificateSold"
        Public Const Refunds As String = "Refunds"
        Public Const Overring As String = "Overring"
    End Class

#End Region

#Region "Custom Data Classes"

    ''' <summary>
    ''' UnitPrice is the price per item. SubstitutionUnitPrice is set only for condiments added
    ''' by a Substitute modifier and is 0 otherwise. AddItem prices the item row with it and the
    ''' deletion rows with UnitPrice.
    ''' </summary>
    Private Class Condiment
        Public Property Description As String
        Public Property UnitPrice As Decimal
        Public Property SubstitutionUnitPrice As Decimal
        Public Sub New(ByVal description As String, ByVal unitPrice As Decimal)
            _Description = description
            _UnitPrice = unitPrice
        End Sub
        Public Sub New(ByVal description As String, ByVal unitPrice As Decimal, ByVal substitutionUnitPrice As Decimal)
            Me.New(description, unitPrice)
            _SubstitutionUnitPrice = substitutionUnitPrice
        End Sub
    End Class

    ''' <summary>
    ''' One bracketed modifier on an item. The sign element chooses Add, Subtract, Describe or
    ''' Substitute, the next element is the modifier name, and the rest are condiments.
    ''' </summary>
    Private Class Modifier
        Public Enum Type
            Add
            Subtract
            Describe
            Substitute
        End Enum
        Public Property Description As String
        Public Property modifiertype As Type
        Public Property Condiments As New List(Of Condiment)
        Public Property SubstitutionCondiments As New List(Of Condiment)
        ''' <summary>
        ''' Cleared when a condiment has a blank name; AddItem then writes no row for the
        ''' modifier itself.
        ''' </summary>
        Public Property MustAddModifier As Boolean = True

        Public Sub New(ByVal data As List(Of String))
            'remove enclosing square brackets if any
            If (data(0) = "[" AndAlso data(data.Count - 1) = "]") Then
                ' Brackets are removed only when both ends are bare "[" and "]"; otherwise
                ' data(0) must already be the sign.
                data.RemoveAt(data.Count - 1)
                data.RemoveAt(0)
            End If
            ' Any other first element throws ArgumentException, which ends the whole packet
            ' with False.
            Select Case data(0)
                Case "+"
                    modifiertype = Type.Add
                Case "-"
                    modifiertype = Type.Subtract
                Case "="
                    modifiertype = Type.Describe
                Case "&"
                    modifiertype = Type.Substitute
                Case Else
                    Throw New ArgumentException("First elements of a modifier must be '+', '-', '=' or '&'")
            End Select

            _Description = data(1).Trim

            If modifiertype <> Type.Substitute Then
                ' Non-substitute modifiers carry description and price pairs from index 2:
                ' "+","Onion","","0.25" gives one condiment at 0.25. An unpaired last element
                ' makes data(i + 1) throw.
                For i As Integer = 2 To data.Count - 1 Step 2
                    Dim description As String = data(i).Trim
                    ' A blank condiment name takes the modifier's name and turns off the
                    ' separate modifier row, so the name is written once, with its price, by
                    ' the condiment row.
                    If description = String.Empty Then
                        description = _Description
                        _MustAddModifier = False
                    End If
                    Condiments.Add(New Condiment(description, CDec(data(i + 1))))
                Next
            Else
                ' Substitutions come in groups of five: removed name, removed price, added
                ' name, added price, substitution price.
                ' "&","Swap","Pickle","0.10","Bacon","0.90","0.80" gives one removed and one
                ' added condiment. A short last group throws.
                For i As Integer = 2 To data.Count - 1 Step 5
                    SubstitutionCondiments.Add(New Condiment(data(i), CDec(data(i + 1))))
                    Condiments.Add(New Condiment(data(i + 2), CDec(data(i + 3)), CDec(data(i + 4))))
                Next
            End If

        End Sub
    End Class

    Private Class Item
        Public Property Amount As Decimal
        Public Property Quantity As Integer
        Public Property Description As String
        Public Property DeletionBefore As Integer
        Public Property DeletionAfter As Integer
        Public Property PromoQuantity As Integer
        Public Property PromoDeletionBefore As Integer
        Public Property PromoDeletionAfter As Integer
        Public Property Modifiers As New List(Of Modifier)
        Public Property ChildItems As New List(Of Item)
        Public ReadOnly Property AllDeletions As Integer
            Get
                Return _DeletionBefore + _DeletionAfter
            End Get
        End Property
        ''' <summary>
        ''' Reads fixed positions given by ItemIndex. Values convert implicitly from strings and
        ''' throw on non-numeric text.
        ''' </summary>
        Public Sub New(ByVal data As List(Of String))
            Dim matches As MatchCollection
            _Description = data.Item(ItemIndex.Description)
            _DeletionBefore = data.Item(ItemIndex.DeletionBefore)
            _DeletionAfter = data.Item(ItemIndex.DeletionAfter)
            ' Quantity is net of deletions: a journal quantity of 3 with 1 deleted before and
            ' 1 after gives 1. The deletions are written as their own rows in AddItem.
            _Quantity = CInt(data.Item(ItemIndex.Quantity)) - Me.AllDeletions
            _Amount = data.Item(ItemIndex.Price)

            _PromoDeletionBefore = data.Item(ItemIndex.PromoDeletionBefore)
            _PromoDeletionAfter = data.Item(ItemIndex.PromoDeletionAfter)
            ' The promo quantity nets its own two deletion counts the same way: 2 with 1 promo
            ' deletion gives 1.
            _PromoQuantity = CInt(data.Item(ItemIndex.Promo)) - PromoDeletionBefore - PromoDeletionAfter

            ' A fully deleted item, with deletions but no net quantity, gets no modifiers. No
            ' modifier or condiment rows are written for it, and no condiment deletion rows
            ' either, since AddItem writes those inside the modifier loop.
            If AllDeletions = 0 OrElse _Quantity > 0 Then
                ' The elements are joined back with commas and every innermost "[...]" group
                ' becomes one Modifier. SplitElements kept each group as one element, so the
                ' join restores its text.
                matches = Regex.Matches(String.Join(",", data.ToArray), "(\[[^\[\]]*\])")
                For Each match As Match In matches
                    ' Splitting on commas leaves the brackets as their own elements:
                    ' "[,+,Onion,,0.25,]" gives "[", "+", "Onion", "", "0.25", "]", and
                    ' Modifier strips the brackets.
                    Modifiers.Add(New Modifier(New List(Of String)(match.Value.Split(New Char() {","}))))
                Next
            End If

        End Sub
        Public Sub New(ByVal description As String, ByVal deletionBefore As Integer, ByVal deletionAfter As Integer, ByVal quantity As Integer, ByVal price As Decimal, ByVal promoDeletionBefore As Integer, ByVal promoDeletionAfter As Integer, ByVal promoQuantity As Integer, ByVal modifiers As List(Of Modifier))
            _Description = description
            _DeletionBefore = deletionBefore
            _DeletionAfter = deletionAfter
            ' Same netting as the parsing constructor; the quantity passed in is the gross
            ' count.
            _Quantity = quantity - Me.AllDeletions
            _Amount = price

            _PromoDeletionBefore = promoDeletionBefore
            _PromoDeletionAfter = promoDeletionAfter
            _PromoQuantity = promoQuantity - promoDeletionBefore - promoDeletionAfter

            If modifiers IsNot Nothing Then
                ' Fully deleted items drop the given modifiers, matching the parsing
                ' constructor.
                If AllDeletions = 0 OrElse _Quantity > 0 Then
                    _Modifiers = modifiers
                End If
            End If
        End Sub
        Private Enum ItemIndex
            MessageId
            Length
            Quantity
            DeletionBefore
            DeletionAfter
            Promo
            PromoDeletionBefore
            PromoDeletionAfter
            Description
            Price
        End Enum
    End Class

    Private Class ReplacementItem
        Public Enum Type
            Normal
            Add
            Subtract
            NoAdjustment
        End Enum

        Public Property ReplacementType As Type
        Public Property Description As String
        Public Property Quantity As Integer
        Public Property Modifiers As New List(Of Modifier)
        Public Property Price As Decimal

        ''' <summary>
        ''' data is one "{...}" group from a combo. Quantity, description and price are read at
        ''' positions 2 to 4 of its comma split, so they must come before any modifier brackets
        ''' in the text.
        ''' </summary>
        Public Sub New(ByVal data As String)

            ' Extract the modifiers from the replacement item.
            Dim mModifiers As MatchCollection = Regex.Matches(data, "(\[[^\[\]]*\])")
            For Each mModifier As Match In mModifiers
                Modifiers.Add(New Modifier(New List(Of String)(mModifier.Value.Split(New Char() {","}))))
            Next

            Dim items() As String = data.Split(",")
            ' A non-numeric quantity or price throws, which ends the packet with False.
            _Quantity = CInt(items(ReplacementIndex.Quantity))
            _Description = items(ReplacementIndex.Description)
            _Price = CDec(items(ReplacementIndex.Price))

        End Sub

        Private Enum ReplacementIndex
            MessageId
            Length
            Quantity
            Description
            Price
        End Enum

    End Class

    ''' <summary>
    ''' A combo meal line with the same field layout as an item, plus "{...}" replacement groups
    ''' that become child items in HandleCombo.
    ''' </summary>
    Private Class Combo
        Public Property Quantity As Integer
        Public Property Before As Integer
        Public Property After As Integer
        Public Property PromoQuantity As Integer
        Public Property PromoBefore As Integer
        Public Property PromoAfter As Integer
        Public Property Description As String
        Public Property ComboPrice As Decimal
        Public Property ReplacementItems As New List(Of ReplacementItem)

        Public Sub New(ByVal data As List(Of String))
            ' Counts here are gross; HandleCombo nets the deletions when it builds the Item.
            _Quantity = data.Item(ComboIndex.Quantity)
            _Before = data.Item(ComboIndex.DeletionBefore)
            _After = data.Item(ComboIndex.DeletionAfter)
            _PromoQuantity = data.Item(ComboIndex.Promo)
            _PromoBefore = data.Item(ComboIndex.PromoDeletionBefore)
            _PromoAfter = data.Item(ComboIndex.PromoDeletionAfter)
            _Description = data.Item(ComboIndex.Description)
            _ComboPrice = data.Item(ComboIndex.Price)

            ' Extract the replacement items for the combo.
            Dim matches As MatchCollection = Regex.Matches(String.Join(",", data.ToArray), "(\{[^\{\}]*\})")
            For Each match As Match In matches
                ReplacementItems.Add(New ReplacementItem(match.Value))
            Next

        End Sub

        Private Enum ComboIndex
            MessageId
            Length
            Quantity
            DeletionBefore
            DeletionAfter
            Promo
            PromoDeletionBefore
            PromoDeletionAfter
            Description
            Price
        End Enum

    End Class

    Private Class GiftCertificate
        Public amount As Decimal
        Public quantity As Decimal
        Public description As String

        Public Sub New(ByVal amount As Decimal, ByVal quantity As Decimal, ByVal description As String)
            Me.amount = amount
            Me.quantity = quantity
            Me.description = description
        End Sub
    End Class

    Private Class ServiceTime
        Public type As TimeStamp
        Public time As DateTime

        ''' <summary>
        ''' Type from field 2, time from fields 3 to 8.
        ''' </summary>
        Public Sub New(ByVal data As List(Of String))
            type = CInt(data(2))
            time = ParExalt4.CreateDateTime(data, 3)
        End Sub
    End Class

    ''' <summary>
    ''' One discount row. Percent discounts use the first constructor, with quantity 1 and id 0;
    ''' dollar discounts carry their own quantity, description and id.
    ''' </summary>
    Private Class Discount
        Public id As Integer
        Public description As String
        Public amount As Decimal
        Public quantity As Decimal
        Public percentage As Decimal

        Public Sub New(ByVal amount As Decimal, Optional ByVal percentage As Decimal = 0)
            If Convert.ToDouble(percentage) <> 0 Then
                ' The percentage is a fraction: 0.15 gives "15% DISCOUNT". Convert.ToInt32
                ' rounds halves to even, so 0.125 gives "12% DISCOUNT".
                description = $"{Convert.ToInt32(percentage * 100)}% DISCOUNT"
            Else
                description = String.Empty
            End If
            Me.amount = amount
            Me.quantity = 1
            id = 0
        End Sub
        Public Sub New(ByVal amount As Decimal, ByVal quantity As Decimal, ByVal description As String, ByVal id As Integer)
            Me.amount = amount
            Me.quantity = quantity
            Me.description = description
            Me.id = id
            Me.percentage = 0
        End Sub
    End Class

    ''' <summary>
    ''' Numbers must match the journal's tender type. The name is written as PluCode and the
    ''' number as PluCodeId; a number with no member is kept and written as its digits.
    ''' </summary>
    Private Enum EFTTenderType
        OTHER = 0
        EFTDEBIT = 1
        BANKCARD = 2
        MASTERCARD = 3
        VISA = 4
        AMEX = 5
        DINERSCARD = 6
    End Enum

    Private Class EFTTender
        Public amount As Decimal
        Public cashOut As Decimal
        Public type As EFTTenderType

        Public Sub New(ByVal amount As Decimal, ByVal cashOut As Decimal, ByVal type As EFTTenderType)
            Me.amount = amount
            Me.cashOut = cashOut
            Me.type = type
        End Sub
    End Class

    Private Class CreditCardTender
        Public quantity As Decimal
        Public amount As Decimal
        Public databasePin As String

        Public Sub New(ByVal quantity As Decimal, ByVal amount As Decimal, ByVal databasePin As String)
            Me.quantity = quantity
            Me.amount = amount
            Me.databasePin = databasePin
        End Sub
    End Class

    ''' <summary>
    ''' Chosen from configuration in the constructor. Only the paid-out layout depends on it.
    ''' </summary>
    Private Enum PosVersion
        Version1 = 1
        Version2 = 2
    End Enum

    ''' <summary>
    ''' Enum.Parse in HandleTotalOrderIndicator accepts either the name or the number, so "99"
    ''' gives TakeOut.
    ''' </summary>
    Public Enum OrderTotalIndicator
        EatIn = 0
        TakeOut = 99
    End Enum

    ''' <summary>
    ''' The journal sends these as numbers counted from 0, so the order of members must not
    ''' change.
    ''' </summary>
    Public Enum RegisterType
        Counter
        DriveThruOrderTaker
        DriveThruCashier
        Unused
        DriveThruOrderTakerWithForwarding
        Training
        WalkThruOrderTaker
        WalkThruCashier
    End Enum

    ''' <summary>
    ''' Everything parsed for one order. Totals and flags are filled by later messages.
    ''' registerId and registerType start as the journaled values and may be changed by
    ''' REGISTER_NUMBER and REGISTER_TYPE.
    ''' </summary>
    Private Class Sale
        Public posTransactionId As Integer
        Public registerId As Integer
        Public journaledRegisterId As Integer
        Public registerType As RegisterType
        Public journaledRegisterType As RegisterType
        Public loyaltyCard As String
        Public loyaltyId As Integer
        ''' <summary>
        ''' Stays MinValue when neither a FirstItem nor an OrderTotal stamp arrives; the order
        ''' is then checked and written with that date.
        ''' </summary>
        Public pollDate As DateTime = DateTime.MinValue
        ''' <summary>
        ''' Set together with pollDate. It differs only when HandleTimeStamp moves pollDate to a
        ''' later OrderTotal stamp.
        ''' </summary>
        Public replacedPollDate As DateTime = DateTime.MinValue
        Public employeeNumber As Integer
        Public employeeName As String
        Public postCode As String
        Public flag As Integer
        ''' <summary>
        ''' Non-zero marks a rejournaled copy, which ProcessSale never writes as a new order.
        ''' </summary>
        Public rejournal As Int16
        Public preDiscountedOrderTotal As Decimal
        Public grossOrderTotal As Decimal
        Public taxAmount As Decimal
        Public lcuRounding As Decimal
        Public discountPercentage As Decimal
        Public voucherExcess As Decimal
        Public overring As Boolean = False
        Public orderClosed As Boolean = False
        Public amountTendered As Boolean = False
        Public tldSummary As Boolean = False
        Public refund As Boolean = False
        Public refundNumber As Integer
        Public serviceTimes As New List(Of ServiceTime)
        Public items As New List(Of Item)
        Public discounts As New List(Of Discount)
        Public giftCertificatesSold As New List(Of GiftCertificate)
        Public giftCertificatesRedeemed As New List(Of GiftCertificate)
        Public giftCertificatesPromoSold As New List(Of GiftCertificate)
        Public eftTenders As New List(Of EFTTender)
        Public creditCardTenders As New List(Of CreditCardTender)
        Public orderTotalIndicators As New List(Of OrderTotalIndicator)

        Public Sub New(ByVal data As List(Of String))
            ' Fields 2, 3, 4 and 6 of START_ORDER_TLD are read; field 5 is not. Implicit
            ' conversion throws on non-numeric text.
            posTransactionId = data(2)
            journaledRegisterId = data(3)
            registerId = journaledRegisterId
            journaledRegisterType = data(4)
            registerType = journaledRegisterType
            rejournal = data(6)
        End Sub
    End Class

    ''' <summary>
    ''' Register from field 2, pull number from 3, amount from 4, employee from 7, manager from
    ''' 8, time from 10 to 15.
    ''' </summary>
    Private Class DrawerPull
        Public pullTime As DateTime
        Public amount As Decimal
        Public registerId As Integer
        Public pullNumber As Integer
        Public employeeName As String
        Public manager As String

        Public Sub New(ByVal data As List(Of String))
            pullTime = ParExalt4.CreateDateTime(data, 10)
            amount = data(4)
            registerId = data(2)
            pullNumber = data(3)
            employeeName = data(7)
            manager = data(8)
        End Sub
    End Class

    Private Interface IPaidOutRecord
        ReadOnly Property PaidTime As DateTime
        ReadOnly Property PaidNumber As Integer
        ReadOnly Property RegisterId As Integer
        ReadOnly Property EmployeeNumber As Integer
        ReadOnly Property EmployeeName As String
        ReadOnly Property ManagerNumber As Integer
        ReadOnly Property ManagerName As String
        ReadOnly Property Amount As Decimal
        ReadOnly Property PluCode As String
    End Interface

    ''' <summary>
    ''' Shared storage for both paid-out layouts; each subclass fills the protected fields in
    ''' its constructor.
    ''' </summary>
    Private MustInherit Class PaidOutBase
        Implements IPaidOutRecord
        Protected _paidTime As DateTime
        Protected _paidNumber As Integer
        Protected _registerId As Integer
        Protected _employeeNumber As Integer
        Protected _employeeName As String
        Protected _managerNumber As Integer
        Protected _managerName As String
        Protected _amount As Decimal
        ' PluCode is the only thing that varies by version for paidout records.
        Public MustOverride ReadOnly Property PluCode As String Implements ParExalt4.IPaidOutRecord.PluCode
        Public ReadOnly Property PaidTime As DateTime Implements IPaidOutRecord.PaidTime
            Get
                Return _paidTime
            End Get
        End Property
        Public ReadOnly Property PaidNumber As Integer Implements IPaidOutRecord.PaidNumber
            Get
                Return _paidNumber
            End Get
        End Property
        Public ReadOnly Property RegisterId As Integer Implements IPaidOutRecord.RegisterId
            Get
                Return _registerId
            End Get
        End Property
        Public ReadOnly Property EmployeeNumber As Integer Implements IPaidOutRecord.EmployeeNumber
            Get
                Return _employeeNumber
            End Get
        End Property
        Public ReadOnly Property EmployeeName As String Implements IPaidOutRecord.EmployeeName
            Get
                Return _employeeName
            End Get
        End Property
        Public ReadOnly Property ManagerNumber As Integer Implements IPaidOutRecord.ManagerNumber
            Get
                Return _managerNumber
            End Get
        End Property
        Public ReadOnly Property ManagerName As String Implements IPaidOutRecord.ManagerName
            Get
                Return _managerName
            End Get
        End Property
        Public ReadOnly Property Amount As Decimal Implements IPaidOutRecord.Amount
            Get
                Return _amount
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Version 1 layout: there is no manager name, so the manager number as text serves as
    ''' PluCode. The time starts at field 8.
    ''' </summary>
    Private Class PaidOutVersionOne
        Inherits PaidOutBase
        Public Overrides ReadOnly Property PluCode As String
            Get
                Return _managerNumber.ToString
            End Get
        End Property
        Public Sub New(ByVal data As List(Of String))
            _registerId = data(2)
            _paidNumber = data(3)
            _amount = data(4)
            ' A non-numeric employee field is stored as 0 instead of failing the packet.
            _employeeNumber = If(IsNumeric(data(5)), CInt(data(5)), 0)
            _employeeName = data(6)
            _managerNumber = data(7)
            _paidTime = ParExalt4.CreateDateTime(data, 8)
        End Sub
    End Class

    ''' <summary>
    ''' Default layout: the manager name in field 8 serves as PluCode, and the time starts at
    ''' field 9.
    ''' </summary>
    Private Class PaidOutDefault
        Inherits PaidOutBase
        Public Overrides ReadOnly Property PluCode As String
            Get
                Return _managerName
            End Get
        End Property
        Public Sub New(ByVal data As List(Of String))
            _paidTime = ParExalt4.CreateDateTime(data, 9)
            _registerId = data(2)
            _paidNumber = data(3)
            _amount = data(4)
            _employeeNumber = data(5)
            _employeeName = data(6)
            _managerNumber = data(7)
            _managerName = data(8)
        End Sub
    End Class

    Private Class MiscIncome
        Public incomeTime As DateTime
        Public incomeNumber As Integer
        Public registerId As Integer
        Public employeeName As String
        Public managerName As String
        Public amount As Decimal

        Public Sub New(ByVal data As List(Of String))
            incomeTime = ParExalt4.CreateDateTime(data, 7)
            registerId = data(2)
            incomeNumber = data(3)
            amount = data(4)
            employeeName = data(5)
            managerName = data(6)
        End Sub
    End Class

    Private Class EndOfDay
        Public closeTime As DateTime
        Public storeDay As Integer
        Public complete As Integer
        Public inComplete As Integer

        Public Sub New(ByVal data As List(Of String))
            closeTime = ParExalt4.CreateDateTime(data, 3)
            storeDay = data(2)
            ' The complete and incomplete counts go into the EndOfBusiness row as its amount
            ' and its count.
            complete = data(9)
            inComplete = data(10)
        End Sub
    End Class

    Private Class StartOfDay
        Public openTime As DateTime
        Public storeDay As Integer

        Public Sub New(ByVal data As List(Of String))
            openTime = ParExalt4.CreateDateTime(data, 3)
            storeDay = data(2)
        End Sub
    End Class

    Private Class ShiftClose
        Public closeTime As DateTime
        Public registerId As Integer
        Public closeSeq As Integer
        Public employeeNumber As Integer
        Public employeeName As String
        Public managerNumber As Integer
        Public managerName As String
        Public openingAmount As Decimal
        Public closingAmount As Decimal

        Public Sub New(ByVal data As List(Of String))
            closeTime = ParExalt4.CreateDateTime(data, 10)
            registerId = data(2)
            closeSeq = data(3)
            openingAmount = data(4)
            closingAmount = data(5)
            employeeNumber = data(6)
            employeeName = data(7)
            managerNumber = data(8)
            managerName = data(9)
        End Sub
    End Class

    Private Class CashierClose
        Public closeTime As DateTime
        Public employeeNumber As Integer
        Public employeeName As String
        Public totalSales As Decimal

        Public Sub New(ByVal data As List(Of String))
            ' The time sits in fields 4 to 9, between the name and the total in field 10.
            closeTime = ParExalt4.CreateDateTime(data, 4)
            employeeNumber = data(2)
            employeeName = data(3)
            totalSales = data(10)
        End Sub
    End Class

    ''' <summary>
    ''' Holds what one packet produced. Each single field keeps only the last message of its
    ''' kind; cashier closes are a list because one packet may carry several.
    ''' </summary>
    Private Class DataTransaction
        Public sale As Sale
        Public startOfDay As StartOfDay
        Public endOfDay As EndOfDay
        Public drawerPull As DrawerPull
        Public paidOut As IPaidOutRecord
        Public miscIncome As MiscIncome
        Public shiftClose As ShiftClose
        Public cashierCloses As New List(Of CashierClose)
    End Class

    ''' <summary>
    ''' Values of the Synced column. Rows are written at TemporarySynced (100) and promoted to
    ''' ReadyToSend (0) after the packet. ControlRecord (444) marks the register mode row. The
    ''' duplicate checks read only Synced 0 and 1, so rows at 100, 10 or 444 are never taken as
    ''' earlier copies.
    ''' </summary>
    Private Enum Synced
        ReadyToSend = 0
        TemporarySynced = 100
        ErrorSynced = 10
        ControlRecord = 444
    End Enum

    ''' <summary>
    ''' Numbers must match the journal's stamp type. AddServiceTimes writes the member name as
    ''' the record subtype, and a number with no member is written as its digits.
    ''' </summary>
    Private Enum TimeStamp
        Miscellaneous = 0
        FirstItem = 1
        StoredOrder = 2
        RecalledOrder = 3
        AmountTender = 4
        ServedOrder = 5
        OrderTotal = 6
        ParkedOrder = 7
        OverringOrder = 8
        DrawerClose = 9
        AssemblyBump = 10
    End Enum

    ''' <summary>
    ''' Members with no explicit value take the previous value plus one, so each number must
    ''' equal the journal's message id. Adding or removing a member here shifts every later id
    ''' up to CASHIER_SHIFT_TLD, which restarts at 149. The EnumMessage argument is the fewest
    ''' elements, message id included, that CheckLength accepts; 0 turns the check off for that
    ''' type.
    ''' </summary>
    Private Enum MessageType
        <EnumMessage(0)> FILE_START = 998
        <EnumMessage(0)> ITEM_ORDER = 1
        <EnumMessage(0)> REGISTER_TYPE
        <EnumMessage(0)> TIME_STAMP
        <EnumMessage(0)> REGISTER_NUMBER
        <EnumMessage(0)> ORDER_NUMBER
        <EnumMessage(3)> PRE_DISCOUNTED_ORDER_TOTAL
        <EnumMessage(3)> ORDER_TAX_TOTAL
        <EnumMessage(3)> GROSS_ORDER_TOTAL
        <EnumMessage(3)> AMOUNT_TENDERED
        <EnumMessage(0)> CHANGE_AMOUNT
        <EnumMessage(1)> ORDER_CLOSED_INDICATOR
        <EnumMessage(0)> OPEN_PRICED_ITEM
        <EnumMessage(8)> FIXED_PERCENT_DISCOUNT
        <EnumMessage(0)> OPEN_PERCENT_DISCOUNT
        <EnumMessage(0)> FIXED_DOLLAR_DISCOUNT
        <EnumMessage(0)> OPEN_DOLLAR_DISCOUNT
        <EnumMessage(0)> INSERT_ORDER_INDICATOR
        <EnumMessage(0)> NON_FOOD_ITEM
        <EnumMessage(10)> GIFT_CERTIFICATES_SOLD
        <EnumMessage(0)> ORDER_TOTALED_INDICATOR
        <EnumMessage(0)> OVERRING_PERFORMED_INDICATOR
        <EnumMessage(0)> FOREIGN_CURRENCY_KEY
        <EnumMessage(3)> PERCENT_DISCOUNT_TOTAL
        <EnumMessage(0)> CREDIT_CARD_KEY
        <EnumMessage(0)> FIXED_MANAGER_PERCENT_DISCOUNT
        <EnumMessage(0)> OPEN_MANAGER_PERCENT_DISCOUNT
        <EnumMessage(0)> FIXED_MANAGER_DOLLAR_DISCOUNT
        <EnumMessage(0)> OPEN_MANAGER_DOLLAR_DISCOUNT
        <EnumMessage(0)> FIXED_PLUS_PERCENT_MARKUP
        <EnumMessage(0)> OPEN_PLUS_PERCENT_MARKUP
        <EnumMessage(0)> PLUS_PERCENT_TOTAL
        <EnumMessage(0)> ORDER_PHONED_IN_INDICATOR
        <EnumMessage(3)> REFUNDED_ORDER_INDICATOR
        <EnumMessage(0)> SOLD_ORDER_WASTED_INDICATOR
        <EnumMessage(0)> UNSOLD_ORDER_WASTED_INDICATOR
        <EnumMessage(0)> FIXED_VOUCHER_KEY
        <EnumMessage(0)> OPEN_VOUCHER_KEY
        <EnumMessage(3)> VOUCHER_EXCESS
        <EnumMessage(0)> FIXED_LIMITED_PERCENT_DISCOUNT
        <EnumMessage(0)> OPEN_LIMITED_PERCENT_DISCOUNT
        <EnumMessage(0)> FIXED_LIMITED_MANAGER_PERCENT_DISCOUNT
        <EnumMessage(0)> OPEN_LIMITED_MANAGER_PERCENT_DISCOUNT
        <EnumMessage(0)> PARKED_ORDER_INDICATOR
        <EnumMessage(0)> CREW_OVERRING_INDICATOR
        <EnumMessage(5)> GIFT_CERTIFICATES_REDEEMED
        <EnumMessage(0)> GST_TAX_TOTAL
        <EnumMessage(0)> CASHIER_LOGGED_IN
        <EnumMessage(0)> PROVINCIAL_TAX_FCN
        <EnumMessage(0)> PROVINCIAL_TAX_BWS
        <EnumMessage(5)> EFT_TENDER_KEY
        <EnumMessage(0)> COMBO_MEAL
        <EnumMessage(0)> STORE_ID
        <EnumMessage(9)> START_OF_BUSINESS
        <EnumMessage(11)> END_OF_BUSINESS
        <EnumMessage(0)> PAID_ON_CASHIER
        <EnumMessage(0)> TRAY_START
        <EnumMessage(0)> TRAY_RECEIPT_DONE
        <EnumMessage(0)> ORDER_RECEIPT_DONE
        <EnumMessage(0)> REGISTER_REBOOTED
        <EnumMessage(0)> PROCESSING_ABORTED
        <EnumMessage(0)> TLD_SUMMARY
        <EnumMessage(0)> VAT_GROUP_TAX
        <EnumMessage(0)> CREDIT_REDEMPTION
        <EnumMessage(0)> PERCENT_LOYALTY_DISCOUNT
        <EnumMessage(0)> DOLLAR_LOYALTY_DISCOUNT
        <EnumMessage(0)> MENU_ITEM
        <EnumMessage(0)> MENU_KEY
        <EnumMessage(0)> MENU_MODIFIER
        <EnumMessage(0)> MENU_SPEED_KEY
        <EnumMessage(0)> MENU_PERCENT_DISCOUNT
        <EnumMessage(0)> MENU_DOLLAR_DISCOUNT
        <EnumMessage(0)> MENU_CURRENCY
        <EnumMessage(0)> MENU_CONDIMENT
        <EnumMessage(0)> MENU_PERCENT_MARKUP
        <EnumMessage(0)> MENU_VOUCHER
        <EnumMessage(0)> MENU_GIFT_SOLD
        <EnumMessage(0)> MENU_GIFT_REDEEMED
        <EnumMessage(0)> PARAMETER_VAT_RATE
        <EnumMessage(0)> PARAMETER_PROVINCIAL
        <EnumMessage(0)> PARAMETER_US_TABLES
        <EnumMessage(0)> PARAMETER_TAX_DESTINATIONS
        <EnumMessage(0)> PARAMETER_GENERAL
        <EnumMessage(0)> GUEST_RECEIPT
        <EnumMessage(0)> GUEST_RECEIPT_DOUBLE_WIDE
        <EnumMessage(0)> POS_RECEIPT_LITERALS
        <EnumMessage(0)> POS_SALES
        <EnumMessage(0)> POS_COUPON
        <EnumMessage(0)> POS_LOYALTY_DISCOUNT
        <EnumMessage(0)> POS_FOREIGN_CURRENCY
        <EnumMessage(0)> BLOCK_SEQUENCER
        <EnumMessage(0)> POS_GIFT_REDEEMED
        <EnumMessage(3)> LOYALTY_CARD
        <EnumMessage(0)> FAMILY_GROUP_NAME
        <EnumMessage(0)> SUGGESTIVE_SELL_NAME
        <EnumMessage(0)> CONCEPT_NAME
        <EnumMessage(0)> WHO_WHEN_WHERE
        <EnumMessage(0)> POS_SALES_LITERALS
        <EnumMessage(0)> BLOCK_END
        <EnumMessage(0)> POS_VOUCHER
        <EnumMessage(0)> POS_GIFT_SOLD
        <EnumMessage(0)> POS_PRE_VAT
        <EnumMessage(0)> FILE_VALIDATION
        <EnumMessage(0)> MENU_CREDIT
        <EnumMessage(0)> POS_CREDIT
        <EnumMessage(0)> POS_NATIVE
        <EnumMessage(0)> GUEST_RECEIPT_FOOTER
        <EnumMessage(0)> GUEST_RECEIPT_FOOTER_DBLW
        <EnumMessage(0)> OFFLINE_SALES_INDICATOR
        <EnumMessage(0)> COLOMBIA_ORDER_NUMBER_TLD
        <EnumMessage(0)> COLOMBIA_GUEST_RECEIPT_TLD
        <EnumMessage(7)> START_ORDER_TLD
        <EnumMessage(19)> DRAWER_PULL_TLD
        <EnumMessage(0)> MISCELLANEOUS_INCOME_TLD
        <EnumMessage(19)> PAID_OUT_TLD
        <EnumMessage(0)> ORDER_CLEARED_TLD
        <EnumMessage(0)> TRAY_TOTAL_TLD
        <EnumMessage(0)> CREDIT_TRANSACTION
        <EnumMessage(0)> RUC_USER_TAX_ID_TLD
        <EnumMessage(0)> RUC_CUSTOMER_NAME_TLD
        <EnumMessage(0)> ANNUAL_TICKET_TLD
        <EnumMessage(0)> TANDEM_ORDER_TLD
        <EnumMessage(0)> STAGING_ORDER
        <EnumMessage(0)> STAGING_MAKE
        <EnumMessage(0)> STAGING_WASTE_REQ
        <EnumMessage(0)> STAGING_WASTE
        <EnumMessage(0)> STAGING_MODE
        <EnumMessage(0)> STAGING_DISTRIBUTION
        <EnumMessage(0)> SHIFT_CLOSE
        <EnumMessage(0)> CREDIT_ORDER_REFUND_TLD
        <EnumMessage(0)> CREDIT_CARD_INFO_TLD
        <EnumMessage(0)> CREDIT_TRANSACTION_ID_TLD
        <EnumMessage(0)> RECEIPT_ORDER_NUMBER_TLD
        <EnumMessage(0)> DEBIT_CARD_CASH_BACK_TLD
        <EnumMessage(0)> GIFT_CARD_BALANCE_TLD
        <EnumMessage(0)> GIFT_CARD_DATA_TLD
        <EnumMessage(0)> GIFT_CARD_ISSUE_TLD
        <EnumMessage(0)> ASSEMBLY_RECALL_TLD
        <EnumMessage(0)> TIME_CHANGE_TLD
        <EnumMessage(0)> BATCH_CLOSE_REQUEST
        <EnumMessage(0)> BATCH_CLOSE_STATUS
        <EnumMessage(0)> UNJOURNALED_ORDER_TLD
        <EnumMessage(3)> LCU_ROUNDING_TLD
        <EnumMessage(0)> VAT_TAX_REDUCTION
        <EnumMessage(0)> CASHIER_SHIFT_TLD = 149
        <EnumMessage(0)> CASHIER_MISC_TLD
        <EnumMessage(0)> CASHIER_FOREIGN_TLD
        <EnumMessage(0)> CASHIER_DISCOUNT_TLD
        <EnumMessage(0)> CASHIER_CREDIT_TLD

    End Enum

    ' Force the message length checking functionality to be explicit.
    Public Class EnumMessage
        Inherits Attribute
        Private _length As Short
        Public Sub New(ByVal length As Short)
            _length = length
        End Sub
        Public ReadOnly Property Length As Short
            Get
                Return _length
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Returns False when the type has no field (an undefined number), has no EnumMessage, or
    ''' has fewer elements than a non-zero declared length. Example: AMOUNT_TENDERED declares 3,
    ''' so a two-element message logs a warning. ProcessDataPacket ignores the result.
    ''' </summary>
    Private Function CheckLength(ByVal messageLength As Integer, ByVal message As MessageType) As Boolean

        Dim result As Boolean

        Dim fieldInfo As Reflection.FieldInfo = GetType(MessageType).GetField(message.ToString)
        If fieldInfo Is Nothing Then
            LogEvent(EventLogEntryType.Warning, "No message length information for message type:[{0}:{1}]", CInt(message), message.ToString)
            result = False
        Else
            Dim encAttrib As ParExalt4.EnumMessage
            Dim customAttributes() As Object = fieldInfo.GetCustomAttributes(GetType(ParExalt4.EnumMessage), True)
            If (customAttributes Is Nothing OrElse customAttributes.Length <= 0) Then
                LogEvent(EventLogEntryType.Warning, "No attribute information for message type:[{0}:{1}]", CInt(message), message.ToString)
                result = False
            Else
                encAttrib = CType(customAttributes(0), ParExalt4.EnumMessage)
                ' A declared length of 0 accepts any length.
                If encAttrib.Length > 0 AndAlso messageLength < encAttrib.Length Then
                    LogEvent(EventLogEntryType.Warning, "Invalid length=[{0}] for message type:[{1}:{2}]. Expected=[{3}]", messageLength, CInt(message), message.ToString, encAttrib.Length)
                    result = False
                Else
                    result = True
                End If
            End If
        End If
        Return result

    End Function

    ' Message handler key value table.
    Private Sub InitMessageHandlers()
        ' Dictionary.Add throws on a repeated key, so each type may appear here only once;
        ' several types may share one handler. A type left out is parsed but ignored.
        messageHandlers.Add(MessageType.START_OF_BUSINESS, AddressOf HandleStartOfBusiness)
        messageHandlers.Add(MessageType.END_OF_BUSINESS, AddressOf HandleEndOfBusiness)
        messageHandlers.Add(MessageType.DRAWER_PULL_TLD, AddressOf HandleDrawerPull)
        messageHandlers.Add(MessageType.PAID_OUT_TLD, AddressOf HandlePaidOut)
        messageHandlers.Add(MessageType.MISCELLANEOUS_INCOME_TLD, AddressOf HandleMiscIncome)
        messageHandlers.Add(MessageType.SHIFT_CLOSE, AddressOf HandleShiftClose)
        messageHandlers.Add(MessageType.CASHIER_SHIFT_TLD, AddressOf HandleCashierClose)
        messageHandlers.Add(MessageType.START_ORDER_TLD, AddressOf HandleOrderStart)
        messageHandlers.Add(MessageType.ORDER_CLOSED_INDICATOR, AddressOf HandleOrderClosed)
        messageHandlers.Add(MessageType.TLD_SUMMARY, AddressOf HandleTldSummary)
        messageHandlers.Add(MessageType.REGISTER_TYPE, AddressOf HandleRegisterType)
        messageHandlers.Add(MessageType.REGISTER_NUMBER, AddressOf HandleRegisterNumber)
        messageHandlers.Add(MessageType.CASHIER_LOGGED_IN, AddressOf HandleCashierLogIn)
        messageHandlers.Add(MessageType.AMOUNT_TENDERED, AddressOf HandleAmountTendered)
        messageHandlers.Add(MessageType.TIME_STAMP, AddressOf HandleTimeStamp)
        messageHandlers.Add(MessageType.OVERRING_PERFORMED_INDICATOR, AddressOf HandleOverring)
        messageHandlers.Add(MessageType.REFUNDED_ORDER_INDICATOR, AddressOf HandleRefund)
        messageHandlers.Add(MessageType.ITEM_ORDER, AddressOf HandleItem)
        messageHandlers.Add(MessageType.OPEN_PRICED_ITEM, AddressOf HandleItem)
        messageHandlers.Add(MessageType.NON_FOOD_ITEM, AddressOf HandleItem)
        messageHandlers.Add(MessageType.COMBO_MEAL, AddressOf HandleCombo)
        messageHandlers.Add(MessageType.PRE_DISCOUNTED_ORDER_TOTAL, AddressOf HandlePreDiscountedOrderTotal)
        messageHandlers.Add(MessageType.ORDER_TAX_TOTAL, AddressOf HandleTaxAmount)
        messageHandlers.Add(MessageType.LCU_ROUNDING_TLD, AddressOf HandleLCURounding)
        messageHandlers.Add(MessageType.GROSS_ORDER_TOTAL, AddressOf HandleGrossOrderTotal)
        messageHandlers.Add(MessageType.VOUCHER_EXCESS, AddressOf HandleVoucherExcess)
        messageHandlers.Add(MessageType.FIXED_PERCENT_DISCOUNT, AddressOf HandleDiscountPercentage)
        messageHandlers.Add(MessageType.PERCENT_DISCOUNT_TOTAL, AddressOf HandlePercentDiscountTotal)
        messageHandlers.Add(MessageType.FIXED_DOLLAR_DISCOUNT, AddressOf HandleDollarDiscount)
        messageHandlers.Add(MessageType.OPEN_DOLLAR_DISCOUNT, AddressOf HandleDollarDiscount)
        messageHandlers.Add(MessageType.GIFT_CERTIFICATES_SOLD, AddressOf HandleGiftCertificatesSold)
        messageHandlers.Add(MessageType.GIFT_CERTIFICATES_REDEEMED, AddressOf HandleGiftCertificatesRedeemed)
        messageHandlers.Add(MessageType.EFT_TENDER_KEY, AddressOf HandleEftTender)
        messageHandlers.Add(MessageType.CREDIT_CARD_KEY, AddressOf HandleCreditCard)
        messageHandlers.Add(MessageType.LOYALTY_CARD, AddressOf HandleLoyaltyCard)
        messageHandlers.Add(MessageType.RUC_USER_TAX_ID_TLD, AddressOf HandlePostCode)
        messageHandlers.Add(MessageType.ORDER_TOTALED_INDICATOR, AddressOf HandleTotalOrderIndicator)
    End Sub

    Private Function HandleOrderStart(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        ' Every sale handler needs this to have run earlier in the packet. A second
        ' START_ORDER_TLD discards the earlier sale.
        dataTransaction.sale = New Sale(data)
        Return True
    End Function

    Private Function HandleOrderClosed(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        dataTransaction.sale.orderClosed = True
        Return True
    End Function

    Private Function HandleCashierLogIn(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        ' A second log-in replaces the stored cashier after logging a warning.
        If dataTransaction.sale.employeeNumber > 0 OrElse (Not String.IsNullOrEmpty(dataTransaction.sale.employeeName)) Then
            LogEvent(EventLogEntryType.Warning, "Cashier details already set. Employee#: {0} Name:[{1}]", dataTransaction.sale.employeeNumber, dataTransaction.sale.employeeName)
        End If
        dataTransaction.sale.employeeNumber = data(2)
        dataTransaction.sale.employeeName = data(3)
        Return True
    End Function

    Private Function HandleAmountTendered(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        dataTransaction.sale.amountTendered = True
        Return True
    End Function

    Private Function HandleRegisterType(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean

        Try
            ' Caught here, so a bad type is logged and the packet goes on; the caller ignores
            ' the False.
            dataTransaction.sale.registerType = CInt(data(2))
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred parsing register type:[{0}]. Exception: {1}", data(2), ex.ToString)
            Return False
        End Try

        Return True
    End Function

    Private Function HandleRegisterNumber(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean

        Try
            ' REGISTER_TYPE must arrive before REGISTER_NUMBER for this test to see the new
            ' type. With the setting on, an order journaled by a drive-thru cashier register
            ' but typed as order taker keeps the journaled register id.
            If (LiveLinkConfiguration.PARDriveThruUseJournalRegisterID AndAlso
                dataTransaction.sale.journaledRegisterType = RegisterType.DriveThruCashier AndAlso
                dataTransaction.sale.registerType = RegisterType.DriveThruOrderTaker) Then
                Return True
            Else
                dataTransaction.sale.registerId = data(2)
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred parsing register number:[{0}]. Exception: {1}", data(2), ex.ToString)
            Return False
        End Try

        Return True
    End Function

    Private Function HandleOverring(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        dataTransaction.sale.overring = True
        Return True
    End Function

    Private Function HandleRefund(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        dataTransaction.sale.refund = True
        ' CInt throws on non-numeric text, and that exception fails the packet.
        dataTransaction.sale.refundNumber = CInt(data(2))
        Return True
    End Function

    Private Function HandleTimeStamp(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean

        Try

            Dim serviceTime As New ServiceTime(data)

            ' Track transactions that have been sent with the same POSTransactionId that is more than a specified number of hours apart.
            If (LiveLinkConfiguration.ParExaltValidateTransactionTime AndAlso serviceTime.type = TimeStamp.OrderTotal) Then
                ' TotalHours is the whole gap, negative when the stamp is earlier.
                ' When the shift happens, the first poll date is kept in replacedPollDate so
                ' ProcessSale can still match it.
                If serviceTime.time.Subtract(dataTransaction.sale.pollDate).TotalHours > LiveLinkConfiguration.ParExaltValidateTransactionTimeThreshold Then
                    dataTransaction.sale.replacedPollDate = dataTransaction.sale.pollDate
                    dataTransaction.sale.pollDate = serviceTime.time
                End If
            End If

            ' Capture the poll date and replaced poll date when the first item is received.
            If serviceTime.type = TimeStamp.FirstItem OrElse
                (dataTransaction.sale.pollDate = DateTime.MinValue AndAlso serviceTime.type = TimeStamp.OrderTotal) Then
                ' FirstItem always sets both dates, even after an OrderTotal shift; OrderTotal
                ' sets them only when no date has been seen. When both dates are equal, the
                ' second uniqueness check in ProcessSale repeats the first.
                dataTransaction.sale.pollDate = serviceTime.time
                dataTransaction.sale.replacedPollDate = serviceTime.time
            End If

            ' Every stamp is kept, repeats of a type included, and each becomes its own
            ' service row.
            dataTransaction.sale.serviceTimes.Add(serviceTime)

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occured parsing time stamp. Exception: {0}", ex.ToString)
            Return False
        End Try

        Return True
    End Function

    Private Function HandleTldSummary(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        dataTransaction.sale.tldSummary = True
        Return True
    End Function

    Private Function HandleItem(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        dataTransaction.sale.items.Add(New Item(data))
        Return True
    End Function

    Private Function HandleCombo(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        Dim combo As New Combo(data)
        With combo
            ' The combo becomes one parent Item at the combo price, with deletion and promo
            ' counts netted. No modifiers are carried at this level.
            Dim cItem As New Item(.Description, .Before, .After, .Quantity, .ComboPrice, .PromoBefore, .PromoAfter, .PromoQuantity, Nothing)
            ' Add replacement items as child items to the combo item.
            If cItem.AllDeletions = 0 OrElse cItem.Quantity > 0 Then
                ' Children are added only when the combo is not fully deleted, so AddItem
                ' never needs a parent row that was not written.
                For Each replacementItem As ReplacementItem In combo.ReplacementItems
                    Dim multiplier As Integer = 1
                    If replacementItem.ReplacementType = ReplacementItem.Type.Subtract Then
                        multiplier = -1
                    End If
                    ' A child's quantity is the replacement quantity times the combo's net
                    ' quantity: 1 drink in a combo sold twice gives 2. Children have no
                    ' deletion or promo counts of their own, and a Subtract replacement is
                    ' priced negative.
                    cItem.ChildItems.Add(New Item(replacementItem.Description, 0, 0, replacementItem.Quantity * cItem.Quantity, replacementItem.Price * multiplier, 0, 0, 0, replacementItem.Modifiers))
                Next
            End If
            dataTransaction.sale.items.Add(cItem)
        End With
        Return True
    End Function

    Private Function HandlePreDiscountedOrderTotal(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        ' The last value wins. It is written as the amount of the Refunds and Overring rows.
        dataTransaction.sale.preDiscountedOrderTotal = data(2)
        Return True
    End Function

    Private Function HandleTaxAmount(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        ' Adds rather than replaces, so several tax messages in one order are summed.
        dataTransaction.sale.taxAmount += CDec(data(2))
        Return True
    End Function

    Private Function HandleLCURounding(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        ' Summed over every rounding message in the order.
        dataTransaction.sale.lcuRounding += CDec(data(2))
        Return True
    End Function

    Private Function HandleGrossOrderTotal(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        ' The last GROSS_ORDER_TOTAL in the order wins.
        dataTransaction.sale.grossOrderTotal = data(2)
        Return True
    End Function

    Private Function HandleVoucherExcess(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        Dim voucherExcess As Decimal = data(2)
        If voucherExcess <> 0 Then
            dataTransaction.sale.voucherExcess += voucherExcess
        End If
        Return True
    End Function

    Private Function HandleDiscountPercentage(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        ' Ignore all discounts with a non-zero limit.
        If CInt(data(3)) = 0 AndAlso CInt(data(4)) = 0 Then
            ' The percentage waits here until PERCENT_DISCOUNT_TOTAL arrives, so
            ' FIXED_PERCENT_DISCOUNT must come first to name the discount. A later one
            ' overwrites an unused earlier one.
            dataTransaction.sale.discountPercentage = data(6)
        End If
        Return True
    End Function

    Private Function HandlePercentDiscountTotal(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        Dim discountTotal As Decimal = data(2)
        ' A zero total writes nothing and leaves the pending percentage for the next total.
        If discountTotal <> 0 Then
            dataTransaction.sale.discounts.Add(New Discount(discountTotal, dataTransaction.sale.discountPercentage))
            ' Cleared so a second total without its own percentage message gets an empty
            ' description.
            dataTransaction.sale.discountPercentage = 0
        End If
        Return True
    End Function

    Private Function HandleDollarDiscount(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        If CInt(data(3)) = 0 AndAlso CInt(data(4)) = 0 Then
            ' The amount comes from field 6, quantity from field 2, description from field 5
            ' and id from field 7. As for percent discounts, fields 3 and 4 must both be 0.
            dataTransaction.sale.discounts.Add(New Discount(data(6), data(2), data(5), data(7)))
        End If
        Return True
    End Function

    Private Function HandleGiftCertificatesSold(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        ' Net quantity is the sold count minus the two deletion fields: 3, 1, 0 gives 2. The
        ' same amount and description apply to the promotional count from fields 5 to 7.
        Dim quantity As Decimal = Decimal.Subtract(Decimal.Subtract(CDec(data(2)), CDec(data(3))), CDec(data(4)))
        Dim amount As Decimal = CDec(data(9))
        ' Do not include promotional gift certificates.
        If amount <> 0 AndAlso quantity <> 0 Then
            dataTransaction.sale.giftCertificatesSold.Add(New GiftCertificate(amount, quantity, data(8)))
        End If
        ' Promotional certificates go to their own list and are written as
        ' PromoGiftCertificateSold.
        quantity = Decimal.Subtract(Decimal.Subtract(CDec(data(5)), CDec(data(6))), CDec(data(7)))
        If amount <> 0 AndAlso quantity <> 0 Then
            dataTransaction.sale.giftCertificatesPromoSold.Add(New GiftCertificate(amount, quantity, data(8)))
        End If
        Return True
    End Function

    Private Function HandleTotalOrderIndicator(ByVal dataTransaction As DataTransaction, ByVal data As IList(Of String)) As Boolean
        ' Fewer than three elements returns False, which the caller does not check, so the
        ' message is just skipped.
        If data.Count < 3 Then
            Return False
        Else
            ' Any number parses, including one with no member; such a value falls to
            ' CounterService in ConvertRegisterTypeToPosServiceType. Text that matches no name
            ' throws and fails the packet.
            Dim indicator As OrderTotalIndicator = CInt([Enum].Parse(GetType(OrderTotalIndicator), data(2)))
            dataTransaction.sale.orderTotalIndicators.Add(indicator)
        End If
        Return True
    End Function

    'NOTE: This message type was designed to report all gift certificates redeemed as one airtran record.
    'But due to limitations of Par, it is being captured as individual gift certificate records and shouldn't sum to zero unlike gift certificates sold.
    Private Function HandleGiftCertificatesRedeemed(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        ' Amount is field 4, quantity field 2 and description field 3. A zero amount or
        ' quantity writes nothing.
        Dim amount As Decimal = CDec(data(4))
        Dim quantity As Decimal = CDec(data(2))
        If amount <> 0 AndAlso quantity <> 0 Then
            dataTransaction.sale.giftCertificatesRedeemed.Add(New GiftCertificate(amount, quantity, data(3)))
        End If
        Return True
    End Function

    Private Function HandleEftTender(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        ' Tender type from field 2, amount from field 3, cash out from field 4.
        dataTransaction.sale.eftTenders.Add(New EFTTender(data(3), data(4), CInt(data(2))))
        Return True
    End Function

    Private Function HandleCreditCard(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        ' Quantity from field 2, PIN text from field 3, amount from field 4. The PIN text
        ' becomes the PluCode of the payment row.
        dataTransaction.sale.creditCardTenders.Add(New CreditCardTender(data(2), data(4), data(3)))
        Return True
    End Function

    Private Function HandleLoyaltyCard(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        dataTransaction.sale.loyaltyCard = data(2)
        ' A card number that is not an Integer leaves loyaltyId at 0; the text is still
        ' written.
        Integer.TryParse(data(2), dataTransaction.sale.loyaltyId)
        Return True
    End Function

    Private Function HandlePostCode(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        dataTransaction.sale.postCode = data(2)
        ' "0" stands for no post code: no PostCode row is written and the header's CustomerID
        ' stays empty.
        If dataTransaction.sale.postCode = "0" Then
            dataTransaction.sale.postCode = String.Empty
        End If
        Return True
    End Function

    Private Function HandleStartOfBusiness(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        dataTransaction.startOfDay = New StartOfDay(data)
        Return True
    End Function

    Private Function HandleEndOfBusiness(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        dataTransaction.endOfDay = New EndOfDay(data)
        Return True
    End Function

    Private Function HandleDrawerPull(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        dataTransaction.drawerPull = New DrawerPull(data)
        Return True
    End Function

    Private Function HandlePaidOut(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        ' Any version other than Version1 uses the default layout.
        Select Case _version
            Case PosVersion.Version1
                dataTransaction.paidOut = New PaidOutVersionOne(data)
            Case Else ' PosVersion.Version2
                dataTransaction.paidOut = New PaidOutDefault(data)
        End Select
        Return True
    End Function
    Private Function HandleMiscIncome(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        dataTransaction.miscIncome = New MiscIncome(data)
        Return True
    End Function

    Private Function HandleShiftClose(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        dataTransaction.shiftClose = New ShiftClose(data)
        Return True
    End Function

    Private Function HandleCashierClose(ByVal dataTransaction As DataTransaction, ByVal data As List(Of String)) As Boolean
        dataTransaction.cashierCloses.Add(New CashierClose(data))
        Return True
    End Function

    Private Shared Function CreateDateTime(ByVal data As List(Of String), ByVal startIndex As Integer) As DateTime
        ' The year is "2" followed by the journal's year padded to three digits. Month, day,
        ' hour, minute and second come from the next five elements, so six elements from
        ' startIndex are required. Example: "24","3","7","14","5","9" gives 2024-03-07
        ' 14:05:09, and "124" as the year would give 2124. Non-numeric or out-of-range parts
        ' throw.
        Return New DateTime(CInt(Millenium + data(startIndex).PadLeft(3, "0")), data(startIndex + 1), data(startIndex + 2), data(startIndex + 3), data(startIndex + 4), data(startIndex + 5))
    End Function

    ''' <summary>
    ''' Splits one journal line on commas, but a group starting with "[" or "{" is kept whole up
    ''' to its first closing bracket, commas included, and the comma after it is dropped.
    ''' Example: "5,2,[,+,Onion,,0.25,],X" gives "5", "2", "[,+,Onion,,0.25,]", "X". Empty
    ''' fields survive ("a,,b" gives "a", "", "b"), and a trailing comma adds no empty element.
    ''' Brackets do not nest: the first closer ends the group.
    ''' </summary>
    Private Shared Function SplitElements(ByVal Line As String) As List(Of String)
        Dim List As New List(Of String), cutposition As Integer, newElement As String
        Line = Trim(Line)
        If Left(Line, 1) = "," Then Line = Mid(Line, 2)
        While Line.Length > 0
            Select Case Line.Substring(0, 1) '(if leading char is a squirly brace get everything)
                Case "["   'if leading character is a square brace get up to closing brace
                    cutposition = Line.IndexOf(New [String]("]".ToCharArray)) + 1 'substring ends at position of closing bracket (posn starts at 0 so add 1)
                Case "{"
                    cutposition = Line.IndexOf(New [String]("}".ToCharArray)) + 1 'substring ends at position of closing bracket (posn starts at 0 so add 1)
                Case Else
                    cutposition = (Line.IndexOf(","))
            End Select
            If cutposition > -1 Then
                newElement = Line.Substring(0, cutposition).Trim
                If cutposition + 1 <= Line.Length Then
                    Line = Line.Substring(cutposition + 1)
                Else
                    Line = ""
                End If
            Else
                newElement = Line
                Line = ""
            End If
            List.Add(newElement)
        End While
        Return List
    End Function

#End Region

#Region "RecordProcessing"
    ''' <summary>
    ''' Clearing transactionIDs first lets CloseDB tell that nothing was written for this
    ''' packet. Sections run in a fixed order, each with its own transaction id when written:
    ''' start of day, sale, end of day, drawer pull, paid out, misc income, shift close, cashier
    ''' closes.
    ''' </summary>
    Private Sub ProcessParsedData(ByVal dataTransaction As DataTransaction)

        ' Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
        ' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.
        Dim data As DataTransaction = dataTransaction

        ' New transaction.
        transactionID = 0
        transactionIDs.Clear()

        ' Start of day.
        If data.startOfDay IsNot Nothing Then
            AddStartOfDay(data.startOfDay)
        End If

        ' Sale.
        If data.sale IsNot Nothing Then
            ' The flag is worked out from the final register type and the last order-total
            ' indicator, and is written on the sale header.
            data.sale.flag = ConvertRegisterTypeToPosServiceType(data.sale.registerType, data.sale.orderTotalIndicators)
            ProcessSale(data.sale)
        End If

        ' End of day.
        If data.endOfDay IsNot Nothing Then
            AddEndOfDay(data.endOfDay)
        End If

        ' Drawer pull.
        If data.drawerPull IsNot Nothing Then
            AddDrawerPull(data.drawerPull)
        End If

        ' Paid out.
        If data.paidOut IsNot Nothing Then
            AddPaidOut(data.paidOut)
        End If

        ' Miscellaneous income.
        If data.miscIncome IsNot Nothing Then
            AddMiscIncome(data.miscIncome)
        End If

        ' Shift close.
        If data.shiftClose IsNot Nothing Then
            AddShiftClose(data.shiftClose)
        End If

        ' Cashier closes.
        If data.cashierCloses.Count > 0 Then
            AddCashierCloses(data.cashierCloses)
        End If

        data = Nothing

    End Sub

    ''' <summary>
    ''' An order is new only if it matches neither its poll date nor its replaced poll date.
    ''' </summary>
    Private Sub ProcessSale(ByVal sale As Sale)
        Dim data As Sale = sale

        ' Add the order to the database if it has not been previously rejournaled.
        If CheckUnique(data.posTransactionId, data.pollDate, data.registerId, data.journaledRegisterId) AndAlso
            CheckUnique(data.posTransactionId, data.replacedPollDate, data.registerId, data.journaledRegisterId) Then

            ' Among new orders, a non-zero rejournal flag marks a copy, and nothing is written
            ' for it.
            If data.rejournal = 0 Then ' Rejournal denotes a duplicate order transaction.
                ' Training orders get only a header and a Training row, never items or
                ' tenders.
                If data.registerType <> RegisterType.Training Then
                    ' A new overring is written as a header plus an Overring row at the
                    ' pre-discounted total.
                    If data.overring Then
                        AddOverring(sale)
                    Else
                        AddSale(sale)
                    End If
                Else
                    'As per Pending Reports, training orders to be grossed.
                    AddTraining(sale)
                End If
            End If
        Else
            ' The order has been previously rejournaled.
            If data.overring Then
                ' An overring of an order already stored gets a reversing copy of the stored
                ' rows. Any other repeat is dropped.
                AddRejournalOverring(sale)
            End If
        End If

        data = Nothing

    End Sub

    ''' <summary>
    ''' Inserts standard sale data into the temporary sales table. 
    ''' </summary>
    ''' <param name="sale">The parsed Par sale data, from which to extract the sale data.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>

    Private Sub AddSale(ByVal sale As Sale)
        Dim data As Sale = sale
        Dim multiplier As Decimal

        ' Create a new transaction for this sale.
        transactionID = GetTransactionId()

        ' Refunds flip the sign of every amount and count below. AddGiftCertificates,
        ' AddEftTenders and AddCreditCardTenders work out the sign again from the same flag.
        If data.refund Then
            multiplier = -1
        Else
            multiplier = 1
        End If

        ' Add the header record.
        AddRowDB(RecordType.Header, String.Empty, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, data.grossOrderTotal * multiplier, IIf(sale.items.Count > 0, multiplier, 0), String.Empty, 0, data.postCode, data.flag, 0, Nothing, True, Nothing, Synced.TemporarySynced)

        ' Add the loyalty card number.
        If Not String.IsNullOrEmpty(data.loyaltyCard) Then
            ' The card number goes into both PluCode and CustomerID. This row also restarts
            ' SequenceNO at 0.
            AddRowDB(RecordType.Control, RecordSubType.LoyaltyCard, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, 0, 0, data.loyaltyCard, 0, data.loyaltyCard, 0, 0, Nothing, True, Nothing, Synced.TemporarySynced)
        End If

        ' Add the postCode.
        If Not String.IsNullOrEmpty(data.postCode) Then
            AddRowDB(RecordType.Control, RecordSubType.PostCode, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, 0, 0, data.postCode, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If

        ' Add the items.
        For Each item As Item In data.items
            ' parentId restarts for each top-level item, and AddItem fills it in for the
            ' children below.
            Dim parentId As Long? = Nothing

            AddItem(item, data, multiplier, parentId)
            ' Children use the parent's refund sign and point at its row id.
            For Each i As Item In item.ChildItems
                AddItem(i, data, multiplier, parentId)
            Next
        Next

        ' Add the discounts.
        For Each discount As Discount In data.discounts
            AddRowDB(RecordType.Financial, RecordSubType.Discount, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, discount.amount * multiplier, discount.quantity * multiplier, discount.description, discount.id, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        Next

        ' Add the voucher excess.
        If data.voucherExcess <> 0 Then
            AddRowDB(RecordType.Control, RecordSubType.VoucherExcess, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, data.voucherExcess * multiplier, 0, String.Empty, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If

        ' Add the rounding.
        If data.lcuRounding <> 0 Then
            AddRowDB(RecordType.Financial, RecordSubType.Rounding, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, data.lcuRounding * multiplier, 0, String.Empty, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If

        ' Add the tax amount.
        If data.taxAmount <> 0 Then
            AddRowDB(RecordType.Financial, RecordSubType.TaxAmount, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, data.taxAmount * multiplier, 0, String.Empty, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If

        ' Add the gift certificates.
        AddGiftCertificates(sale, transactionID)

        ' Add the Eft tenders.
        AddEftTenders(sale, transactionID)

        ' Add the credit card tenders.
        AddCreditCardTenders(sale, transactionID)

        ' Add service times for non-refund orders.
        If Not data.refund Then
            ' Refunds get no service times. A Refunds row with the unsigned pre-discounted
            ' total is written in their place.
            AddServiceTimes(sale, transactionID)
        Else
            AddRowDB(RecordType.Financial, RecordSubType.Refunds, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, data.preDiscountedOrderTotal, 0, String.Empty, 0, String.Empty, 0, 0, Nothing, True, Nothing, Synced.TemporarySynced)
        End If

        data = Nothing

    End Sub

    ''' <summary>
    '''      Inserts item data into the temporary sales table. 
    ''' </summary>
    ''' <param name="item">The parsed Par item data.</param>
    ''' <param name="sale">The parsed Par sale data.</param>
    ''' <param name="multiplier">The multiplier used for refund order adjustement.</param>
    ''' <param name="parentId">The key value of the header record.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>

    Private Sub AddItem(ByVal item As Item, ByVal sale As Sale, ByVal multiplier As Decimal, ByRef parentId As Long?)
        ' recordId stays -1 unless the row is written with getIdentity, which happens only for
        ' a top-level item that has child items.
        Dim recordId As Long = -1
        Dim i As Item = item
        Dim data As Sale = sale

        If i.AllDeletions = 0 OrElse i.Quantity > 0 Then
            ' The amount is unit price times net quantity times the refund sign: 3.50 at
            ' quantity 2 on a refund gives -7.00 and a count of -2. The last argument asks for
            ' the identity only for a parent with children.
            recordId = AddRowDB(RecordType.Item, String.Empty, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, i.Amount * CDec(i.Quantity) * multiplier, CDec(i.Quantity) * multiplier, i.Description, 0, String.Empty, 0, 0, parentId, False, Nothing, Synced.TemporarySynced, (Not parentId.HasValue AndAlso i.ChildItems.Count > 0))
        End If
        ' Deletion rows are written even when the item row is skipped, so deleted quantities
        ' are still recorded.
        If i.DeletionBefore <> 0 Then
            AddRowDB(RecordType.Control, RecordSubType.DeletionBefore, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, i.Amount * CDec(i.DeletionBefore) * multiplier, CDec(i.DeletionBefore) * multiplier, i.Description, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If
        If i.DeletionAfter <> 0 Then
            AddRowDB(RecordType.Control, RecordSubType.DeletionAfter, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, i.Amount * CDec(i.DeletionAfter) * multiplier, CDec(i.DeletionAfter) * multiplier, i.Description, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If

        ' Add modifiers.
        For Each modifier As Modifier In i.Modifiers
            If modifier.MustAddModifier Then
                ' The modifier row has amount 0 and a count equal to the item's net count.
                AddRowDB(RecordType.Item, String.Empty, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, 0, CDec(i.Quantity) * multiplier, modifier.Description, 0, String.Empty, 0, 0, parentId, False, Nothing, Synced.TemporarySynced)
            End If
            For Each condiment As Condiment In modifier.Condiments
                ' Substitute condiments are priced at their substitution price, all others at
                ' their unit price; both are multiplied by the net quantity and the sign.
                AddRowDB(RecordType.Item, String.Empty, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, If(modifier.modifiertype = Modifier.Type.Substitute, condiment.SubstitutionUnitPrice, condiment.UnitPrice) * CDec(i.Quantity) * multiplier, CDec(i.Quantity) * multiplier, condiment.Description, 0, String.Empty, 0, 0, parentId, False, Nothing, Synced.TemporarySynced)
                ' Condiment deletion rows use UnitPrice, also for substitutions.
                If i.DeletionBefore <> 0 Then
                    AddRowDB(RecordType.Control, RecordSubType.DeletionBefore, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, condiment.UnitPrice * CDec(i.DeletionBefore) * multiplier, CDec(i.DeletionBefore) * multiplier, condiment.Description, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
                End If
                If i.DeletionAfter <> 0 Then
                    AddRowDB(RecordType.Control, RecordSubType.DeletionAfter, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, condiment.UnitPrice * CDec(i.DeletionAfter) * multiplier, CDec(i.DeletionAfter) * multiplier, condiment.Description, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
                End If
            Next
            For Each condiment As Condiment In modifier.SubstitutionCondiments
                If modifier.modifiertype = Modifier.Type.Substitute Then
                    ' Each removed ingredient of a substitution is a zero-amount row with a
                    ' negative count: an item with a net quantity of 2 gives -2, or +2 on a
                    ' refund.
                    AddRowDB(RecordType.Item, String.Empty, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, 0, i.Quantity * -1 * multiplier, condiment.Description, 0, String.Empty, 0, 0, parentId, False, Nothing, Synced.TemporarySynced)
                End If
            Next
        Next

        ' Add free items.
        If i.PromoQuantity <> 0 Then
            ' The Free row is the promo quantity at the item price: 1 free at 3.50 gives 3.50.
            AddRowDB(RecordType.Financial, RecordSubType.Free, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, i.Amount * CDec(i.PromoQuantity) * multiplier, CDec(i.PromoQuantity) * multiplier, i.Description, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If

        ' Add promo deletion before .
        If i.PromoDeletionBefore <> 0 Then
            AddRowDB(RecordType.Control, RecordSubType.PromoDeletionBefore, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, i.Amount * CDec(i.PromoDeletionBefore) * multiplier, CDec(i.PromoDeletionBefore) * multiplier, i.Description, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If

        ' Add promo deletion after .
        If i.PromoDeletionAfter <> 0 Then
            AddRowDB(RecordType.Control, RecordSubType.PromoDeletionAfter, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, i.Amount * CDec(i.PromoDeletionAfter) * multiplier, CDec(i.PromoDeletionAfter) * multiplier, i.Description, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If

        data = Nothing

        ' parentId is ByRef. After the top-level item it holds that item's row id, so AddSale
        ' passes it to each child and their rows point at the parent. It is set after this
        ' item's own modifier rows, so those carry no ParentId. A top-level item without
        ' children leaves -1, which is not used. A fully deleted combo has no children, so -1
        ' never reaches a child row.
        If Not parentId.HasValue Then
            parentId = recordId
        End If

    End Sub

    ''' <summary>
    '''      Inserts eft tender data into the temporary sales table. 
    ''' </summary>
    ''' <param name="sale">The parsed Par sale data, to extract the eft tender records.</param>
    ''' <param name="transactionId">The transaction id for this order.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>
    Private Sub AddEftTenders(ByVal sale As Sale, ByVal transactionId As Long)
        Dim data As Sale = sale
        Dim multiplier As Decimal

        If data.refund Then
            multiplier = -1
        Else
            multiplier = 1
        End If

        ' Add the Eft tenders.
        For Each eftTender As EFTTender In sale.eftTenders

            ' Add payment info.
            AddRowDB(RecordType.Financial, RecordSubType.Payment, entityId, transactionId, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, eftTender.amount * multiplier, 1 * multiplier, eftTender.type.ToString, eftTender.type, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)

            ' Add cash out info.
            If eftTender.cashOut <> 0 Then
                ' Cash out is a second row, written only when non-zero, with the same type
                ' name and number. Each tender counts as 1, or -1 on a refund.
                AddRowDB(RecordType.Financial, RecordSubType.CashOut, entityId, transactionId, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, eftTender.cashOut * multiplier, 1 * multiplier, eftTender.type.ToString, eftTender.type, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
            End If
        Next

        data = Nothing

    End Sub

    ''' <summary>
    '''      Inserts credit card tender data into the temporary sales table. 
    ''' </summary>
    ''' <param name="sale">The parsed Par sale data, to extract the credit card tender records.</param>
    ''' <param name="transactionId">The transaction id for this order.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>
    Private Sub AddCreditCardTenders(ByVal sale As Sale, ByVal transactionId As Long)
        Dim data As Sale = sale
        Dim multiplier As Decimal

        If data.refund Then
            multiplier = -1
        Else
            multiplier = 1
        End If

        ' Add the credit card tenders.
        For Each creditCardTender As CreditCardTender In sale.creditCardTenders
            AddRowDB(RecordType.Financial, RecordSubType.Payment, entityId, transactionId, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, creditCardTender.amount * multiplier, creditCardTender.quantity * multiplier, creditCardTender.databasePin, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        Next

        data = Nothing

    End Sub

    ''' <summary>
    '''      Inserts service times into the temporary sales table. 
    ''' </summary>
    ''' <param name="sale">The parsed Par sale data, to extract the service time records.</param>
    ''' <param name="transactionId">The transaction id for this order.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>
    Private Sub AddServiceTimes(ByVal sale As Sale, ByVal transactionId As Long)
        Dim data As Sale = sale

        For Each serviceTime As ServiceTime In data.serviceTimes
            ' The stamp is written as dd-MMM-yyyy HH:mm:ss text in PluCode, with the type name
            ' as subtype.
            AddRowDB(RecordType.Service, serviceTime.type.ToString, entityId, transactionId, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, 0, 0, serviceTime.time.ToString("dd-MMM-yyyy HH:mm:ss"), 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        Next

        data = Nothing

    End Sub

    ''' <summary>
    '''      Inserts gift certificates data into the temporary sales table. 
    ''' </summary>
    ''' <param name="sale">The parsed Par sale data, to extract the gift certificate records.</param>
    ''' <param name="transactionId">The transaction id for this order.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>
    Private Sub AddGiftCertificates(ByVal sale As Sale, ByVal transactionId As Long)
        Dim data As Sale = sale
        Dim multiplier As Decimal

        If data.refund Then
            multiplier = -1
        Else
            multiplier = 1
        End If

        ' Add the gift certificates sold.
        For Each giftCertificate As GiftCertificate In data.giftCertificatesSold
            AddRowDB(RecordType.Financial, RecordSubType.GiftCertificateSold, entityId, transactionId, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, giftCertificate.amount * multiplier, giftCertificate.quantity * multiplier, giftCertificate.description, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        Next

        ' Add the promo gift certificates sold.
        For Each giftCertificate As GiftCertificate In data.giftCertificatesPromoSold
            AddRowDB(RecordType.Financial, RecordSubType.PromoGiftCertificateSold, entityId, transactionId, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, giftCertificate.amount * multiplier, giftCertificate.quantity * multiplier, giftCertificate.description, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        Next

        ' Add the gift certificates redeemed.
        For Each giftCertificate As GiftCertificate In data.giftCertificatesRedeemed
            AddRowDB(RecordType.Financial, RecordSubType.GiftCertificateRedeemed, entityId, transactionId, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, giftCertificate.amount * multiplier, giftCertificate.quantity * multiplier, giftCertificate.description, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        Next

        data = Nothing

    End Sub

    ''' <summary>
    ''' Inserts training order data into the temporary sales table. 
    ''' </summary>
    ''' <param name="sale">The parsed Par sale data, from which to extract the sale data.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>
    Private Sub AddTraining(ByVal sale As Sale)
        ' The header and the Training row both carry the gross total with no refund sign, and
        ' the header count is 0.
        Dim data As Sale = sale

        ' Create a new transaction for this sale.
        transactionID = GetTransactionId()

        ' Add the header record.
        AddRowDB(RecordType.Header, String.Empty, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, data.grossOrderTotal, 0, String.Empty, 0, String.Empty, data.flag, 0, Nothing, True, Nothing, Synced.TemporarySynced)

        ' Add the training info.
        AddRowDB(RecordType.Financial, RecordSubType.Training, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, data.grossOrderTotal, 0, String.Empty, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)

        data = Nothing

    End Sub

    ''' <summary>
    ''' Inserts overring order data into the temporary sales table. 
    ''' </summary>
    ''' <param name="sale">The parsed Par sale data, from which to extract the sale data.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>
    Private Sub AddOverring(ByVal sale As Sale)
        ' Both rows carry the pre-discounted total, and the header count is 0.
        Dim data As Sale = sale

        ' Create a new transaction for this sale.
        transactionID = GetTransactionId()

        ' Add the header record.
        AddRowDB(RecordType.Header, String.Empty, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, data.preDiscountedOrderTotal, 0, String.Empty, 0, String.Empty, data.flag, 0, Nothing, True, Nothing, Synced.TemporarySynced)

        ' Add the overring info.
        AddRowDB(RecordType.Financial, RecordSubType.Overring, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, data.preDiscountedOrderTotal, 0, String.Empty, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)

        data = Nothing

    End Sub

    ''' <summary>
    ''' Inserts refund order data into the temporary sales table. 
    ''' </summary>
    ''' <param name="sale">The parsed Par sale data, from which to extract the sale data.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>
    Private Sub AddRefund(ByVal sale As Sale)
        Dim data As Sale = sale

        ' Create a new transaction for this sale.
        transactionID = GetTransactionId()

        ' Add the header record.
        AddRowDB(RecordType.Header, String.Empty, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, data.grossOrderTotal, -1, String.Empty, 0, String.Empty, data.flag, 0, Nothing, True, Nothing, Synced.TemporarySynced)

        ' Add the refund info.
        AddRowDB(RecordType.Financial, RecordSubType.Refunds, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, data.grossOrderTotal, 0, String.Empty, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)

        data = Nothing

    End Sub

    ''' <summary>
    ''' Inserts rejournal overring order data into the temporary sales table. 
    ''' </summary>
    ''' <param name="sale">The parsed Par sale data, from which to extract the sale data.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>

    Private Sub AddRejournalOverring(ByVal sale As Sale)
        ' Here journaledRegisterId is an Integer, so CheckUniqueByReg takes the overload that
        ' also checks the journaled register in transitional mode. The reversal is written at
        ' most once per poll date and register.
        Dim data As Sale = sale

        ' Extract the header record into a new transaction and reverse the values.
        If CheckUniqueByReg(RecordSubType.Overring, data.pollDate, data.registerId, data.journaledRegisterId) Then
            transactionID = GetTransactionId()
            Dim sql As New System.Text.StringBuilder(1024)
            With sql
                ' Copies every non-service row of the stored version 0 order under the new
                ' transaction id. Count and amount are negated, TransactionVersion is 1 and
                ' Synced is 100, so CloseDB promotes the copy with the rest of the packet.
                .AppendFormat("INSERT INTO tbSalesMain (RecordType, TransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount, PollAmount, ClerkID, ClerkName, CustomerID, Synced, PluCodeID, PluCode, SequenceNO, Flag, ApplyTax, DateAdded, SubTypeDescription, POSTransactionID, TransactionVersion) {0}", vbCrLf)
                .AppendFormat("SELECT RecordType, @TransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount * -1, PollAmount * -1, ClerkID, ClerkName, CustomerID, @Synced, PluCodeID, PluCode, SequenceNO, Flag, ApplyTax, GetDate(), SubTypeDescription, POSTransactionID, 1 {0}", vbCrLf, transactionID)
                .AppendFormat("FROM tbSalesMain {0}", vbCrLf)
                .AppendFormat("WHERE {0}", vbCrLf)
                .AppendFormat("      POSTransactionID=@POSTransactionID {0}", vbCrLf)
                .AppendFormat("AND   RegisterID=@RegisterID {0}", vbCrLf)
                .AppendFormat("AND   PollDate=@PollDate {0}", vbCrLf)
                ' Only version 0 rows are copied, so an earlier reversal at version 1 is not
                ' reversed again.
                .AppendFormat("AND   TransactionVersion=0 {0}", vbCrLf)
                .AppendFormat("AND   RecordType<>'S' {0}", vbCrLf)
            End With
            Dim command As SqlCommand = New SqlCommand(sql.ToString, connection)
            With command.Parameters
                .Add(New SqlParameter("@TransactionID", transactionID))
                .Add(New SqlParameter("@POSTransactionID", data.posTransactionId))
                .Add(New SqlParameter("@RegisterID", data.registerId))
                ' PollDate is compared as the same dd-MMM-yyyy HH:mm:ss text that AddRowDB
                ' stores.
                .Add(New SqlParameter("@PollDate", data.pollDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)))
                .Add(New SqlParameter("@Synced", CInt(ParExalt4.Synced.TemporarySynced)))
            End With
            ' The Overring row follows at version 1 with a count of 1. The copied rows keep
            ' their original SequenceNO values.
            command.ExecuteNonQuery()

            ' Add the payment info.
            AddRowDB(RecordType.Financial, RecordSubType.Overring, entityId, transactionID, data.posTransactionId, data.pollDate, data.registerId, data.employeeNumber, data.employeeName, data.preDiscountedOrderTotal, 1, String.Empty, 0, String.Empty, 0, 0, Nothing, True, 1, Synced.TemporarySynced)
        End If

        data = Nothing

    End Sub

    ''' <summary>
    ''' Inserts start of business into the temporary sales table. 
    ''' </summary>
    ''' <param name="startOfDay">The parsed Par start of day data, from which to extract the start of day data.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>

    Private Sub AddStartOfDay(ByVal startOfDay As StartOfDay)
        Dim data As StartOfDay = startOfDay

        ' Uniqueness is by subtype and time across the whole entity, without a register. The
        ' store day is stored in PluCodeId.
        If CheckUnique(RecordSubType.StartOfBusiness, data.openTime) Then
            transactionID = GetTransactionId()
            AddRowDB(RecordType.Header, String.Empty, entityId, transactionID, 0, data.openTime, 0, 0, String.Empty, 0, 0, String.Empty, data.storeDay, String.Empty, 0, 0, Nothing, True, Nothing, Synced.TemporarySynced)
            AddRowDB(RecordType.Control, RecordSubType.StartOfBusiness, entityId, transactionID, 0, data.openTime, 0, 0, String.Empty, 0, 0, String.Empty, data.storeDay, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If

        data = Nothing

    End Sub

    ''' <summary>
    ''' Inserts end of business into the temporary sales table. 
    ''' </summary>
    ''' <param name="endOfDay">The parsed Par end of day data, from which to extract the end of day data.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>
    Private Sub AddEndOfDay(ByVal endOfDay As EndOfDay)
        Dim data As EndOfDay = endOfDay

        If CheckUnique(RecordSubType.EndOfBusiness, data.closeTime) Then
            transactionID = GetTransactionId()
            AddRowDB(RecordType.Header, String.Empty, entityId, transactionID, 0, data.closeTime, 0, 0, String.Empty, 0, 0, String.Empty, data.storeDay, String.Empty, 0, 0, Nothing, True, Nothing, Synced.TemporarySynced)
            AddRowDB(RecordType.Control, RecordSubType.EndOfBusiness, entityId, transactionID, 0, data.closeTime, 0, 0, String.Empty, CDec(data.complete), CDec(data.inComplete), String.Empty, data.storeDay, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If

        data = Nothing

    End Sub

    ''' <summary>
    ''' Inserts drawer pull record into the temporary sales table. 
    ''' </summary>
    ''' <param name="drawerPull">The parsed Par drawer pull data, from which to extract the drawer pull data.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>
    Private Sub AddDrawerPull(ByVal drawerPull As DrawerPull)
        Dim data As DrawerPull = drawerPull

        ' Passing an enum value as the last argument binds to the single-register overload, so
        ' only pullTime and registerId are checked. An Integer there would bind to the
        ' overload that can also check a journaled register. Zero-amount pulls write nothing.
        If data.amount <> 0 AndAlso CheckUniqueByReg(RecordSubType.DrawerPull, data.pullTime, data.registerId, RegisterIdMode.REGISTER_NUMBER) Then
            transactionID = GetTransactionId()
            AddRowDB(RecordType.Header, String.Empty, entityId, transactionID, 0, data.pullTime, data.registerId, 0, data.employeeName, 0, 0, data.manager, data.pullNumber, String.Empty, 0, 0, Nothing, True, Nothing, Synced.TemporarySynced)
            AddRowDB(RecordType.Financial, RecordSubType.DrawerPull, entityId, transactionID, 0, data.pullTime, data.registerId, 0, data.employeeName, data.amount, 0, data.manager, data.pullNumber, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If

        data = Nothing

    End Sub

    ''' <summary>
    ''' Inserts paid out record into the temporary sales table. 
    ''' </summary>
    ''' <param name="paidOut">The parsed Par paid out data, from which to extract the paid out data.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>
    Private Sub AddPaidOut(ByVal paidOut As IPaidOutRecord)
        Dim data As IPaidOutRecord = paidOut

        If data.Amount <> 0 AndAlso CheckUniqueByReg(RecordSubType.PaidOut, data.PaidTime, data.RegisterId, RegisterIdMode.REGISTER_NUMBER) Then
            transactionID = GetTransactionId()
            AddRowDB(RecordType.Header, String.Empty, entityId, transactionID, 0, data.PaidTime, data.RegisterId, data.EmployeeNumber, data.EmployeeName, 0, 0, data.PluCode, data.PaidNumber, String.Empty, 0, 0, Nothing, True, Nothing, Synced.TemporarySynced)
            AddRowDB(RecordType.Financial, RecordSubType.PaidOut, entityId, transactionID, 0, data.PaidTime, data.RegisterId, data.EmployeeNumber, data.EmployeeName, data.Amount, 0, data.PluCode, data.PaidNumber, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If

        data = Nothing

    End Sub

    ''' <summary>
    ''' Inserts miscellaneous income record into the temporary sales table. 
    ''' </summary>
    ''' <param name="miscIncome">The parsed Par miscellaneous drawer data, from which to extract the miscellaneous income data.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>
    Private Sub AddMiscIncome(ByVal miscIncome As MiscIncome)
        Dim data As MiscIncome = miscIncome

        If data.amount <> 0 AndAlso CheckUniqueByReg(RecordSubType.MiscIncome, data.incomeTime, data.registerId, RegisterIdMode.REGISTER_NUMBER) Then
            transactionID = GetTransactionId()
            AddRowDB(RecordType.Header, String.Empty, entityId, transactionID, 0, data.incomeTime, data.registerId, 0, data.employeeName, 0, 0, data.managerName, data.incomeNumber, String.Empty, 0, 0, Nothing, True, Nothing, Synced.TemporarySynced)
            AddRowDB(RecordType.Financial, RecordSubType.MiscIncome, entityId, transactionID, 0, data.incomeTime, data.registerId, 0, data.employeeName, data.amount, 0, data.managerName, data.incomeNumber, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If

        data = Nothing

    End Sub

    ''' <summary>
    ''' Inserts shift close into the temporary sales table. 
    ''' </summary>
    ''' <param name="shiftClose">The parsed Par shift close data, from which to extract the shift close data.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>
    Private Sub AddShiftClose(ByVal shiftClose As ShiftClose)
        Dim data As ShiftClose = shiftClose

        If CheckUniqueByReg(RecordSubType.ShiftClose, data.closeTime, data.registerId, RegisterIdMode.REGISTER_NUMBER) Then
            transactionID = GetTransactionId()
            AddRowDB(RecordType.Header, String.Empty, entityId, transactionID, 0, data.closeTime, data.registerId, data.employeeNumber, data.employeeName, 0, 0, data.managerName, data.closeSeq, String.Empty, 0, 0, Nothing, True, Nothing, Synced.TemporarySynced)
            ' Net takings: opening 100.00 and closing 350.25 give 250.25.
            AddRowDB(RecordType.Financial, RecordSubType.ShiftClose, entityId, transactionID, 0, data.closeTime, data.registerId, data.employeeNumber, data.employeeName, data.closingAmount - data.openingAmount, 0, data.managerName, data.closeSeq, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
        End If

        data = Nothing

    End Sub

    ''' <summary>
    ''' Inserts cashier closes into the temporary sales table. 
    ''' </summary>
    ''' <param name="cashierCloses">The list of parsed Par cashier close data, from which to extract the cashier close data.</param>
    ''' <remarks>Refer to the project resource spreadsheet located under 'ProjectServices/MX/PAR/ParExalt', in the Data Mapping tab
    ''' to view the mapping of raw Par message values to POS service values that are recorded in the POSDB.</remarks>
    Private Sub AddCashierCloses(ByVal cashierCloses As List(Of CashierClose))

        For Each c As CashierClose In cashierCloses
            Dim data As CashierClose = c

            If CheckUniqueByEmp(RecordSubType.CashierClose, data.closeTime, data.employeeNumber) Then
                transactionID = GetTransactionId()
                AddRowDB(RecordType.Header, String.Empty, entityId, transactionID, 0, data.closeTime, 0, data.employeeNumber, data.employeeName, 0, 0, String.Empty, 0, String.Empty, 0, 0, Nothing, True, Nothing, Synced.TemporarySynced)
                AddRowDB(RecordType.Financial, RecordSubType.CashierClose, entityId, transactionID, 0, data.closeTime, 0, data.employeeNumber, data.employeeName, data.totalSales, 0, String.Empty, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.TemporarySynced)
                ' Promotes this close at once, so a rollback of the packet keeps it; the retry
                ' then finds it promoted and skips it.
                UpdateSynced(ParExalt4.Synced.ReadyToSend)
            End If

            data = Nothing

        Next

    End Sub
#End Region

    ''' <summary>
    ''' Initializes the Par application.
    ''' </summary>
    ''' <param name="entityId">The current entity id.</param>
    ''' <param name="connectionString">A string containing the database connection properties.</param>
    Public Sub New(ByVal entityId As Integer, ByVal connectionString As String)
        Me.entityId = entityId
        Me.connectionString = connectionString
        ' The connection is created before SetRegisterIdMode, which opens and closes it to
        ' read the high-water mark. It stays closed between packets.
        connection = New SqlConnection(connectionString)
        SetRegisterIdMode()
        InitMessageHandlers()
        ' The configured version text selects the PosVersion, which decides the paid-out
        ' layout.
        _version = EnumUtils(Of PosVersion).GetEnumFromString(LiveLinkConfiguration.PARExaltVersion, True)

    End Sub

    ''' <param name="PersistantConnection">Used to indicate whether the connection is to be opened before calling applicaion and then close after. Only to be used in CF.</param>
    ''' <param name="useCache">When true, the application will build an internal memory cache to perform uniqueness checks on the days data.</param>
    ''' <param name="daysToCache">The number of days of data to load into the cache.</param>
    Public Sub ImportStart(Optional ByVal PersistantConnection As Boolean = False,
                           Optional ByVal useCache As Boolean = False,
                           Optional ByVal daysToCache As Integer = 5) Implements IPar.ImportStart

        Try
            connection.Open()
            ' Removes every row still at TemporarySynced, whatever its entity. Failures are
            ' logged and the import goes on.
            DeleteTemporaryRecords()
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occured while clearing out old temporary records. Exception: {0}", ex.ToString)
        Finally
            connection.Close()
        End Try

        ' Set before LoadCache. The cache is built whether or not it will be read.
        Me.useCache = useCache

        ' Load the uniqueness check cache.
        LoadCache(daysToCache)

    End Sub

    ''' <param name="PersistantConnection">Used to indicate whether the connection is to be closed after calling applicaion. Only to be used in CF.</param>
    Public Sub ImportEnd(Optional ByVal PersistantConnection As Boolean = False) Implements IPar.ImportEnd
        ClearCache()
    End Sub
    Public Sub ClearCache() Implements IPar.ClearCache
        If cache IsNot Nothing Then
            cache.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Determines if a PAR message has already been processed.
    ''' </summary>
    ''' <returns>
    '''     True: publish result to RENVATEC.
    '''     False: do not publish result to RENVATEC, re-queue it.
    ''' </returns>
    ''' <param name="data">The PAR message to process.</param>
    ''' <param name="busDay">Unused - kept for interface compliance.</param>
    ''' <param name="useCache">Unused - kept for interface compliance.</param>
    Public Function ProcessDataPacket(ByVal data As String, Optional ByVal busDay As String = "", Optional ByVal useCache As Boolean = False) As Boolean Implements IPar.ProcessDataPacket

        ' Break the data string into a list of data objects.
        Dim lines As String() = data.Replace(vbCrLf, "").Split(lineDivider)
        ' There is one DataTransaction per packet. A later START_ORDER_TLD replaces the sale,
        ' and a later drawer pull, paid out, income or shift close replaces the earlier one;
        ' only cashier closes collect. Most sale handlers throw when no START_ORDER_TLD came
        ' first, which fails the packet. HandleRegisterType, HandleRegisterNumber and
        ' HandleTimeStamp catch that error and log it instead.
        Dim dataTransaction As New DataTransaction
        Dim messageType As MessageType
        Dim messageHandler As MessageHandler

        ' Parse the data.
        For Each line As String In lines

            ' Any exception while parsing, such as a non-numeric message id or a missing
            ' field, ends the packet with False before the database is touched. CheckLength
            ' only logs, so a short message is still handed to its handler.
            Try

                ' Do not parse the last empty line.
                If String.IsNullOrEmpty(line) Then
                    Continue For
                End If

                ' Separate the line into a list elements.
                Dim Elements As List(Of String) = SplitElements(line)

                ' Determine the message type and call the appropriate handler.
                messageType = CType(Elements.Item(0), MessageType)

                ' Check the length of the Par msg data
                CheckLength(Elements.Count, messageType)

                ' Parse the data by message type.
                If messageHandlers.ContainsKey(messageType) Then
                    messageHandler = messageHandlers.Item(messageType)
                    If messageHandler Is Nothing Then
                        LogEvent(EventLogEntryType.Warning, "Invalid handle for Message type:[{0}:{1}]", CInt(messageType), messageType.ToString)
                    Else
                        ' The handler's Boolean result is not checked; only an exception stops
                        ' the packet. Message types with no entry in messageHandlers,
                        ' including numbers with no MessageType member, are parsed and then
                        ' dropped.
                        messageHandler.Invoke(dataTransaction, Elements)
                    End If
                End If

            Catch ex As Exception
                LogEvent(EventLogEntryType.Warning, "Exception occurred processing message:[{0}].{1}{1}Exception:{1}{1}{2}", data, vbCrLf, ex.ToString)
                Return False
            End Try

        Next

        ' Process the data.
        Dim commit As Boolean = True
        Try
            OpenDB()
            ProcessParsedData(dataTransaction)
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred processing parsed data:[{0}].{1}{1}Exception:{1}{1}{2}", data, vbCrLf, ex.ToString)
            ' The staged rows of the packet's transactions are removed in CloseDB, and False is
            ' returned below, so the packet is re-queued.
            commit = False
        Finally
            CloseDB(commit)
        End Try

        Return commit

    End Function

#Region "Database Access"

    ''' <summary>
    ''' Opens the connection to the database.
    ''' </summary>
    Public Sub OpenDB()

        connection.Open()

    End Sub
    ''' <summary>
    ''' Closes the connection to the database.
    ''' </summary>
    ''' <param name="commit">True: Changes will be committed to the data store, False: Changes will be rolled back.</param>
    Public Sub CloseDB(ByVal commit As Boolean)

        ' After ProcessParsedData, an empty list means no section of this packet took a
        ' transaction id, for instance when every section was a duplicate, so there is nothing
        ' to promote or remove. Every id the packet took is promoted or deleted here.
        If transactionIDs.Count = 0 Then
            connection.Close()
            Return
        End If

        For Each transactionID In transactionIDs
            If commit Then
                UpdateSynced(Synced.ReadyToSend)
            Else
                DeleteTransactionRecords()
            End If
        Next
        connection.Close()

    End Sub
    Private Sub UpdateSynced(ByVal syncedValue As Synced)
        ' Only rows still at TemporarySynced move, so repeating the call for the same id
        ' changes nothing.
        Dim command As New SqlCommand("UPDATE tbSalesMain SET Synced=@ReadyToSend WHERE TransactionID=@TransactionID AND Synced=@Synced", connection)
        With command.Parameters
            .Add(New SqlParameter("@TransactionID", transactionID))
            .Add(New SqlParameter("@ReadyToSend", CInt(syncedValue)))
            .Add(New SqlParameter("@Synced", CInt(ParExalt4.Synced.TemporarySynced)))
        End With
        command.ExecuteNonQuery()
    End Sub
    Private Sub DeleteTransactionRecords()
        ' Only staged rows are removed; rows already promoted under the same id stay.
        Dim command As New SqlCommand("DELETE FROM tbSalesMain WHERE TransactionID=@TransactionID AND Synced=@Synced", connection)
        With command.Parameters
            .Add(New SqlParameter("@TransactionID", transactionID))
            .Add(New SqlParameter("@Synced", CInt(ParExalt4.Synced.TemporarySynced)))
        End With
        command.ExecuteNonQuery()
    End Sub
    Private Sub DeleteTemporaryRecords()
        ' There is no EntityID filter, so staged rows of every entity in this table are
        ' removed.
        Dim command As New SqlCommand("DELETE FROM tbSalesMain WHERE Synced=@Synced", connection)
        With command.Parameters
            .Add(New SqlParameter("@Synced", CInt(ParExalt4.Synced.TemporarySynced)))
        End With
        command.ExecuteNonQuery()
    End Sub
    Private Function GetTransactionId() As Long
        Dim tranID As Long
        ' Each call returns a new id from the stored procedure, so one packet can take
        ' several.
        tranID = CType(New SqlCommand("Execute qryRENVATECStoreInfo_GetUniqueID ", connection).ExecuteScalar, Long)
        transactionIDs.Add(tranID)
        Return tranID
    End Function
    ''' <summary>
    ''' True when no committed header matches this entity, register, order number and poll date.
    ''' In transitional mode only rows below the high-water mark count.
    ''' </summary>
    Private Function CheckUniqueDB(ByVal entityId As Integer, ByVal posTransactionId As Integer, ByVal pollDate As Date, ByVal registerId As Integer, ByVal registerIdMode As RegisterIdMode) As Boolean

        Dim sql As New System.Text.StringBuilder(1024),
            maxPOSTransactionId As Long,
            sqlcmd As SqlCommand

        ' Limit the search to records that are not transient,. 
        sql.AppendLine("SELECT COALESCE(MAX(POSTransactionID),-1) ")
        sql.AppendLine("FROM [tbSalesMain] ")
        sql.AppendLine("WHERE ")
        sql.AppendLine("      EntityID = @EntityID ")
        sql.AppendLine("  AND RegisterID = @RegisterID ")
        sql.AppendLine("  AND POSTransactionID = @POSTransactionID ")
        ' AddRowDB stores PollDate as text, so it is converted before it is compared with the
        ' DateTime parameter. The text keeps whole seconds only.
        sql.AppendLine("  AND CONVERT(DATETIME,PollDate) = @PollDate ")
        sql.AppendLine("  AND RecordType = 'H' ")
        ' Rows at TemporarySynced (100) are left out, so rows still staged never count as
        ' duplicates. A repeat is seen only once its first copy has been promoted to 0.
        sql.AppendLine("  AND Synced IN (0,1) ")

        ' For RegisterModeChangeDate, limit to records with a key less than current high water mark
        If registerIdMode = RegisterIdMode.START_ORDER_TLD_transitionalmode Then
            sql.AppendLine("  AND SalesMainId < @HighWaterMark ")
        End If

        sqlcmd = New SqlCommand(sql.ToString, connection)
        sqlcmd.Parameters.Add(New SqlParameter("@EntityID", entityId))
        sqlcmd.Parameters.Add(New SqlParameter("@RegisterID", registerId))
        sqlcmd.Parameters.Add(New SqlParameter("@POSTransactionID", posTransactionId))
        sqlcmd.Parameters.Add(New SqlParameter("@PollDate", pollDate))
        If registerIdMode = RegisterIdMode.START_ORDER_TLD_transitionalmode Then sqlcmd.Parameters.Add(New SqlParameter("@HighWaterMark", _registerModeHighWaterMark))
        maxPOSTransactionId = CType(sqlcmd.ExecuteScalar, Long)

        If maxPOSTransactionId = -1 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Looks for a committed FirstItem service row whose PluCode holds the poll date text for
    ''' the same order number and register.
    ''' </summary>
    Private Function CheckUniquePARJournalDB(ByVal entityId As Integer, ByVal posTransactionId As Integer, ByVal pollDate As Date, ByVal registerId As Integer, ByVal registerIdMode As RegisterIdMode) As Boolean

        Dim sql As New System.Text.StringBuilder(1024),
            maxPOSTransactionId As Long,
            sqlcmd As SqlCommand

        ' Limit the search to records that are not transient,. 
        sql.AppendLine("SELECT COALESCE(MAX(POSTransactionID),-1) ")
        sql.AppendLine("FROM [tbSalesMain] ")
        sql.AppendLine("WHERE ")
        sql.AppendLine("      EntityID = @EntityID ")
        sql.AppendLine("  AND RegisterID = @RegisterID ")
        sql.AppendLine("  AND POSTransactionID = @POSTransactionID ")
        sql.AppendLine("  AND PLUCode = @PollDate ")
        sql.AppendLine("  AND RecordType = 'S' ")
        sql.AppendLine("  AND RecordSubType = 'F' ")
        sql.AppendLine("  AND SubTypeDescription = 'FirstItem' ")
        sql.AppendLine("  AND Synced IN (0,1) ")

        ' For RegisterModeChangeDate, limit to records with a key less than current high water mark
        If registerIdMode = RegisterIdMode.START_ORDER_TLD_transitionalmode Then
            sql.AppendLine("  AND SalesMainId < @HighWaterMark ")
        End If

        sqlcmd = New SqlCommand(sql.ToString, connection)
        sqlcmd.Parameters.Add(New SqlParameter("@EntityID", entityId))
        sqlcmd.Parameters.Add(New SqlParameter("@RegisterID", registerId))
        sqlcmd.Parameters.Add(New SqlParameter("@POSTransactionID", posTransactionId))
        ' Must give the same text that AddServiceTimes writes; the MMM part follows the
        ' invariant culture.
        sqlcmd.Parameters.Add(New SqlParameter("@PollDate", pollDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)))
        If registerIdMode = RegisterIdMode.START_ORDER_TLD_transitionalmode Then sqlcmd.Parameters.Add(New SqlParameter("@HighWaterMark", _registerModeHighWaterMark))
        maxPOSTransactionId = CType(sqlcmd.ExecuteScalar, Long)

        If maxPOSTransactionId = -1 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Entity-wide with no register; used for start and end of business.
    ''' </summary>
    Private Function CheckUniqueControlDB(ByVal entityId As Integer, ByVal recordSubType As String, ByVal pollDate As DateTime) As Boolean

        Dim sql As New System.Text.StringBuilder(1024), id As Long

        ' Limit the search to records that are not transient,. 
        sql.AppendFormat("SELECT COALESCE(MAX(SalesMainID),-1) {0}", vbCrLf)
        sql.AppendFormat("FROM [tbSalesMain] {0}", vbCrLf)
        sql.AppendFormat("WHERE {0}", vbCrLf)
        sql.AppendFormat("      EntityID = @EntityID {0}", vbCrLf)
        ' The subtype may sit in either column; AddRowDB fills both with the same value.
        sql.AppendFormat("  AND (RecordSubType = @RecordSubType OR SubTypeDescription = @RecordSubType) {0}", vbCrLf)
        sql.AppendFormat("  AND CONVERT(DATETIME,PollDate) = CONVERT(DATETIME,@PollDate) {0}", vbCrLf)
        sql.AppendFormat("  AND Synced IN (0,1) {0}", vbCrLf)

        Dim cmd As New SqlCommand(sql.ToString, connection)
        With cmd.Parameters
            .Add(New SqlParameter("@EntityID", entityId))
            .Add(New SqlParameter("@RecordSubType", recordSubType))
            .Add(New SqlParameter("@PollDate", pollDate))
        End With
        id = CType(cmd.ExecuteScalar, Long)

        If id = -1 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Like CheckUniqueControlDB, but also keyed by register, with the high-water limit in
    ''' transitional mode.
    ''' </summary>
    Private Function CheckUniqueControlByRegDB(ByVal entityId As Integer, ByVal recordSubType As String, ByVal pollDate As DateTime, ByVal registerId As Integer, ByVal registerIdMode As RegisterIdMode) As Boolean

        Dim sql As New System.Text.StringBuilder(1024), id As Long

        ' Limit the search to records that are not transient.
        sql.AppendLine("SELECT COALESCE(MAX(SalesMainID),-1) ")
        sql.AppendLine("FROM [tbSalesMain] ")
        sql.AppendLine("WHERE ")
        sql.AppendLine("      EntityID = @EntityID ")
        sql.AppendLine("  AND RegisterID = @RegisterID ")
        sql.AppendLine("  AND (RecordSubType = @RecordSubType OR SubTypeDescription = @RecordSubType) ")
        sql.AppendLine("  AND CONVERT(DATETIME,PollDate) = CONVERT(DATETIME,@PollDate) ")
        sql.AppendLine("  AND Synced IN (0,1) ")

        ' For RegisterModeChangeDate, limit to records with a key less than current high water mark
        If registerIdMode = RegisterIdMode.START_ORDER_TLD_transitionalmode Then
            sql.AppendLine("  AND SalesMainId < @HighWaterMark ")
        End If

        Dim cmd As New SqlCommand(sql.ToString, connection)
        With cmd.Parameters
            .Add(New SqlParameter("@EntityID", entityId))
            .Add(New SqlParameter("@RegisterID", registerId))
            .Add(New SqlParameter("@RecordSubType", recordSubType))
            .Add(New SqlParameter("@PollDate", pollDate))
        End With
        If registerIdMode = RegisterIdMode.START_ORDER_TLD_transitionalmode Then cmd.Parameters.Add(New SqlParameter("@HighWaterMark", _registerModeHighWaterMark))
        id = CType(cmd.ExecuteScalar, Long)

        If id = -1 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Keyed by clerk id instead of register.
    ''' </summary>
    Private Function CheckUniqueControlByEmpDB(ByVal entityId As Integer, ByVal recordSubType As String, ByVal pollDate As DateTime, ByVal clerkId As Integer) As Boolean

        Dim sql As New System.Text.StringBuilder(1024), id As Long

        ' Limit the search to records that are not transient,. 
        sql.AppendFormat("SELECT COALESCE(MAX(SalesMainID),-1) {0}", vbCrLf)
        sql.AppendFormat("FROM [tbSalesMain] {0}", vbCrLf)
        sql.AppendFormat("WHERE {0}", vbCrLf)
        sql.AppendFormat("      EntityID = @EntityID {0}", vbCrLf)
        sql.AppendFormat("  AND ClerkID = @ClerkID {0}", vbCrLf)
        sql.AppendFormat("  AND (RecordSubType = @RecordSubType OR SubTypeDescription = @RecordSubType) {0}", vbCrLf)
        sql.AppendFormat("  AND CONVERT(DATETIME,PollDate) = CONVERT(DATETIME,@PollDate) {0}", vbCrLf)
        sql.AppendFormat("  AND Synced IN (0,1) {0}", vbCrLf)

        Dim cmd As New SqlCommand(sql.ToString, connection)
        With cmd.Parameters
            .Add(New SqlParameter("@EntityID", entityId))
            .Add(New SqlParameter("@ClerkID", clerkId))
            .Add(New SqlParameter("@RecordSubType", recordSubType))
            .Add(New SqlParameter("@PollDate", pollDate))
        End With
        id = CType(cmd.ExecuteScalar, Long)

        If id = -1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Every staged row goes through here. RecordSubType and SubTypeDescription receive the
    ''' same value. The method returns -1 unless getIdentity is True and raises RecordImported
    ''' once per row.
    ''' </summary>
    Private Function AddRowDB(ByVal recordType As String,
                              ByVal recordSubType As String,
                              ByVal entityId As Integer,
                              ByVal transactionId As Long,
                              ByVal posTransactionId As Integer,
                              ByVal pollDate As DateTime,
                              ByVal registerId As Integer,
                              ByVal clerkId As Integer,
                              ByVal clerkName As String,
                              ByVal pollAmount As Decimal,
                              ByVal pollCount As Decimal,
                              ByVal pluCode As String,
                              ByVal pluCodeId As Integer,
                              ByVal customerId As String,
                              ByVal flag As Integer,
                              ByVal applyTax As Integer,
                              ByVal parentId As Long?,
                              Optional ByVal resetSequenceNo As Boolean = False,
                              Optional ByVal transactionVersion As Integer = 0,
                              Optional ByVal syncedFlag As Synced = ParExalt4.Synced.TemporarySynced,
                              Optional ByVal getIdentity As Boolean = False) As Long

        Dim tempID As Long = -1
        Dim sql As String = "INSERT INTO [tbSalesMain] (RecordType, TransactionID, RecordSubType, EntityID, RegisterID, PollDate, PollCount, PollAmount, ClerkID, ClerkName, CustomerID, Synced, PluCodeID, PluCode, SequenceNO, Flag, ApplyTax, DateAdded, SubTypeDescription, POSTransactionID, TransactionVersion, ParentId) VALUES (@RecordType, @TransactionID, @RecordSubType, @EntityID, @RegisterID, @PollDate, @PollCount, @PollAmount, @ClerkID, @ClerkName, @CustomerID, @Synced, @PluCodeID, @PluCode, @SequenceNo, @Flag, @ApplyTax, getdate(), @SubTypeDescription, @POSTransactionID, @TransactionVersion, @ParentId)"
        Dim command As New SqlCommand(sql, connection)

        If resetSequenceNo Then
            sequenceNo = 0
        End If
        command.Parameters.Add(New SqlParameter("@RecordType", recordType))
        command.Parameters.Add(New SqlParameter("@TransactionID", transactionId))
        command.Parameters.Add(New SqlParameter("@RecordSubType", recordSubType))
        command.Parameters.Add(New SqlParameter("@EntityID", entityId))
        command.Parameters.Add(New SqlParameter("@RegisterID", registerId))
        ' Dates are stored as dd-MMM-yyyy HH:mm:ss text, so milliseconds are dropped and the
        ' month name follows the invariant culture.
        command.Parameters.Add(New SqlParameter("@PollDate", pollDate.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)))
        command.Parameters.Add(New SqlParameter("@PollCount", pollCount))
        command.Parameters.Add(New SqlParameter("@PollAmount", pollAmount))
        command.Parameters.Add(New SqlParameter("@ClerkID", clerkId))
        command.Parameters.Add(New SqlParameter("@ClerkName", clerkName))
        ' A null or empty customer id is stored as an empty string, not NULL.
        command.Parameters.Add(New SqlParameter("@CustomerID", If(String.IsNullOrEmpty(customerId), String.Empty, customerId)))
        command.Parameters.Add(New SqlParameter("@Synced", CInt(syncedFlag)))
        command.Parameters.Add(New SqlParameter("@PluCodeID", pluCodeId))
        command.Parameters.Add(New SqlParameter("@PluCode", pluCode))
        command.Parameters.Add(New SqlParameter("@SequenceNo", sequenceNo))
        command.Parameters.Add(New SqlParameter("@Flag", flag))
        command.Parameters.Add(New SqlParameter("@ApplyTax", applyTax))
        command.Parameters.Add(New SqlParameter("@SubTypeDescription", recordSubType))
        command.Parameters.Add(New SqlParameter("@POSTransactionID", posTransactionId))
        command.Parameters.Add(New SqlParameter("@TransactionVersion", transactionVersion))
        ' A missing parent is stored as NULL.
        command.Parameters.Add(New SqlParameter("@ParentId", If(parentId.HasValue, CObj(parentId.Value), DBNull.Value)))
        command.ExecuteNonQuery()

        If getIdentity Then
            ' Read on the same connection right after the insert. @@IDENTITY holds the last
            ' identity made on the connection, so nothing may run between the two commands.
            tempID = CType(New SqlCommand("SELECT @@IDENTITY", connection).ExecuteScalar, Long)
        End If

        ' Rows that pass resetSequenceNo restart the count at 0. Every header does, so
        ' numbering starts again with each transaction.
        sequenceNo += 1
        RaiseEvent RecordImported()

        Return tempID

    End Function

#End Region

#Region "UniqunessChecking"

    Public Sub LoadCache(ByVal daysToCache As Integer)

        ' Load the cache with all relevent data.
        cache = New TransactionCache

        ' A failure is logged and keeps whatever rows were already added; misses still fall
        ' through to the database.
        Try

            Dim ds As DataSet = Nothing
            Dim errorMessage As String = String.Empty

            ' Loads committed headers from the last daysToCache days. Later only duplicates
            ' are added to the cache; orders written in this run are not.
            Dim query = $"SELECT posTransactionID, pollDate, registerID FROM tbSalesMain WHERE Synced IN (0,1) AND RecordType='H' AND CONVERT(DATETIME,PollDate)>='{DateTime.Now.AddDays(-daysToCache):yyyy-MMM-dd}'"
            If RENVATECGeneric_ListAll(query, "tbSalesMain", ds, errorMessage) AndAlso ds IsNot Nothing Then

                For Each row As DataRow In ds.Tables("tbSalesMain").Rows
                    Dim posTransactionId As Integer = MxDataUtility.IntegerValue(row("POSTransactionID"))
                    ' Read as text and converted to DateTime, so the stored text must parse
                    ' under the current culture.
                    Dim pollDate As DateTime = MxDataUtility.StringValue(row("PollDate"))
                    Dim registerId As Integer = MxDataUtility.IntegerValue(row("RegisterID"))
                    ' Control transactions carry order number 0 and are not cached.
                    If posTransactionId > 0 Then
                        If Not cache.Check(posTransactionId, pollDate, registerId) Then
                            cache.Add(posTransactionId, pollDate, registerId)
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occured initializing transaction cache. Exception: {0}", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Used for sales, where registerId may differ from the journaled id after
    ''' HandleRegisterNumber. Outside transitional mode, or when both ids agree, only registerId
    ''' is checked. Otherwise the order counts as new only if neither id matches, and the
    ''' journaled id is matched only against rows below the high-water mark. On a duplicate both
    ''' keys are cached, so a later copy under either id ends in memory.
    ''' </summary>
    Private Function CheckUnique(ByVal posTransactionId As Integer, ByVal pollDate As DateTime, ByVal registerId As Integer, ByVal journaledRegisterid As Integer) As Boolean
        If registerId = journaledRegisterid OrElse _globalRegisterIdMode = RegisterIdMode.REGISTER_NUMBER Then
            Return CheckUnique(posTransactionId, pollDate, registerId, RegisterIdMode.REGISTER_NUMBER)
        Else
            ' AND the results of the uniquess check for the journaled and replaced register ids.
            Dim result As Boolean = CheckUnique(posTransactionId, pollDate, registerId, RegisterIdMode.REGISTER_NUMBER) AndAlso
                                    CheckUnique(posTransactionId, pollDate, journaledRegisterid, RegisterIdMode.START_ORDER_TLD_transitionalmode)
            ' Add failed check to cache
            If (useCache AndAlso Not result) Then
                cache.Add(posTransactionId, pollDate, registerId)
                cache.Add(posTransactionId, pollDate, journaledRegisterid)
            End If
            Return result
        End If
    End Function

    ''' <summary>
    ''' With the cache, a hit ends the check, and a database duplicate is cached so later copies
    ''' skip the queries. Without it both queries run every time.
    ''' </summary>
    Private Function CheckUnique(ByVal posTransactionId As Integer, ByVal pollDate As DateTime, ByVal registerId As Integer, ByVal registerIdMode As RegisterIdMode) As Boolean

        Dim result As Boolean = True

        If useCache Then
            ' Check the in-memory cache to see if the entry exists.
            If cache.Check(posTransactionId, pollDate, registerId) Then
                result = False
            Else
                ' If not in cache, check the database.
                If Not CheckUniqueDB(entityId, posTransactionId, pollDate, registerId, registerIdMode) Then
                    ' Add duplicate entry to the cache.
                    result = False
                    cache.Add(posTransactionId, pollDate, registerId)
                Else
                    ' Check to verify that message is not already in PAR journal format
                    If Not CheckUniquePARJournalDB(entityId, posTransactionId, pollDate, registerId, registerIdMode) Then
                        ' Add duplicate entry to the cache.
                        result = False
                        cache.Add(posTransactionId, pollDate, registerId)
                    End If
                End If
            End If
        Else
            ' Check the database.
            If Not CheckUniqueDB(entityId, posTransactionId, pollDate, registerId, registerIdMode) Then
                result = False
            Else
                ' Check to verify that message is not already in PAR journal format
                If Not CheckUniquePARJournalDB(entityId, posTransactionId, pollDate, registerId, registerIdMode) Then
                    result = False
                End If
            End If
        End If

        Return result

    End Function

    ''' <summary>
    ''' Returns -1 when the entity has no row of that type.
    ''' </summary>
    Private Function GetRegisterModeChangeRecord(ByVal recordType As String) As Long

        Dim sql As New System.Text.StringBuilder
        With sql
            .Append("SELECT COALESCE(MAX(SalesMainID),-1) FROM tbSalesMain WHERE RecordType = @RecordType AND ")
            .Append("EntityId = @EntityId")
        End With

        Dim command As New SqlCommand(sql.ToString, connection)
        With command.Parameters
            .Add(New SqlParameter("@RecordType", recordType))
            .Add(New SqlParameter("@EntityID", entityId))
        End With

        Return CType(command.ExecuteScalar, Long)

    End Function

    ''' <summary>
    ''' Counts this entity's committed headers stored before the control row.
    ''' </summary>
    Private Function CountRecordsBeforeRegisterModeChange() As Long

        Dim sql As New System.Text.StringBuilder
        With sql
            .Append("SELECT COUNT(*) FROM tbSalesMain WHERE RecordType = 'H' AND ")
            .Append("EntityId = @EntityId AND ")
            .Append("SalesMainID < @HighWaterMark AND ")
            .Append("Synced IN (0, 1)")
        End With

        Dim command As New SqlCommand(sql.ToString, connection)
        With command.Parameters
            .Add(New SqlParameter("@EntityID", entityId))
            .Add(New SqlParameter("@HighWaterMark", _registerModeHighWaterMark))
        End With

        Return CType(command.ExecuteScalar, Long)

    End Function

    ''' <summary>
    ''' Decides once per instance whether sales must also be checked against the journaled
    ''' register id. The high-water mark is the SalesMainID of this entity's RegisterModeCheck
    ''' row; headers below it were stored before that row.
    ''' </summary>
    Private Sub SetRegisterIdMode()

        Try
            connection.Open()

            ' Get the register mode change record for this ENTITYID
            _registerModeHighWaterMark = GetRegisterModeChangeRecord("RegisterModeCheck")

            ' If no control record exists, add one so that the high water mark is determined against a record in the current run
            If (_registerModeHighWaterMark = -1) Then
                ' The control row has transaction id 0 and Synced 444, so the duplicate checks
                ' and promotion never touch it.
                AddRowDB("RegisterModeCheck", String.Empty, entityId, 0, 0, DateTime.Now, 0, 0, String.Empty, 0, 0, String.Empty, 0, String.Empty, 0, 0, Nothing, False, Nothing, Synced.ControlRecord)
                _registerModeHighWaterMark = GetRegisterModeChangeRecord("RegisterModeCheck")
            End If

            ' If there are unsent records with an identiy value less than the change date record,
            ' the mode needs to be set to START_ORDER_TLD_transitionalmode.'
            If (CountRecordsBeforeRegisterModeChange() > 0) Then
                ' Committed headers stored before the control row exist, so sales are also
                ' checked against their journaled register, limited to those older rows.
                _globalRegisterIdMode = RegisterIdMode.START_ORDER_TLD_transitionalmode
            Else
                _globalRegisterIdMode = RegisterIdMode.REGISTER_NUMBER
                ' With no older headers the mark is cleared to -1 and only registerId is
                ' checked.
                _registerModeHighWaterMark = -1
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occured during RegisterId mode determination. Exception: {0}", ex.ToString)
        Finally
            ' ImportStart and OpenDB call Open, which fails on a connection that is already
            ' open.
            If (connection.State <> ConnectionState.Closed) Then
                connection.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Keyed by subtype and time across the whole entity.
    ''' </summary>
    Private Function CheckUnique(ByVal recordSubType As String, ByVal pollDate As DateTime) As Boolean

        Dim result As Boolean = True

        If useCache Then
            ' Check the in-memory cache to see if the entry exists.
            If cache.Check(recordSubType, pollDate) Then
                result = False
            Else
                ' If not in cache, check the database.
                If Not CheckUniqueControlDB(entityId, recordSubType, pollDate) Then
                    ' Add duplicate entry to the cache.
                    result = False
                    cache.Add(recordSubType, pollDate)
                End If
            End If
        Else
            ' Check the database.
            If Not CheckUniqueControlDB(entityId, recordSubType, pollDate) Then
                result = False
            End If
        End If

        Return result

    End Function

    ''' <summary>
    ''' Same pairing as the sale CheckUnique: both ids are checked only in transitional mode and
    ''' only when they differ.
    ''' </summary>
    Private Function CheckUniqueByReg(ByVal recordSubType As String, ByVal pollDate As Date, ByVal registerId As Integer, ByVal journaledRegisterId As Integer) As Boolean
        If registerId = journaledRegisterId OrElse _globalRegisterIdMode = RegisterIdMode.REGISTER_NUMBER Then
            Return CheckUniqueByReg(recordSubType, pollDate, registerId, RegisterIdMode.REGISTER_NUMBER)
        Else
            ' AND the results of the uniquess check for the journaled and replaced register ids.
            Dim result As Boolean = CheckUniqueByReg(recordSubType, pollDate, registerId, RegisterIdMode.REGISTER_NUMBER) AndAlso
                                    CheckUniqueByReg(recordSubType, pollDate, journaledRegisterId, RegisterIdMode.START_ORDER_TLD_transitionalmode)
            ' Add failed check to cache
            If (useCache AndAlso Not result) Then
                cache.Add(recordSubType, pollDate, registerId)
                cache.Add(recordSubType, pollDate, journaledRegisterId)
            End If
            Return result
        End If
    End Function

    Private Function CheckUniqueByReg(ByVal recordSubType As String, ByVal pollDate As Date, ByVal registerId As Integer, ByVal registerIdMode As RegisterIdMode) As Boolean
        Dim result As Boolean = True

        If useCache Then
            ' Check the in-memory cache to see if the entry exists.
            If cache.Check(recordSubType, pollDate, registerId) Then
                result = False
            Else
                ' If not in cache, check the database.
                If Not CheckUniqueControlByRegDB(entityId, recordSubType, pollDate, registerId, registerIdMode) Then
                    ' Add duplicate entry to the cache.
                    result = False
                    cache.Add(recordSubType, pollDate, registerId)
                End If
            End If
        Else
            ' Check the database for a uniqueness violation.
            If Not CheckUniqueControlByRegDB(entityId, recordSubType, pollDate, registerId, registerIdMode) Then
                result = False
            End If
        End If

        Return result

    End Function

    ''' <summary>
    ''' Keyed by clerk id instead of register.
    ''' </summary>
    Private Function CheckUniqueByEmp(ByVal recordSubType As String, ByVal pollDate As DateTime, ByVal clerkId As Integer) As Boolean

        Dim result As Boolean = True

        If useCache Then
            ' Check the in-memory cache to see if the entry exists.
            If cache.Check(recordSubType, pollDate, clerkId) Then
                result = False
            Else
                ' If not in cache, check the database.
                If Not CheckUniqueControlByEmpDB(entityId, recordSubType, pollDate, clerkId) Then
                    ' Add duplicate entry to the cache.
                    result = False
                    cache.Add(recordSubType, pollDate, clerkId)
                End If
            End If
        Else
            ' Check the database.
            If Not CheckUniqueControlByEmpDB(entityId, recordSubType, pollDate, clerkId) Then
                result = False
            End If
        End If

        Return result

    End Function

#End Region

#Region "Service Types"

    ''' <summary>
    ''' Drive-thru register types always map to the DriveThru service type. Other types use the last
    ''' ORDER_TOTALED_INDICATOR: EatIn gives EatIn (walk-in) and TakeOut gives CarryOut (counter). No
    ''' indicator, or any other number, gives CarryOut.
    ''' </summary>
    Public Function ConvertRegisterTypeToPosServiceType(ByVal registerType As RegisterType, ByVal orderTotalIndicators As List(Of OrderTotalIndicator)) As Integer
        ' The POS service type.

        Select Case registerType

            Case RegisterType.DriveThruCashier, RegisterType.DriveThruOrderTaker, RegisterType.DriveThruOrderTakerWithForwarding

                Return Brinofen.BusinessObjects.LiveLink.SalesServiceType.DriveThru

            Case Else

                If orderTotalIndicators.Any Then
                    ' Only the last indicator counts when the order was totaled more than
                    ' once.
                    Select Case orderTotalIndicators.Last
                        Case OrderTotalIndicator.EatIn
                            Return Brinofen.BusinessObjects.LiveLink.SalesServiceType.EatIn
                        Case OrderTotalIndicator.TakeOut
                            Return Brinofen.BusinessObjects.LiveLink.SalesServiceType.CarryOut
                    End Select
                End If

        End Select
        Return Brinofen.BusinessObjects.LiveLink.SalesServiceType.CarryOut

    End Function


#End Region

End Class
