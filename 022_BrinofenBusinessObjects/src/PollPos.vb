' Holds one settings record, identified by PollPOSID, as a serializable entity with 100 values.
' The values come in through a data-reader row, a dictionary, or one positional constructor, and
' they go out through typed properties, the cached Items dictionary and the reflected
' PropertyInformation list. Each property setter compares the new value with the stored one. Only
' on a real change does it raise OnPropertyChanged and drop the Items cache, which the next Items
' read rebuilds from the fields. The shared Empty instance fills every setting with a marker such
' as Int32.MinValue or String.Empty, and the nested Settings class holds enums named after many of
' the properties. Adding a setting means extending the field list, all three filling constructors,
' the property, Items, Empty and PropertyInformation together, in the same order.
Imports Brinofen.Common.Domain
Imports System.Data
Imports Brinofen.Common.Data
Imports RENVATEC.Utilities

''' <summary>
''' Marked Serializable, so .NET formatter serialization covers every instance field, including the
''' cached _items dictionary, because none of them carries NonSerialized; the shared _empty instance
''' is not part of an instance's state.
''' </summary>
<Serializable()>
Public Class PollPos
    Inherits EntityBase
#Region " Member Variables "

    ''' <summary>
    ''' Every backing field carries DebuggerBrowsable Never, so debugger variable windows show the
    ''' public properties instead of these duplicates; the attribute has no effect at run time.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pollPOSID As Int64
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _translateUsing1 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _translateUsing2 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _translateUsing3 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _translateUsing4 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _translateUsing5 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _frequency As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _registerType As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _filePathName As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _divCountBy1000 As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _cashup As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _processLoyalty As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _processTransactionSummary As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pollAmountIncludesDiscount As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pollAmountIncludesCompliment As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pollAmountIncludesFree As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pollAmountIncludesWaste As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pollAmountIncludesRounding As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _storeDiscount As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _storeCompliment As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _storeFree As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _storeWaste As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _clerkIDNameSetup As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _itemApplyTaxSetup As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _itemTaxRateSetup As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _dayShiftProcessing As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _customerCountProcessing As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _translateUsingControlInfoItem As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _translateUsingControlInfoItemID As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _financialPollAmount As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _financialPollCount As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _financialCategory As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pollAmountIncludesTax As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _logLevel As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _checkForDupes As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _dupeType As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _eatInOut As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _discountPositive As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _itemVoidPositive As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _serviceCategory As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _serviceTime1 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _serviceTime2 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _serviceTime3 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pollAmountIncludesRefund As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _storeRefund As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pollAmountIncludesCount As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _translateUsingItem As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _usePriceLevel As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _useTransactionID As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _transferControlInfoOtherInfo1 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _transferControlInfoOtherInfo2 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _transferControlInfoOtherInfo3 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _translateUsingClerk As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _loyaltyType As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _translateItemCovers As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _itemTaxExemptCode As Int32
    ''' <summary>
    ''' The Byte fields fall back to 0 in both data constructors, because the Nothing passed for a
    ''' Byte becomes 0, and Empty also assigns 0; so among Byte settings a default instance and
    ''' Empty agree.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _timeAttendanceUsePayRate As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _timeAttendanceUseJobCode As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _timeAttendanceUpdateJobPayRate As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _serviceMethod As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _taxPositive As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _splitSalesQueue As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _attendanceClerkSetup As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _minVersion As String
    ''' <summary>
    ''' Enum-typed fields start at their 0 member on a new instance; for every enum used in this
    ''' block the 0 member is also what Empty assigns, so Empty's assignments to them raise no
    ''' change.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _usePOSCombo As Settings.UsePOSComboTypes
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _preprocessPosCombo As Settings.PreprocessPosCombo
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _attendanceUserEntityMask As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _storeServiceTimes As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _useHeaderPollAmountAsTotal As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _translateCustomers As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _addNewCustomers As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _useNotionalPrice As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _useFinancialTypes As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _useModifier As Settings.UseModifierTypes
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _itemPollAmountIncludesDiscount As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _updateEntitySalesItemPrice As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _updateEntityInformation As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _accountNumberSetup As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _summaryOtherInfo2 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _summaryOtherInfo3 As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pOSComboPriceCalc As Settings.POSComboPriceCalcTypes
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pOSComboCostCalc As Settings.POSComboCostCalcTypes
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pOSModifierCalc As Settings.POSModifierCalcTypes
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _basketAnalysisSetup As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _processSequenceNo As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _loyaltyProcessFlagField As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _processNonSales As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _locationNumberField As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _noOfCovers As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _translateRevenueCentre As Boolean
    ''' <summary>
    ''' The explicit False initializer equals the Boolean default, and field initializers run before
    ''' the constructor body, so every constructor that assigns this field still overrides it.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _disableDayClose As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _processTaxExempt As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _notionalPriceRatio As Settings.NotionalPriceRatio
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _notionalPriceModifier As Settings.NotionalPriceModifier
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _wastageReasonField As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _pollAmountIncludesPromo As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _storePromo As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _processPettyCash As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _processValidation As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _itemTaxCodeField As String

#End Region

#Region " Members "
    ''' <summary>
    ''' See the constructor of the class as well as the Items property.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Default constructor.
    ''' </summary>
    Public Sub New()
        ' Leaves every field at its type default: 0 for the Int64, Int32, Byte and enum fields,
        ' Nothing for strings and False for Booleans. That differs from Empty, so PollPOSID reads
        ' 0 here but Int64.MinValue on Empty, and Cashup reads 0 here but -2147483648 there.
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Positional constructor that copies each argument straight into its backing field, in
    ''' field-list order, without validation. Because it bypasses the setters, it raises no
    ''' OnPropertyChanged and leaves _items Nothing. Long runs of parameters share a type (Int32,
    ''' String, Boolean, Byte), so two swapped arguments still compile and are stored silently in
    ''' the wrong settings. Check call sites against the parameter names, not just the positions.
    ''' </summary>
    Public Sub New(ByVal pollPOSID As Int64, ByVal translateUsing1 As String, ByVal translateUsing2 As String, ByVal translateUsing3 As String, ByVal translateUsing4 As String, ByVal translateUsing5 As String,
                   ByVal frequency As String, ByVal registerType As String, ByVal filePathName As String, ByVal divCountBy1000 As Int32, ByVal cashup As Int32, ByVal processLoyalty As Int32,
                   ByVal processTransactionSummary As Int32, ByVal pollAmountIncludesDiscount As Int32, ByVal pollAmountIncludesCompliment As Int32, ByVal pollAmountIncludesFree As Int32,
                   ByVal pollAmountIncludesWaste As Int32, ByVal pollAmountIncludesRounding As Int32, ByVal storeDiscount As Int32, ByVal storeCompliment As Int32, ByVal storeFree As Int32,
                   ByVal storeWaste As Int32, ByVal clerkIDNameSetup As String, ByVal itemApplyTaxSetup As Int32, ByVal itemTaxRateSetup As Int32, ByVal dayShiftProcessing As Int32,
                   ByVal customerCountProcessing As String, ByVal translateUsingControlInfoItem As String, ByVal translateUsingControlInfoItemID As String, ByVal financialPollAmount As String,
                   ByVal financialPollCount As String, ByVal financialCategory As String, ByVal pollAmountIncludesTax As Int32, ByVal logLevel As Int32, ByVal checkForDupes As Int32,
                   ByVal dupeType As Int32, ByVal eatInOut As Int32, ByVal discountPositive As Int32, ByVal itemVoidPositive As Int32, ByVal serviceCategory As String,
                   ByVal serviceTime1 As String, ByVal serviceTime2 As String, ByVal serviceTime3 As String, ByVal pollAmountIncludesRefund As Int32, ByVal storeRefund As Int32,
                   ByVal pollAmountIncludesCount As Int32, ByVal translateUsingItem As String, ByVal usePriceLevel As Int32, ByVal useTransactionID As String,
                   ByVal transferControlInfoOtherInfo1 As String, ByVal transferControlInfoOtherInfo2 As String, ByVal transferControlInfoOtherInfo3 As String,
                   ByVal translateUsingClerk As String, ByVal loyaltyType As String, ByVal translateItemCovers As Int32, ByVal itemTaxExemptCode As Int32,
                   ByVal timeAttendanceUsePayRate As Byte, ByVal timeAttendanceUseJobCode As Byte, ByVal timeAttendanceUpdateJobPayRate As Byte, ByVal serviceMethod As Int32,
                   ByVal taxPositive As Int32, ByVal splitSalesQueue As Byte, ByVal attendanceClerkSetup As String, ByVal minVersion As String,
                   ByVal usePOSCombo As Settings.UsePOSComboTypes, ByVal preprocessPosCombo As Settings.PreprocessPosCombo, ByVal attendanceUserEntityMask As Byte,
                   ByVal storeServiceTimes As Boolean, ByVal useHeaderPollAmountAsTotal As Boolean, ByVal translateCustomers As Boolean, ByVal addNewCustomers As Boolean,
                   ByVal useNotionalPrice As Byte, ByVal useFinancialTypes As Byte, ByVal useModifier As Settings.UseModifierTypes, ByVal itemPollAmountIncludesDiscount As Boolean,
                   ByVal updateEntitySalesItemPrice As Boolean, ByVal updateEntityInformation As Boolean, ByVal accountNumberSetup As String, ByVal summaryOtherInfo2 As String,
                   ByVal summaryOtherInfo3 As String, ByVal pOSComboPriceCalc As Settings.POSComboPriceCalcTypes, ByVal pOSComboCostCalc As Settings.POSComboCostCalcTypes,
                   ByVal pOSModifierCalc As Settings.POSModifierCalcTypes, ByVal basketAnalysisSetup As Boolean, ByVal processSequenceNo As Boolean,
                   ByVal loyaltyProcessFlagField As String, ByVal processNonSales As Byte, ByVal locationNumberField As String, ByVal noOfCovers As Byte,
                   ByVal translateRevenueCentre As Boolean, ByVal disableDayClose As Boolean, ByVal processTaxExempt As Boolean,
                   ByVal notionalPriceRatio As Settings.NotionalPriceRatio, ByVal notionalPriceModifier As Settings.NotionalPriceModifier, ByVal wastageReasonField As String,
                   ByVal pollAmountIncludesPromo As Int32, ByVal storePromo As Int32, ByVal processPettyCash As Boolean, ByVal processValidation As Boolean, ByVal itemTaxCodeField As String)
        ' The base constructor has to run first, so EntityBase's own setup is complete before any
        ' field here is filled.
        MyBase.New()
        _pollPOSID = pollPOSID
        _translateUsing1 = translateUsing1
        _translateUsing2 = translateUsing2
        _translateUsing3 = translateUsing3
        _translateUsing4 = translateUsing4
        _translateUsing5 = translateUsing5
        _frequency = frequency
        _registerType = registerType
        _filePathName = filePathName
        _divCountBy1000 = divCountBy1000
        _cashup = cashup
        _processLoyalty = processLoyalty
        _processTransactionSummary = processTransactionSummary
        _pollAmountIncludesDiscount = pollAmountIncludesDiscount
        _pollAmountIncludesCompliment = pollAmountIncludesCompliment
        _pollAmountIncludesFree = pollAmountIncludesFree
        _pollAmountIncludesWaste = pollAmountIncludesWaste
        _pollAmountIncludesRounding = pollAmountIncludesRounding
        _storeDiscount = storeDiscount
        _storeCompliment = storeCompliment
        _storeFree = storeFree
        _storeWaste = storeWaste
        _clerkIDNameSetup = clerkIDNameSetup
        _itemApplyTaxSetup = itemApplyTaxSetup
        _itemTaxRateSetup = itemTaxRateSetup
        _dayShiftProcessing = dayShiftProcessing
        _customerCountProcessing = customerCountProcessing
        _translateUsingControlInfoItem = translateUsingControlInfoItem
        _translateUsingControlInfoItemID = translateUsingControlInfoItemID
        _financialPollAmount = financialPollAmount
        _financialPollCount = financialPollCount
        _financialCategory = financialCategory
        _pollAmountIncludesTax = pollAmountIncludesTax
        _logLevel = logLevel
        _checkForDupes = checkForDupes
        _dupeType = dupeType
        _eatInOut = eatInOut
        _discountPositive = discountPositive
        _itemVoidPositive = itemVoidPositive
        _serviceCategory = serviceCategory
        _serviceTime1 = serviceTime1
        _serviceTime2 = serviceTime2
        _serviceTime3 = serviceTime3
        _pollAmountIncludesRefund = pollAmountIncludesRefund
        _storeRefund = storeRefund
        _pollAmountIncludesCount = pollAmountIncludesCount
        _translateUsingItem = translateUsingItem
        _usePriceLevel = usePriceLevel
        _useTransactionID = useTransactionID
        _transferControlInfoOtherInfo1 = transferControlInfoOtherInfo1
        _transferControlInfoOtherInfo2 = transferControlInfoOtherInfo2
        _transferControlInfoOtherInfo3 = transferControlInfoOtherInfo3
        _translateUsingClerk = translateUsingClerk
        _loyaltyType = loyaltyType
        _translateItemCovers = translateItemCovers
        _itemTaxExemptCode = itemTaxExemptCode
        _timeAttendanceUsePayRate = timeAttendanceUsePayRate
        _timeAttendanceUseJobCode = timeAttendanceUseJobCode
        _timeAttendanceUpdateJobPayRate = timeAttendanceUpdateJobPayRate
        _serviceMethod = serviceMethod
        _taxPositive = taxPositive
        _splitSalesQueue = splitSalesQueue
        _attendanceClerkSetup = attendanceClerkSetup
        _minVersion = minVersion
        _usePOSCombo = usePOSCombo
        _preprocessPosCombo = preprocessPosCombo
        _attendanceUserEntityMask = attendanceUserEntityMask
        _storeServiceTimes = storeServiceTimes
        _useHeaderPollAmountAsTotal = useHeaderPollAmountAsTotal
        _translateCustomers = translateCustomers
        _addNewCustomers = addNewCustomers
        _useNotionalPrice = useNotionalPrice
        _useFinancialTypes = useFinancialTypes
        _useModifier = useModifier
        _itemPollAmountIncludesDiscount = itemPollAmountIncludesDiscount
        _updateEntitySalesItemPrice = updateEntitySalesItemPrice
        _updateEntityInformation = updateEntityInformation
        _accountNumberSetup = accountNumberSetup
        _summaryOtherInfo2 = summaryOtherInfo2
        _summaryOtherInfo3 = summaryOtherInfo3
        _pOSComboPriceCalc = pOSComboPriceCalc
        _pOSComboCostCalc = pOSComboCostCalc
        _pOSModifierCalc = pOSModifierCalc
        _basketAnalysisSetup = basketAnalysisSetup
        _processSequenceNo = processSequenceNo
        _loyaltyProcessFlagField = loyaltyProcessFlagField
        _processNonSales = processNonSales
        _locationNumberField = locationNumberField
        _noOfCovers = noOfCovers
        _translateRevenueCentre = translateRevenueCentre
        _disableDayClose = disableDayClose
        _processTaxExempt = processTaxExempt
        _notionalPriceRatio = notionalPriceRatio
        _notionalPriceModifier = notionalPriceModifier
        _wastageReasonField = wastageReasonField
        _pollAmountIncludesPromo = pollAmountIncludesPromo
        _storePromo = storePromo
        _processPettyCash = processPettyCash
        _processValidation = processValidation
        _itemTaxCodeField = itemTaxCodeField
    End Sub

#End Region

#Region " Factory Constructors "
    ''' <summary>
    ''' Constructor for creating the object from an <see cref="IDataReader"/>.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader)
        ' Delegates with closeAfterRead True, so the reader is closed as soon as this one row is
        ' read; a loop that builds several instances from one reader needs the two-argument form
        ' with False, otherwise the reader is already closed after the first row.
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Constructor for creating the object from an <see cref="IDataReader"/>.
    ''' </summary>
    Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
        ' Reads the reader's current row; no Read call is made here, so the caller must already
        ' have advanced the reader onto a row. Each column is fetched by its exact name through
        ' DataHelper.TryGetValueFromReader, with a type argument and a fallback: Int64.MinValue or
        ' Int32.MinValue for numbers, Nothing for strings, False for Booleans, and Nothing for
        ' Byte and enum types, which VB converts to 0.
        MyBase.New()
        ' Uses Int64.MinValue as the fallback, the same marker Empty stores, so a record filled
        ' from the fallback has the same PollPOSID as Empty.
        _pollPOSID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int64)(reader, "PollPOSID", Int64.MinValue)
        ' String columns pass Nothing as the fallback here, while the dictionary constructor
        ' passes String.Empty. Code that checks a string setting for "absent" must therefore allow
        ' for both, depending on which constructor built the object.
        _translateUsing1 = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "TranslateUsing1", Nothing)
        _translateUsing2 = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "TranslateUsing2", Nothing)
        _translateUsing3 = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "TranslateUsing3", Nothing)
        _translateUsing4 = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "TranslateUsing4", Nothing)
        _translateUsing5 = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "TranslateUsing5", Nothing)
        _frequency = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "Frequency", Nothing)
        _registerType = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "RegisterType", Nothing)
        _filePathName = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "FilePathName", Nothing)
        ' Int32 columns all pass Int32.MinValue (-2147483648) as the fallback, the same marker
        ' Empty uses for its Int32 settings.
        _divCountBy1000 = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "DivCountBy1000", Int32.MinValue)
        _cashup = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "Cashup", Int32.MinValue)
        _processLoyalty = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "ProcessLoyalty", Int32.MinValue)
        _processTransactionSummary = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "ProcessTransactionSummary", Int32.MinValue)
        _pollAmountIncludesDiscount = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "PollAmountIncludesDiscount", Int32.MinValue)
        _pollAmountIncludesCompliment = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "PollAmountIncludesCompliment", Int32.MinValue)
        _pollAmountIncludesFree = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "PollAmountIncludesFree", Int32.MinValue)
        _pollAmountIncludesWaste = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "PollAmountIncludesWaste", Int32.MinValue)
        _pollAmountIncludesRounding = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "PollAmountIncludesRounding", Int32.MinValue)
        _storeDiscount = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "StoreDiscount", Int32.MinValue)
        _storeCompliment = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "StoreCompliment", Int32.MinValue)
        _storeFree = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "StoreFree", Int32.MinValue)
        _storeWaste = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "StoreWaste", Int32.MinValue)
        _clerkIDNameSetup = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "ClerkIDNameSetup", Nothing)
        _itemApplyTaxSetup = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "ItemApplyTaxSetup", Int32.MinValue)
        _itemTaxRateSetup = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "ItemTaxRateSetup", Int32.MinValue)
        _dayShiftProcessing = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "DayShiftProcessing", Int32.MinValue)
        _customerCountProcessing = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "CustomerCountProcessing", Nothing)
        _translateUsingControlInfoItem = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "TranslateUsingControlInfoItem", Nothing)
        _translateUsingControlInfoItemID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "TranslateUsingControlInfoItemID", Nothing)
        _financialPollAmount = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "FinancialPollAmount", Nothing)
        _financialPollCount = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "FinancialPollCount", Nothing)
        _financialCategory = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "FinancialCategory", Nothing)
        _pollAmountIncludesTax = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "PollAmountIncludesTax", Int32.MinValue)
        _logLevel = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "LogLevel", Int32.MinValue)
        _checkForDupes = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "CheckForDupes", Int32.MinValue)
        _dupeType = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "DupeType", Int32.MinValue)
        _eatInOut = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "EatInOut", Int32.MinValue)
        _discountPositive = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "DiscountPositive", Int32.MinValue)
        _itemVoidPositive = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "ItemVoidPositive", Int32.MinValue)
        _serviceCategory = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "ServiceCategory", Nothing)
        _serviceTime1 = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "ServiceTime1", Nothing)
        _serviceTime2 = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "ServiceTime2", Nothing)
        _serviceTime3 = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "ServiceTime3", Nothing)
        _pollAmountIncludesRefund = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "PollAmountIncludesRefund", Int32.MinValue)
        _storeRefund = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "StoreRefund", Int32.MinValue)
        _pollAmountIncludesCount = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "PollAmountIncludesCount", Int32.MinValue)
        _translateUsingItem = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "TranslateUsingItem", Nothing)
        _usePriceLevel = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "UsePriceLevel", Int32.MinValue)
        _useTransactionID = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "UseTransactionID", Nothing)
        _transferControlInfoOtherInfo1 = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "TransferControlInfoOtherInfo1", Nothing)
        _transferControlInfoOtherInfo2 = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "TransferControlInfoOtherInfo2", Nothing)
        _transferControlInfoOtherInfo3 = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "TransferControlInfoOtherInfo3", Nothing)
        _translateUsingClerk = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "TranslateUsingClerk", Nothing)
        _loyaltyType = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "LoyaltyType", Nothing)
        _translateItemCovers = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "TranslateItemCovers", Int32.MinValue)
        _itemTaxExemptCode = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "ItemTaxExemptCode", Int32.MinValue)
        ' For a Byte, the Nothing fallback becomes 0, so a fallback TimeAttendanceUsePayRate
        ' cannot be told apart from a stored 0.
        _timeAttendanceUsePayRate = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Byte)(reader, "TimeAttendanceUsePayRate", Nothing)
        _timeAttendanceUseJobCode = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Byte)(reader, "TimeAttendanceUseJobCode", Nothing)
        _timeAttendanceUpdateJobPayRate = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Byte)(reader, "TimeAttendanceUpdateJobPayRate", Nothing)
        _serviceMethod = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "ServiceMethod", Int32.MinValue)
        _taxPositive = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "TaxPositive", Int32.MinValue)
        _splitSalesQueue = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Byte)(reader, "SplitSalesQueue", Nothing)
        _attendanceClerkSetup = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "AttendanceClerkSetup", Nothing)
        _minVersion = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "MinVersion", Nothing)
        ' Enum-typed reads pass Nothing, which becomes the enum's 0 member, here
        ' UsePOSComboTypes.NotUsed, the same member Empty assigns.
        _usePOSCombo = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Settings.UsePOSComboTypes)(reader, "UsePOSCombo", Nothing)
        _preprocessPosCombo = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Settings.PreprocessPosCombo)(reader, "PreprocessPosCombo", Nothing)
        _attendanceUserEntityMask = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Byte)(reader, "AttendanceUserEntityMask", Nothing)
        ' Booleans fall back to False, so a fallback StoreServiceTimes reads exactly like an
        ' explicit False.
        _storeServiceTimes = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "StoreServiceTimes", False)
        _useHeaderPollAmountAsTotal = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "UseHeaderPollAmountAsTotal", False)
        _translateCustomers = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "TranslateCustomers", False)
        _addNewCustomers = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "AddNewCustomers", False)
        _useNotionalPrice = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Byte)(reader, "UseNotionalPrice", Nothing)
        _useFinancialTypes = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Byte)(reader, "UseFinancialTypes", Nothing)
        _useModifier = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Settings.UseModifierTypes)(reader, "UseModifier", Nothing)
        _itemPollAmountIncludesDiscount = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ItemPollAmountIncludesDiscount", False)
        _updateEntitySalesItemPrice = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "UpdateEntitySalesItemPrice", False)
        _updateEntityInformation = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "UpdateEntityInformation", False)
        _accountNumberSetup = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "AccountNumberSetup", Nothing)
        _summaryOtherInfo2 = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "SummaryOtherInfo2", Nothing)
        _summaryOtherInfo3 = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "SummaryOtherInfo3", Nothing)
        ' The 0 fallback for POSComboPriceCalc is MxStandard, and the cost calculation two lines
        ' down also falls back to its own MxStandard, which is 0.
        _pOSComboPriceCalc = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Settings.POSComboPriceCalcTypes)(reader, "POSComboPriceCalc", Nothing)
        _pOSComboCostCalc = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Settings.POSComboCostCalcTypes)(reader, "POSComboCostCalc", Nothing)
        _pOSModifierCalc = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Settings.POSModifierCalcTypes)(reader, "POSModifierCalc", Nothing)
        _basketAnalysisSetup = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "BasketAnalysisSetup", False)
        _processSequenceNo = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ProcessSequenceNo", False)
        _loyaltyProcessFlagField = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "LoyaltyProcessFlagField", Nothing)
        _processNonSales = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Byte)(reader, "ProcessNonSales", Nothing)
        _locationNumberField = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "LocationNumberField", Nothing)
        _noOfCovers = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Byte)(reader, "NoOfCovers", Nothing)
        _translateRevenueCentre = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "TranslateRevenueCentre", False)
        _disableDayClose = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "DisableDayClose", False)
        _processTaxExempt = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ProcessTaxExempt", False)
        ' NotionalPriceRatio falls back to 0, which is EntitySalesItem in
        ' Settings.NotionalPriceRatio.
        _notionalPriceRatio = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Settings.NotionalPriceRatio)(reader, "NotionalPriceRatio", Nothing)
        _notionalPriceModifier = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Settings.NotionalPriceModifier)(reader, "NotionalPriceModifier", Nothing)
        _wastageReasonField = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "WastageReasonField", Nothing)
        _pollAmountIncludesPromo = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "PollAmountIncludesPromo", Int32.MinValue)
        _storePromo = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Int32)(reader, "StorePromo", Int32.MinValue)
        _processPettyCash = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ProcessPettyCash", False)
        _processValidation = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ProcessValidation", False)
        _itemTaxCodeField = Brinofen.Common.Data.DataHelper.TryGetValueFromReader(Of String)(reader, "ItemTaxCodeField", Nothing)
        ' The reader is closed only when requested, and only after every column above has been
        ' read without an exception; with closeAfterRead False, the caller keeps ownership of the
        ' reader and must close it.
        If closeAfterRead Then reader.Close()
    End Sub

    ''' <summary>
    ''' Constructor for creating the object from an <see cref="System.Collections.IDictionary"/>.
    ''' </summary>
    Public Sub New(ByVal dictionary As System.Collections.IDictionary)
        ' Fills the fields from entries keyed by the same names the reader constructor uses as
        ' column names and Items uses as keys. Items returns a Dictionary(Of String, Object),
        ' which implements IDictionary, so it can be passed here. Fallbacks match the reader
        ' constructor except for strings, which use String.Empty instead of Nothing. Setters are
        ' bypassed, so no notification is raised and _items stays Nothing.
        MyBase.New()
        ' PollPOSID again falls back to Int64.MinValue, matching both the reader constructor and
        ' Empty.
        _pollPOSID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int64)(dictionary, "PollPOSID", Int64.MinValue)
        ' String entries pass String.Empty as the fallback, unlike the Nothing used by the reader
        ' constructor, so the same absent entry gives a different value depending on the source.
        _translateUsing1 = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "TranslateUsing1", String.Empty)
        _translateUsing2 = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "TranslateUsing2", String.Empty)
        _translateUsing3 = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "TranslateUsing3", String.Empty)
        _translateUsing4 = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "TranslateUsing4", String.Empty)
        _translateUsing5 = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "TranslateUsing5", String.Empty)
        _frequency = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Frequency", String.Empty)
        _registerType = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "RegisterType", String.Empty)
        _filePathName = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "FilePathName", String.Empty)
        _divCountBy1000 = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "DivCountBy1000", Int32.MinValue)
        _cashup = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "Cashup", Int32.MinValue)
        _processLoyalty = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "ProcessLoyalty", Int32.MinValue)
        _processTransactionSummary = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "ProcessTransactionSummary", Int32.MinValue)
        _pollAmountIncludesDiscount = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "PollAmountIncludesDiscount", Int32.MinValue)
        _pollAmountIncludesCompliment = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "PollAmountIncludesCompliment", Int32.MinValue)
        _pollAmountIncludesFree = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "PollAmountIncludesFree", Int32.MinValue)
        _pollAmountIncludesWaste = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "PollAmountIncludesWaste", Int32.MinValue)
        _pollAmountIncludesRounding = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "PollAmountIncludesRounding", Int32.MinValue)
        _storeDiscount = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "StoreDiscount", Int32.MinValue)
        _storeCompliment = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "StoreCompliment", Int32.MinValue)
        _storeFree = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "StoreFree", Int32.MinValue)
        _storeWaste = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "StoreWaste", Int32.MinValue)
        _clerkIDNameSetup = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ClerkIDNameSetup", String.Empty)
        _itemApplyTaxSetup = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "ItemApplyTaxSetup", Int32.MinValue)
        _itemTaxRateSetup = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "ItemTaxRateSetup", Int32.MinValue)
        _dayShiftProcessing = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "DayShiftProcessing", Int32.MinValue)
        _customerCountProcessing = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "CustomerCountProcessing", String.Empty)
        _translateUsingControlInfoItem = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "TranslateUsingControlInfoItem", String.Empty)
        _translateUsingControlInfoItemID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "TranslateUsingControlInfoItemID", String.Empty)
        _financialPollAmount = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "FinancialPollAmount", String.Empty)
        _financialPollCount = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "FinancialPollCount", String.Empty)
        _financialCategory = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "FinancialCategory", String.Empty)
        _pollAmountIncludesTax = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "PollAmountIncludesTax", Int32.MinValue)
        _logLevel = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "LogLevel", Int32.MinValue)
        _checkForDupes = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "CheckForDupes", Int32.MinValue)
        _dupeType = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "DupeType", Int32.MinValue)
        _eatInOut = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "EatInOut", Int32.MinValue)
        _discountPositive = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "DiscountPositive", Int32.MinValue)
        _itemVoidPositive = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "ItemVoidPositive", Int32.MinValue)
        _serviceCategory = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ServiceCategory", String.Empty)
        _serviceTime1 = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ServiceTime1", String.Empty)
        _serviceTime2 = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ServiceTime2", String.Empty)
        _serviceTime3 = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ServiceTime3", String.Empty)
        _pollAmountIncludesRefund = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "PollAmountIncludesRefund", Int32.MinValue)
        _storeRefund = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "StoreRefund", Int32.MinValue)
        _pollAmountIncludesCount = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "PollAmountIncludesCount", Int32.MinValue)
        _translateUsingItem = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "TranslateUsingItem", String.Empty)
        _usePriceLevel = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "UsePriceLevel", Int32.MinValue)
        _useTransactionID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "UseTransactionID", String.Empty)
        _transferControlInfoOtherInfo1 = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "TransferControlInfoOtherInfo1", String.Empty)
        _transferControlInfoOtherInfo2 = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "TransferControlInfoOtherInfo2", String.Empty)
        _transferControlInfoOtherInfo3 = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "TransferControlInfoOtherInfo3", String.Empty)
        _translateUsingClerk = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "TranslateUsingClerk", String.Empty)
        _loyaltyType = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "LoyaltyType", String.Empty)
        _translateItemCovers = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "TranslateItemCovers", Int32.MinValue)
        _itemTaxExemptCode = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "ItemTaxExemptCode", Int32.MinValue)
        ' Byte entries pass Nothing, which becomes 0, exactly as in the reader constructor.
        _timeAttendanceUsePayRate = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "TimeAttendanceUsePayRate", Nothing)
        _timeAttendanceUseJobCode = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "TimeAttendanceUseJobCode", Nothing)
        _timeAttendanceUpdateJobPayRate = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "TimeAttendanceUpdateJobPayRate", Nothing)
        _serviceMethod = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "ServiceMethod", Int32.MinValue)
        _taxPositive = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "TaxPositive", Int32.MinValue)
        _splitSalesQueue = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "SplitSalesQueue", Nothing)
        _attendanceClerkSetup = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "AttendanceClerkSetup", String.Empty)
        _minVersion = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "MinVersion", String.Empty)
        ' Enum entries pass Nothing, which becomes the 0 member; for UsePOSCombo that is NotUsed.
        _usePOSCombo = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Settings.UsePOSComboTypes)(dictionary, "UsePOSCombo", Nothing)
        _preprocessPosCombo = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Settings.PreprocessPosCombo)(dictionary, "PreprocessPosCombo", Nothing)
        _attendanceUserEntityMask = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "AttendanceUserEntityMask", Nothing)
        ' Booleans fall back to False here too, so only the string fallbacks differ between the
        ' two data constructors.
        _storeServiceTimes = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "StoreServiceTimes", False)
        _useHeaderPollAmountAsTotal = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "UseHeaderPollAmountAsTotal", False)
        _translateCustomers = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "TranslateCustomers", False)
        _addNewCustomers = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "AddNewCustomers", False)
        _useNotionalPrice = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "UseNotionalPrice", Nothing)
        _useFinancialTypes = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "UseFinancialTypes", Nothing)
        _useModifier = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Settings.UseModifierTypes)(dictionary, "UseModifier", Nothing)
        _itemPollAmountIncludesDiscount = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ItemPollAmountIncludesDiscount", False)
        _updateEntitySalesItemPrice = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "UpdateEntitySalesItemPrice", False)
        _updateEntityInformation = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "UpdateEntityInformation", False)
        _accountNumberSetup = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "AccountNumberSetup", String.Empty)
        _summaryOtherInfo2 = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "SummaryOtherInfo2", String.Empty)
        _summaryOtherInfo3 = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "SummaryOtherInfo3", String.Empty)
        _pOSComboPriceCalc = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Settings.POSComboPriceCalcTypes)(dictionary, "POSComboPriceCalc", Nothing)
        _pOSComboCostCalc = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Settings.POSComboCostCalcTypes)(dictionary, "POSComboCostCalc", Nothing)
        _pOSModifierCalc = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Settings.POSModifierCalcTypes)(dictionary, "POSModifierCalc", Nothing)
        _basketAnalysisSetup = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "BasketAnalysisSetup", False)
        _processSequenceNo = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ProcessSequenceNo", False)
        _loyaltyProcessFlagField = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "LoyaltyProcessFlagField", String.Empty)
        _processNonSales = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ProcessNonSales", Nothing)
        _locationNumberField = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "LocationNumberField", String.Empty)
        _noOfCovers = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "NoOfCovers", Nothing)
        _translateRevenueCentre = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "TranslateRevenueCentre", False)
        _disableDayClose = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "DisableDayClose", False)
        _processTaxExempt = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ProcessTaxExempt", False)
        _notionalPriceRatio = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Settings.NotionalPriceRatio)(dictionary, "NotionalPriceRatio", Nothing)
        _notionalPriceModifier = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Settings.NotionalPriceModifier)(dictionary, "NotionalPriceModifier", Nothing)
        _wastageReasonField = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "WastageReasonField", String.Empty)
        _pollAmountIncludesPromo = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "PollAmountIncludesPromo", Int32.MinValue)
        _storePromo = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Int32)(dictionary, "StorePromo", Int32.MinValue)
        _processPettyCash = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ProcessPettyCash", False)
        _processValidation = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ProcessValidation", False)
        ' ItemTaxCodeField is the last entry in every list in this class: field, constructors,
        ' properties, Items, Empty and PropertyInformation. A new setting appended after it keeps
        ' all the lists aligned.
        _itemTaxCodeField = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "ItemTaxCodeField", String.Empty)
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Int64 identifier of the record. A new instance holds 0, both data constructors fall back to
    ''' Int64.MinValue, and Empty stores Int64.MinValue. A value equal to Empty.PollPOSID therefore
    ''' means the marker, not a real identifier.
    ''' </summary>
    Public Overridable Property PollPOSID() As Int64
        Get
            Return _pollPOSID
        End Get
        Set(ByVal value As Int64)
            ' For a value type, CObj boxes the value, and a boxed value is never Nothing, so the
            ' three Nothing tests are always False and the condition reduces to Not
            ' _pollPOSID.Equals(value). For example, assigning 42 while 42 is stored raises
            ' nothing and keeps the Items cache, while assigning 43 stores it, raises PollPOSID
            ' and clears the cache.
            If (CObj(_pollPOSID) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _pollPOSID.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pollPOSID) IsNot Nothing)) Then
                _pollPOSID = value
                ' OnPropertyChanged runs before _items is cleared, so anything that reads Items
                ' during this call still gets the dictionary built before this change.
                OnPropertyChanged("PollPOSID")
                ' Dropping the cache makes the next Items read rebuild it from the fields, so
                ' Items shows the new value from then on.
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' First of five parallel string settings, TranslateUsing1 to TranslateUsing5, which all follow
    ''' the same rules: Nothing after a reader fallback, String.Empty after a dictionary fallback
    ''' and on Empty. Settings.TranslateUsing numbers Title as 0 and Code as 1, but this property is
    ''' a String, so nothing here converts between the text and that enum.
    ''' </summary>
    Public Overridable Property TranslateUsing1() As String
        Get
            Return _translateUsing1
        End Get
        Set(ByVal value As String)
            ' The first clause covers a change from Nothing to a value. The second is reached only
            ' when the field is not Nothing or the value is Nothing, and its own value IsNot
            ' Nothing test then ensures the field is not Nothing before Equals is called. The
            ' third covers a change from a value to Nothing. String.Equals is ordinal and
            ' case-sensitive, so "abc" to "ABC" is a change, while Nothing to Nothing is not.
            If (_translateUsing1 Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _translateUsing1.Equals(value)) OrElse (value Is Nothing AndAlso _translateUsing1 IsNot Nothing)) Then
                _translateUsing1 = value
                OnPropertyChanged("TranslateUsing1")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same storage and change rules as TranslateUsing1; a change here raises only TranslateUsing2,
    ''' and each of the five slots clears the shared Items cache on its own.
    ''' </summary>
    Public Overridable Property TranslateUsing2() As String
        Get
            Return _translateUsing2
        End Get
        Set(ByVal value As String)
            If (_translateUsing2 Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _translateUsing2.Equals(value)) OrElse (value Is Nothing AndAlso _translateUsing2 IsNot Nothing)) Then
                _translateUsing2 = value
                OnPropertyChanged("TranslateUsing2")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning the string already stored, compared case-sensitively, is a no-op: it neither
    ''' raises TranslateUsing3 nor discards the Items cache.
    ''' </summary>
    Public Overridable Property TranslateUsing3() As String
        Get
            Return _translateUsing3
        End Get
        Set(ByVal value As String)
            If (_translateUsing3 Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _translateUsing3.Equals(value)) OrElse (value Is Nothing AndAlso _translateUsing3 IsNot Nothing)) Then
                _translateUsing3 = value
                OnPropertyChanged("TranslateUsing3")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing and any string, String.Empty included, count as different in the setter, so
    ''' replacing the reader's Nothing fallback with String.Empty raises TranslateUsing4 and clears
    ''' Items.
    ''' </summary>
    Public Overridable Property TranslateUsing4() As String
        Get
            Return _translateUsing4
        End Get
        Set(ByVal value As String)
            If (_translateUsing4 Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _translateUsing4.Equals(value)) OrElse (value Is Nothing AndAlso _translateUsing4 IsNot Nothing)) Then
                _translateUsing4 = value
                OnPropertyChanged("TranslateUsing4")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Last of the five slots. On a freshly constructed instance it is Nothing, so Empty's
    ''' assignment of String.Empty counts as a change and raises TranslateUsing5 on that instance.
    ''' </summary>
    Public Overridable Property TranslateUsing5() As String
        Get
            Return _translateUsing5
        End Get
        Set(ByVal value As String)
            If (_translateUsing5 Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _translateUsing5.Equals(value)) OrElse (value Is Nothing AndAlso _translateUsing5 IsNot Nothing)) Then
                _translateUsing5 = value
                OnPropertyChanged("TranslateUsing5")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String setting with no matching enum in Settings. Its reader fallback is Nothing; its
    ''' dictionary fallback and its value on Empty are String.Empty. Any differing string, compared
    ''' case-sensitively, raises Frequency and clears Items.
    ''' </summary>
    Public Overridable Property Frequency() As String
        Get
            Return _frequency
        End Get
        Set(ByVal value As String)
            If (_frequency Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _frequency.Equals(value)) OrElse (value Is Nothing AndAlso _frequency IsNot Nothing)) Then
                _frequency = value
                OnPropertyChanged("Frequency")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as a String even though Settings.RegisterType is an Integer enum numbered from 1 to
    ''' 43 with gaps. This class performs no translation between the text and those numbers, and no
    ''' value is checked against the enum, so unknown text is stored as given.
    ''' </summary>
    Public Overridable Property RegisterType() As String
        Get
            Return _registerType
        End Get
        Set(ByVal value As String)
            If (_registerType Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _registerType.Equals(value)) OrElse (value Is Nothing AndAlso _registerType IsNot Nothing)) Then
                _registerType = value
                OnPropertyChanged("RegisterType")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain string stored as given; this class performs no file-system access with it and does not
    ''' check its format. Reader fallback Nothing; dictionary fallback and Empty String.Empty.
    ''' </summary>
    Public Overridable Property FilePathName() As String
        Get
            Return _filePathName
        End Get
        Set(ByVal value As String)
            If (_filePathName Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _filePathName.Equals(value)) OrElse (value Is Nothing AndAlso _filePathName IsNot Nothing)) Then
                _filePathName = value
                OnPropertyChanged("FilePathName")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 setting with no enum in Settings; the class only stores it and performs no division
    ''' itself. Both data constructors fall back to Int32.MinValue (-2147483648), and Empty stores
    ''' the same, while a default-constructed instance holds 0.
    ''' </summary>
    Public Overridable Property DivCountBy1000() As Int32
        Get
            Return _divCountBy1000
        End Get
        Set(ByVal value As Int32)
            If (CObj(_divCountBy1000) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _divCountBy1000.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_divCountBy1000) IsNot Nothing)) Then
                _divCountBy1000 = value
                OnPropertyChanged("DivCountBy1000")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with no matching enum. Assigning 1 over a stored 1 changes nothing, while assigning 0
    ''' stores it, raises Cashup and drops the Items cache.
    ''' </summary>
    Public Overridable Property Cashup() As Int32
        Get
            Return _cashup
        End Get
        Set(ByVal value As Int32)
            If (CObj(_cashup) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _cashup.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_cashup) IsNot Nothing)) Then
                _cashup = value
                OnPropertyChanged("Cashup")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 paired by name with Settings.ProcessLoyalty, where 0 is No and 1 is Yes. Nothing here
    ''' restricts the range, so the Int32.MinValue from a fallback or from Empty is stored
    ''' unchanged.
    ''' </summary>
    Public Overridable Property ProcessLoyalty() As Int32
        Get
            Return _processLoyalty
        End Get
        Set(ByVal value As Int32)
            If (CObj(_processLoyalty) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _processLoyalty.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_processLoyalty) IsNot Nothing)) Then
                _processLoyalty = value
                OnPropertyChanged("ProcessLoyalty")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 named after Settings.ProcessTransactionSummary (0 No, 1 Yes). A test for = 1 treats
    ''' the Int32.MinValue marker as No, while a test for &lt;&gt; 0 treats it as Yes, so callers
    ''' must handle the marker explicitly.
    ''' </summary>
    Public Overridable Property ProcessTransactionSummary() As Int32
        Get
            Return _processTransactionSummary
        End Get
        Set(ByVal value As Int32)
            If (CObj(_processTransactionSummary) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _processTransactionSummary.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_processTransactionSummary) IsNot Nothing)) Then
                _processTransactionSummary = value
                OnPropertyChanged("ProcessTransactionSummary")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 named after Settings.PollAmountIncludesDiscount (0 No, 1 Yes). It is separate from the
    ''' Boolean ItemPollAmountIncludesDiscount further down; the two are stored, compared and
    ''' reported under their own names.
    ''' </summary>
    Public Overridable Property PollAmountIncludesDiscount() As Int32
        Get
            Return _pollAmountIncludesDiscount
        End Get
        Set(ByVal value As Int32)
            If (CObj(_pollAmountIncludesDiscount) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _pollAmountIncludesDiscount.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pollAmountIncludesDiscount) IsNot Nothing)) Then
                _pollAmountIncludesDiscount = value
                OnPropertyChanged("PollAmountIncludesDiscount")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 paired with Settings.PollAmountIncludesCompliment (0 No, 1 Yes). The Int32.MinValue
    ''' stored by Empty matches neither member, and CType of it to the enum yields an unnamed enum
    ''' value rather than an exception.
    ''' </summary>
    Public Overridable Property PollAmountIncludesCompliment() As Int32
        Get
            Return _pollAmountIncludesCompliment
        End Get
        Set(ByVal value As Int32)
            If (CObj(_pollAmountIncludesCompliment) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _pollAmountIncludesCompliment.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pollAmountIncludesCompliment) IsNot Nothing)) Then
                _pollAmountIncludesCompliment = value
                OnPropertyChanged("PollAmountIncludesCompliment")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with Settings.PollAmountIncludesFree (0 No, 1 Yes). Empty sets Int32.MinValue, which
    ''' differs from the 0 of a new instance, so Empty's assignment raises PollAmountIncludesFree.
    ''' </summary>
    Public Overridable Property PollAmountIncludesFree() As Int32
        Get
            Return _pollAmountIncludesFree
        End Get
        Set(ByVal value As Int32)
            If (CObj(_pollAmountIncludesFree) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _pollAmountIncludesFree.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pollAmountIncludesFree) IsNot Nothing)) Then
                _pollAmountIncludesFree = value
                OnPropertyChanged("PollAmountIncludesFree")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with Settings.PollAmountIncludesWaste (0 No, 1 Yes). It follows the value-type setter
    ''' rule, so only a different number raises PollAmountIncludesWaste and clears Items.
    ''' </summary>
    Public Overridable Property PollAmountIncludesWaste() As Int32
        Get
            Return _pollAmountIncludesWaste
        End Get
        Set(ByVal value As Int32)
            If (CObj(_pollAmountIncludesWaste) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _pollAmountIncludesWaste.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pollAmountIncludesWaste) IsNot Nothing)) Then
                _pollAmountIncludesWaste = value
                OnPropertyChanged("PollAmountIncludesWaste")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with Settings.PollAmountIncludesRounding (0 No, 1 Yes). Reader and dictionary
    ''' fallbacks are both Int32.MinValue, so a missing value matches neither member.
    ''' </summary>
    Public Overridable Property PollAmountIncludesRounding() As Int32
        Get
            Return _pollAmountIncludesRounding
        End Get
        Set(ByVal value As Int32)
            If (CObj(_pollAmountIncludesRounding) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _pollAmountIncludesRounding.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pollAmountIncludesRounding) IsNot Nothing)) Then
                _pollAmountIncludesRounding = value
                OnPropertyChanged("PollAmountIncludesRounding")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with Settings.StoreDiscount (0 No, 1 Yes). Its PollAmountIncludesDiscount counterpart
    ''' is a separate field, and changing one raises only its own property name.
    ''' </summary>
    Public Overridable Property StoreDiscount() As Int32
        Get
            Return _storeDiscount
        End Get
        Set(ByVal value As Int32)
            If (CObj(_storeDiscount) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _storeDiscount.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_storeDiscount) IsNot Nothing)) Then
                _storeDiscount = value
                OnPropertyChanged("StoreDiscount")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with Settings.StoreCompliment (0 No, 1 Yes). Stored without range checks; assigning 2
    ''' is accepted and reported like any other change.
    ''' </summary>
    Public Overridable Property StoreCompliment() As Int32
        Get
            Return _storeCompliment
        End Get
        Set(ByVal value As Int32)
            If (CObj(_storeCompliment) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _storeCompliment.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_storeCompliment) IsNot Nothing)) Then
                _storeCompliment = value
                OnPropertyChanged("StoreCompliment")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with Settings.StoreFree (0 No, 1 Yes). Fallback and Empty value are Int32.MinValue,
    ''' the same as the other Store settings.
    ''' </summary>
    Public Overridable Property StoreFree() As Int32
        Get
            Return _storeFree
        End Get
        Set(ByVal value As Int32)
            If (CObj(_storeFree) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _storeFree.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_storeFree) IsNot Nothing)) Then
                _storeFree = value
                OnPropertyChanged("StoreFree")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with Settings.StoreWaste (0 No, 1 Yes). A change raises StoreWaste only; the
    ''' PollAmountIncludesWaste setting is independent.
    ''' </summary>
    Public Overridable Property StoreWaste() As Int32
        Get
            Return _storeWaste
        End Get
        Set(ByVal value As Int32)
            If (CObj(_storeWaste) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _storeWaste.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_storeWaste) IsNot Nothing)) Then
                _storeWaste = value
                OnPropertyChanged("StoreWaste")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String property, while Settings.ClerkIDNameSetup is an Integer enum with ClerkName 0,
    ''' ClerkID 1 and ClerkIDName 2. Settings.AttendanceClerkSetup numbers ClerkIDName as 1 instead,
    ''' so numbers cannot be shared between the two enums.
    ''' </summary>
    Public Overridable Property ClerkIDNameSetup() As String
        Get
            Return _clerkIDNameSetup
        End Get
        Set(ByVal value As String)
            If (_clerkIDNameSetup Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _clerkIDNameSetup.Equals(value)) OrElse (value Is Nothing AndAlso _clerkIDNameSetup IsNot Nothing)) Then
                _clerkIDNameSetup = value
                OnPropertyChanged("ClerkIDNameSetup")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 paired with Settings.ItemApplyTaxSetup, whose only members are Off at 0 and
    ''' UseTaxInEntitySalesItemTaxCode at 2. A stored 1 is accepted but has no named member.
    ''' </summary>
    Public Overridable Property ItemApplyTaxSetup() As Int32
        Get
            Return _itemApplyTaxSetup
        End Get
        Set(ByVal value As Int32)
            If (CObj(_itemApplyTaxSetup) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _itemApplyTaxSetup.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_itemApplyTaxSetup) IsNot Nothing)) Then
                _itemApplyTaxSetup = value
                OnPropertyChanged("ItemApplyTaxSetup")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 paired with Settings.ItemTaxRateSetup: Off 0, UseGSTValueInEntitySalesItem 1,
    ''' UseApplyTaxFieldFromPOS 2. Empty's Int32.MinValue matches none of them.
    ''' </summary>
    Public Overridable Property ItemTaxRateSetup() As Int32
        Get
            Return _itemTaxRateSetup
        End Get
        Set(ByVal value As Int32)
            If (CObj(_itemTaxRateSetup) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _itemTaxRateSetup.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_itemTaxRateSetup) IsNot Nothing)) Then
                _itemTaxRateSetup = value
                OnPropertyChanged("ItemTaxRateSetup")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 paired with Settings.DayShiftProcessing, whose three members are numbered 1 to 3 with
    ''' no 0 member. Both the 0 of a default-constructed instance and the Int32.MinValue of Empty
    ''' fall outside it.
    ''' </summary>
    Public Overridable Property DayShiftProcessing() As Int32
        Get
            Return _dayShiftProcessing
        End Get
        Set(ByVal value As Int32)
            If (CObj(_dayShiftProcessing) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _dayShiftProcessing.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_dayShiftProcessing) IsNot Nothing)) Then
                _dayShiftProcessing = value
                OnPropertyChanged("DayShiftProcessing")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as a String, although Settings.CustomerCountProcessing is an Integer enum from Covers
    ''' 0 to FinancialRegisterType 3. Nothing here parses or checks the text against the enum.
    ''' </summary>
    Public Overridable Property CustomerCountProcessing() As String
        Get
            Return _customerCountProcessing
        End Get
        Set(ByVal value As String)
            If (_customerCountProcessing Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _customerCountProcessing.Equals(value)) OrElse (value Is Nothing AndAlso _customerCountProcessing IsNot Nothing)) Then
                _customerCountProcessing = value
                OnPropertyChanged("CustomerCountProcessing")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String paired by name with Settings.TranslateUsingControlInfoItem, where Category is 0,
    ''' PLUCode 1, PLUCodeCategory 2 and None 3; the member for "none" is 3, not 0.
    ''' </summary>
    Public Overridable Property TranslateUsingControlInfoItem() As String
        Get
            Return _translateUsingControlInfoItem
        End Get
        Set(ByVal value As String)
            If (_translateUsingControlInfoItem Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _translateUsingControlInfoItem.Equals(value)) OrElse (value Is Nothing AndAlso _translateUsingControlInfoItem IsNot Nothing)) Then
                _translateUsingControlInfoItem = value
                OnPropertyChanged("TranslateUsingControlInfoItem")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String setting with no enum. Reader fallback Nothing; dictionary fallback and Empty
    ''' String.Empty; the change test is case-sensitive.
    ''' </summary>
    Public Overridable Property TranslateUsingControlInfoItemID() As String
        Get
            Return _translateUsingControlInfoItemID
        End Get
        Set(ByVal value As String)
            If (_translateUsingControlInfoItemID Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _translateUsingControlInfoItemID.Equals(value)) OrElse (value Is Nothing AndAlso _translateUsingControlInfoItemID IsNot Nothing)) Then
                _translateUsingControlInfoItemID = value
                OnPropertyChanged("TranslateUsingControlInfoItemID")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String property, while Settings.FinancialPollAmount numbers PollAmount as 0 and None as 1,
    ''' so in that enum the 0 member is not the "none" choice.
    ''' </summary>
    Public Overridable Property FinancialPollAmount() As String
        Get
            Return _financialPollAmount
        End Get
        Set(ByVal value As String)
            If (_financialPollAmount Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _financialPollAmount.Equals(value)) OrElse (value Is Nothing AndAlso _financialPollAmount IsNot Nothing)) Then
                _financialPollAmount = value
                OnPropertyChanged("FinancialPollAmount")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String paired with Settings.FinancialPollCount, which uses the same layout as
    ''' FinancialPollAmount: PollCount 0, None 1.
    ''' </summary>
    Public Overridable Property FinancialPollCount() As String
        Get
            Return _financialPollCount
        End Get
        Set(ByVal value As String)
            If (_financialPollCount Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _financialPollCount.Equals(value)) OrElse (value Is Nothing AndAlso _financialPollCount IsNot Nothing)) Then
                _financialPollCount = value
                OnPropertyChanged("FinancialPollCount")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String paired with Settings.FinancialCategory: RecordSubType 0, SubTypeDescription 1, the
    ''' same numbering that Settings.ServiceCategory uses.
    ''' </summary>
    Public Overridable Property FinancialCategory() As String
        Get
            Return _financialCategory
        End Get
        Set(ByVal value As String)
            If (_financialCategory Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _financialCategory.Equals(value)) OrElse (value Is Nothing AndAlso _financialCategory IsNot Nothing)) Then
                _financialCategory = value
                OnPropertyChanged("FinancialCategory")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with Settings.PollAmountIncludesTax (0 No, 1 Yes). Stored unchecked; Int32.MinValue
    ''' comes from the fallbacks and from Empty.
    ''' </summary>
    Public Overridable Property PollAmountIncludesTax() As Int32
        Get
            Return _pollAmountIncludesTax
        End Get
        Set(ByVal value As Int32)
            If (CObj(_pollAmountIncludesTax) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _pollAmountIncludesTax.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pollAmountIncludesTax) IsNot Nothing)) Then
                _pollAmountIncludesTax = value
                OnPropertyChanged("PollAmountIncludesTax")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 paired with Settings.LogLevel: NoLogging 0, LogAll 1, LogErrorOnly 2. The numbers do
    ''' not rise with verbosity, so a test such as LogLevel &gt;= 1 matches both LogAll and
    ''' LogErrorOnly.
    ''' </summary>
    Public Overridable Property LogLevel() As Int32
        Get
            Return _logLevel
        End Get
        Set(ByVal value As Int32)
            If (CObj(_logLevel) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _logLevel.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_logLevel) IsNot Nothing)) Then
                _logLevel = value
                OnPropertyChanged("LogLevel")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 paired with Settings.CheckForDupes (0 No, 1 Yes). Settings.DupeType is a separate
    ''' setting just below and is not derived from this one.
    ''' </summary>
    Public Overridable Property CheckForDupes() As Int32
        Get
            Return _checkForDupes
        End Get
        Set(ByVal value As Int32)
            If (CObj(_checkForDupes) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _checkForDupes.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_checkForDupes) IsNot Nothing)) Then
                _checkForDupes = value
                OnPropertyChanged("CheckForDupes")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 paired with Settings.DupeType: None 0, ByTransactionIDPollDateRegisterID 1, and 2 for
    ''' the same key plus TransactionVersion. No value is checked against this range here.
    ''' </summary>
    Public Overridable Property DupeType() As Int32
        Get
            Return _dupeType
        End Get
        Set(ByVal value As Int32)
            If (CObj(_dupeType) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _dupeType.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_dupeType) IsNot Nothing)) Then
                _dupeType = value
                OnPropertyChanged("DupeType")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with no enum in Settings. Fallback and Empty value are Int32.MinValue; a new instance
    ''' holds 0.
    ''' </summary>
    Public Overridable Property EatInOut() As Int32
        Get
            Return _eatInOut
        End Get
        Set(ByVal value As Int32)
            If (CObj(_eatInOut) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _eatInOut.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_eatInOut) IsNot Nothing)) Then
                _eatInOut = value
                OnPropertyChanged("EatInOut")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 paired with Settings.DiscountPositive (0 No, 1 Yes). The class only stores the flag
    ''' and does not alter any sign itself.
    ''' </summary>
    Public Overridable Property DiscountPositive() As Int32
        Get
            Return _discountPositive
        End Get
        Set(ByVal value As Int32)
            If (CObj(_discountPositive) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _discountPositive.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_discountPositive) IsNot Nothing)) Then
                _discountPositive = value
                OnPropertyChanged("DiscountPositive")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 paired with Settings.ItemVoidPositive (0 No, 1 Yes), following the same value-type
    ''' change rule as DiscountPositive.
    ''' </summary>
    Public Overridable Property ItemVoidPositive() As Int32
        Get
            Return _itemVoidPositive
        End Get
        Set(ByVal value As Int32)
            If (CObj(_itemVoidPositive) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _itemVoidPositive.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_itemVoidPositive) IsNot Nothing)) Then
                _itemVoidPositive = value
                OnPropertyChanged("ItemVoidPositive")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String property; Settings.ServiceCategory numbers RecordSubType as 0 and SubTypeDescription
    ''' as 1, but the text is not converted to those numbers here.
    ''' </summary>
    Public Overridable Property ServiceCategory() As String
        Get
            Return _serviceCategory
        End Get
        Set(ByVal value As String)
            If (_serviceCategory Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _serviceCategory.Equals(value)) OrElse (value Is Nothing AndAlso _serviceCategory IsNot Nothing)) Then
                _serviceCategory = value
                OnPropertyChanged("ServiceCategory")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' First of three string settings, ServiceTime1 to ServiceTime3, each stored as given, with no
    ''' time parsing or format check in this class.
    ''' </summary>
    Public Overridable Property ServiceTime1() As String
        Get
            Return _serviceTime1
        End Get
        Set(ByVal value As String)
            If (_serviceTime1 Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _serviceTime1.Equals(value)) OrElse (value Is Nothing AndAlso _serviceTime1 IsNot Nothing)) Then
                _serviceTime1 = value
                OnPropertyChanged("ServiceTime1")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as ServiceTime1; a change raises ServiceTime2 only.
    ''' </summary>
    Public Overridable Property ServiceTime2() As String
        Get
            Return _serviceTime2
        End Get
        Set(ByVal value As String)
            If (_serviceTime2 Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _serviceTime2.Equals(value)) OrElse (value Is Nothing AndAlso _serviceTime2 IsNot Nothing)) Then
                _serviceTime2 = value
                OnPropertyChanged("ServiceTime2")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as ServiceTime1; Empty gives all three String.Empty.
    ''' </summary>
    Public Overridable Property ServiceTime3() As String
        Get
            Return _serviceTime3
        End Get
        Set(ByVal value As String)
            If (_serviceTime3 Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _serviceTime3.Equals(value)) OrElse (value Is Nothing AndAlso _serviceTime3 IsNot Nothing)) Then
                _serviceTime3 = value
                OnPropertyChanged("ServiceTime3")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with Settings.PollAmountIncludesRefund (0 No, 1 Yes); Int32.MinValue is the fallback
    ''' and the Empty value.
    ''' </summary>
    Public Overridable Property PollAmountIncludesRefund() As Int32
        Get
            Return _pollAmountIncludesRefund
        End Get
        Set(ByVal value As Int32)
            If (CObj(_pollAmountIncludesRefund) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _pollAmountIncludesRefund.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pollAmountIncludesRefund) IsNot Nothing)) Then
                _pollAmountIncludesRefund = value
                OnPropertyChanged("PollAmountIncludesRefund")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with no matching enum in Settings, unlike StoreDiscount and the other Store settings
    ''' that have one; the value is stored unchecked.
    ''' </summary>
    Public Overridable Property StoreRefund() As Int32
        Get
            Return _storeRefund
        End Get
        Set(ByVal value As Int32)
            If (CObj(_storeRefund) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _storeRefund.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_storeRefund) IsNot Nothing)) Then
                _storeRefund = value
                OnPropertyChanged("StoreRefund")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 paired with Settings.PollAmountIncludesCount, which numbers Yes as 1 and No as 2,
    ''' unlike the 0/1 layout of its siblings. A default instance's 0 therefore matches neither
    ''' member.
    ''' </summary>
    Public Overridable Property PollAmountIncludesCount() As Int32
        Get
            Return _pollAmountIncludesCount
        End Get
        Set(ByVal value As Int32)
            If (CObj(_pollAmountIncludesCount) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _pollAmountIncludesCount.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pollAmountIncludesCount) IsNot Nothing)) Then
                _pollAmountIncludesCount = value
                OnPropertyChanged("PollAmountIncludesCount")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String paired by name with Settings.TranslateUsingItem: PollItem 0, PollItemID 1, PriceLevel
    ''' 2. The text is not checked against these.
    ''' </summary>
    Public Overridable Property TranslateUsingItem() As String
        Get
            Return _translateUsingItem
        End Get
        Set(ByVal value As String)
            If (_translateUsingItem Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _translateUsingItem.Equals(value)) OrElse (value Is Nothing AndAlso _translateUsingItem IsNot Nothing)) Then
                _translateUsingItem = value
                OnPropertyChanged("TranslateUsingItem")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with no enum in Settings; stored unchecked, with the Int32.MinValue marker from the
    ''' fallbacks and from Empty.
    ''' </summary>
    Public Overridable Property UsePriceLevel() As Int32
        Get
            Return _usePriceLevel
        End Get
        Set(ByVal value As Int32)
            If (CObj(_usePriceLevel) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _usePriceLevel.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_usePriceLevel) IsNot Nothing)) Then
                _usePriceLevel = value
                OnPropertyChanged("UsePriceLevel")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String property, while Settings.UseTransactionID numbers TransactionID as 0 and
    ''' POSTransactionID as 1.
    ''' </summary>
    Public Overridable Property UseTransactionID() As String
        Get
            Return _useTransactionID
        End Get
        Set(ByVal value As String)
            If (_useTransactionID Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _useTransactionID.Equals(value)) OrElse (value Is Nothing AndAlso _useTransactionID IsNot Nothing)) Then
                _useTransactionID = value
                OnPropertyChanged("UseTransactionID")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' First of three string settings, TransferControlInfoOtherInfo1 to 3, each with the same
    ''' Nothing/String.Empty fallbacks and case-sensitive change test.
    ''' </summary>
    Public Overridable Property TransferControlInfoOtherInfo1() As String
        Get
            Return _transferControlInfoOtherInfo1
        End Get
        Set(ByVal value As String)
            If (_transferControlInfoOtherInfo1 Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _transferControlInfoOtherInfo1.Equals(value)) OrElse (value Is Nothing AndAlso _transferControlInfoOtherInfo1 IsNot Nothing)) Then
                _transferControlInfoOtherInfo1 = value
                OnPropertyChanged("TransferControlInfoOtherInfo1")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as TransferControlInfoOtherInfo1; a change raises TransferControlInfoOtherInfo2.
    ''' </summary>
    Public Overridable Property TransferControlInfoOtherInfo2() As String
        Get
            Return _transferControlInfoOtherInfo2
        End Get
        Set(ByVal value As String)
            If (_transferControlInfoOtherInfo2 Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _transferControlInfoOtherInfo2.Equals(value)) OrElse (value Is Nothing AndAlso _transferControlInfoOtherInfo2 IsNot Nothing)) Then
                _transferControlInfoOtherInfo2 = value
                OnPropertyChanged("TransferControlInfoOtherInfo2")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as TransferControlInfoOtherInfo1; a change raises TransferControlInfoOtherInfo3.
    ''' </summary>
    Public Overridable Property TransferControlInfoOtherInfo3() As String
        Get
            Return _transferControlInfoOtherInfo3
        End Get
        Set(ByVal value As String)
            If (_transferControlInfoOtherInfo3 Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _transferControlInfoOtherInfo3.Equals(value)) OrElse (value Is Nothing AndAlso _transferControlInfoOtherInfo3 IsNot Nothing)) Then
                _transferControlInfoOtherInfo3 = value
                OnPropertyChanged("TransferControlInfoOtherInfo3")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String paired with Settings.TranslateUsingClerk: ClerkID 0, ClerkName 1, None 2. ClerkID is
    ''' 0 here but 1 in Settings.ClerkIDNameSetup, so the enums are not interchangeable.
    ''' </summary>
    Public Overridable Property TranslateUsingClerk() As String
        Get
            Return _translateUsingClerk
        End Get
        Set(ByVal value As String)
            If (_translateUsingClerk Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _translateUsingClerk.Equals(value)) OrElse (value Is Nothing AndAlso _translateUsingClerk IsNot Nothing)) Then
                _translateUsingClerk = value
                OnPropertyChanged("TranslateUsingClerk")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String property; in Settings.LoyaltyType the member meaning none is 1, not 0.
    ''' </summary>
    Public Overridable Property LoyaltyType() As String
        Get
            Return _loyaltyType
        End Get
        Set(ByVal value As String)
            If (_loyaltyType Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _loyaltyType.Equals(value)) OrElse (value Is Nothing AndAlso _loyaltyType IsNot Nothing)) Then
                _loyaltyType = value
                OnPropertyChanged("LoyaltyType")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with no enum in Settings; stored unchecked, with Int32.MinValue as the fallback and
    ''' the Empty value.
    ''' </summary>
    Public Overridable Property TranslateItemCovers() As Int32
        Get
            Return _translateItemCovers
        End Get
        Set(ByVal value As Int32)
            If (CObj(_translateItemCovers) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _translateItemCovers.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_translateItemCovers) IsNot Nothing)) Then
                _translateItemCovers = value
                OnPropertyChanged("TranslateItemCovers")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with no enum in Settings. It is separate from the Boolean ProcessTaxExempt and the
    ''' string ItemTaxCodeField.
    ''' </summary>
    Public Overridable Property ItemTaxExemptCode() As Int32
        Get
            Return _itemTaxExemptCode
        End Get
        Set(ByVal value As Int32)
            If (CObj(_itemTaxExemptCode) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _itemTaxExemptCode.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_itemTaxExemptCode) IsNot Nothing)) Then
                _itemTaxExemptCode = value
                OnPropertyChanged("ItemTaxExemptCode")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' First of three Byte settings for time attendance. Both fallbacks are 0, and Empty assigns 0,
    ''' which equals a new instance's default, so Empty raises nothing for it.
    ''' </summary>
    Public Overridable Property TimeAttendanceUsePayRate() As Byte
        Get
            Return _timeAttendanceUsePayRate
        End Get
        Set(ByVal value As Byte)
            If (CObj(_timeAttendanceUsePayRate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _timeAttendanceUsePayRate.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_timeAttendanceUsePayRate) IsNot Nothing)) Then
                _timeAttendanceUsePayRate = value
                OnPropertyChanged("TimeAttendanceUsePayRate")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Byte; the same 0 fallback and 0 Empty value as TimeAttendanceUsePayRate.
    ''' </summary>
    Public Overridable Property TimeAttendanceUseJobCode() As Byte
        Get
            Return _timeAttendanceUseJobCode
        End Get
        Set(ByVal value As Byte)
            If (CObj(_timeAttendanceUseJobCode) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _timeAttendanceUseJobCode.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_timeAttendanceUseJobCode) IsNot Nothing)) Then
                _timeAttendanceUseJobCode = value
                OnPropertyChanged("TimeAttendanceUseJobCode")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Byte; changing 0 to 1 raises TimeAttendanceUpdateJobPayRate and clears Items.
    ''' </summary>
    Public Overridable Property TimeAttendanceUpdateJobPayRate() As Byte
        Get
            Return _timeAttendanceUpdateJobPayRate
        End Get
        Set(ByVal value As Byte)
            If (CObj(_timeAttendanceUpdateJobPayRate) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _timeAttendanceUpdateJobPayRate.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_timeAttendanceUpdateJobPayRate) IsNot Nothing)) Then
                _timeAttendanceUpdateJobPayRate = value
                OnPropertyChanged("TimeAttendanceUpdateJobPayRate")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with no enum in Settings; it follows the usual Int32.MinValue marker rules.
    ''' </summary>
    Public Overridable Property ServiceMethod() As Int32
        Get
            Return _serviceMethod
        End Get
        Set(ByVal value As Int32)
            If (CObj(_serviceMethod) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _serviceMethod.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_serviceMethod) IsNot Nothing)) Then
                _serviceMethod = value
                OnPropertyChanged("ServiceMethod")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 paired with Settings.TaxPositive (0 No, 1 Yes), stored unchecked.
    ''' </summary>
    Public Overridable Property TaxPositive() As Int32
        Get
            Return _taxPositive
        End Get
        Set(ByVal value As Int32)
            If (CObj(_taxPositive) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _taxPositive.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_taxPositive) IsNot Nothing)) Then
                _taxPositive = value
                OnPropertyChanged("TaxPositive")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Byte with no enum; 0 comes from the fallbacks and from Empty, and any other byte 1 to 255 is
    ''' accepted.
    ''' </summary>
    Public Overridable Property SplitSalesQueue() As Byte
        Get
            Return _splitSalesQueue
        End Get
        Set(ByVal value As Byte)
            If (CObj(_splitSalesQueue) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _splitSalesQueue.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_splitSalesQueue) IsNot Nothing)) Then
                _splitSalesQueue = value
                OnPropertyChanged("SplitSalesQueue")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String, while Settings.AttendanceClerkSetup is an Integer enum with ClerkID 0, ClerkIDName 1
    ''' and EmployeeID 2.
    ''' </summary>
    Public Overridable Property AttendanceClerkSetup() As String
        Get
            Return _attendanceClerkSetup
        End Get
        Set(ByVal value As String)
            If (_attendanceClerkSetup Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _attendanceClerkSetup.Equals(value)) OrElse (value Is Nothing AndAlso _attendanceClerkSetup IsNot Nothing)) Then
                _attendanceClerkSetup = value
                OnPropertyChanged("AttendanceClerkSetup")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored and compared as exact text; no version parsing or ordering happens here, so
    ''' differently formatted strings for the same version count as a change.
    ''' </summary>
    Public Overridable Property MinVersion() As String
        Get
            Return _minVersion
        End Get
        Set(ByVal value As String)
            If (_minVersion Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _minVersion.Equals(value)) OrElse (value Is Nothing AndAlso _minVersion IsNot Nothing)) Then
                _minVersion = value
                OnPropertyChanged("MinVersion")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Typed with Settings.UsePOSComboTypes (NotUsed 0, Used 1). The 0 fallback and Empty both give
    ''' NotUsed, the default of a new instance, so Empty raises no change for it.
    ''' </summary>
    Public Overridable Property UsePOSCombo() As Settings.UsePOSComboTypes
        Get
            Return _usePOSCombo
        End Get
        Set(ByVal value As Settings.UsePOSComboTypes)
            If (CObj(_usePOSCombo) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _usePOSCombo.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_usePOSCombo) IsNot Nothing)) Then
                _usePOSCombo = value
                OnPropertyChanged("UsePOSCombo")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Typed with Settings.PreprocessPosCombo: Off 0, OnWithNoDeletion 1, OnWithDeletion 2. Off is
    ''' the fallback and the Empty value.
    ''' </summary>
    Public Overridable Property PreprocessPosCombo() As Settings.PreprocessPosCombo
        Get
            Return _preprocessPosCombo
        End Get
        Set(ByVal value As Settings.PreprocessPosCombo)
            If (CObj(_preprocessPosCombo) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _preprocessPosCombo.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_preprocessPosCombo) IsNot Nothing)) Then
                _preprocessPosCombo = value
                OnPropertyChanged("PreprocessPosCombo")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Byte property, not typed with Settings.AttendanceUserEntityMask, whose members sit on
    ''' separate bits 1, 2 and 4. The 0 default given by the fallbacks and by Empty matches no
    ''' member.
    ''' </summary>
    Public Overridable Property AttendanceUserEntityMask() As Byte
        Get
            Return _attendanceUserEntityMask
        End Get
        Set(ByVal value As Byte)
            If (CObj(_attendanceUserEntityMask) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _attendanceUserEntityMask.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_attendanceUserEntityMask) IsNot Nothing)) Then
                _attendanceUserEntityMask = value
                OnPropertyChanged("AttendanceUserEntityMask")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean; False from the fallbacks and from Empty. On a new instance, Empty's False equals
    ''' the default, so no notification is raised.
    ''' </summary>
    Public Overridable Property StoreServiceTimes() As Boolean
        Get
            Return _storeServiceTimes
        End Get
        Set(ByVal value As Boolean)
            If (CObj(_storeServiceTimes) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _storeServiceTimes.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_storeServiceTimes) IsNot Nothing)) Then
                _storeServiceTimes = value
                OnPropertyChanged("StoreServiceTimes")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean; it follows the value-type setter rule, so only a True/False flip raises
    ''' UseHeaderPollAmountAsTotal.
    ''' </summary>
    Public Overridable Property UseHeaderPollAmountAsTotal() As Boolean
        Get
            Return _useHeaderPollAmountAsTotal
        End Get
        Set(ByVal value As Boolean)
            If (CObj(_useHeaderPollAmountAsTotal) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _useHeaderPollAmountAsTotal.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_useHeaderPollAmountAsTotal) IsNot Nothing)) Then
                _useHeaderPollAmountAsTotal = value
                OnPropertyChanged("UseHeaderPollAmountAsTotal")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean, separate from AddNewCustomers; each raises only its own name.
    ''' </summary>
    Public Overridable Property TranslateCustomers() As Boolean
        Get
            Return _translateCustomers
        End Get
        Set(ByVal value As Boolean)
            If (CObj(_translateCustomers) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _translateCustomers.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_translateCustomers) IsNot Nothing)) Then
                _translateCustomers = value
                OnPropertyChanged("TranslateCustomers")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean, defaulting to False in every source: new instance, both fallbacks and Empty.
    ''' </summary>
    Public Overridable Property AddNewCustomers() As Boolean
        Get
            Return _addNewCustomers
        End Get
        Set(ByVal value As Boolean)
            If (CObj(_addNewCustomers) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _addNewCustomers.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_addNewCustomers) IsNot Nothing)) Then
                _addNewCustomers = value
                OnPropertyChanged("AddNewCustomers")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Byte property; Settings.NotionalPrice (NotUsed 0, Formulae 1) is also a Byte enum, but this
    ''' property is not typed with it.
    ''' </summary>
    Public Overridable Property UseNotionalPrice() As Byte
        Get
            Return _useNotionalPrice
        End Get
        Set(ByVal value As Byte)
            If (CObj(_useNotionalPrice) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _useNotionalPrice.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_useNotionalPrice) IsNot Nothing)) Then
                _useNotionalPrice = value
                OnPropertyChanged("UseNotionalPrice")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Byte property; Settings.UseFinancialTypes numbers NotUsed 0, UseAndControlInfo 1 and
    ''' UseNoControlInfo 2, and no value is checked against it here.
    ''' </summary>
    Public Overridable Property UseFinancialTypes() As Byte
        Get
            Return _useFinancialTypes
        End Get
        Set(ByVal value As Byte)
            If (CObj(_useFinancialTypes) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _useFinancialTypes.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_useFinancialTypes) IsNot Nothing)) Then
                _useFinancialTypes = value
                OnPropertyChanged("UseFinancialTypes")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Typed with Settings.UseModifierTypes (NotUsed 0, Used 1); NotUsed is the fallback and the
    ''' Empty value.
    ''' </summary>
    Public Overridable Property UseModifier() As Settings.UseModifierTypes
        Get
            Return _useModifier
        End Get
        Set(ByVal value As Settings.UseModifierTypes)
            If (CObj(_useModifier) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _useModifier.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_useModifier) IsNot Nothing)) Then
                _useModifier = value
                OnPropertyChanged("UseModifier")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean, distinct from the Int32 PollAmountIncludesDiscount; each keeps its own type and
    ''' change notification.
    ''' </summary>
    Public Overridable Property ItemPollAmountIncludesDiscount() As Boolean
        Get
            Return _itemPollAmountIncludesDiscount
        End Get
        Set(ByVal value As Boolean)
            If (CObj(_itemPollAmountIncludesDiscount) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _itemPollAmountIncludesDiscount.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_itemPollAmountIncludesDiscount) IsNot Nothing)) Then
                _itemPollAmountIncludesDiscount = value
                OnPropertyChanged("ItemPollAmountIncludesDiscount")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean with the usual False default; a flip raises UpdateEntitySalesItemPrice and clears
    ''' Items.
    ''' </summary>
    Public Overridable Property UpdateEntitySalesItemPrice() As Boolean
        Get
            Return _updateEntitySalesItemPrice
        End Get
        Set(ByVal value As Boolean)
            If (CObj(_updateEntitySalesItemPrice) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _updateEntitySalesItemPrice.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_updateEntitySalesItemPrice) IsNot Nothing)) Then
                _updateEntitySalesItemPrice = value
                OnPropertyChanged("UpdateEntitySalesItemPrice")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean, independent of UpdateEntitySalesItemPrice.
    ''' </summary>
    Public Overridable Property UpdateEntityInformation() As Boolean
        Get
            Return _updateEntityInformation
        End Get
        Set(ByVal value As Boolean)
            If (CObj(_updateEntityInformation) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _updateEntityInformation.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_updateEntityInformation) IsNot Nothing)) Then
                _updateEntityInformation = value
                OnPropertyChanged("UpdateEntityInformation")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String setting with no enum; Nothing after a reader fallback, String.Empty from a dictionary
    ''' fallback and on Empty.
    ''' </summary>
    Public Overridable Property AccountNumberSetup() As String
        Get
            Return _accountNumberSetup
        End Get
        Set(ByVal value As String)
            If (_accountNumberSetup Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _accountNumberSetup.Equals(value)) OrElse (value Is Nothing AndAlso _accountNumberSetup IsNot Nothing)) Then
                _accountNumberSetup = value
                OnPropertyChanged("AccountNumberSetup")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String; same storage rules as SummaryOtherInfo3 below.
    ''' </summary>
    Public Overridable Property SummaryOtherInfo2() As String
        Get
            Return _summaryOtherInfo2
        End Get
        Set(ByVal value As String)
            If (_summaryOtherInfo2 Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _summaryOtherInfo2.Equals(value)) OrElse (value Is Nothing AndAlso _summaryOtherInfo2 IsNot Nothing)) Then
                _summaryOtherInfo2 = value
                OnPropertyChanged("SummaryOtherInfo2")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String; a change raises SummaryOtherInfo3 only.
    ''' </summary>
    Public Overridable Property SummaryOtherInfo3() As String
        Get
            Return _summaryOtherInfo3
        End Get
        Set(ByVal value As String)
            If (_summaryOtherInfo3 Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _summaryOtherInfo3.Equals(value)) OrElse (value Is Nothing AndAlso _summaryOtherInfo3 IsNot Nothing)) Then
                _summaryOtherInfo3 = value
                OnPropertyChanged("SummaryOtherInfo3")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Typed with Settings.POSComboPriceCalcTypes: MxStandard 0, RollupChildrenIntoParent 1.
    ''' MxStandard is the fallback and the Empty value.
    ''' </summary>
    Public Overridable Property POSComboPriceCalc() As Settings.POSComboPriceCalcTypes
        Get
            Return _pOSComboPriceCalc
        End Get
        Set(ByVal value As Settings.POSComboPriceCalcTypes)
            If (CObj(_pOSComboPriceCalc) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _pOSComboPriceCalc.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pOSComboPriceCalc) IsNot Nothing)) Then
                _pOSComboPriceCalc = value
                OnPropertyChanged("POSComboPriceCalc")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Typed with Settings.POSComboCostCalcTypes, which has one more member than the price enum:
    ''' RollupChildrenAddedToParent is 2.
    ''' </summary>
    Public Overridable Property POSComboCostCalc() As Settings.POSComboCostCalcTypes
        Get
            Return _pOSComboCostCalc
        End Get
        Set(ByVal value As Settings.POSComboCostCalcTypes)
            If (CObj(_pOSComboCostCalc) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _pOSComboCostCalc.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pOSComboCostCalc) IsNot Nothing)) Then
                _pOSComboCostCalc = value
                OnPropertyChanged("POSComboCostCalc")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Typed with Settings.POSModifierCalcTypes: NotUsed 0, NegativeSubstitute 2. No member is
    ''' numbered 1.
    ''' </summary>
    Public Overridable Property POSModifierCalc() As Settings.POSModifierCalcTypes
        Get
            Return _pOSModifierCalc
        End Get
        Set(ByVal value As Settings.POSModifierCalcTypes)
            If (CObj(_pOSModifierCalc) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _pOSModifierCalc.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pOSModifierCalc) IsNot Nothing)) Then
                _pOSModifierCalc = value
                OnPropertyChanged("POSModifierCalc")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean, False in every default source.
    ''' </summary>
    Public Overridable Property BasketAnalysisSetup() As Boolean
        Get
            Return _basketAnalysisSetup
        End Get
        Set(ByVal value As Boolean)
            If (CObj(_basketAnalysisSetup) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _basketAnalysisSetup.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_basketAnalysisSetup) IsNot Nothing)) Then
                _basketAnalysisSetup = value
                OnPropertyChanged("BasketAnalysisSetup")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean, False in every default source; it is stored only, and this class does not act on
    ''' it.
    ''' </summary>
    Public Overridable Property ProcessSequenceNo() As Boolean
        Get
            Return _processSequenceNo
        End Get
        Set(ByVal value As Boolean)
            If (CObj(_processSequenceNo) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _processSequenceNo.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_processSequenceNo) IsNot Nothing)) Then
                _processSequenceNo = value
                OnPropertyChanged("ProcessSequenceNo")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String, with Nothing as the reader fallback and String.Empty elsewhere.
    ''' </summary>
    Public Overridable Property LoyaltyProcessFlagField() As String
        Get
            Return _loyaltyProcessFlagField
        End Get
        Set(ByVal value As String)
            If (_loyaltyProcessFlagField Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _loyaltyProcessFlagField.Equals(value)) OrElse (value Is Nothing AndAlso _loyaltyProcessFlagField IsNot Nothing)) Then
                _loyaltyProcessFlagField = value
                OnPropertyChanged("LoyaltyProcessFlagField")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Byte with no enum in Settings; 0 is the fallback and the Empty value.
    ''' </summary>
    Public Overridable Property ProcessNonSales() As Byte
        Get
            Return _processNonSales
        End Get
        Set(ByVal value As Byte)
            If (CObj(_processNonSales) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _processNonSales.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_processNonSales) IsNot Nothing)) Then
                _processNonSales = value
                OnPropertyChanged("ProcessNonSales")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String, with the usual fallbacks and case-sensitive change test.
    ''' </summary>
    Public Overridable Property LocationNumberField() As String
        Get
            Return _locationNumberField
        End Get
        Set(ByVal value As String)
            If (_locationNumberField Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _locationNumberField.Equals(value)) OrElse (value Is Nothing AndAlso _locationNumberField IsNot Nothing)) Then
                _locationNumberField = value
                OnPropertyChanged("LocationNumberField")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Byte property; Settings.NoOfCoversType (NotUsed 0, FromSalesItem 1) is a Byte enum of
    ''' matching width, but the property is not typed with it.
    ''' </summary>
    Public Overridable Property NoOfCovers() As Byte
        Get
            Return _noOfCovers
        End Get
        Set(ByVal value As Byte)
            If (CObj(_noOfCovers) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _noOfCovers.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_noOfCovers) IsNot Nothing)) Then
                _noOfCovers = value
                OnPropertyChanged("NoOfCovers")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean, False in every default source.
    ''' </summary>
    Public Overridable Property TranslateRevenueCentre() As Boolean
        Get
            Return _translateRevenueCentre
        End Get
        Set(ByVal value As Boolean)
            If (CObj(_translateRevenueCentre) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _translateRevenueCentre.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_translateRevenueCentre) IsNot Nothing)) Then
                _translateRevenueCentre = value
                OnPropertyChanged("TranslateRevenueCentre")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean whose field also has an explicit False initializer, so every construction path
    ''' starts it at False.
    ''' </summary>
    Public Overridable Property DisableDayClose() As Boolean
        Get
            Return _disableDayClose
        End Get
        Set(ByVal value As Boolean)
            If (CObj(_disableDayClose) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _disableDayClose.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_disableDayClose) IsNot Nothing)) Then
                _disableDayClose = value
                OnPropertyChanged("DisableDayClose")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean, initialised to False like DisableDayClose and overwritten by every filling
    ''' constructor.
    ''' </summary>
    Public Overridable Property ProcessTaxExempt() As Boolean
        Get
            Return _processTaxExempt
        End Get
        Set(ByVal value As Boolean)
            If (CObj(_processTaxExempt) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _processTaxExempt.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_processTaxExempt) IsNot Nothing)) Then
                _processTaxExempt = value
                OnPropertyChanged("ProcessTaxExempt")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Typed with Settings.NotionalPriceRatio: EntitySalesItem 0, ItemSaleWithQuantity 1.
    ''' EntitySalesItem is the fallback and the Empty value.
    ''' </summary>
    Public Overridable Property NotionalPriceRatio() As Settings.NotionalPriceRatio
        Get
            Return _notionalPriceRatio
        End Get
        Set(ByVal value As Settings.NotionalPriceRatio)
            If (CObj(_notionalPriceRatio) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _notionalPriceRatio.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_notionalPriceRatio) IsNot Nothing)) Then
                _notionalPriceRatio = value
                OnPropertyChanged("NotionalPriceRatio")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Typed with Settings.NotionalPriceModifier: NotUsed 0, AddedToChildPrice 1.
    ''' </summary>
    Public Overridable Property NotionalPriceModifier() As Settings.NotionalPriceModifier
        Get
            Return _notionalPriceModifier
        End Get
        Set(ByVal value As Settings.NotionalPriceModifier)
            If (CObj(_notionalPriceModifier) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _notionalPriceModifier.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_notionalPriceModifier) IsNot Nothing)) Then
                _notionalPriceModifier = value
                OnPropertyChanged("NotionalPriceModifier")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String, with Nothing from the reader fallback and String.Empty from the dictionary fallback
    ''' and on Empty.
    ''' </summary>
    Public Overridable Property WastageReasonField() As String
        Get
            Return _wastageReasonField
        End Get
        Set(ByVal value As String)
            If (_wastageReasonField Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _wastageReasonField.Equals(value)) OrElse (value Is Nothing AndAlso _wastageReasonField IsNot Nothing)) Then
                _wastageReasonField = value
                OnPropertyChanged("WastageReasonField")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with no enum in Settings, unlike most PollAmountIncludes settings; Int32.MinValue is
    ''' the marker.
    ''' </summary>
    Public Overridable Property PollAmountIncludesPromo() As Int32
        Get
            Return _pollAmountIncludesPromo
        End Get
        Set(ByVal value As Int32)
            If (CObj(_pollAmountIncludesPromo) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _pollAmountIncludesPromo.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_pollAmountIncludesPromo) IsNot Nothing)) Then
                _pollAmountIncludesPromo = value
                OnPropertyChanged("PollAmountIncludesPromo")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 with no enum in Settings; it follows the same marker rules as StoreRefund.
    ''' </summary>
    Public Overridable Property StorePromo() As Int32
        Get
            Return _storePromo
        End Get
        Set(ByVal value As Int32)
            If (CObj(_storePromo) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _storePromo.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_storePromo) IsNot Nothing)) Then
                _storePromo = value
                OnPropertyChanged("StorePromo")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean whose field has an explicit False initializer; a flip raises ProcessPettyCash.
    ''' </summary>
    Public Overridable Property ProcessPettyCash() As Boolean
        Get
            Return _processPettyCash
        End Get
        Set(ByVal value As Boolean)
            If (CObj(_processPettyCash) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _processPettyCash.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_processPettyCash) IsNot Nothing)) Then
                _processPettyCash = value
                OnPropertyChanged("ProcessPettyCash")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean, False in every default source.
    ''' </summary>
    Public Overridable Property ProcessValidation() As Boolean
        Get
            Return _processValidation
        End Get
        Set(ByVal value As Boolean)
            If (CObj(_processValidation) Is Nothing AndAlso CObj(value) IsNot Nothing) OrElse ((CObj(value) IsNot Nothing AndAlso Not _processValidation.Equals(value)) OrElse (CObj(value) Is Nothing AndAlso CObj(_processValidation) IsNot Nothing)) Then
                _processValidation = value
                OnPropertyChanged("ProcessValidation")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' String, last in every list of this class, with the usual Nothing and String.Empty fallbacks.
    ''' </summary>
    Public Overridable Property ItemTaxCodeField() As String
        Get
            Return _itemTaxCodeField
        End Get
        Set(ByVal value As String)
            If (_itemTaxCodeField Is Nothing AndAlso value IsNot Nothing) OrElse ((value IsNot Nothing AndAlso Not _itemTaxCodeField.Equals(value)) OrElse (value Is Nothing AndAlso _itemTaxCodeField IsNot Nothing)) Then
                _itemTaxCodeField = value
                OnPropertyChanged("ItemTaxCodeField")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overrides the base Items with a lazily built name-to-value map of every setting, keyed by
    ''' the property names. XmlIgnore keeps it out of XML serialization, so XML carries only the
    ''' individual properties.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
        Get
            ' Built only when no cache exists. Every setter that stores a changed value sets
            ' _items to Nothing, so the next read starts here again.
            If _items Is Nothing Then
                ' A new dictionary is made on each rebuild, so a reference obtained before a
                ' change keeps showing the old values.
                _items = New Dictionary(Of String, Object)
                ' Value-type fields are boxed as copies at this moment. Dictionary.Add throws
                ' ArgumentException on a repeated key, so a new setting needs a key not already
                ' used here.
                _items.Add("PollPOSID", _pollPOSID)
                _items.Add("TranslateUsing1", _translateUsing1)
                _items.Add("TranslateUsing2", _translateUsing2)
                _items.Add("TranslateUsing3", _translateUsing3)
                _items.Add("TranslateUsing4", _translateUsing4)
                _items.Add("TranslateUsing5", _translateUsing5)
                _items.Add("Frequency", _frequency)
                _items.Add("RegisterType", _registerType)
                _items.Add("FilePathName", _filePathName)
                _items.Add("DivCountBy1000", _divCountBy1000)
                _items.Add("Cashup", _cashup)
                _items.Add("ProcessLoyalty", _processLoyalty)
                _items.Add("ProcessTransactionSummary", _processTransactionSummary)
                _items.Add("PollAmountIncludesDiscount", _pollAmountIncludesDiscount)
                _items.Add("PollAmountIncludesCompliment", _pollAmountIncludesCompliment)
                _items.Add("PollAmountIncludesFree", _pollAmountIncludesFree)
                _items.Add("PollAmountIncludesWaste", _pollAmountIncludesWaste)
                _items.Add("PollAmountIncludesRounding", _pollAmountIncludesRounding)
                _items.Add("StoreDiscount", _storeDiscount)
                _items.Add("StoreCompliment", _storeCompliment)
                _items.Add("StoreFree", _storeFree)
                _items.Add("StoreWaste", _storeWaste)
                _items.Add("ClerkIDNameSetup", _clerkIDNameSetup)
                _items.Add("ItemApplyTaxSetup", _itemApplyTaxSetup)
                _items.Add("ItemTaxRateSetup", _itemTaxRateSetup)
                _items.Add("DayShiftProcessing", _dayShiftProcessing)
                _items.Add("CustomerCountProcessing", _customerCountProcessing)
                _items.Add("TranslateUsingControlInfoItem", _translateUsingControlInfoItem)
                _items.Add("TranslateUsingControlInfoItemID", _translateUsingControlInfoItemID)
                _items.Add("FinancialPollAmount", _financialPollAmount)
                _items.Add("FinancialPollCount", _financialPollCount)
                _items.Add("FinancialCategory", _financialCategory)
                _items.Add("PollAmountIncludesTax", _pollAmountIncludesTax)
                _items.Add("LogLevel", _logLevel)
                _items.Add("CheckForDupes", _checkForDupes)
                _items.Add("DupeType", _dupeType)
                _items.Add("EatInOut", _eatInOut)
                _items.Add("DiscountPositive", _discountPositive)
                _items.Add("ItemVoidPositive", _itemVoidPositive)
                _items.Add("ServiceCategory", _serviceCategory)
                _items.Add("ServiceTime1", _serviceTime1)
                _items.Add("ServiceTime2", _serviceTime2)
                _items.Add("ServiceTime3", _serviceTime3)
                _items.Add("PollAmountIncludesRefund", _pollAmountIncludesRefund)
                _items.Add("StoreRefund", _storeRefund)
                _items.Add("PollAmountIncludesCount", _pollAmountIncludesCount)
                _items.Add("TranslateUsingItem", _translateUsingItem)
                _items.Add("UsePriceLevel", _usePriceLevel)
                _items.Add("UseTransactionID", _useTransactionID)
                _items.Add("TransferControlInfoOtherInfo1", _transferControlInfoOtherInfo1)
                _items.Add("TransferControlInfoOtherInfo2", _transferControlInfoOtherInfo2)
                _items.Add("TransferControlInfoOtherInfo3", _transferControlInfoOtherInfo3)
                _items.Add("TranslateUsingClerk", _translateUsingClerk)
                _items.Add("LoyaltyType", _loyaltyType)
                _items.Add("TranslateItemCovers", _translateItemCovers)
                _items.Add("ItemTaxExemptCode", _itemTaxExemptCode)
                _items.Add("TimeAttendanceUsePayRate", _timeAttendanceUsePayRate)
                _items.Add("TimeAttendanceUseJobCode", _timeAttendanceUseJobCode)
                _items.Add("TimeAttendanceUpdateJobPayRate", _timeAttendanceUpdateJobPayRate)
                _items.Add("ServiceMethod", _serviceMethod)
                _items.Add("TaxPositive", _taxPositive)
                _items.Add("SplitSalesQueue", _splitSalesQueue)
                _items.Add("AttendanceClerkSetup", _attendanceClerkSetup)
                _items.Add("MinVersion", _minVersion)
                _items.Add("UsePOSCombo", _usePOSCombo)
                _items.Add("PreprocessPosCombo", _preprocessPosCombo)
                _items.Add("AttendanceUserEntityMask", _attendanceUserEntityMask)
                _items.Add("StoreServiceTimes", _storeServiceTimes)
                _items.Add("UseHeaderPollAmountAsTotal", _useHeaderPollAmountAsTotal)
                _items.Add("TranslateCustomers", _translateCustomers)
                _items.Add("AddNewCustomers", _addNewCustomers)
                _items.Add("UseNotionalPrice", _useNotionalPrice)
                _items.Add("UseFinancialTypes", _useFinancialTypes)
                _items.Add("UseModifier", _useModifier)
                _items.Add("ItemPollAmountIncludesDiscount", _itemPollAmountIncludesDiscount)
                _items.Add("UpdateEntitySalesItemPrice", _updateEntitySalesItemPrice)
                _items.Add("UpdateEntityInformation", _updateEntityInformation)
                _items.Add("AccountNumberSetup", _accountNumberSetup)
                _items.Add("SummaryOtherInfo2", _summaryOtherInfo2)
                _items.Add("SummaryOtherInfo3", _summaryOtherInfo3)
                _items.Add("POSComboPriceCalc", _pOSComboPriceCalc)
                _items.Add("POSComboCostCalc", _pOSComboCostCalc)
                _items.Add("POSModifierCalc", _pOSModifierCalc)
                _items.Add("BasketAnalysisSetup", _basketAnalysisSetup)
                _items.Add("ProcessSequenceNo", _processSequenceNo)
                _items.Add("LoyaltyProcessFlagField", _loyaltyProcessFlagField)
                _items.Add("ProcessNonSales", _processNonSales)
                _items.Add("LocationNumberField", _locationNumberField)
                _items.Add("NoOfCovers", _noOfCovers)
                _items.Add("TranslateRevenueCentre", _translateRevenueCentre)
                _items.Add("DisableDayClose", _disableDayClose)
                _items.Add("ProcessTaxExempt", _processTaxExempt)
                _items.Add("NotionalPriceRatio", _notionalPriceRatio)
                _items.Add("NotionalPriceModifier", _notionalPriceModifier)
                _items.Add("WastageReasonField", _wastageReasonField)
                _items.Add("PollAmountIncludesPromo", _pollAmountIncludesPromo)
                _items.Add("StorePromo", _storePromo)
                _items.Add("ProcessPettyCash", _processPettyCash)
                _items.Add("ProcessValidation", _processValidation)
                _items.Add("ItemTaxCodeField", _itemTaxCodeField)
            End If
            ' Callers get the cached dictionary itself, so changing entries in it alters what
            ' later Items reads return, without touching the fields or raising any notification.
            Return _items
        End Get
    End Property

#End Region

#Region " Static Properties "
    ''' <summary>
    ''' Backing store for Empty; it is shared and created lazily on first access.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private Shared _empty As PollPos

    ''' <summary>
    ''' Returns a shared instance whose settings all hold their markers: MinValue for Int32 and
    ''' Int64, String.Empty for strings, 0 for Bytes, False for Booleans and the 0 member for enums.
    ''' </summary>
    Public Shared ReadOnly Property Empty() As PollPos
        Get
            If _empty Is Nothing Then
                ' Built with the default constructor and then filled through the setters, so each
                ' assignment that differs from the default raises OnPropertyChanged on the new
                ' instance.
                _empty = New PollPos
                With _empty
                    ' PollPOSID goes from 0 to Int64.MinValue, which is a change, so PollPOSID is
                    ' raised; in the same block, StoreServiceTimes False over False raises
                    ' nothing.
                    .PollPOSID = Int64.MinValue
                    .TranslateUsing1 = String.Empty
                    .TranslateUsing2 = String.Empty
                    .TranslateUsing3 = String.Empty
                    .TranslateUsing4 = String.Empty
                    .TranslateUsing5 = String.Empty
                    .Frequency = String.Empty
                    .RegisterType = String.Empty
                    .FilePathName = String.Empty
                    .DivCountBy1000 = Int32.MinValue
                    .Cashup = Int32.MinValue
                    .ProcessLoyalty = Int32.MinValue
                    .ProcessTransactionSummary = Int32.MinValue
                    .PollAmountIncludesDiscount = Int32.MinValue
                    .PollAmountIncludesCompliment = Int32.MinValue
                    .PollAmountIncludesFree = Int32.MinValue
                    .PollAmountIncludesWaste = Int32.MinValue
                    .PollAmountIncludesRounding = Int32.MinValue
                    .StoreDiscount = Int32.MinValue
                    .StoreCompliment = Int32.MinValue
                    .StoreFree = Int32.MinValue
                    .StoreWaste = Int32.MinValue
                    .ClerkIDNameSetup = String.Empty
                    .ItemApplyTaxSetup = Int32.MinValue
                    .ItemTaxRateSetup = Int32.MinValue
                    .DayShiftProcessing = Int32.MinValue
                    .CustomerCountProcessing = String.Empty
                    .TranslateUsingControlInfoItem = String.Empty
                    .TranslateUsingControlInfoItemID = String.Empty
                    .FinancialPollAmount = String.Empty
                    .FinancialPollCount = String.Empty
                    .FinancialCategory = String.Empty
                    .PollAmountIncludesTax = Int32.MinValue
                    .LogLevel = Int32.MinValue
                    .CheckForDupes = Int32.MinValue
                    .DupeType = Int32.MinValue
                    .EatInOut = Int32.MinValue
                    .DiscountPositive = Int32.MinValue
                    .ItemVoidPositive = Int32.MinValue
                    .ServiceCategory = String.Empty
                    .ServiceTime1 = String.Empty
                    .ServiceTime2 = String.Empty
                    .ServiceTime3 = String.Empty
                    .PollAmountIncludesRefund = Int32.MinValue
                    .StoreRefund = Int32.MinValue
                    .PollAmountIncludesCount = Int32.MinValue
                    .TranslateUsingItem = String.Empty
                    .UsePriceLevel = Int32.MinValue
                    .UseTransactionID = String.Empty
                    .TransferControlInfoOtherInfo1 = String.Empty
                    .TransferControlInfoOtherInfo2 = String.Empty
                    .TransferControlInfoOtherInfo3 = String.Empty
                    .TranslateUsingClerk = String.Empty
                    .LoyaltyType = String.Empty
                    .TranslateItemCovers = Int32.MinValue
                    .ItemTaxExemptCode = Int32.MinValue
                    ' Byte settings receive 0, equal to their default, so these assignments pass
                    ' the setter test without any notification.
                    .TimeAttendanceUsePayRate = 0
                    .TimeAttendanceUseJobCode = 0
                    .TimeAttendanceUpdateJobPayRate = 0
                    .ServiceMethod = Int32.MinValue
                    .TaxPositive = Int32.MinValue
                    .SplitSalesQueue = 0
                    .AttendanceClerkSetup = String.Empty
                    .MinVersion = String.Empty
                    ' NotUsed is 0, the field's existing value, so the setter treats this
                    ' assignment as no change.
                    .UsePOSCombo = Settings.UsePOSComboTypes.NotUsed
                    .PreprocessPosCombo = Settings.PreprocessPosCombo.Off
                    .AttendanceUserEntityMask = 0
                    .StoreServiceTimes = False
                    .UseHeaderPollAmountAsTotal = False
                    .TranslateCustomers = False
                    .AddNewCustomers = False
                    .UseNotionalPrice = 0
                    .UseFinancialTypes = 0
                    .UseModifier = Settings.UseModifierTypes.NotUsed
                    .ItemPollAmountIncludesDiscount = False
                    .UpdateEntitySalesItemPrice = False
                    .UpdateEntityInformation = False
                    .AccountNumberSetup = String.Empty
                    .SummaryOtherInfo2 = String.Empty
                    .SummaryOtherInfo3 = String.Empty
                    ' MxStandard is 0 for both combo enums, so these two assignments also leave
                    ' the defaults in place silently.
                    .POSComboPriceCalc = Settings.POSComboPriceCalcTypes.MxStandard
                    .POSComboCostCalc = Settings.POSComboCostCalcTypes.MxStandard
                    .POSModifierCalc = Settings.POSModifierCalcTypes.NotUsed
                    .BasketAnalysisSetup = False
                    .ProcessSequenceNo = False
                    .LoyaltyProcessFlagField = String.Empty
                    .ProcessNonSales = 0
                    .LocationNumberField = String.Empty
                    .NoOfCovers = 0
                    .TranslateRevenueCentre = False
                    .DisableDayClose = False
                    .ProcessTaxExempt = False
                    ' EntitySalesItem is 0, the default, so no notification is raised for it.
                    .NotionalPriceRatio = Settings.NotionalPriceRatio.EntitySalesItem
                    .NotionalPriceModifier = Settings.NotionalPriceModifier.NotUsed
                    .WastageReasonField = String.Empty
                    .PollAmountIncludesPromo = Int32.MinValue
                    .StorePromo = Int32.MinValue
                    .ProcessPettyCash = False
                    .ProcessValidation = False
                    .ItemTaxCodeField = String.Empty

                End With
            End If
            ' Every call after the first returns this same object, so a property changed on it is
            ' seen by all later users of Empty.
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' Builds a new PropertyInfoCollection on each call, using reflection to look up each property
    ''' by its exact name, in the same order as Items. Type.GetProperty returns Nothing for an
    ''' unmatched name, so renaming a property requires renaming its string here too.
    ''' </summary>
    Public Shared Function PropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Dim pic As New RENVATEC.Utilities.PropertyInfoCollection
        ' The type is fetched once and reused for all the lookups below.
        Dim t As Type = GetType(PollPos)
        pic.Add(t.GetProperty("PollPOSID"))
        pic.Add(t.GetProperty("TranslateUsing1"))
        pic.Add(t.GetProperty("TranslateUsing2"))
        pic.Add(t.GetProperty("TranslateUsing3"))
        pic.Add(t.GetProperty("TranslateUsing4"))
        pic.Add(t.GetProperty("TranslateUsing5"))
        pic.Add(t.GetProperty("Frequency"))
        pic.Add(t.GetProperty("RegisterType"))
        pic.Add(t.GetProperty("FilePathName"))
        pic.Add(t.GetProperty("DivCountBy1000"))
        pic.Add(t.GetProperty("Cashup"))
        pic.Add(t.GetProperty("ProcessLoyalty"))
        pic.Add(t.GetProperty("ProcessTransactionSummary"))
        pic.Add(t.GetProperty("PollAmountIncludesDiscount"))
        pic.Add(t.GetProperty("PollAmountIncludesCompliment"))
        pic.Add(t.GetProperty("PollAmountIncludesFree"))
        pic.Add(t.GetProperty("PollAmountIncludesWaste"))
        pic.Add(t.GetProperty("PollAmountIncludesRounding"))
        pic.Add(t.GetProperty("StoreDiscount"))
        pic.Add(t.GetProperty("StoreCompliment"))
        pic.Add(t.GetProperty("StoreFree"))
        pic.Add(t.GetProperty("StoreWaste"))
        pic.Add(t.GetProperty("ClerkIDNameSetup"))
        pic.Add(t.GetProperty("ItemApplyTaxSetup"))
        pic.Add(t.GetProperty("ItemTaxRateSetup"))
        pic.Add(t.GetProperty("DayShiftProcessing"))
        pic.Add(t.GetProperty("CustomerCountProcessing"))
        pic.Add(t.GetProperty("TranslateUsingControlInfoItem"))
        pic.Add(t.GetProperty("TranslateUsingControlInfoItemID"))
        pic.Add(t.GetProperty("FinancialPollAmount"))
        pic.Add(t.GetProperty("FinancialPollCount"))
        pic.Add(t.GetProperty("FinancialCategory"))
        pic.Add(t.GetProperty("PollAmountIncludesTax"))
        pic.Add(t.GetProperty("LogLevel"))
        pic.Add(t.GetProperty("CheckForDupes"))
        pic.Add(t.GetProperty("DupeType"))
        pic.Add(t.GetProperty("EatInOut"))
        pic.Add(t.GetProperty("DiscountPositive"))
        pic.Add(t.GetProperty("ItemVoidPositive"))
        pic.Add(t.GetProperty("ServiceCategory"))
        pic.Add(t.GetProperty("ServiceTime1"))
        pic.Add(t.GetProperty("ServiceTime2"))
        pic.Add(t.GetProperty("ServiceTime3"))
        pic.Add(t.GetProperty("PollAmountIncludesRefund"))
        pic.Add(t.GetProperty("StoreRefund"))
        pic.Add(t.GetProperty("PollAmountIncludesCount"))
        pic.Add(t.GetProperty("TranslateUsingItem"))
        pic.Add(t.GetProperty("UsePriceLevel"))
        pic.Add(t.GetProperty("UseTransactionID"))
        pic.Add(t.GetProperty("TransferControlInfoOtherInfo1"))
        pic.Add(t.GetProperty("TransferControlInfoOtherInfo2"))
        pic.Add(t.GetProperty("TransferControlInfoOtherInfo3"))
        pic.Add(t.GetProperty("TranslateUsingClerk"))
        pic.Add(t.GetProperty("LoyaltyType"))
        pic.Add(t.GetProperty("TranslateItemCovers"))
        pic.Add(t.GetProperty("ItemTaxExemptCode"))
        pic.Add(t.GetProperty("TimeAttendanceUsePayRate"))
        pic.Add(t.GetProperty("TimeAttendanceUseJobCode"))
        pic.Add(t.GetProperty("TimeAttendanceUpdateJobPayRate"))
        pic.Add(t.GetProperty("ServiceMethod"))
        pic.Add(t.GetProperty("TaxPositive"))
        pic.Add(t.GetProperty("SplitSalesQueue"))
        pic.Add(t.GetProperty("AttendanceClerkSetup"))
        pic.Add(t.GetProperty("MinVersion"))
        pic.Add(t.GetProperty("UsePOSCombo"))
        pic.Add(t.GetProperty("PreprocessPosCombo"))
        pic.Add(t.GetProperty("AttendanceUserEntityMask"))
        pic.Add(t.GetProperty("StoreServiceTimes"))
        pic.Add(t.GetProperty("UseHeaderPollAmountAsTotal"))
        pic.Add(t.GetProperty("TranslateCustomers"))
        pic.Add(t.GetProperty("AddNewCustomers"))
        pic.Add(t.GetProperty("UseNotionalPrice"))
        pic.Add(t.GetProperty("UseFinancialTypes"))
        pic.Add(t.GetProperty("UseModifier"))
        pic.Add(t.GetProperty("ItemPollAmountIncludesDiscount"))
        pic.Add(t.GetProperty("UpdateEntitySalesItemPrice"))
        pic.Add(t.GetProperty("UpdateEntityInformation"))
        pic.Add(t.GetProperty("AccountNumberSetup"))
        pic.Add(t.GetProperty("SummaryOtherInfo2"))
        pic.Add(t.GetProperty("SummaryOtherInfo3"))
        pic.Add(t.GetProperty("POSComboPriceCalc"))
        pic.Add(t.GetProperty("POSComboCostCalc"))
        pic.Add(t.GetProperty("POSModifierCalc"))
        pic.Add(t.GetProperty("BasketAnalysisSetup"))
        pic.Add(t.GetProperty("ProcessSequenceNo"))
        pic.Add(t.GetProperty("LoyaltyProcessFlagField"))
        pic.Add(t.GetProperty("ProcessNonSales"))
        pic.Add(t.GetProperty("LocationNumberField"))
        pic.Add(t.GetProperty("NoOfCovers"))
        pic.Add(t.GetProperty("TranslateRevenueCentre"))
        pic.Add(t.GetProperty("DisableDayClose"))
        pic.Add(t.GetProperty("ProcessTaxExempt"))
        pic.Add(t.GetProperty("NotionalPriceRatio"))
        pic.Add(t.GetProperty("NotionalPriceModifier"))
        pic.Add(t.GetProperty("WastageReasonField"))
        pic.Add(t.GetProperty("PollAmountIncludesPromo"))
        pic.Add(t.GetProperty("StorePromo"))
        pic.Add(t.GetProperty("ProcessPettyCash"))
        pic.Add(t.GetProperty("ProcessValidation"))
        pic.Add(t.GetProperty("ItemTaxCodeField"))
        Return pic
    End Function

    ''' <summary>
    ''' Returns the same list as PropertyInformation, freshly built on each call, so editing the
    ''' returned collection does not affect later calls.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As RENVATEC.Utilities.PropertyInfoCollection
        Return PollPos.PropertyInformation
    End Function

#End Region

#Region " Settings "
    ''' <summary>
    ''' Container for the enums that name the allowed numbers of many settings. Only some properties
    ''' are typed with them; the rest store Int32, Byte or String, so for those the enums are a
    ''' naming convention and nothing here enforces them.
    ''' </summary>
    Public Class Settings

        ''' <summary>
        ''' Integer enum with ClerkID 0, ClerkIDName 1 and EmployeeID 2; the AttendanceClerkSetup
        ''' property is a String.
        ''' </summary>
        Public Enum AttendanceClerkSetup As Integer
            ClerkID = 0
            ClerkIDName = 1
            EmployeeID = 2
        End Enum

        ''' <summary>
        ''' Byte enum whose members sit on separate bits, 1, 2 and 4; it has no 0 member and no
        ''' Flags attribute.
        ''' </summary>
        Public Enum AttendanceUserEntityMask As Byte
            ByEntity = 1
            ByEntityUser = 2
            ByEntityAll = 4
        End Enum

        ''' <summary>
        ''' Integer pair, No 0 and Yes 1, for the Int32 CheckForDupes setting.
        ''' </summary>
        Public Enum CheckForDupes As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' ClerkName 0, ClerkID 1, ClerkIDName 2; the numbering differs from AttendanceClerkSetup
        ''' and TranslateUsingClerk.
        ''' </summary>
        Public Enum ClerkIDNameSetup As Integer
            ClerkName = 0
            ClerkID = 1
            ClerkIDName = 2
        End Enum

        ''' <summary>
        ''' Four members numbered 0 to 3, from Covers to FinancialRegisterType.
        ''' </summary>
        Public Enum CustomerCountProcessing As Integer
            Covers = 0
            HeaderPollCount = 1
            ItemSalesDistinctTransactionID = 2
            FinancialRegisterType = 3
        End Enum

        ''' <summary>
        ''' Three members numbered 1 to 3 with no 0 member, so a zero-valued variable of this type
        ''' matches nothing.
        ''' </summary>
        Public Enum DayShiftProcessing As Integer
            PARJournal = 1
            Signature = 2
            Compris = 3
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum DiscountPositive As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' None 0, then two duplicate-key variants at 1 and 2; the second adds TransactionVersion
        ''' to the key of the first.
        ''' </summary>
        Public Enum DupeType As Integer
            None = 0
            ByTransactionIDPollDateRegisterID = 1
            ByTransactionIDPollDateRegisterID_TransactionVersion = 2
        End Enum

        ''' <summary>
        ''' RecordSubType 0, SubTypeDescription 1.
        ''' </summary>
        Public Enum FinancialCategory As Integer
            RecordSubType = 0
            SubTypeDescription = 1
        End Enum

        ''' <summary>
        ''' PollAmount 0 and None 1, so the "none" choice is not the default value.
        ''' </summary>
        Public Enum FinancialPollAmount As Integer
            PollAmount = 0
            None = 1
        End Enum

        ''' <summary>
        ''' PollCount 0 and None 1, the same layout as FinancialPollAmount.
        ''' </summary>
        Public Enum FinancialPollCount As Integer
            PollCount = 0
            None = 1
        End Enum

        ''' <summary>
        ''' Off 0 and UseTaxInEntitySalesItemTaxCode 2, with no member at 1.
        ''' </summary>
        Public Enum ItemApplyTaxSetup As Integer
            Off = 0
            UseTaxInEntitySalesItemTaxCode = 2
        End Enum

        ''' <summary>
        ''' Off 0, UseGSTValueInEntitySalesItem 1, UseApplyTaxFieldFromPOS 2.
        ''' </summary>
        Public Enum ItemTaxRateSetup As Integer
            Off = 0
            UseGSTValueInEntitySalesItem = 1
            UseApplyTaxFieldFromPOS = 2
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum ItemVoidPositive As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' InvalidField is 0, which is also what a default-valued variable of this enum equals;
        ''' field names run from SalesMainID 1 to ParentID 21 without gaps.
        ''' </summary>
        Public Enum LiveLinkField As Integer
            InvalidField = 0
            SalesMainID = 1
            RecordType = 2
            RecordSubType = 3
            SubTypeDescription = 4
            EntityID = 5
            TransactionID = 6
            POSTransactionID = 7
            PollDate = 8
            RegisterID = 9
            ClerkID = 10
            ClerkName = 11
            CustomerID = 12
            PLUCode = 13
            PLUCodeID = 14
            PollCount = 15
            PollAmount = 16
            Flag = 17
            PriceLevel = 18
            DateAdded = 19
            TransactionVersion = 20
            ParentID = 21
        End Enum

        ''' <summary>
        ''' NoLogging 0, LogAll 1, LogErrorOnly 2; the numeric order does not follow verbosity.
        ''' </summary>
        Public Enum LogLevel As Integer
            NoLogging = 0
            LogAll = 1
            LogErrorOnly = 2
        End Enum

        ''' <summary>
        ''' The member meaning none is 1, so 0 is the other choice.
        ''' </summary>
        Public Enum LoyaltyType As Integer
            Quest = 0
            None = 1
        End Enum

        ''' <summary>
        ''' Byte enum with NotUsed 0 and FromSalesItem 1.
        ''' </summary>
        Public Enum NoOfCoversType As Byte
            NotUsed = 0
            FromSalesItem = 1
        End Enum

        ''' <summary>
        ''' Byte enum with NotUsed 0 and Formulae 1.
        ''' </summary>
        Public Enum NotionalPrice As Byte
            NotUsed = 0
            Formulae = 1
        End Enum

        ''' <summary>
        ''' Byte enum with NotUsed 0 and AddedToChildPrice 1; it types the NotionalPriceModifier
        ''' property.
        ''' </summary>
        Public Enum NotionalPriceModifier As Byte
            NotUsed = 0
            AddedToChildPrice = 1
        End Enum

        ''' <summary>
        ''' Byte enum with EntitySalesItem 0 and ItemSaleWithQuantity 1; it types the
        ''' NotionalPriceRatio property.
        ''' </summary>
        Public Enum NotionalPriceRatio As Byte
            EntitySalesItem = 0
            ItemSaleWithQuantity = 1
        End Enum

        ''' <summary>
        ''' Byte enum with three members; MxStandard 0 is the default and the Empty value.
        ''' </summary>
        Public Enum POSComboCostCalcTypes As Byte
            MxStandard = 0
            RollupChildrenIntoParent = 1
            RollupChildrenAddedToParent = 2
        End Enum

        ''' <summary>
        ''' Byte enum with two members; it lacks the cost enum's RollupChildrenAddedToParent.
        ''' </summary>
        Public Enum POSComboPriceCalcTypes As Byte
            MxStandard = 0
            RollupChildrenIntoParent = 1
        End Enum

        ''' <summary>
        ''' Byte enum with NotUsed 0 and NegativeSubstitute 2; no member is numbered 1.
        ''' </summary>
        Public Enum POSModifierCalcTypes As Byte
            NotUsed = 0
            NegativeSubstitute = 2
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum PollAmountIncludesCompliment As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' Yes 1 and No 2, reversed against its siblings, with no 0 member.
        ''' </summary>
        Public Enum PollAmountIncludesCount As Integer
            Yes = 1
            No = 2
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum PollAmountIncludesDiscount As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum PollAmountIncludesFree As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum PollAmountIncludesRefund As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum PollAmountIncludesRounding As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum PollAmountIncludesTax As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum PollAmountIncludesWaste As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' Byte enum: Off 0, OnWithNoDeletion 1, OnWithDeletion 2; it types the PreprocessPosCombo
        ''' property.
        ''' </summary>
        Public Enum PreprocessPosCombo As Byte
            Off = 0
            OnWithNoDeletion = 1
            OnWithDeletion = 2
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum ProcessLoyalty As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum ProcessTransactionSummary As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' Integer enum of register kinds numbered from 1 to 43; 2, 3, 4 and 15 have no member, and
        ''' there is no 0 member. The RegisterType property is a String.
        ''' </summary>
        Public Enum RegisterType As Integer
            CRS = 1
            Quest = 5
            PANASONIC = 6
            OBLETIA = 7
            CRATOS = 8
            QUICKEN = 9
            PAN7700 = 10
            MICROS = 11
            PARJournal = 12
            PROTouch = 13
            DCA = 14
            BPOS = 16
            QuestNZ = 17
            ALOHA = 18
            SIGNATURE = 19
            QuestUK = 20
            PixelPoint = 21
            pcAmerica = 22
            COMPRIS = 23
            EXCHANGEPOINT = 24
            POS2000 = 25
            INTOUCH = 26
            IXVIRO = 27
            ParExalt4 = 28
            SilverWare = 29
            OCTANE = 30
            PANASONIC5500 = 31
            ICG = 32
            MicrosoftRMS = 33
            NewPOS = 34
            iPOS = 35
            Uniwell = 36
            COMPRISTLOG = 37
            RADIANT = 38
            Breeze = 39
            NAXML = 40
            TISSL = 41
            EVRALIN = 42
            Retalix = 43
        End Enum

        ''' <summary>
        ''' RecordSubType 0 and SubTypeDescription 1, matching Settings.FinancialCategory.
        ''' </summary>
        Public Enum ServiceCategory As Integer
            RecordSubType = 0
            SubTypeDescription = 1
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum StoreCompliment As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum StoreDiscount As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum StoreFree As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum StoreWaste As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' No 0, Yes 1.
        ''' </summary>
        Public Enum TaxPositive As Integer
            No = 0
            Yes = 1
        End Enum

        ''' <summary>
        ''' Title 0 and Code 1; it is named after the five TranslateUsing string settings.
        ''' </summary>
        Public Enum TranslateUsing As Integer
            Title = 0
            Code = 1
        End Enum

        ''' <summary>
        ''' ClerkID 0, ClerkName 1, None 2.
        ''' </summary>
        Public Enum TranslateUsingClerk As Integer
            ClerkID = 0
            ClerkName = 1
            None = 2
        End Enum

        ''' <summary>
        ''' Category 0, PLUCode 1, PLUCodeCategory 2, None 3.
        ''' </summary>
        Public Enum TranslateUsingControlInfoItem As Integer
            Category = 0
            PLUCode = 1
            PLUCodeCategory = 2
            None = 3
        End Enum

        ''' <summary>
        ''' PollItem 0, PollItemID 1, PriceLevel 2.
        ''' </summary>
        Public Enum TranslateUsingItem As Integer
            PollItem = 0
            PollItemID = 1
            PriceLevel = 2
        End Enum

        ''' <summary>
        ''' Byte enum: NotUsed 0, UseAndControlInfo 1, UseNoControlInfo 2.
        ''' </summary>
        Public Enum UseFinancialTypes As Byte
            NotUsed = 0
            UseAndControlInfo = 1
            UseNoControlInfo = 2
        End Enum

        ''' <summary>
        ''' Byte enum with NotUsed 0 and Used 1; it types the UseModifier property.
        ''' </summary>
        Public Enum UseModifierTypes As Byte
            NotUsed = 0
            Used = 1
        End Enum

        ''' <summary>
        ''' Byte enum with NotUsed 0 and Used 1; it types the UsePOSCombo property.
        ''' </summary>
        Public Enum UsePOSComboTypes As Byte
            NotUsed = 0
            Used = 1
        End Enum

        ''' <summary>
        ''' TransactionID 0 and POSTransactionID 1.
        ''' </summary>
        Public Enum UseTransactionID As Integer
            TransactionID = 0
            POSTransactionID = 1
        End Enum

    End Class
#End Region

End Class
