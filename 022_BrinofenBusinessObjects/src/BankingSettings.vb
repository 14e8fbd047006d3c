Imports Brinofen.Common.Domain
Imports RENVATEC.Utilities
Imports System.Data
Imports System.Reflection
Imports Brinofen.Common.Data
Imports System.Xml.Serialization
Imports Brinofen.Common

''' <summary>
''' Holds one set of banking and deposit settings, keyed by EntityID and SettingID. An instance
''' can be filled from a data reader, from a dictionary or from explicit arguments, and Empty is
''' a shared instance holding the sentinel values. Each setting appears in nine places: the
''' field, the reader loader, the dictionary loader, the full constructor's parameters and
''' assignments, its property, Items, Empty and PropertyInformation. A setting left out of one
''' of them silently keeps its default on that path. Every list keeps the same order, with
''' ShowCouponOverShort last. _items is an ordinary instance field, so binary serialization
''' carries a cached Items snapshot along with the settings.
''' </summary>
<Serializable()> _
Public Class BankingSettings
    Inherits EntityBase

#Region "Private Members"
    ''' <summary>
    ''' DebuggerBrowsable Never hides the backing fields, so the debugger shows each value once,
    ''' through its property. Fields without initializers start at False, 0 or Nothing until a
    ''' constructor assigns them.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _entityID As Long
    ''' <summary>
    ''' SettingID is an Integer while EntityID is a Long, so the two keys carry different sentinels:
    ''' Integer.MinValue, -2147483648, here and Long.MinValue, -9223372036854775808, for EntityID.
    ''' Code that widens SettingID to Long before comparing must keep the Integer sentinel in mind.
    ''' CLng(Integer.MinValue) is not equal to Long.MinValue, so an unset SettingID passes a test
    ''' written against the Long sentinel.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _settingID As Integer
    ''' <summary>
    ''' The value Description holds depends on how the instance was built. New() and the reader
    ''' loader can leave Nothing, while the dictionary loader and Empty give String.Empty. Code that
    ''' reads it should treat both as no description, for example with String.IsNullOrEmpty, rather
    ''' than compare against either value alone.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _description As String
    ''' <summary>
    ''' NumberOfDeposits is a count kept as an Integer. New() leaves it at 0, which looks like a
    ''' real count, while a loader fallback gives Integer.MinValue. On a New() instance, an unset
    ''' value and zero deposits therefore cannot be told apart by value alone.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _numberOfDeposits As Integer
    ''' <summary>
    ''' New() starts the three drop amounts at 0D, and the loaders and Empty start them at
    ''' Decimal.MinValue. Worked case for a drop of 100 tested with amount &gt; DropAmountMax: on a
    ''' New() instance it reads 100 &gt; 0, which is True. On a loaded instance whose column had no
    ''' value it reads 100 &gt; Decimal.MinValue, which is also True. Both report the drop as over
    ''' the maximum, although neither holds a configured limit.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _dropAmountMax As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _dropAmountMin As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _dropThresholdAmount As Decimal
    ''' <summary>
    ''' Each Boolean flag declared without an initializer, as this one is, starts False on New(),
    ''' falls back to False in both loaders and is set to False in Empty. On every construction path
    ''' an unset flag of this kind therefore reads False, and only the flags with an explicit True
    ''' initializer differ.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowDropVariance As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDepositDetail As Boolean
    ''' <summary>
    ''' ShowDepositNo is a Boolean, while the next Show setting, ShowReceiptNo, is a Byte. The name
    ''' of a Show setting does not tell its type, so check the declaration before reading one from
    ''' Items, where the boxed type decides which cast succeeds.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDepositNo As Boolean
    ''' <summary>
    ''' The Byte-typed Show settings hold a value from 0 to 255 rather than on and off. Their
    ''' fallback is 0 everywhere except ShowDepositBagNo.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showReceiptNo As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showTopSafe As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showBottomSafe As Boolean
    ''' <summary>
    ''' ShowDropAmount is a Byte display setting and holds no amount. The drop amounts themselves
    ''' are the Decimal fields above it, so a change to how amounts are stored does not touch this
    ''' field.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDropAmount As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDisclaimers As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _selectTransactionsOnLoad As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showEnvelopeNo As Boolean
    ''' <summary>
    ''' DefaultEnvelopeNo is kept as text rather than as a number. A value such as "007" keeps its
    ''' leading zeros exactly as given, and a comparison with "7" counts as a difference in the
    ''' setter.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _defaultEnvelopeNo As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showPreparedBy As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showVerifiedBy As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showBankedBy As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showWitness As Boolean
    ''' <summary>
    ''' ShowCards starts a run of twelve consecutive Byte settings that ends at ShowRebank. Every
    ''' one of them falls back to 0 in both loaders and is set to 0 in Empty. Because the run has a
    ''' single type, two of these arguments swapped in the full constructor still compile.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCards As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCatering As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showVouchers As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCheques As Byte
    ''' <summary>
    ''' The lowercase c in Vouchercheques is part of the name on every path: the field, the
    ''' property, the reader column, the dictionary key, the Items key, the PropertyChanged name and
    ''' the GetProperty lookup. Items uses case-sensitive keys, so Items("ShowVoucherCheques")
    ''' throws KeyNotFoundException, and only the exact spelling "ShowVouchercheques" matches.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showVouchercheques As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showPaidIn As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showPaidOut As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCashout As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showGiftCertificatesSold As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showGiftCertificatesRedeemed As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showWithhold As Byte
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showRebank As Byte
    ''' <summary>
    ''' The three variance tolerances start at 0 on New() and at Decimal.MinValue after a loader
    ''' fallback. Worked case with a variance of 0.01 tested as Math.Abs(variance) &gt;
    ''' VarianceToleranceForReason: it is True against 0 and True against the sentinel. Either way
    ''' the variance exceeds the tolerance, even though no tolerance was ever configured.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _varianceToleranceForReason As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _varianceToleranceForNotification As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _varianceToleranceForComment As Decimal
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _checkForCashupsNotVerified As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _checkForRegistersNotClosed As Boolean
    ''' <summary>
    ''' Both file-path settings are plain strings. No path API is called anywhere in this class, so
    ''' a relative path, an empty string or Nothing is stored and passed on exactly as received.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _printOnAuthoriseFilePath As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showReport As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showSummary As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showKPIs As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _authoriseOnSummaryOnly As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showBankingTransactions As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _oneDropPerBanking As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _updateSummaryOnBanking As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _depositSlipFilePath As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _syncOffline As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowBagNumberEdit As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _validateEnvelopeNo As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _validateDepositNo As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showExpectedAmount As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _subtractRebankFromCashOverShort As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _useCashCountControl As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _bankingDenominationCutoff As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _depositNoMask As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _envelopeNoMask As String
    ''' <summary>
    ''' Short ranges from -32768 to 32767. A count of 40000 cannot be held, and converting it with
    ''' CShort throws OverflowException under Visual Basic's default overflow checking. New() leaves
    ''' this field at 0, and the loaders and Empty set it to Short.MinValue.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _maxBankingsPerDay As Short
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDropInfo As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _enforceSeparateAuthorisingUsers As Boolean
    ''' <summary>
    ''' These initializers matter only for New(), because the loaders and the full constructor
    ''' overwrite every field.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCashupDeposit As Byte = 0
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showLoyaltyCard As Byte = 0
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showVoids As Byte = 0
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showPromoFree As Byte = 0
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDiscountsCoupons As Byte = 0
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _onlyIncludeCurrentDayTransactions As Boolean = False
    ''' <summary>
    ''' True rather than the Boolean default. The loaders fall back to True and Empty assigns
    ''' True, so all four places must change together.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showRegisterColumn As Boolean = True
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showTotalCustomers As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showNonSales As Byte = 0
    ''' <summary>
    ''' PaidInType is a Byte, not an enumeration. Values from 0 to 255 are stored as given, and this
    ''' class maps none of them to a meaning, so callers must agree on the codes themselves.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _paidInType As Byte = 0
    ''' <summary>
    ''' ControlVersion is a Byte that starts at 0 on every path. This class only stores and reports
    ''' it, and it changes no behaviour inside this class.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _controlVersion As Byte = 0
    ''' <summary>
    ''' This field and the dispatch flags that follow have no initializer, so they start False on
    ''' New(), which is the same as their loader fallback and their value in Empty.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _expectedDepositFromPolling As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showExpectedDepositInInfoView As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchedTab As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchedLostOption As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showSelectAllCheckBoxes As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCountedBag As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCountBagValidation As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchComments As Boolean
    ''' <summary>
    ''' This mask has no initializer, unlike many fields around it, so New() leaves it Nothing. The
    ''' dictionary loader and Empty give String.Empty instead, so readers should check for both.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _dispatchedDepositRefMask As String
    ''' <summary>
    ''' ShowDispatchedDepositRef is a Byte, while ShowDispatchedDepositRefNo further down is a
    ''' Boolean. The two names differ only by the trailing No, so check which of them a change is
    ''' meant for. Reading one from Items with the other's type throws InvalidCastException on
    ''' DirectCast.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchedDepositRef As Byte = 0
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchedDepositWitness As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchedDepositedBy As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showMorningBanking As Byte = 0
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _reportMorningChangeOverOnPrevDay As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _varianceCommentRequired As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _calculateTotalsFromCashDeposit As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchManualTotalAmount As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchManualCashAmount As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchManualCheckAmount As Boolean = False

    ''' <summary>
    ''' These dispatch flags default to True, and the same True appears as their loader fallback
    ''' and in Empty.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchDepositAmount As Boolean = True
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchBagNo As Boolean = True
    ''' <summary>
    ''' EnterBagNoAtDispatch defaults to False, while the dispatch flags around it default to True.
    ''' A new flag copied from a neighbouring line here can easily pick up the wrong default.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _enterBagNoAtDispatch As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchedBagNo As Boolean = True
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchedDepositRefNo As Boolean = True
    ''' <summary>
    ''' Authorizer is spelled with a z here, while other settings use Authorise with an s. The name
    ''' must be used exactly as it stands. Items("ShowDispatchedAuthoriserFullName") throws
    ''' KeyNotFoundException, and GetProperty with that spelling returns Nothing.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchedAuthorizerFullName As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDispatchedDepositDate As Boolean = False
    ''' <summary>
    ''' BankingTabOrder has no initializer, so New() leaves it Nothing, the reader loader's fallback
    ''' is Nothing too, and the dictionary loader and Empty give String.Empty.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _bankingTabOrder As String
    ''' <summary>
    ''' This is the only nullable setting. Nothing means no default drop amount, in place of a
    ''' MinValue sentinel.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _dropAmountDefault As Decimal?
    ''' <summary>
    ''' ShowWitnessName defaults to True, the same value as its reader fallback, its dictionary
    ''' fallback and its value in Empty. ShowWitness, a separate flag, defaults to False, so the two
    ''' are not interchangeable.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showWitnessName As Boolean = True
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showAutoBillAmount As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showManualCashAmount As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showManualCheckAmount As Boolean = False
    ''' <summary>
    ''' 1, not 0, unlike every other Byte setting. The loaders fall back to 1 and Empty assigns
    ''' 1.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDepositBagNo As Byte = 1
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _autoFillUserNameWhenConfirmDrop As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showRebankDeposit As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCashierDeposit As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _checkDropAmountEqualTopSafeAmount As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showIncompleteDeposits As Boolean = False
    ''' <summary>
    ''' Defaults to True, matching the loader fallback and Empty.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _authoriseBankingWhenConfirmMorningDrop As Boolean = True

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCouponOverShort As Byte = 0

    ''' <summary>
    ''' Lazy snapshot for Items. It is Nothing until Items is first read, and any setter that
    ''' changes a value resets it to Nothing.
    ''' </summary>
    Private _items As Dictionary(Of String, Object)
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Every field keeps its initializer or its type default. EntityID, SettingID,
    ''' NumberOfDeposits, MaxBankingsPerDay and the amounts and tolerances start at 0, not at
    ''' the MinValue sentinels used by the loaders and Empty. A New() instance therefore does
    ''' not equal Empty on those properties. Fields with initializers, such as
    ''' ShowRegisterColumn, ShowDepositBagNo and the True dispatch flags, do match.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Closes the reader once the row is loaded. The two-argument overload is the one that can
    ''' keep it open.
    ''' </summary>
    Public Sub New(reader As IDataReader)
        ' Visual Basic requires a call to another constructor to be the first statement. Chaining
        ' here keeps every column read in one place, so a new setting only needs a line in the
        ' two-argument overload.
        Me.New(reader, True)
    End Sub

    ''' <summary>
    ''' Loads one row by column name. Column names must equal the property names used in Items
    ''' and PropertyInformation.
    ''' </summary>
    Public Sub New(reader As IDataReader, closeAfterRead As Boolean)
        ' Numeric fallbacks here are the type's MinValue, and most Boolean fallbacks are
        ' False. These match the values Empty assigns, so a setting loaded from its fallback
        ' compares equal to the same property on Empty. String fallbacks in this loader are
        ' Nothing, while the dictionary loader and Empty use String.Empty. String properties
        ' on a reader-built object can therefore be Nothing, and callers must check for both.
        _entityID = DataHelper.TryGetValueFromReader(Of Long)(reader, "EntityID", Long.MinValue)
        ' Each line names its column, so these lines do not have to follow the column order of the
        ' query. Their order here only mirrors the field list, which keeps a missing setting easy
        ' to spot.
        _settingID = DataHelper.TryGetValueFromReader(Of Integer)(reader, "SettingID", Integer.MinValue)
        ' Description falls back to Nothing here. A row without a description yields an instance
        ' whose Description is Nothing, and a call such as Description.Length on it throws
        ' NullReferenceException.
        _description = DataHelper.TryGetValueFromReader(Of String)(reader, "Description", Nothing)
        ' With the Integer.MinValue fallback in place, a loop such as For i = 1 To
        ' NumberOfDeposits runs zero times, because the end value is below the start. A test such
        ' as NumberOfDeposits > 0 is False. Neither case reports that the value was absent.
        _numberOfDeposits = DataHelper.TryGetValueFromReader(Of Integer)(reader, "NumberOfDeposits", Integer.MinValue)
        ' Decimal.MinValue, -79228162514264337593543950335, is the fallback for the drop
        ' amounts and, below, the variance tolerances. Arithmetic on it can throw
        ' OverflowException: DropAmountMin - 1 overflows when the fallback is in place.
        ' DropAmountMax - DropAmountMin with both at the fallback gives 0, which looks like a
        ' real range. Test for the sentinel before using these amounts.
        _dropAmountMax = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "DropAmountMax", Decimal.MinValue)
        _dropAmountMin = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "DropAmountMin", Decimal.MinValue)
        _dropThresholdAmount = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "DropThresholdAmount", Decimal.MinValue)
        ' Boolean flags read through this loader fall back to False unless the line says
        ' otherwise. The lines that pass True are the ones whose field initializer is also True.
        _allowDropVariance = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "AllowDropVariance", False)
        _showDepositDetail = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDepositDetail", False)
        _showDepositNo = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDepositNo", False)
        ' The literal 0 is an Integer constant within Byte range, so it converts to the Of Byte
        ' fallback parameter without a cast. A constant outside 0 to 255 would be a compile error
        ' here.
        _showReceiptNo = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowReceiptNo", 0)
        _showTopSafe = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowTopSafe", False)
        _showBottomSafe = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowBottomSafe", False)
        _showDropAmount = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowDropAmount", 0)
        _showDisclaimers = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDisclaimers", False)
        _selectTransactionsOnLoad = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "SelectTransactionsOnLoad", False)
        _showEnvelopeNo = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowEnvelopeNo", False)
        ' DefaultEnvelopeNo falls back to Nothing on this path, so code that builds an envelope
        ' number from it must handle Nothing as well as String.Empty.
        _defaultEnvelopeNo = DataHelper.TryGetValueFromReader(Of String)(reader, "DefaultEnvelopeNo", Nothing)
        _showPreparedBy = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowPreparedBy", False)
        _showVerifiedBy = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowVerifiedBy", False)
        _showBankedBy = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowBankedBy", False)
        _showWitness = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowWitness", False)
        _showCards = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowCards", 0)
        _showCatering = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowCatering", 0)
        _showVouchers = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowVouchers", 0)
        _showCheques = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowCheques", 0)
        ' The column name must be spelled ShowVouchercheques with a lowercase c to match the
        ' property. The same text appears in the dictionary loader, Items and PropertyInformation.
        _showVouchercheques = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowVouchercheques", 0)
        _showPaidIn = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowPaidIn", 0)
        _showPaidOut = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowPaidOut", 0)
        _showCashout = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowCashout", 0)
        _showGiftCertificatesSold = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowGiftCertificatesSold", 0)
        _showGiftCertificatesRedeemed = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowGiftCertificatesRedeemed", 0)
        _showWithhold = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowWithhold", 0)
        _showRebank = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowRebank", 0)
        ' The three tolerance columns share the Decimal.MinValue fallback. An absent tolerance is
        ' therefore a huge negative number rather than 0, and every real variance compares as
        ' larger than it.
        _varianceToleranceForReason = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "VarianceToleranceForReason", Decimal.MinValue)
        _varianceToleranceForNotification = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "VarianceToleranceForNotification", Decimal.MinValue)
        _varianceToleranceForComment = DataHelper.TryGetValueFromReader(Of Decimal)(reader, "VarianceToleranceForComment", Decimal.MinValue)
        _checkForCashupsNotVerified = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "CheckForCashupsNotVerified", False)
        _checkForRegistersNotClosed = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "CheckForRegistersNotClosed", False)
        ' The path falls back to Nothing here and to String.Empty in the dictionary loader, so a
        ' caller that opens the file must reject both before using the value.
        _printOnAuthoriseFilePath = DataHelper.TryGetValueFromReader(Of String)(reader, "PrintOnAuthoriseFilePath", Nothing)
        _showReport = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowReport", False)
        _showSummary = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowSummary", False)
        _showKPIs = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowKPIs", False)
        _authoriseOnSummaryOnly = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "AuthoriseOnSummaryOnly", False)
        _showBankingTransactions = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowBankingTransactions", False)
        _oneDropPerBanking = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "OneDropPerBanking", False)
        _updateSummaryOnBanking = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "UpdateSummaryOnBanking", False)
        _depositSlipFilePath = DataHelper.TryGetValueFromReader(Of String)(reader, "DepositSlipFilePath", Nothing)
        _syncOffline = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "SyncOffline", False)
        _allowBagNumberEdit = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "AllowBagNumberEdit", False)
        _validateEnvelopeNo = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ValidateEnvelopeNo", False)
        _validateDepositNo = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ValidateDepositNo", False)
        _showExpectedAmount = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowExpectedAmount", False)
        _subtractRebankFromCashOverShort = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "SubtractRebankFromCashOverShort", False)
        _useCashCountControl = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "UseCashCountControl", False)
        ' These three text settings all fall back to Nothing on this path. They are kept verbatim,
        ' with no trimming or parsing.
        _bankingDenominationCutoff = DataHelper.TryGetValueFromReader(Of String)(reader, "BankingDenominationCutoff", Nothing)
        _depositNoMask = DataHelper.TryGetValueFromReader(Of String)(reader, "DepositNoMask", Nothing)
        _envelopeNoMask = DataHelper.TryGetValueFromReader(Of String)(reader, "EnvelopeNoMask", Nothing)
        ' Short.MinValue is -32768. Because it is negative, a test such as count >=
        ' MaxBankingsPerDay is true for every non-negative count while the fallback is in
        ' place.
        _maxBankingsPerDay = DataHelper.TryGetValueFromReader(Of Short)(reader, "MaxBankingsPerDay", Short.MinValue)
        _showDropInfo = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDropInfo", False)
        _enforceSeparateAuthorisingUsers = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "EnforceSeparateAuthorisingUsers", False)
        ' This Byte field has an initializer of 0, but the loader assigns it anyway. The
        ' initializer therefore only shows on a New() instance.
        _showCashupDeposit = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowCashupDeposit", 0)
        _showLoyaltyCard = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowLoyaltyCard", 0)
        _showVoids = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowVoids", 0)
        _showPromoFree = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowPromoFree", 0)
        _showDiscountsCoupons = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowDiscountsCoupons", 0)
        _onlyIncludeCurrentDayTransactions = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "OnlyIncludeCurrentDayTransactions", False)
        ' One of the few Boolean settings whose fallback is True. The field initializer, the
        ' dictionary loader and Empty carry the same True.
        _showRegisterColumn = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowRegisterColumn", True)
        _showTotalCustomers = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowTotalCustomers", False)
        _showNonSales = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowNonSales", 0)
        _paidInType = DataHelper.TryGetValueFromReader(Of Byte)(reader, "PaidInType", 0)
        ' ControlVersion falls back to 0, the same as its initializer, so an absent column and a
        ' stored 0 give the same value.
        _controlVersion = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ControlVersion", 0)
        _expectedDepositFromPolling = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ExpectedDepositFromPolling", False)
        _showExpectedDepositInInfoView = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowExpectedDepositInInfoView", False)
        _showDispatchedTab = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDispatchedTab", False)
        _showDispatchedLostOption = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDispatchedLostOption", False)
        _showSelectAllCheckBoxes = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowSelectAllCheckBoxes", False)
        _showCountedBag = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowCountedBag", False)
        _showCountBagValidation = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowCountBagValidation", False)
        _showDispatchComments = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDispatchComments", False)
        ' The mask falls back to Nothing here, while the ShowDispatchedDepositRef line below is a
        ' Byte. These are separate settings that happen to share part of a name.
        _dispatchedDepositRefMask = DataHelper.TryGetValueFromReader(Of String)(reader, "DispatchedDepositRefMask", Nothing)
        ' This Byte setting falls back to 0, while the Boolean ShowDispatchedDepositRefNo a few
        ' lines down falls back to True.
        _showDispatchedDepositRef = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowDispatchedDepositRef", 0)
        _showDispatchedDepositWitness = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDispatchedDepositWitness", False)
        _showDispatchedDepositedBy = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDispatchedDepositedBy", False)
        _showMorningBanking = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowMorningBanking", 0)
        _reportMorningChangeOverOnPrevDay = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ReportMorningChangeOverOnPrevDay", False)
        _varianceCommentRequired = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "VarianceCommentRequired", False)
        _calculateTotalsFromCashDeposit = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "CalculateTotalsFromCashDeposit", False)
        _showDispatchManualTotalAmount = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDispatchManualTotalAmount", False)
        _showDispatchManualCashAmount = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDispatchManualCashAmount", False)
        _showDispatchManualCheckAmount = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDispatchManualCheckAmount", False)
        _showDispatchDepositAmount = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDispatchDepositAmount", True)
        _showDispatchBagNo = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDispatchBagNo", True)
        ' EnterBagNoAtDispatch falls back to False, although the lines just before and after it
        ' fall back to True. Copying a neighbouring line when adding a setting here can carry the
        ' wrong fallback.
        _enterBagNoAtDispatch = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "EnterBagNoAtDispatch", False)
        _showDispatchedBagNo = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDispatchedBagNo", True)
        _showDispatchedDepositRefNo = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDispatchedDepositRefNo", True)
        ' The column uses Authorizer with a z, and so do the property, Items and
        ' PropertyInformation. A column named with an s would not match this name.
        _showDispatchedAuthorizerFullName = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDispatchedAuthorizerFullName", False)
        _showDispatchedDepositDate = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowDispatchedDepositDate", False)
        ' BankingTabOrder is read as one opaque string, with Nothing as the fallback. Splitting or
        ' interpreting it happens outside this class.
        _bankingTabOrder = DataHelper.TryGetValueFromReader(Of String)(reader, "BankingTabOrder", Nothing)
        ' Unlike every other numeric setting, this one takes Nothing as its fallback instead
        ' of a MinValue sentinel. "No default drop amount" is therefore held as an empty
        ' Decimal? and not as a large negative number.
        _dropAmountDefault = DataHelper.TryGetValueFromReader(Of Nullable(Of Decimal))(reader, "DropAmountDefault", Nothing)
        ' ShowWitnessName falls back to True, matching its field initializer, its dictionary
        ' fallback and Empty. ShowWitness, read earlier, falls back to False.
        _showWitnessName = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowWitnessName", True)
        _showAutoBillAmount = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowAutoBillAmount", False)
        _showManualCashAmount = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowManualCashAmount", False)
        _showManualCheckAmount = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowManualCheckAmount", False)
        ' The only Byte setting whose fallback is 1 instead of 0. The field initializer, the
        ' dictionary loader and Empty carry the same 1.
        _showDepositBagNo = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowDepositBagNo", 1)
        _autoFillUserNameWhenConfirmDrop = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "AutoFillUserNameWhenConfirmDrop", False)
        _showRebankDeposit = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowRebankDeposit", False)
        _showCashierDeposit = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowCashierDeposit", False)
        _checkDropAmountEqualTopSafeAmount = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "CheckDropAmountEqualTopSafeAmount", False)
        _showIncompleteDeposits = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "ShowIncompleteDeposits", False)
        ' Falls back to True, like the initializer and the value in Empty.
        _authoriseBankingWhenConfirmMorningDrop = DataHelper.TryGetValueFromReader(Of Boolean)(reader, "AuthoriseBankingWhenConfirmMorningDrop", True)
        ' This is the last column read. Any column added after it must also come before the Close
        ' call below, or it would be read from a closed reader.
        _showCouponOverShort = DataHelper.TryGetValueFromReader(Of Byte)(reader, "ShowCouponOverShort", 0)

        ' The one-argument constructor passes True. A caller that goes on reading further rows
        ' from the same reader has to use this overload with False. Read is not called
        ' anywhere in this constructor, so the reader must already be on the row to load.
        ' Close runs only after the last column has been taken.
        If closeAfterRead Then
            ' Nothing surrounds the reads with Try/Finally. An exception thrown while loading any
            ' column leaves the reader open even when closeAfterRead is True, and closing it is
            ' then left to the caller.
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' The keys here are the same strings the reader loader uses as column names and that Items
    ''' uses as its keys. Dictionary(Of String, Object) implements IDictionary, so the Items
    ''' dictionary of another instance can be passed in. String settings fall back to
    ''' String.Empty here, not Nothing as in the reader loader. Fields are assigned directly, so
    ''' no PropertyChanged is raised.
    ''' </summary>
    Public Sub New(dictionary As IDictionary)
        ' When another instance's Items is passed in, the copy takes the same EntityID and
        ' SettingID as the source. Both objects then carry the same keys and can be told apart
        ' only by reference.
        _entityID = DataHelper.TryGetValueFromDictionary(Of Long)(dictionary, "EntityID", Long.MinValue)
        _settingID = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "SettingID", Integer.MinValue)
        ' String.Empty is used here, not Nothing. A dictionary-built object and a reader-built
        ' object loaded from the same missing value therefore differ in their string
        ' properties, and the string setters count that difference as a change.
        _description = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "Description", String.Empty)
        ' Integer.MinValue is the fallback here as in the reader loader. Numeric sentinels agree
        ' across the two loaders; only the string fallbacks differ.
        _numberOfDeposits = DataHelper.TryGetValueFromDictionary(Of Integer)(dictionary, "NumberOfDeposits", Integer.MinValue)
        _dropAmountMax = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "DropAmountMax", Decimal.MinValue)
        _dropAmountMin = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "DropAmountMin", Decimal.MinValue)
        _dropThresholdAmount = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "DropThresholdAmount", Decimal.MinValue)
        _allowDropVariance = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "AllowDropVariance", False)
        _showDepositDetail = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDepositDetail", False)
        _showDepositNo = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDepositNo", False)
        _showReceiptNo = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowReceiptNo", 0)
        _showTopSafe = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowTopSafe", False)
        _showBottomSafe = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowBottomSafe", False)
        _showDropAmount = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowDropAmount", 0)
        _showDisclaimers = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDisclaimers", False)
        _selectTransactionsOnLoad = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "SelectTransactionsOnLoad", False)
        _showEnvelopeNo = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowEnvelopeNo", False)
        _defaultEnvelopeNo = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "DefaultEnvelopeNo", String.Empty)
        _showPreparedBy = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowPreparedBy", False)
        _showVerifiedBy = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowVerifiedBy", False)
        _showBankedBy = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowBankedBy", False)
        _showWitness = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowWitness", False)
        _showCards = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowCards", 0)
        _showCatering = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowCatering", 0)
        _showVouchers = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowVouchers", 0)
        _showCheques = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowCheques", 0)
        _showVouchercheques = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowVouchercheques", 0)
        _showPaidIn = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowPaidIn", 0)
        _showPaidOut = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowPaidOut", 0)
        _showCashout = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowCashout", 0)
        _showGiftCertificatesSold = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowGiftCertificatesSold", 0)
        _showGiftCertificatesRedeemed = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowGiftCertificatesRedeemed", 0)
        _showWithhold = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowWithhold", 0)
        _showRebank = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowRebank", 0)
        _varianceToleranceForReason = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "VarianceToleranceForReason", Decimal.MinValue)
        _varianceToleranceForNotification = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "VarianceToleranceForNotification", Decimal.MinValue)
        _varianceToleranceForComment = DataHelper.TryGetValueFromDictionary(Of Decimal)(dictionary, "VarianceToleranceForComment", Decimal.MinValue)
        _checkForCashupsNotVerified = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "CheckForCashupsNotVerified", False)
        _checkForRegistersNotClosed = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "CheckForRegistersNotClosed", False)
        _printOnAuthoriseFilePath = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "PrintOnAuthoriseFilePath", String.Empty)
        _showReport = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowReport", False)
        _showSummary = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowSummary", False)
        _showKPIs = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowKPIs", False)
        _authoriseOnSummaryOnly = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "AuthoriseOnSummaryOnly", False)
        _showBankingTransactions = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowBankingTransactions", False)
        _oneDropPerBanking = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "OneDropPerBanking", False)
        _updateSummaryOnBanking = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "UpdateSummaryOnBanking", False)
        _depositSlipFilePath = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "DepositSlipFilePath", String.Empty)
        _syncOffline = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "SyncOffline", False)
        _allowBagNumberEdit = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "AllowBagNumberEdit", False)
        _validateEnvelopeNo = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ValidateEnvelopeNo", False)
        _validateDepositNo = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ValidateDepositNo", False)
        _showExpectedAmount = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowExpectedAmount", False)
        _subtractRebankFromCashOverShort = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "SubtractRebankFromCashOverShort", False)
        _useCashCountControl = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "UseCashCountControl", False)
        _bankingDenominationCutoff = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "BankingDenominationCutoff", String.Empty)
        _depositNoMask = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "DepositNoMask", String.Empty)
        _envelopeNoMask = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "EnvelopeNoMask", String.Empty)
        _maxBankingsPerDay = DataHelper.TryGetValueFromDictionary(Of Short)(dictionary, "MaxBankingsPerDay", Short.MinValue)
        _showDropInfo = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDropInfo", False)
        _enforceSeparateAuthorisingUsers = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "EnforceSeparateAuthorisingUsers", False)
        _showCashupDeposit = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowCashupDeposit", 0)
        _showLoyaltyCard = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowLoyaltyCard", 0)
        _showVoids = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowVoids", 0)
        _showPromoFree = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowPromoFree", 0)
        _showDiscountsCoupons = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowDiscountsCoupons", 0)
        _onlyIncludeCurrentDayTransactions = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "OnlyIncludeCurrentDayTransactions", False)
        ' ShowRegisterColumn falls back to True on this path as well, so a dictionary without the
        ' key produces the same value as New(), the reader loader and Empty.
        _showRegisterColumn = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowRegisterColumn", True)
        _showTotalCustomers = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowTotalCustomers", False)
        _showNonSales = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowNonSales", 0)
        _paidInType = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "PaidInType", 0)
        _controlVersion = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ControlVersion", 0)
        _expectedDepositFromPolling = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ExpectedDepositFromPolling", False)
        _showExpectedDepositInInfoView = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowExpectedDepositInInfoView", False)
        _showDispatchedTab = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDispatchedTab", False)
        _showDispatchedLostOption = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDispatchedLostOption", False)
        _showSelectAllCheckBoxes = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowSelectAllCheckBoxes", False)
        _showCountedBag = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowCountedBag", False)
        _showCountBagValidation = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowCountBagValidation", False)
        _showDispatchComments = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDispatchComments", False)
        ' Masks fall back to String.Empty on this path. A mask that is absent from the dictionary
        ' and one stored as an empty string end up with the same value.
        _dispatchedDepositRefMask = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "DispatchedDepositRefMask", String.Empty)
        _showDispatchedDepositRef = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowDispatchedDepositRef", 0)
        _showDispatchedDepositWitness = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDispatchedDepositWitness", False)
        _showDispatchedDepositedBy = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDispatchedDepositedBy", False)
        _showMorningBanking = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowMorningBanking", 0)
        _reportMorningChangeOverOnPrevDay = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ReportMorningChangeOverOnPrevDay", False)
        _varianceCommentRequired = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "VarianceCommentRequired", False)
        _calculateTotalsFromCashDeposit = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "CalculateTotalsFromCashDeposit", False)
        _showDispatchManualTotalAmount = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDispatchManualTotalAmount", False)
        _showDispatchManualCashAmount = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDispatchManualCashAmount", False)
        _showDispatchManualCheckAmount = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDispatchManualCheckAmount", False)
        _showDispatchDepositAmount = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDispatchDepositAmount", True)
        _showDispatchBagNo = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDispatchBagNo", True)
        _enterBagNoAtDispatch = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "EnterBagNoAtDispatch", False)
        _showDispatchedBagNo = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDispatchedBagNo", True)
        _showDispatchedDepositRefNo = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDispatchedDepositRefNo", True)
        _showDispatchedAuthorizerFullName = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDispatchedAuthorizerFullName", False)
        _showDispatchedDepositDate = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowDispatchedDepositDate", False)
        ' BankingTabOrder falls back to String.Empty here, while the reader loader gives Nothing.
        ' The same missing value can reach callers in either form depending on the path.
        _bankingTabOrder = DataHelper.TryGetValueFromDictionary(Of String)(dictionary, "BankingTabOrder", String.Empty)
        ' Same nullable fallback as the reader loader, so no sentinel is used for
        ' DropAmountDefault on this path either.
        _dropAmountDefault = DataHelper.TryGetValueFromDictionary(Of Nullable(Of Decimal))(dictionary, "DropAmountDefault", Nothing)
        ' ShowWitnessName falls back to True here, the same as in the reader loader.
        _showWitnessName = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowWitnessName", True)
        _showAutoBillAmount = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowAutoBillAmount", False)
        _showManualCashAmount = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowManualCashAmount", False)
        _showManualCheckAmount = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowManualCheckAmount", False)
        ' The fallback of 1 matches the initializer and Empty. Removing it here alone would make
        ' dictionary-built objects disagree with every other path.
        _showDepositBagNo = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowDepositBagNo", 1)
        _autoFillUserNameWhenConfirmDrop = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "AutoFillUserNameWhenConfirmDrop", False)
        _showRebankDeposit = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowRebankDeposit", False)
        _showCashierDeposit = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowCashierDeposit", False)
        _checkDropAmountEqualTopSafeAmount = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "CheckDropAmountEqualTopSafeAmount", False)
        _showIncompleteDeposits = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "ShowIncompleteDeposits", False)
        _authoriseBankingWhenConfirmMorningDrop = DataHelper.TryGetValueFromDictionary(Of Boolean)(dictionary, "AuthoriseBankingWhenConfirmMorningDrop", True)
        ' This is the last dictionary key read. A setting added to the class needs a line here as
        ' well as in the reader loader, or dictionary-built objects keep that field's initializer
        ' or type default.
        _showCouponOverShort = DataHelper.TryGetValueFromDictionary(Of Byte)(dictionary, "ShowCouponOverShort", 0)

    End Sub

    ''' <summary>
    ''' Arguments are assigned by position, and most of them are Boolean or Byte. Two
    ''' neighbouring arguments of the same type passed in swapped order compile without a
    ''' warning and silently swap two settings, so named arguments are the way to call this.
    ''' Fields are assigned directly, so no PropertyChanged is raised, and _items is still
    ''' Nothing, so Items reflects these values on its first read. No range, sentinel or null
    ''' check is made on any argument.
    ''' </summary>
    Public Sub New(entityID As Long,
                   settingID As Integer,
                   description As String,
                   numberOfDeposits As Integer,
                   dropAmountMax As Decimal,
                   dropAmountMin As Decimal,
                   dropThresholdAmount As Decimal,
                   allowDropVariance As Boolean,
                   showDepositDetail As Boolean,
                   showDepositNo As Boolean,
                   showReceiptNo As Byte,
                   showTopSafe As Boolean,
                   showBottomSafe As Boolean,
                   showDropAmount As Byte,
                   showDisclaimers As Boolean,
                   selectTransactionsOnLoad As Boolean,
                   showEnvelopeNo As Boolean,
                   defaultEnvelopeNo As String,
                   showPreparedBy As Boolean,
                   showVerifiedBy As Boolean,
                   showBankedBy As Boolean,
                   showWitness As Boolean,
                   showCards As Byte,
                   showCatering As Byte,
                   showVouchers As Byte,
                   showCheques As Byte,
                   showVouchercheques As Byte,
                   showPaidIn As Byte,
                   showPaidOut As Byte,
                   showCashout As Byte,
                   showGiftCertificatesSold As Byte,
                   showGiftCertificatesRedeemed As Byte,
                   showWithhold As Byte,
                   showRebank As Byte,
                   varianceToleranceForReason As Decimal,
                   varianceToleranceForNotification As Decimal,
                   varianceToleranceForComment As Decimal,
                   checkForCashupsNotVerified As Boolean,
                   checkForRegistersNotClosed As Boolean,
                   printOnAuthoriseFilePath As String,
                   showReport As Boolean,
                   showSummary As Boolean,
                   showKPIs As Boolean,
                   authoriseOnSummaryOnly As Boolean,
                   showBankingTransactions As Boolean,
                   oneDropPerBanking As Boolean,
                   updateSummaryOnBanking As Boolean,
                   depositSlipFilePath As String,
                   syncOffline As Boolean,
                   allowBagNumberEdit As Boolean,
                   validateEnvelopeNo As Boolean,
                   validateDepositNo As Boolean,
                   showExpectedAmount As Boolean,
                   subtractRebankFromCashOverShort As Boolean,
                   useCashCountControl As Boolean,
                   bankingDenominationCutoff As String,
                   depositNoMask As String,
                   envelopeNoMask As String,
                   maxBankingsPerDay As Short,
                   showDropInfo As Boolean,
                   enforceSeparateAuthorisingUsers As Boolean,
                   showCashupDeposit As Byte,
                   showLoyaltyCard As Byte, showVoids As Byte, showPromoFree As Byte, showDiscountsCoupons As Byte,
                   onlyIncludeCurrentDayTransactions As Boolean,
                   showRegisterColumn As Boolean,
                   showTotalCustomers As Boolean,
                   showNonSales As Byte,
                   paidInType As Byte,
                   controlVersion As Byte,
                   expectedDepositFromPolling As Boolean,
                   showExpectedDepositInInfoView As Boolean,
                   showDispatchedTab As Boolean,
                   showDispatchedLostOption As Boolean,
                   showSelectAllCheckBoxes As Boolean,
                   showCountedBag As Boolean,
                   showCountBagValidation As Boolean,
                   showDispatchComments As Boolean,
                   dispatchedDepositRefMask As String,
                   showDispatchedDepositRef As Byte,
                   showDispatchedDepositWitness As Boolean,
                   showDispatchedDepositedBy As Boolean,
                   showMorningBanking As Byte,
                   reportMorningChangeOverOnPrevDay As Boolean,
                   varianceCommentRequired As Boolean,
                   calculateTotalsFromCashDeposit As Boolean,
                   showDispatchManualTotalAmount As Boolean,
                   showDispatchManualCashAmount As Boolean,
                   showDispatchManualCheckAmount As Boolean,
                   showDispatchDepositAmount As Boolean,
                   showDispatchBagNo As Boolean,
                   enterBagNoAtDispatch As Boolean, showDispatchedBagNo As Boolean, showDispatchedDepositRefNo As Boolean, showDispatchedAuthorizerFullName As Boolean, showDispatchedDepositDate As Boolean, bankingTabOrder As String, dropAmountDefault As Nullable(Of Decimal),
                   showWitnessName As Boolean, showAutoBillAmount As Boolean, showManualCashAmount As Boolean, showManualCheckAmount As Boolean, showDepositBagNo As Byte, autoFillUserNameWhenConfirmDrop As Boolean, showRebankDeposit As Boolean, showCashierDeposit As Boolean,
                   checkDropAmountEqualTopSafeAmount As Boolean, showIncompleteDeposits As Boolean, authoriseBankingWhenConfirmMorningDrop As Boolean, showCouponOverShort As Byte)

        ' Assignments follow the parameter order, which follows the field declaration order.
        ' Keeping the three lists aligned keeps a missing assignment easy to spot.
        _entityID = entityID
        ' SettingID is stored as given. Passing 0 gives the same value New() leaves, and passing
        ' Integer.MinValue gives the sentinel used by the loaders.
        _settingID = settingID
        ' Description is stored as given, so Nothing, String.Empty and text are all possible. This
        ' constructor applies neither loader's string fallback.
        _description = description
        _numberOfDeposits = numberOfDeposits
        ' The amounts are stored without any check of their order. Passing dropAmountMin greater
        ' than dropAmountMax stores both as they are.
        _dropAmountMax = dropAmountMax
        _dropAmountMin = dropAmountMin
        _dropThresholdAmount = dropThresholdAmount
        _allowDropVariance = allowDropVariance
        _showDepositDetail = showDepositDetail
        _showDepositNo = showDepositNo
        ' Byte arguments arrive already in the 0 to 255 range, because any conversion from a wider
        ' type happens at the call site before this constructor runs.
        _showReceiptNo = showReceiptNo
        _showTopSafe = showTopSafe
        _showBottomSafe = showBottomSafe
        _showDropAmount = showDropAmount
        _showDisclaimers = showDisclaimers
        _selectTransactionsOnLoad = selectTransactionsOnLoad
        _showEnvelopeNo = showEnvelopeNo
        _defaultEnvelopeNo = defaultEnvelopeNo
        _showPreparedBy = showPreparedBy
        _showVerifiedBy = showVerifiedBy
        _showBankedBy = showBankedBy
        _showWitness = showWitness
        _showCards = showCards
        _showCatering = showCatering
        _showVouchers = showVouchers
        _showCheques = showCheques
        _showVouchercheques = showVouchercheques
        _showPaidIn = showPaidIn
        _showPaidOut = showPaidOut
        _showCashout = showCashout
        _showGiftCertificatesSold = showGiftCertificatesSold
        _showGiftCertificatesRedeemed = showGiftCertificatesRedeemed
        _showWithhold = showWithhold
        _showRebank = showRebank
        _varianceToleranceForReason = varianceToleranceForReason
        _varianceToleranceForNotification = varianceToleranceForNotification
        _varianceToleranceForComment = varianceToleranceForComment
        _checkForCashupsNotVerified = checkForCashupsNotVerified
        _checkForRegistersNotClosed = checkForRegistersNotClosed
        ' The path is stored verbatim, so Nothing can be passed here, which gives the same value
        ' as the reader loader's fallback.
        _printOnAuthoriseFilePath = printOnAuthoriseFilePath
        _showReport = showReport
        _showSummary = showSummary
        _showKPIs = showKPIs
        _authoriseOnSummaryOnly = authoriseOnSummaryOnly
        _showBankingTransactions = showBankingTransactions
        _oneDropPerBanking = oneDropPerBanking
        _updateSummaryOnBanking = updateSummaryOnBanking
        _depositSlipFilePath = depositSlipFilePath
        _syncOffline = syncOffline
        _allowBagNumberEdit = allowBagNumberEdit
        _validateEnvelopeNo = validateEnvelopeNo
        _validateDepositNo = validateDepositNo
        _showExpectedAmount = showExpectedAmount
        _subtractRebankFromCashOverShort = subtractRebankFromCashOverShort
        _useCashCountControl = useCashCountControl
        _bankingDenominationCutoff = bankingDenominationCutoff
        _depositNoMask = depositNoMask
        _envelopeNoMask = envelopeNoMask
        ' A negative maxBankingsPerDay is stored as given, and passing Short.MinValue reproduces
        ' the loaders' sentinel.
        _maxBankingsPerDay = maxBankingsPerDay
        _showDropInfo = showDropInfo
        _enforceSeparateAuthorisingUsers = enforceSeparateAuthorisingUsers
        _showCashupDeposit = showCashupDeposit
        _showLoyaltyCard = showLoyaltyCard
        _showVoids = showVoids
        _showPromoFree = showPromoFree
        _showDiscountsCoupons = showDiscountsCoupons
        _onlyIncludeCurrentDayTransactions = onlyIncludeCurrentDayTransactions
        ' The argument replaces the True initializer, so passing False here is the only
        ' construction path that starts ShowRegisterColumn at False without a setter call.
        _showRegisterColumn = showRegisterColumn
        _showTotalCustomers = showTotalCustomers
        _showNonSales = showNonSales
        _paidInType = paidInType
        _controlVersion = controlVersion
        _expectedDepositFromPolling = expectedDepositFromPolling
        _showExpectedDepositInInfoView = showExpectedDepositInInfoView
        _showDispatchedTab = showDispatchedTab
        _showDispatchedLostOption = showDispatchedLostOption
        _showSelectAllCheckBoxes = showSelectAllCheckBoxes
        _showCountedBag = showCountedBag
        _showCountBagValidation = showCountBagValidation
        _showDispatchComments = showDispatchComments
        _dispatchedDepositRefMask = dispatchedDepositRefMask
        _showDispatchedDepositRef = showDispatchedDepositRef
        _showDispatchedDepositWitness = showDispatchedDepositWitness
        _showDispatchedDepositedBy = showDispatchedDepositedBy
        _showMorningBanking = showMorningBanking
        _reportMorningChangeOverOnPrevDay = reportMorningChangeOverOnPrevDay
        _varianceCommentRequired = varianceCommentRequired
        _calculateTotalsFromCashDeposit = calculateTotalsFromCashDeposit
        _showDispatchManualTotalAmount = showDispatchManualTotalAmount
        _showDispatchManualCashAmount = showDispatchManualCashAmount
        _showDispatchManualCheckAmount = showDispatchManualCheckAmount
        ' These dispatch arguments are stored as passed, so a caller that passes False overrides
        ' the True defaults that New(), the loaders and Empty give.
        _showDispatchDepositAmount = showDispatchDepositAmount
        _showDispatchBagNo = showDispatchBagNo
        ' enterBagNoAtDispatch is one of five Boolean parameters declared on the same line, so a
        ' slip in position among them is easy to miss when reading the call.
        _enterBagNoAtDispatch = enterBagNoAtDispatch
        _showDispatchedBagNo = showDispatchedBagNo
        _showDispatchedDepositRefNo = showDispatchedDepositRefNo
        _showDispatchedAuthorizerFullName = showDispatchedAuthorizerFullName
        _showDispatchedDepositDate = showDispatchedDepositDate
        _bankingTabOrder = bankingTabOrder
        ' dropAmountDefault accepts Nothing to mean no default amount. A plain Decimal argument
        ' widens to Decimal? implicitly.
        _dropAmountDefault = dropAmountDefault
        _showWitnessName = showWitnessName
        _showAutoBillAmount = showAutoBillAmount
        _showManualCashAmount = showManualCashAmount
        _showManualCheckAmount = showManualCheckAmount
        ' showDepositBagNo has no default here, so a caller must pass 1 explicitly to match the
        ' value the other paths give.
        _showDepositBagNo = showDepositBagNo
        _autoFillUserNameWhenConfirmDrop = autoFillUserNameWhenConfirmDrop
        _showRebankDeposit = showRebankDeposit
        _showCashierDeposit = showCashierDeposit
        _checkDropAmountEqualTopSafeAmount = checkDropAmountEqualTopSafeAmount
        _showIncompleteDeposits = showIncompleteDeposits
        ' The True that the other paths give for this setting applies here only if the caller
        ' passes True.
        _authoriseBankingWhenConfirmMorningDrop = authoriseBankingWhenConfirmMorningDrop

        ' ShowCouponOverShort is last in every list: fields, both loaders, this constructor,
        ' Items, Empty and PropertyInformation.
        _showCouponOverShort = showCouponOverShort
    End Sub

#End Region

    ''' <summary>
    ''' XmlIgnore keeps XmlSerializer off this property, because XmlSerializer cannot handle
    ''' IDictionary types such as Dictionary(Of String, Object). The settings themselves go
    ''' through XML by their individual properties.
    ''' </summary>
    <XmlIgnore()>
    Public Overrides ReadOnly Property Items As Dictionary(Of String, Object)
        Get
            ' The dictionary is built only on the first read after construction or after a
            ' change, and later reads return that same Dictionary object. A caller that edits
            ' the returned dictionary changes what the next caller sees until a setter clears
            ' the cache. Editing it never changes the properties or fields.
            If _items Is Nothing Then
                ' A Dictionary created without a comparer uses ordinal, case-sensitive keys.
                ' Items("EntityID") succeeds, while Items("entityid") throws KeyNotFoundException.
                ' ContainsKey or TryGetValue avoid the exception for an uncertain key.
                _items = New Dictionary(Of String, Object)
                ' Dictionary.Add throws ArgumentException on a repeated key, so a setting
                ' listed twice fails on the first read of Items rather than at compile time.
                ' Values are boxed copies taken at build time, and each keeps its exact field
                ' type: Long, Integer, Byte, Short, Decimal, Boolean or String. Unboxing needs
                ' that type. For example, DirectCast(Items("MaxBankingsPerDay"), Integer)
                ' throws InvalidCastException because the box holds a Short, while CType
                ' converts.
                _items.Add("EntityID", _entityID)
                _items.Add("SettingID", _settingID)
                ' Dictionary accepts Nothing as a value, so when Description is Nothing the key is
                ' still present. ContainsKey("Description") returns True and the value read is
                ' Nothing.
                _items.Add("Description", _description)
                _items.Add("NumberOfDeposits", _numberOfDeposits)
                ' Amounts go into Items with whatever value the field holds, sentinel included. A
                ' consumer of Items sees Decimal.MinValue under the key rather than a missing
                ' entry.
                _items.Add("DropAmountMax", _dropAmountMax)
                _items.Add("DropAmountMin", _dropAmountMin)
                _items.Add("DropThresholdAmount", _dropThresholdAmount)
                _items.Add("AllowDropVariance", _allowDropVariance)
                _items.Add("ShowDepositDetail", _showDepositDetail)
                _items.Add("ShowDepositNo", _showDepositNo)
                _items.Add("ShowReceiptNo", _showReceiptNo)
                _items.Add("ShowTopSafe", _showTopSafe)
                _items.Add("ShowBottomSafe", _showBottomSafe)
                _items.Add("ShowDropAmount", _showDropAmount)
                _items.Add("ShowDisclaimers", _showDisclaimers)
                _items.Add("SelectTransactionsOnLoad", _selectTransactionsOnLoad)
                _items.Add("ShowEnvelopeNo", _showEnvelopeNo)
                _items.Add("DefaultEnvelopeNo", _defaultEnvelopeNo)
                _items.Add("ShowPreparedBy", _showPreparedBy)
                _items.Add("ShowVerifiedBy", _showVerifiedBy)
                _items.Add("ShowBankedBy", _showBankedBy)
                _items.Add("ShowWitness", _showWitness)
                _items.Add("ShowCards", _showCards)
                _items.Add("ShowCatering", _showCatering)
                _items.Add("ShowVouchers", _showVouchers)
                _items.Add("ShowCheques", _showCheques)
                ' The key keeps the lowercase c of ShowVouchercheques, the same as the property
                ' and the column.
                _items.Add("ShowVouchercheques", _showVouchercheques)
                _items.Add("ShowPaidIn", _showPaidIn)
                _items.Add("ShowPaidOut", _showPaidOut)
                _items.Add("ShowCashout", _showCashout)
                _items.Add("ShowGiftCertificatesSold", _showGiftCertificatesSold)
                _items.Add("ShowGiftCertificatesRedeemed", _showGiftCertificatesRedeemed)
                _items.Add("ShowWithhold", _showWithhold)
                _items.Add("ShowRebank", _showRebank)
                _items.Add("VarianceToleranceForReason", _varianceToleranceForReason)
                _items.Add("VarianceToleranceForNotification", _varianceToleranceForNotification)
                _items.Add("VarianceToleranceForComment", _varianceToleranceForComment)
                _items.Add("CheckForCashupsNotVerified", _checkForCashupsNotVerified)
                _items.Add("CheckForRegistersNotClosed", _checkForRegistersNotClosed)
                _items.Add("PrintOnAuthoriseFilePath", _printOnAuthoriseFilePath)
                _items.Add("ShowReport", _showReport)
                _items.Add("ShowSummary", _showSummary)
                _items.Add("ShowKPIs", _showKPIs)
                _items.Add("AuthoriseOnSummaryOnly", _authoriseOnSummaryOnly)
                _items.Add("ShowBankingTransactions", _showBankingTransactions)
                _items.Add("OneDropPerBanking", _oneDropPerBanking)
                _items.Add("UpdateSummaryOnBanking", _updateSummaryOnBanking)
                _items.Add("DepositSlipFilePath", _depositSlipFilePath)
                _items.Add("SyncOffline", _syncOffline)
                _items.Add("AllowBagNumberEdit", _allowBagNumberEdit)
                _items.Add("ValidateEnvelopeNo", _validateEnvelopeNo)
                _items.Add("ValidateDepositNo", _validateDepositNo)
                _items.Add("ShowExpectedAmount", _showExpectedAmount)
                _items.Add("SubtractRebankFromCashOverShort", _subtractRebankFromCashOverShort)
                _items.Add("UseCashCountControl", _useCashCountControl)
                _items.Add("BankingDenominationCutoff", _bankingDenominationCutoff)
                _items.Add("DepositNoMask", _depositNoMask)
                _items.Add("EnvelopeNoMask", _envelopeNoMask)
                ' This entry holds a boxed Short, and CType(Items("MaxBankingsPerDay"), Integer)
                ' widens it to an Integer without loss.
                _items.Add("MaxBankingsPerDay", _maxBankingsPerDay)
                _items.Add("ShowDropInfo", _showDropInfo)
                _items.Add("EnforceSeparateAuthorisingUsers", _enforceSeparateAuthorisingUsers)
                _items.Add("ShowCashupDeposit", _showCashupDeposit)
                _items.Add("ShowLoyaltyCard", _showLoyaltyCard)
                _items.Add("ShowVoids", _showVoids)
                _items.Add("ShowPromoFree", _showPromoFree)
                _items.Add("ShowDiscountsCoupons", _showDiscountsCoupons)
                _items.Add("OnlyIncludeCurrentDayTransactions", _onlyIncludeCurrentDayTransactions)
                ' ShowRegisterColumn goes in as a boxed Boolean, True unless something set it to
                ' False.
                _items.Add("ShowRegisterColumn", _showRegisterColumn)
                _items.Add("ShowTotalCustomers", _showTotalCustomers)
                _items.Add("ShowNonSales", _showNonSales)
                _items.Add("PaidInType", _paidInType)
                _items.Add("ControlVersion", _controlVersion)
                _items.Add("ExpectedDepositFromPolling", _expectedDepositFromPolling)
                _items.Add("ShowExpectedDepositInInfoView", _showExpectedDepositInInfoView)
                _items.Add("ShowDispatchedTab", _showDispatchedTab)
                _items.Add("ShowDispatchedLostOption", _showDispatchedLostOption)
                _items.Add("ShowSelectAllCheckBoxes", _showSelectAllCheckBoxes)
                _items.Add("ShowCountedBag", _showCountedBag)
                _items.Add("ShowCountBagValidation", _showCountBagValidation)
                _items.Add("ShowDispatchComments", _showDispatchComments)
                _items.Add("DispatchedDepositRefMask", _dispatchedDepositRefMask)
                _items.Add("ShowDispatchedDepositRef", _showDispatchedDepositRef)
                _items.Add("ShowDispatchedDepositWitness", _showDispatchedDepositWitness)
                _items.Add("ShowDispatchedDepositedBy", _showDispatchedDepositedBy)
                _items.Add("ShowMorningBanking", _showMorningBanking)
                _items.Add("ReportMorningChangeOverOnPrevDay", _reportMorningChangeOverOnPrevDay)
                _items.Add("VarianceCommentRequired", _varianceCommentRequired)
                _items.Add("CalculateTotalsFromCashDeposit", _calculateTotalsFromCashDeposit)
                _items.Add("ShowDispatchManualTotalAmount", _showDispatchManualTotalAmount)
                _items.Add("ShowDispatchManualCashAmount", _showDispatchManualCashAmount)
                _items.Add("ShowDispatchManualCheckAmount", _showDispatchManualCheckAmount)
                _items.Add("ShowDispatchDepositAmount", _showDispatchDepositAmount)
                _items.Add("ShowDispatchBagNo", _showDispatchBagNo)
                _items.Add("EnterBagNoAtDispatch", _enterBagNoAtDispatch)
                _items.Add("ShowDispatchedBagNo", _showDispatchedBagNo)
                _items.Add("ShowDispatchedDepositRefNo", _showDispatchedDepositRefNo)
                ' The key is spelled with Authorizer, matching the property name exactly.
                _items.Add("ShowDispatchedAuthorizerFullName", _showDispatchedAuthorizerFullName)
                _items.Add("ShowDispatchedDepositDate", _showDispatchedDepositDate)
                _items.Add("BankingTabOrder", _bankingTabOrder)
                ' An empty Decimal? boxes to Nothing. This entry is therefore Nothing when no
                ' default drop amount is set and a boxed Decimal otherwise, never a boxed
                ' Nullable. Code reading it must test for Nothing before unboxing.
                _items.Add("DropAmountDefault", _dropAmountDefault)
                _items.Add("ShowWitnessName", _showWitnessName)
                _items.Add("ShowAutoBillAmount", _showAutoBillAmount)
                _items.Add("ShowManualCashAmount", _showManualCashAmount)
                _items.Add("ShowManualCheckAmount", _showManualCheckAmount)
                ' The boxed value is a Byte, 1 unless it was changed.
                _items.Add("ShowDepositBagNo", _showDepositBagNo)
                _items.Add("AutoFillUserNameWhenConfirmDrop", _autoFillUserNameWhenConfirmDrop)
                _items.Add("ShowRebankDeposit", _showRebankDeposit)
                _items.Add("ShowCashierDeposit", _showCashierDeposit)
                _items.Add("CheckDropAmountEqualTopSafeAmount", _checkDropAmountEqualTopSafeAmount)
                _items.Add("ShowIncompleteDeposits", _showIncompleteDeposits)
                _items.Add("AuthoriseBankingWhenConfirmMorningDrop", _authoriseBankingWhenConfirmMorningDrop)
                ' Dictionary does not promise any enumeration order, so callers should look
                ' entries up by key rather than rely on their position matching
                ' PropertyInformation.
                _items.Add("ShowCouponOverShort", _showCouponOverShort)
            End If
            ' The snapshot returned can be older than the current values while a
            ' PropertyChanged handler is running, because the setters raise the event before
            ' clearing the cache.
            Return _items
        End Get
    End Property

#Region "Properties"
    ''' <summary>
    ''' Every property is Overridable, but Items, the constructors and both loaders work on the
    ''' backing fields. A subclass that overrides this getter changes what EntityID returns without
    ''' changing what Items reports under "EntityID", so the two can disagree on a derived instance.
    ''' </summary>
    Public Overridable Property EntityID As Long
        Get
            ' The getter returns the field as stored, without translating sentinels. Long.MinValue
            ' from a loader comes back unchanged, and callers must test for it themselves.
            Return _entityID
        End Get
        Set(value As Long)
            ' In Visual Basic, Not binds more loosely than =, so this reads Not (_entityID =
            ' value). The body runs only on a real change, so assigning the current value
            ' again raises no PropertyChanged and keeps the cached Items snapshot. Every
            ' value-type setter in the class follows this pattern.
            If Not _entityID = value Then
                _entityID = value
                ' The event is raised before _items is cleared. A handler that reads Items
                ' while handling it therefore gets the snapshot cached before this change, if
                ' one had been built. The property itself already returns the new value at
                ' that point. Every setter in this class uses this order.
                OnPropertyChanged("EntityID")
                ' Clearing the cache here keeps Items in step with the fields. A setter that
                ' leaves this line out makes Items go on reporting the old value until some
                ' other property changes. Direct field assignments in the constructors do not
                ' need it, because _items is still Nothing when they run.
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted. Integer.MinValue is the sentinel used by the loaders and Empty
    ''' for an unset SettingID, while New() leaves it at 0.
    ''' </summary>
    Public Overridable Property SettingID As Integer
        Get
            Return _settingID
        End Get
        Set(value As Integer)
            ' Worked case on a New() instance, where _settingID is 0: assigning 0 evaluates Not (0
            ' = 0), which is False, so nothing happens. Assigning 12 fires once, and assigning 12
            ' again does not fire.
            If Not _settingID = value Then
                _settingID = value
                ' The property name goes to OnPropertyChanged as a literal string, and the
                ' compiler does not check it. A listener that matches by name sees the event only
                ' if this text equals the property name exactly.
                OnPropertyChanged("SettingID")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The brackets only escape the identifier. The property name seen through reflection, in
    ''' Items and in the loaders is plain Description.
    ''' </summary>
    Public Overridable Property [Description] As String
        Get
            Return _description
        End Get
        Set(value As String)
            ' This is a null-safe change test in three clauses. The first clause covers
            ' Nothing to a value, the second compares two non-null strings with ordinal,
            ' case-sensitive Equals, and the third covers a value to Nothing. OrElse
            ' short-circuits, so the second clause runs only when the first is False. If the
            ' first is False and value IsNot Nothing, then _description cannot be Nothing, so
            ' Equals is never called on Nothing in this order. Moving the second clause to the
            ' front would allow that call. Nothing and String.Empty count as different values,
            ' so replacing one with the other raises the event, and so does "Cash" to "cash".
            ' The same test appears in every String setter below.
            If (_description Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _description.Equals(value)) OrElse (value Is Nothing AndAlso _description IsNot Nothing) Then
                ' The setter stores the caller's string reference. Strings are immutable, so the
                ' caller cannot change the stored text afterwards through that reference.
                _description = value
                OnPropertyChanged("Description")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted, including zero and negatives. Integer.MinValue marks the unset
    ''' value on the loader and Empty paths.
    ''' </summary>
    Public Overridable Property NumberOfDeposits As Integer
        Get
            Return _numberOfDeposits
        End Get
        Set(value As Integer)
            ' The setter accepts zero and negative counts alike. Assigning -1 stores -1 and raises
            ' the event like any other change.
            If Not _numberOfDeposits = value Then
                _numberOfDeposits = value
                OnPropertyChanged("NumberOfDeposits")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' No setter relates DropAmountMax, DropAmountMin and DropThresholdAmount to one another.
    ''' Any value is accepted, including one that puts the minimum above the maximum.
    ''' </summary>
    Public Overridable Property DropAmountMax As Decimal
        Get
            Return _dropAmountMax
        End Get
        Set(value As Decimal)
            ' Decimal equality is numeric. Setting 10.00 when 10.0 is stored is not a change,
            ' so no event is raised and the stored value keeps the scale of 10.0, which then
            ' shows as "10.0" when formatted with ToString.
            If Not _dropAmountMax = value Then
                _dropAmountMax = value
                OnPropertyChanged("DropAmountMax")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' No check ties this setter to DropAmountMax. Assigning 500 while DropAmountMax holds 100
    ''' stores the minimum above the maximum without any complaint.
    ''' </summary>
    Public Overridable Property DropAmountMin As Decimal
        Get
            Return _dropAmountMin
        End Get
        Set(value As Decimal)
            If Not _dropAmountMin = value Then
                _dropAmountMin = value
                OnPropertyChanged("DropAmountMin")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The threshold is stored independently of the minimum and maximum. A threshold outside their
    ''' range is accepted.
    ''' </summary>
    Public Overridable Property DropThresholdAmount As Decimal
        Get
            Return _dropThresholdAmount
        End Get
        Set(value As Decimal)
            If Not _dropThresholdAmount = value Then
                _dropThresholdAmount = value
                OnPropertyChanged("DropThresholdAmount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AllowDropVariance As Boolean
        Get
            Return _allowDropVariance
        End Get
        Set(value As Boolean)
            ' Worked case for a Boolean setter: with False stored and True assigned, False = True
            ' gives False and Not makes it True, so the flag flips and the event fires. Assigning
            ' False again gives Not True, which is False, so nothing happens.
            If Not _allowDropVariance = value Then
                _allowDropVariance = value
                OnPropertyChanged("AllowDropVariance")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDepositDetail As Boolean
        Get
            Return _showDepositDetail
        End Get
        Set(value As Boolean)
            If Not _showDepositDetail = value Then
                _showDepositDetail = value
                OnPropertyChanged("ShowDepositDetail")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDepositNo As Boolean
        Get
            Return _showDepositNo
        End Get
        Set(value As Boolean)
            If Not _showDepositNo = value Then
                _showDepositNo = value
                OnPropertyChanged("ShowDepositNo")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' A Byte property can only receive 0 to 255. Converting 256 at the call site with CByte throws
    ''' OverflowException under default checking, before this setter runs.
    ''' </summary>
    Public Overridable Property ShowReceiptNo As Byte
        Get
            Return _showReceiptNo
        End Get
        Set(value As Byte)
            ' Byte settings accept any value from 0 to 255. This class stores and reports them
            ' without interpreting or limiting them.
            If Not _showReceiptNo = value Then
                _showReceiptNo = value
                OnPropertyChanged("ShowReceiptNo")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowTopSafe As Boolean
        Get
            Return _showTopSafe
        End Get
        Set(value As Boolean)
            If Not _showTopSafe = value Then
                _showTopSafe = value
                OnPropertyChanged("ShowTopSafe")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowBottomSafe As Boolean
        Get
            Return _showBottomSafe
        End Get
        Set(value As Boolean)
            If Not _showBottomSafe = value Then
                _showBottomSafe = value
                OnPropertyChanged("ShowBottomSafe")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDropAmount As Byte
        Get
            Return _showDropAmount
        End Get
        Set(value As Byte)
            If Not _showDropAmount = value Then
                _showDropAmount = value
                OnPropertyChanged("ShowDropAmount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDisclaimers As Boolean
        Get
            Return _showDisclaimers
        End Get
        Set(value As Boolean)
            If Not _showDisclaimers = value Then
                _showDisclaimers = value
                OnPropertyChanged("ShowDisclaimers")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property SelectTransactionsOnLoad As Boolean
        Get
            Return _selectTransactionsOnLoad
        End Get
        Set(value As Boolean)
            If Not _selectTransactionsOnLoad = value Then
                _selectTransactionsOnLoad = value
                OnPropertyChanged("SelectTransactionsOnLoad")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowEnvelopeNo As Boolean
        Get
            Return _showEnvelopeNo
        End Get
        Set(value As Boolean)
            If Not _showEnvelopeNo = value Then
                _showEnvelopeNo = value
                OnPropertyChanged("ShowEnvelopeNo")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter may return Nothing on a New() or reader-built instance, or String.Empty on a
    ''' dictionary-built one or on Empty.
    ''' </summary>
    Public Overridable Property DefaultEnvelopeNo As String
        Get
            Return _defaultEnvelopeNo
        End Get
        Set(value As String)
            ' Worked case: with String.Empty stored from the dictionary loader and Nothing
            ' assigned, the first clause is False because the stored value is not Nothing. The
            ' second is False because value is Nothing, and the third is True. The field becomes
            ' Nothing and the event fires.
            If (_defaultEnvelopeNo Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _defaultEnvelopeNo.Equals(value)) OrElse (value Is Nothing AndAlso _defaultEnvelopeNo IsNot Nothing) Then
                _defaultEnvelopeNo = value
                OnPropertyChanged("DefaultEnvelopeNo")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowPreparedBy As Boolean
        Get
            Return _showPreparedBy
        End Get
        Set(value As Boolean)
            If Not _showPreparedBy = value Then
                _showPreparedBy = value
                OnPropertyChanged("ShowPreparedBy")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowVerifiedBy As Boolean
        Get
            Return _showVerifiedBy
        End Get
        Set(value As Boolean)
            If Not _showVerifiedBy = value Then
                _showVerifiedBy = value
                OnPropertyChanged("ShowVerifiedBy")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowBankedBy As Boolean
        Get
            Return _showBankedBy
        End Get
        Set(value As Boolean)
            If Not _showBankedBy = value Then
                _showBankedBy = value
                OnPropertyChanged("ShowBankedBy")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowWitness As Boolean
        Get
            Return _showWitness
        End Get
        Set(value As Boolean)
            If Not _showWitness = value Then
                _showWitness = value
                OnPropertyChanged("ShowWitness")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowCards As Byte
        Get
            Return _showCards
        End Get
        Set(value As Byte)
            If Not _showCards = value Then
                _showCards = value
                OnPropertyChanged("ShowCards")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowCatering As Byte
        Get
            Return _showCatering
        End Get
        Set(value As Byte)
            If Not _showCatering = value Then
                _showCatering = value
                OnPropertyChanged("ShowCatering")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowVouchers As Byte
        Get
            Return _showVouchers
        End Get
        Set(value As Byte)
            If Not _showVouchers = value Then
                _showVouchers = value
                OnPropertyChanged("ShowVouchers")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowCheques As Byte
        Get
            Return _showCheques
        End Get
        Set(value As Byte)
            If Not _showCheques = value Then
                _showCheques = value
                OnPropertyChanged("ShowCheques")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The property name keeps the lowercase c, and the event below is raised under that exact
    ''' text.
    ''' </summary>
    Public Overridable Property ShowVouchercheques As Byte
        Get
            Return _showVouchercheques
        End Get
        Set(value As Byte)
            ' The setter compares Byte values, so assigning the stored value again, for example 0
            ' to 0, raises nothing.
            If Not _showVouchercheques = value Then
                _showVouchercheques = value
                OnPropertyChanged("ShowVouchercheques")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowPaidIn As Byte
        Get
            Return _showPaidIn
        End Get
        Set(value As Byte)
            If Not _showPaidIn = value Then
                _showPaidIn = value
                OnPropertyChanged("ShowPaidIn")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowPaidOut As Byte
        Get
            Return _showPaidOut
        End Get
        Set(value As Byte)
            If Not _showPaidOut = value Then
                _showPaidOut = value
                OnPropertyChanged("ShowPaidOut")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowCashout As Byte
        Get
            Return _showCashout
        End Get
        Set(value As Byte)
            If Not _showCashout = value Then
                _showCashout = value
                OnPropertyChanged("ShowCashout")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowGiftCertificatesSold As Byte
        Get
            Return _showGiftCertificatesSold
        End Get
        Set(value As Byte)
            If Not _showGiftCertificatesSold = value Then
                _showGiftCertificatesSold = value
                OnPropertyChanged("ShowGiftCertificatesSold")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowGiftCertificatesRedeemed As Byte
        Get
            Return _showGiftCertificatesRedeemed
        End Get
        Set(value As Byte)
            If Not _showGiftCertificatesRedeemed = value Then
                _showGiftCertificatesRedeemed = value
                OnPropertyChanged("ShowGiftCertificatesRedeemed")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowWithhold As Byte
        Get
            Return _showWithhold
        End Get
        Set(value As Byte)
            If Not _showWithhold = value Then
                _showWithhold = value
                OnPropertyChanged("ShowWithhold")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowRebank As Byte
        Get
            Return _showRebank
        End Get
        Set(value As Byte)
            If Not _showRebank = value Then
                _showRebank = value
                OnPropertyChanged("ShowRebank")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The three variance tolerances are independent. Nothing here orders them or keeps them
    ''' non-negative, and each falls back to Decimal.MinValue when loaded.
    ''' </summary>
    Public Overridable Property VarianceToleranceForReason As Decimal
        Get
            Return _varianceToleranceForReason
        End Get
        Set(value As Decimal)
            If Not _varianceToleranceForReason = value Then
                _varianceToleranceForReason = value
                OnPropertyChanged("VarianceToleranceForReason")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property VarianceToleranceForNotification As Decimal
        Get
            Return _varianceToleranceForNotification
        End Get
        Set(value As Decimal)
            If Not _varianceToleranceForNotification = value Then
                _varianceToleranceForNotification = value
                OnPropertyChanged("VarianceToleranceForNotification")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property VarianceToleranceForComment As Decimal
        Get
            Return _varianceToleranceForComment
        End Get
        Set(value As Decimal)
            If Not _varianceToleranceForComment = value Then
                _varianceToleranceForComment = value
                OnPropertyChanged("VarianceToleranceForComment")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CheckForCashupsNotVerified As Boolean
        Get
            Return _checkForCashupsNotVerified
        End Get
        Set(value As Boolean)
            If Not _checkForCashupsNotVerified = value Then
                _checkForCashupsNotVerified = value
                OnPropertyChanged("CheckForCashupsNotVerified")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CheckForRegistersNotClosed As Boolean
        Get
            Return _checkForRegistersNotClosed
        End Get
        Set(value As Boolean)
            If Not _checkForRegistersNotClosed = value Then
                _checkForRegistersNotClosed = value
                OnPropertyChanged("CheckForRegistersNotClosed")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the path exactly as stored, which can be Nothing, String.Empty or text,
    ''' depending on how the instance was built.
    ''' </summary>
    Public Overridable Property PrintOnAuthoriseFilePath As String
        Get
            Return _printOnAuthoriseFilePath
        End Get
        Set(value As String)
            ' Paths are compared ordinally and case-sensitively, so two spellings that differ
            ' only in letter case count as a change and raise the event, even where the file
            ' system treats them as the same file. Nothing here checks that the path exists.
            If (_printOnAuthoriseFilePath Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _printOnAuthoriseFilePath.Equals(value)) OrElse (value Is Nothing AndAlso _printOnAuthoriseFilePath IsNot Nothing) Then
                _printOnAuthoriseFilePath = value
                OnPropertyChanged("PrintOnAuthoriseFilePath")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowReport As Boolean
        Get
            Return _showReport
        End Get
        Set(value As Boolean)
            If Not _showReport = value Then
                _showReport = value
                OnPropertyChanged("ShowReport")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowSummary As Boolean
        Get
            Return _showSummary
        End Get
        Set(value As Boolean)
            If Not _showSummary = value Then
                _showSummary = value
                OnPropertyChanged("ShowSummary")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowKPIs As Boolean
        Get
            Return _showKPIs
        End Get
        Set(value As Boolean)
            If Not _showKPIs = value Then
                _showKPIs = value
                OnPropertyChanged("ShowKPIs")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AuthoriseOnSummaryOnly As Boolean
        Get
            Return _authoriseOnSummaryOnly
        End Get
        Set(value As Boolean)
            If Not _authoriseOnSummaryOnly = value Then
                _authoriseOnSummaryOnly = value
                OnPropertyChanged("AuthoriseOnSummaryOnly")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowBankingTransactions As Boolean
        Get
            Return _showBankingTransactions
        End Get
        Set(value As Boolean)
            If Not _showBankingTransactions = value Then
                _showBankingTransactions = value
                OnPropertyChanged("ShowBankingTransactions")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OneDropPerBanking As Boolean
        Get
            Return _oneDropPerBanking
        End Get
        Set(value As Boolean)
            If Not _oneDropPerBanking = value Then
                _oneDropPerBanking = value
                OnPropertyChanged("OneDropPerBanking")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property UpdateSummaryOnBanking As Boolean
        Get
            Return _updateSummaryOnBanking
        End Get
        Set(value As Boolean)
            If Not _updateSummaryOnBanking = value Then
                _updateSummaryOnBanking = value
                OnPropertyChanged("UpdateSummaryOnBanking")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DepositSlipFilePath As String
        Get
            Return _depositSlipFilePath
        End Get
        Set(value As String)
            ' Same ordinal, case-sensitive comparison as PrintOnAuthoriseFilePath. The path is
            ' stored as given and not checked.
            If (_depositSlipFilePath Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _depositSlipFilePath.Equals(value)) OrElse (value Is Nothing AndAlso _depositSlipFilePath IsNot Nothing) Then
                _depositSlipFilePath = value
                OnPropertyChanged("DepositSlipFilePath")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property SyncOffline As Boolean
        Get
            Return _syncOffline
        End Get
        Set(value As Boolean)
            If Not _syncOffline = value Then
                _syncOffline = value
                OnPropertyChanged("SyncOffline")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AllowBagNumberEdit As Boolean
        Get
            Return _allowBagNumberEdit
        End Get
        Set(value As Boolean)
            If Not _allowBagNumberEdit = value Then
                _allowBagNumberEdit = value
                OnPropertyChanged("AllowBagNumberEdit")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ValidateEnvelopeNo As Boolean
        Get
            Return _validateEnvelopeNo
        End Get
        Set(value As Boolean)
            If Not _validateEnvelopeNo = value Then
                _validateEnvelopeNo = value
                OnPropertyChanged("ValidateEnvelopeNo")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ValidateDepositNo As Boolean
        Get
            Return _validateDepositNo
        End Get
        Set(value As Boolean)
            If Not _validateDepositNo = value Then
                _validateDepositNo = value
                OnPropertyChanged("ValidateDepositNo")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowExpectedAmount As Boolean
        Get
            Return _showExpectedAmount
        End Get
        Set(value As Boolean)
            If Not _showExpectedAmount = value Then
                _showExpectedAmount = value
                OnPropertyChanged("ShowExpectedAmount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property SubtractRebankFromCashOverShort As Boolean
        Get
            Return _subtractRebankFromCashOverShort
        End Get
        Set(value As Boolean)
            If Not _subtractRebankFromCashOverShort = value Then
                _subtractRebankFromCashOverShort = value
                OnPropertyChanged("SubtractRebankFromCashOverShort")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property UseCashCountControl As Boolean
        Get
            Return _useCashCountControl
        End Get
        Set(value As Boolean)
            If Not _useCashCountControl = value Then
                _useCashCountControl = value
                OnPropertyChanged("UseCashCountControl")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property BankingDenominationCutoff As String
        Get
            Return _bankingDenominationCutoff
        End Get
        Set(value As String)
            ' Stored and compared as text only. This class never parses the cutoff, so a value
            ' that cannot be read elsewhere is still accepted here.
            If (_bankingDenominationCutoff Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _bankingDenominationCutoff.Equals(value)) OrElse (value Is Nothing AndAlso _bankingDenominationCutoff IsNot Nothing) Then
                _bankingDenominationCutoff = value
                OnPropertyChanged("BankingDenominationCutoff")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DepositNoMask As String
        Get
            Return _depositNoMask
        End Get
        Set(value As String)
            ' Masks are stored and compared as plain text, and nothing here parses or checks
            ' them. Nothing and String.Empty count as different masks.
            If (_depositNoMask Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _depositNoMask.Equals(value)) OrElse (value Is Nothing AndAlso _depositNoMask IsNot Nothing) Then
                _depositNoMask = value
                OnPropertyChanged("DepositNoMask")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EnvelopeNoMask As String
        Get
            Return _envelopeNoMask
        End Get
        Set(value As String)
            ' Worked case: with "A##" stored and "a##" assigned, the ordinal Equals returns False,
            ' so the second clause is True and the mask changes. A case-only difference therefore
            ' counts as a new mask.
            If (_envelopeNoMask Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _envelopeNoMask.Equals(value)) OrElse (value Is Nothing AndAlso _envelopeNoMask IsNot Nothing) Then
                _envelopeNoMask = value
                OnPropertyChanged("EnvelopeNoMask")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any Short is accepted, including negative values. Short.MinValue, -32768, is the
    ''' sentinel from the loaders and Empty, and any non-negative count compares greater than
    ''' it.
    ''' </summary>
    Public Overridable Property MaxBankingsPerDay As Short
        Get
            ' Adding an Integer literal widens the result, so MaxBankingsPerDay + 1 with 32767
            ' stored gives the Integer 32768 rather than overflowing. Assigning that result back
            ' to this property throws OverflowException under default checking.
            Return _maxBankingsPerDay
        End Get
        Set(value As Short)
            If Not _maxBankingsPerDay = value Then
                _maxBankingsPerDay = value
                OnPropertyChanged("MaxBankingsPerDay")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDropInfo As Boolean
        Get
            Return _showDropInfo
        End Get
        Set(value As Boolean)
            If Not _showDropInfo = value Then
                _showDropInfo = value
                OnPropertyChanged("ShowDropInfo")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EnforceSeparateAuthorisingUsers As Boolean
        Get
            Return _enforceSeparateAuthorisingUsers
        End Get
        Set(value As Boolean)
            If Not _enforceSeparateAuthorisingUsers = value Then
                _enforceSeparateAuthorisingUsers = value
                OnPropertyChanged("EnforceSeparateAuthorisingUsers")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowCashupDeposit As Byte
        Get
            Return _showCashupDeposit
        End Get
        Set(value As Byte)
            If Not _showCashupDeposit = value Then
                _showCashupDeposit = value
                OnPropertyChanged("ShowCashupDeposit")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowLoyaltyCard As Byte
        Get
            Return _showLoyaltyCard
        End Get
        Set(value As Byte)
            If Not _showLoyaltyCard = value Then
                _showLoyaltyCard = value
                OnPropertyChanged("ShowLoyaltyCard")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowVoids As Byte
        Get
            Return _showVoids
        End Get
        Set(value As Byte)
            If Not _showVoids = value Then
                _showVoids = value
                OnPropertyChanged("ShowVoids")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowPromoFree As Byte
        Get
            Return _showPromoFree
        End Get
        Set(value As Byte)
            If Not _showPromoFree = value Then
                _showPromoFree = value
                OnPropertyChanged("ShowPromoFree")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDiscountsCoupons As Byte
        Get
            Return _showDiscountsCoupons
        End Get
        Set(value As Byte)
            If Not _showDiscountsCoupons = value Then
                _showDiscountsCoupons = value
                OnPropertyChanged("ShowDiscountsCoupons")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property OnlyIncludeCurrentDayTransactions As Boolean
        Get
            Return _onlyIncludeCurrentDayTransactions
        End Get
        Set(value As Boolean)
            If Not _onlyIncludeCurrentDayTransactions = value Then
                _onlyIncludeCurrentDayTransactions = value
                OnPropertyChanged("OnlyIncludeCurrentDayTransactions")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowRegisterColumn As Boolean
        Get
            Return _showRegisterColumn
        End Get
        Set(value As Boolean)
            If Not _showRegisterColumn = value Then
                _showRegisterColumn = value
                OnPropertyChanged("ShowRegisterColumn")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowTotalCustomers As Boolean
        Get
            Return _showTotalCustomers
        End Get
        Set(value As Boolean)
            If Not _showTotalCustomers = value Then
                _showTotalCustomers = value
                OnPropertyChanged("ShowTotalCustomers")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowNonSales As Byte
        Get
            Return _showNonSales
        End Get
        Set(value As Byte)
            If Not _showNonSales = value Then
                _showNonSales = value
                OnPropertyChanged("ShowNonSales")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' PaidInType is stored and reported as a raw Byte code. Any value from 0 to 255 is accepted.
    ''' </summary>
    Public Overridable Property PaidInType As Byte
        Get
            Return _paidInType
        End Get
        Set(value As Byte)
            If Not _paidInType = value Then
                _paidInType = value
                OnPropertyChanged("PaidInType")
                _items = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' ControlVersion is a plain Byte setting. Changing it raises the event and clears Items like
    ''' every other setter, and it changes nothing else in this class.
    ''' </summary>
    Public Overridable Property ControlVersion As Byte
        Get
            Return _controlVersion
        End Get
        Set(value As Byte)
            If Not _controlVersion = value Then
                _controlVersion = value
                OnPropertyChanged("ControlVersion")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ExpectedDepositFromPolling As Boolean
        Get
            Return _expectedDepositFromPolling
        End Get
        Set(value As Boolean)
            If Not _expectedDepositFromPolling = value Then
                _expectedDepositFromPolling = value
                OnPropertyChanged("ExpectedDepositFromPolling")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowExpectedDepositInInfoView As Boolean
        Get
            Return _showExpectedDepositInInfoView
        End Get
        Set(value As Boolean)
            If Not _showExpectedDepositInInfoView = value Then
                _showExpectedDepositInInfoView = value
                OnPropertyChanged("ShowExpectedDepositInInfoView")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDispatchedTab As Boolean
        Get
            Return _showDispatchedTab
        End Get
        Set(value As Boolean)
            If Not _showDispatchedTab = value Then
                _showDispatchedTab = value
                OnPropertyChanged("ShowDispatchedTab")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDispatchedLostOption As Boolean
        Get
            Return _showDispatchedLostOption
        End Get
        Set(value As Boolean)
            If Not _showDispatchedLostOption = value Then
                _showDispatchedLostOption = value
                OnPropertyChanged("ShowDispatchedLostOption")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowSelectAllCheckBoxes As Boolean
        Get
            Return _showSelectAllCheckBoxes
        End Get
        Set(value As Boolean)
            If Not _showSelectAllCheckBoxes = value Then
                _showSelectAllCheckBoxes = value
                OnPropertyChanged("ShowSelectAllCheckBoxes")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowCountedBag As Boolean
        Get
            Return _showCountedBag
        End Get
        Set(value As Boolean)
            If Not _showCountedBag = value Then
                _showCountedBag = value
                OnPropertyChanged("ShowCountedBag")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowCountBagValidation As Boolean
        Get
            Return _showCountBagValidation
        End Get
        Set(value As Boolean)
            If Not _showCountBagValidation = value Then
                _showCountBagValidation = value
                OnPropertyChanged("ShowCountBagValidation")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDispatchComments As Boolean
        Get
            Return _showDispatchComments
        End Get
        Set(value As Boolean)
            If Not _showDispatchComments = value Then
                _showDispatchComments = value
                OnPropertyChanged("ShowDispatchComments")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property DispatchedDepositRefMask As String
        Get
            Return _dispatchedDepositRefMask
        End Get
        Set(value As String)
            If (_dispatchedDepositRefMask Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _dispatchedDepositRefMask.Equals(value)) OrElse (value Is Nothing AndAlso _dispatchedDepositRefMask IsNot Nothing) Then
                _dispatchedDepositRefMask = value
                OnPropertyChanged("DispatchedDepositRefMask")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the Byte setting. The Boolean ShowDispatchedDepositRefNo is a separate property
    ''' further down, with its own event name and Items key.
    ''' </summary>
    Public Overridable Property ShowDispatchedDepositRef As Byte
        Get
            Return _showDispatchedDepositRef
        End Get
        Set(value As Byte)
            If Not _showDispatchedDepositRef = value Then
                _showDispatchedDepositRef = value
                OnPropertyChanged("ShowDispatchedDepositRef")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDispatchedDepositWitness As Boolean
        Get
            Return _showDispatchedDepositWitness
        End Get
        Set(value As Boolean)
            If Not _showDispatchedDepositWitness = value Then
                _showDispatchedDepositWitness = value
                OnPropertyChanged("ShowDispatchedDepositWitness")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDispatchedDepositedBy As Boolean
        Get
            Return _showDispatchedDepositedBy
        End Get
        Set(value As Boolean)
            If Not _showDispatchedDepositedBy = value Then
                _showDispatchedDepositedBy = value
                OnPropertyChanged("ShowDispatchedDepositedBy")
                _items = Nothing
            End If
        End Set
    End Property
    Public Overridable Property ShowMorningBanking As Byte
        Get
            Return _showMorningBanking
        End Get
        Set(value As Byte)
            If Not _showMorningBanking = value Then
                _showMorningBanking = value
                OnPropertyChanged("ShowMorningBanking")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ReportMorningChangeOverOnPrevDay As Boolean
        Get
            Return _reportMorningChangeOverOnPrevDay
        End Get
        Set(value As Boolean)
            If Not _reportMorningChangeOverOnPrevDay = value Then
                _reportMorningChangeOverOnPrevDay = value
                OnPropertyChanged("ReportMorningChangeOverOnPrevDay")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property VarianceCommentRequired As Boolean
        Get
            Return _varianceCommentRequired
        End Get
        Set(value As Boolean)
            If Not _varianceCommentRequired = value Then
                _varianceCommentRequired = value
                OnPropertyChanged("VarianceCommentRequired")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CalculateTotalsFromCashDeposit As Boolean
        Get
            Return _calculateTotalsFromCashDeposit
        End Get
        Set(value As Boolean)
            If Not _calculateTotalsFromCashDeposit = value Then
                _calculateTotalsFromCashDeposit = value
                OnPropertyChanged("CalculateTotalsFromCashDeposit")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDispatchManualTotalAmount As Boolean
        Get
            Return _showDispatchManualTotalAmount
        End Get
        Set(value As Boolean)
            If Not _showDispatchManualTotalAmount = value Then
                _showDispatchManualTotalAmount = value
                OnPropertyChanged("ShowDispatchManualTotalAmount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDispatchManualCashAmount As Boolean
        Get
            Return _showDispatchManualCashAmount
        End Get
        Set(value As Boolean)
            If Not _showDispatchManualCashAmount = value Then
                _showDispatchManualCashAmount = value
                OnPropertyChanged("ShowDispatchManualCashAmount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDispatchManualCheckAmount As Boolean
        Get
            Return _showDispatchManualCheckAmount
        End Get
        Set(value As Boolean)
            If Not _showDispatchManualCheckAmount = value Then
                _showDispatchManualCheckAmount = value
                OnPropertyChanged("ShowDispatchManualCheckAmount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDispatchDepositAmount As Boolean
        Get
            Return _showDispatchDepositAmount
        End Get
        Set(value As Boolean)
            If Not _showDispatchDepositAmount = value Then
                _showDispatchDepositAmount = value
                OnPropertyChanged("ShowDispatchDepositAmount")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' ShowDispatchBagNo, ShowDispatchedBagNo and EnterBagNoAtDispatch are three separate settings.
    ''' The first two default to True and the third to False, and no setter here links them.
    ''' </summary>
    Public Overridable Property ShowDispatchBagNo As Boolean
        Get
            Return _showDispatchBagNo
        End Get
        Set(value As Boolean)
            If Not _showDispatchBagNo = value Then
                _showDispatchBagNo = value
                OnPropertyChanged("ShowDispatchBagNo")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' EnterBagNoAtDispatch defaults to False on every path, unlike the bag number display flags on
    ''' either side of it.
    ''' </summary>
    Public Overridable Property EnterBagNoAtDispatch As Boolean
        Get
            Return _enterBagNoAtDispatch
        End Get
        Set(value As Boolean)
            If Not _enterBagNoAtDispatch = value Then
                _enterBagNoAtDispatch = value
                OnPropertyChanged("EnterBagNoAtDispatch")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDispatchedBagNo As Boolean
        Get
            Return _showDispatchedBagNo
        End Get
        Set(value As Boolean)
            If Not _showDispatchedBagNo = value Then
                _showDispatchedBagNo = value
                OnPropertyChanged("ShowDispatchedBagNo")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDispatchedDepositRefNo As Boolean
        Get
            Return _showDispatchedDepositRefNo
        End Get
        Set(value As Boolean)
            If Not _showDispatchedDepositRefNo = value Then
                _showDispatchedDepositRefNo = value
                OnPropertyChanged("ShowDispatchedDepositRefNo")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The event name uses Authorizer with a z, so a listener that filters on an Authoriser
    ''' spelling never sees it.
    ''' </summary>
    Public Overridable Property ShowDispatchedAuthorizerFullName As Boolean
        Get
            Return _showDispatchedAuthorizerFullName
        End Get
        Set(value As Boolean)
            If Not _showDispatchedAuthorizerFullName = value Then
                _showDispatchedAuthorizerFullName = value
                OnPropertyChanged("ShowDispatchedAuthorizerFullName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowDispatchedDepositDate As Boolean
        Get
            Return _showDispatchedDepositDate
        End Get
        Set(value As Boolean)
            If Not _showDispatchedDepositDate = value Then
                _showDispatchedDepositDate = value
                OnPropertyChanged("ShowDispatchedDepositDate")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property BankingTabOrder As String
        Get
            Return _bankingTabOrder
        End Get
        Set(value As String)
            ' Stored as an opaque string and compared ordinally, and this class never parses
            ' it.
            If (_bankingTabOrder Is Nothing AndAlso value IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not _bankingTabOrder.Equals(value)) OrElse (value Is Nothing AndAlso _bankingTabOrder IsNot Nothing) Then
                _bankingTabOrder = value
                OnPropertyChanged("BankingTabOrder")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' This setter tests HasValue before the values are compared, so switches between empty and
    ''' set are always reported.
    ''' </summary>
    Public Overridable Property DropAmountDefault As Decimal?
        Get
            Return _dropAmountDefault
        End Get
        Set(value As Decimal?)
            ' This is the only setter for a nullable value. Lifted <> on two Decimal? values
            ' gives Nothing when either side is Nothing, and If treats Nothing as False. That
            ' is why the HasValue test must come first: it is the only clause that catches a
            ' switch between empty and a value. Worked cases: Nothing to 5 fires through
            ' HasValue, 5 to Nothing fires through HasValue, 5 to 7 fires through <>, and 5 to
            ' 5 or Nothing to Nothing do not fire. Decimal equality is numeric, so 5.0 to 5.00
            ' does not fire and the stored value keeps the scale of 5.0.
            If (_dropAmountDefault.HasValue <> value.HasValue) OrElse _dropAmountDefault <> value Then
                ' The new Decimal? is stored whether it holds a value or Nothing. Items is
                ' cleared, and its next read boxes Nothing or the Decimal as described there.
                _dropAmountDefault = value
                OnPropertyChanged("DropAmountDefault")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' ShowWitnessName defaults to True on every path, while the separate ShowWitness flag defaults
    ''' to False.
    ''' </summary>
    Public Overridable Property ShowWitnessName As Boolean
        Get
            Return _showWitnessName
        End Get
        Set(value As Boolean)
            If Not _showWitnessName = value Then
                _showWitnessName = value
                OnPropertyChanged("ShowWitnessName")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowAutoBillAmount As Boolean
        Get
            Return _showAutoBillAmount
        End Get
        Set(value As Boolean)
            If Not _showAutoBillAmount = value Then
                _showAutoBillAmount = value
                OnPropertyChanged("ShowAutoBillAmount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowManualCashAmount As Boolean
        Get
            Return _showManualCashAmount
        End Get
        Set(value As Boolean)
            If Not _showManualCashAmount = value Then
                _showManualCashAmount = value
                OnPropertyChanged("ShowManualCashAmount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowManualCheckAmount As Boolean
        Get
            Return _showManualCheckAmount
        End Get
        Set(value As Boolean)
            If Not _showManualCheckAmount = value Then
                _showManualCheckAmount = value
                OnPropertyChanged("ShowManualCheckAmount")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 1 on every path, unlike the other Byte settings, which default to 0.
    ''' </summary>
    Public Overridable Property ShowDepositBagNo As Byte
        Get
            Return _showDepositBagNo
        End Get
        Set(value As Byte)
            If Not _showDepositBagNo = value Then
                _showDepositBagNo = value
                OnPropertyChanged("ShowDepositBagNo")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property AutoFillUserNameWhenConfirmDrop As Boolean
        Get
            Return _autoFillUserNameWhenConfirmDrop
        End Get
        Set(value As Boolean)
            If Not _autoFillUserNameWhenConfirmDrop = value Then
                _autoFillUserNameWhenConfirmDrop = value
                OnPropertyChanged("AutoFillUserNameWhenConfirmDrop")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowRebankDeposit As Boolean
        Get
            Return _showRebankDeposit
        End Get
        Set(value As Boolean)
            If Not _showRebankDeposit = value Then
                _showRebankDeposit = value
                OnPropertyChanged("ShowRebankDeposit")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowCashierDeposit As Boolean
        Get
            Return _showCashierDeposit
        End Get
        Set(value As Boolean)
            If Not _showCashierDeposit = value Then
                _showCashierDeposit = value
                OnPropertyChanged("ShowCashierDeposit")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CheckDropAmountEqualTopSafeAmount As Boolean
        Get
            Return _checkDropAmountEqualTopSafeAmount
        End Get
        Set(value As Boolean)
            If Not _checkDropAmountEqualTopSafeAmount = value Then
                _checkDropAmountEqualTopSafeAmount = value
                OnPropertyChanged("CheckDropAmountEqualTopSafeAmount")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowIncompleteDeposits As Boolean
        Get
            Return _showIncompleteDeposits
        End Get
        Set(value As Boolean)
            If Not _showIncompleteDeposits = value Then
                _showIncompleteDeposits = value
                OnPropertyChanged("ShowIncompleteDeposits")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The event name is spelled Authorise with an s, unlike ShowDispatchedAuthorizerFullName, so
    ''' listeners need each spelling exactly.
    ''' </summary>
    Public Overridable Property AuthoriseBankingWhenConfirmMorningDrop As Boolean
        Get
            Return _authoriseBankingWhenConfirmMorningDrop
        End Get
        Set(value As Boolean)
            If Not _authoriseBankingWhenConfirmMorningDrop = value Then
                _authoriseBankingWhenConfirmMorningDrop = value
                OnPropertyChanged("AuthoriseBankingWhenConfirmMorningDrop")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' ShowCouponOverShort is a Byte that defaults to 0 on every path. Reading it from Items needs
    ''' Byte, or a CType conversion.
    ''' </summary>
    Public Overridable Property ShowCouponOverShort As Byte
        Get
            Return _showCouponOverShort
        End Get
        Set(value As Byte)
            ' As the last setting, this setter follows the same change test, event and cache
            ' clearing as the others, so Items stays in step after it changes.
            If Not _showCouponOverShort = value Then
                _showCouponOverShort = value
                OnPropertyChanged("ShowCouponOverShort")
                _items = Nothing
            End If
        End Set
    End Property

#End Region
    ''' <summary>
    ''' The backing field for Empty is Shared, so one instance exists per application domain. Binary
    ''' serialization of a BankingSettings instance does not carry a Shared field, so a deserialized
    ''' object never brings its own Empty with it.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private Shared _empty As BankingSettings

    ''' <summary>
    ''' This is a lazily built shared instance carrying the sentinel values: MinValue for
    ''' numbers, String.Empty for text and the loader fallbacks for flags. It is an ordinary
    ''' mutable object, so a property set on Empty changes it for every later user of Empty and
    ''' raises PropertyChanged to its subscribers. Comparisons against Empty hold only while
    ''' nothing writes to it.
    ''' </summary>
    Public Shared ReadOnly Property Empty As BankingSettings
        Get
            ' The instance is built only on the first read of Empty, and every later read returns
            ' that same object.
            If _empty Is Nothing Then
                ' The instance starts from New(), so its numbers are 0 and its strings Nothing
                ' until the assignments below replace them.
                _empty = New BankingSettings()
                ' The values are assigned through the properties rather than the fields, so
                ' each one passes the change test. Values equal to the field default or
                ' initializer, such as AllowDropVariance = False or ShowRegisterColumn = True,
                ' raise nothing. Others, such as EntityID = Long.MinValue, raise
                ' PropertyChanged and clear _items while the instance is being filled.
                With _empty
                    ' The MinValue sentinels here are the same values the loaders fall back
                    ' to, so a loaded setting left at its fallback equals the Empty value. A
                    ' plain New() holds 0 instead.
                    .EntityID = Long.MinValue
                    ' SettingID moves from 0 to Integer.MinValue, so this assignment is a real
                    ' change that raises the event. Ten numeric sentinels and nine String.Empty
                    ' assignments are the only lines here that change a value.
                    .SettingID = Integer.MinValue
                    ' String.Empty matches the dictionary loader's fallback but not the reader
                    ' loader's, which is Nothing. A reader-built object with a missing
                    ' Description is therefore not equal to Empty.Description.
                    .Description = String.Empty
                    ' NumberOfDeposits moves from 0 to Integer.MinValue, matching what both
                    ' loaders give when the value is absent.
                    .NumberOfDeposits = Integer.MinValue
                    ' Each amount moves from 0D to Decimal.MinValue here. Comparing a loaded
                    ' amount with Empty.DropAmountMax therefore tells whether the loader used its
                    ' fallback.
                    .DropAmountMax = Decimal.MinValue
                    .DropAmountMin = Decimal.MinValue
                    .DropThresholdAmount = Decimal.MinValue
                    .AllowDropVariance = False
                    .ShowDepositDetail = False
                    .ShowDepositNo = False
                    .ShowReceiptNo = 0
                    .ShowTopSafe = False
                    .ShowBottomSafe = False
                    .ShowDropAmount = 0
                    .ShowDisclaimers = False
                    .SelectTransactionsOnLoad = False
                    .ShowEnvelopeNo = False
                    ' DefaultEnvelopeNo goes from Nothing to String.Empty, so the first clause of
                    ' the string test is True and the event fires.
                    .DefaultEnvelopeNo = String.Empty
                    .ShowPreparedBy = False
                    .ShowVerifiedBy = False
                    .ShowBankedBy = False
                    .ShowWitness = False
                    .ShowCards = 0
                    .ShowCatering = 0
                    .ShowVouchers = 0
                    .ShowCheques = 0
                    .ShowVouchercheques = 0
                    .ShowPaidIn = 0
                    .ShowPaidOut = 0
                    .ShowCashout = 0
                    .ShowGiftCertificatesSold = 0
                    .ShowGiftCertificatesRedeemed = 0
                    .ShowWithhold = 0
                    .ShowRebank = 0
                    ' The tolerances take the same Decimal.MinValue sentinel as the loaders, so a
                    ' loaded tolerance equal to Empty's was absent from its source.
                    .VarianceToleranceForReason = Decimal.MinValue
                    .VarianceToleranceForNotification = Decimal.MinValue
                    .VarianceToleranceForComment = Decimal.MinValue
                    .CheckForCashupsNotVerified = False
                    .CheckForRegistersNotClosed = False
                    .PrintOnAuthoriseFilePath = String.Empty
                    .ShowReport = False
                    .ShowSummary = False
                    .ShowKPIs = False
                    .AuthoriseOnSummaryOnly = False
                    .ShowBankingTransactions = False
                    .OneDropPerBanking = False
                    .UpdateSummaryOnBanking = False
                    .DepositSlipFilePath = String.Empty
                    .SyncOffline = False
                    .AllowBagNumberEdit = False
                    .ValidateEnvelopeNo = False
                    .ValidateDepositNo = False
                    .ShowExpectedAmount = False
                    .SubtractRebankFromCashOverShort = False
                    .UseCashCountControl = False
                    .BankingDenominationCutoff = String.Empty
                    .DepositNoMask = String.Empty
                    .EnvelopeNoMask = String.Empty
                    ' MaxBankingsPerDay moves from 0 to Short.MinValue, the value both loaders
                    ' give when it is absent.
                    .MaxBankingsPerDay = Short.MinValue
                    .ShowDropInfo = False
                    .EnforceSeparateAuthorisingUsers = False
                    .ShowCashupDeposit = 0
                    .ShowLoyaltyCard = 0
                    .ShowVoids = 0
                    .ShowPromoFree = 0
                    .ShowDiscountsCoupons = 0
                    .OnlyIncludeCurrentDayTransactions = False
                    ' True already matches the field initializer, so this assignment raises no
                    ' event.
                    .ShowRegisterColumn = True
                    .ShowTotalCustomers = False
                    .ShowNonSales = 0
                    .PaidInType = 0
                    .ControlVersion = 0
                    .ExpectedDepositFromPolling = False
                    .ShowExpectedDepositInInfoView = False
                    .ShowDispatchedTab = False
                    .ShowDispatchedLostOption = False
                    .ShowSelectAllCheckBoxes = False
                    .ShowCountedBag = False
                    .ShowCountBagValidation = False
                    .ShowDispatchComments = False
                    ' This mask goes from Nothing to String.Empty, like the other text settings in
                    ' Empty.
                    .DispatchedDepositRefMask = String.Empty
                    .ShowDispatchedDepositRef = 0
                    .ShowDispatchedDepositWitness = False
                    .ShowDispatchedDepositedBy = False
                    .ShowMorningBanking = 0
                    .ReportMorningChangeOverOnPrevDay = False
                    .VarianceCommentRequired = False
                    .CalculateTotalsFromCashDeposit = False
                    .ShowDispatchManualTotalAmount = False
                    .ShowDispatchManualCashAmount = False
                    .ShowDispatchManualCheckAmount = False
                    ' The True dispatch flags here already hold True from their initializers, so
                    ' these assignments leave them unchanged and raise nothing.
                    .ShowDispatchDepositAmount = True
                    .ShowDispatchBagNo = True
                    ' False matches the initializer of EnterBagNoAtDispatch, so no event is raised
                    ' here.
                    .EnterBagNoAtDispatch = False
                    .ShowDispatchedBagNo = True
                    .ShowDispatchedDepositRefNo = True
                    .ShowDispatchedAuthorizerFullName = False
                    .ShowDispatchedDepositDate = False
                    .BankingTabOrder = String.Empty
                    ' Assigning Nothing to a Decimal? that is already Nothing changes nothing:
                    ' both HasValue tests are False, and the lifted <> gives Nothing, which If
                    ' treats as False. No event is raised.
                    .DropAmountDefault = Nothing
                    ' ShowWitnessName already holds True from its initializer, so this assignment
                    ' raises nothing.
                    .ShowWitnessName = True
                    .ShowAutoBillAmount = False
                    .ShowManualCashAmount = False
                    .ShowManualCheckAmount = False
                    ' 1 already matches the field initializer, so no event is raised.
                    .ShowDepositBagNo = 1
                    .AutoFillUserNameWhenConfirmDrop = False
                    .ShowRebankDeposit = False
                    .ShowCashierDeposit = False
                    .CheckDropAmountEqualTopSafeAmount = False
                    .ShowIncompleteDeposits = False
                    ' True matches the initializer, so no change is raised here.
                    .AuthoriseBankingWhenConfirmMorningDrop = True

                    ' ShowCouponOverShort is already 0, so the last assignment raises nothing.
                    ' Items for Empty is then built on its first read from these final values.
                    .ShowCouponOverShort = 0
                End With
            End If
            ' Every caller gets the same object. Empty.Items is therefore one shared dictionary,
            ' and a change made to it through one caller is seen by all.
            Return _empty
        End Get
    End Property

    ''' <summary>
    ''' A new collection is built on every call and nothing is cached, so each call repeats
    ''' every reflection lookup. The order matches Items and the loaders, one entry per setting.
    ''' </summary>
    Public Shared Function PropertyInformation() As PropertyInfoCollection
        ' The collection is created fresh on each call, so a caller may modify the returned
        ' collection without affecting later calls.
        Dim properties As New PropertyInfoCollection()
        ' GetType(BankingSettings) is fixed when the code is compiled. Properties added in a
        ' subclass are never listed here, even when the method is reached through the subclass's
        ' name.
        With GetType(BankingSettings)
            ' GetProperty looks properties up by string, so the compiler does not check these
            ' names. GetProperty returns Nothing when a name matches no public property, so a
            ' renamed or misspelled property builds without error and passes Nothing to Add.
            properties.Add(.GetProperty("EntityID"))
            ' GetProperty with only a name searches public instance and static members with a
            ' case-sensitive match, so each string must equal the declared name exactly.
            properties.Add(.GetProperty("SettingID"))
            ' The name is given without brackets. The brackets around Description in the
            ' declaration only escape the identifier and are not part of the property name
            ' that reflection sees.
            properties.Add(.GetProperty("Description"))
            ' The order of these lookups follows the field list, so index n in this collection and
            ' the nth Add in Items refer to the same setting while both lists are kept in step.
            properties.Add(.GetProperty("NumberOfDeposits"))
            properties.Add(.GetProperty("DropAmountMax"))
            properties.Add(.GetProperty("DropAmountMin"))
            properties.Add(.GetProperty("DropThresholdAmount"))
            properties.Add(.GetProperty("AllowDropVariance"))
            properties.Add(.GetProperty("ShowDepositDetail"))
            properties.Add(.GetProperty("ShowDepositNo"))
            properties.Add(.GetProperty("ShowReceiptNo"))
            properties.Add(.GetProperty("ShowTopSafe"))
            properties.Add(.GetProperty("ShowBottomSafe"))
            properties.Add(.GetProperty("ShowDropAmount"))
            properties.Add(.GetProperty("ShowDisclaimers"))
            properties.Add(.GetProperty("SelectTransactionsOnLoad"))
            properties.Add(.GetProperty("ShowEnvelopeNo"))
            properties.Add(.GetProperty("DefaultEnvelopeNo"))
            properties.Add(.GetProperty("ShowPreparedBy"))
            properties.Add(.GetProperty("ShowVerifiedBy"))
            properties.Add(.GetProperty("ShowBankedBy"))
            properties.Add(.GetProperty("ShowWitness"))
            properties.Add(.GetProperty("ShowCards"))
            properties.Add(.GetProperty("ShowCatering"))
            properties.Add(.GetProperty("ShowVouchers"))
            properties.Add(.GetProperty("ShowCheques"))
            ' GetProperty matches case-sensitively, so this lookup works only with the lowercase
            ' c. "ShowVoucherCheques" would return Nothing.
            properties.Add(.GetProperty("ShowVouchercheques"))
            properties.Add(.GetProperty("ShowPaidIn"))
            properties.Add(.GetProperty("ShowPaidOut"))
            properties.Add(.GetProperty("ShowCashout"))
            properties.Add(.GetProperty("ShowGiftCertificatesSold"))
            properties.Add(.GetProperty("ShowGiftCertificatesRedeemed"))
            properties.Add(.GetProperty("ShowWithhold"))
            properties.Add(.GetProperty("ShowRebank"))
            properties.Add(.GetProperty("VarianceToleranceForReason"))
            properties.Add(.GetProperty("VarianceToleranceForNotification"))
            properties.Add(.GetProperty("VarianceToleranceForComment"))
            properties.Add(.GetProperty("CheckForCashupsNotVerified"))
            properties.Add(.GetProperty("CheckForRegistersNotClosed"))
            properties.Add(.GetProperty("PrintOnAuthoriseFilePath"))
            properties.Add(.GetProperty("ShowReport"))
            properties.Add(.GetProperty("ShowSummary"))
            properties.Add(.GetProperty("ShowKPIs"))
            properties.Add(.GetProperty("AuthoriseOnSummaryOnly"))
            properties.Add(.GetProperty("ShowBankingTransactions"))
            properties.Add(.GetProperty("OneDropPerBanking"))
            properties.Add(.GetProperty("UpdateSummaryOnBanking"))
            properties.Add(.GetProperty("DepositSlipFilePath"))
            properties.Add(.GetProperty("SyncOffline"))
            properties.Add(.GetProperty("AllowBagNumberEdit"))
            properties.Add(.GetProperty("ValidateEnvelopeNo"))
            properties.Add(.GetProperty("ValidateDepositNo"))
            properties.Add(.GetProperty("ShowExpectedAmount"))
            properties.Add(.GetProperty("SubtractRebankFromCashOverShort"))
            properties.Add(.GetProperty("UseCashCountControl"))
            properties.Add(.GetProperty("BankingDenominationCutoff"))
            properties.Add(.GetProperty("DepositNoMask"))
            properties.Add(.GetProperty("EnvelopeNoMask"))
            ' The PropertyInfo returned here reports PropertyType as Short, which matches the
            ' boxed value in Items.
            properties.Add(.GetProperty("MaxBankingsPerDay"))
            properties.Add(.GetProperty("ShowDropInfo"))
            properties.Add(.GetProperty("EnforceSeparateAuthorisingUsers"))
            properties.Add(.GetProperty("ShowCashupDeposit"))
            properties.Add(.GetProperty("ShowLoyaltyCard"))
            properties.Add(.GetProperty("ShowVoids"))
            properties.Add(.GetProperty("ShowPromoFree"))
            properties.Add(.GetProperty("ShowDiscountsCoupons"))
            properties.Add(.GetProperty("OnlyIncludeCurrentDayTransactions"))
            properties.Add(.GetProperty("ShowRegisterColumn"))
            properties.Add(.GetProperty("ShowTotalCustomers"))
            properties.Add(.GetProperty("ShowNonSales"))
            properties.Add(.GetProperty("PaidInType"))
            properties.Add(.GetProperty("ControlVersion"))
            properties.Add(.GetProperty("ExpectedDepositFromPolling"))
            properties.Add(.GetProperty("ShowExpectedDepositInInfoView"))
            properties.Add(.GetProperty("ShowDispatchedTab"))
            properties.Add(.GetProperty("ShowDispatchedLostOption"))
            properties.Add(.GetProperty("ShowSelectAllCheckBoxes"))
            properties.Add(.GetProperty("ShowCountedBag"))
            properties.Add(.GetProperty("ShowCountBagValidation"))
            properties.Add(.GetProperty("ShowDispatchComments"))
            properties.Add(.GetProperty("DispatchedDepositRefMask"))
            properties.Add(.GetProperty("ShowDispatchedDepositRef"))
            properties.Add(.GetProperty("ShowDispatchedDepositWitness"))
            properties.Add(.GetProperty("ShowDispatchedDepositedBy"))
            properties.Add(.GetProperty("ShowMorningBanking"))
            properties.Add(.GetProperty("ReportMorningChangeOverOnPrevDay"))
            properties.Add(.GetProperty("VarianceCommentRequired"))
            properties.Add(.GetProperty("CalculateTotalsFromCashDeposit"))
            properties.Add(.GetProperty("ShowDispatchManualTotalAmount"))
            properties.Add(.GetProperty("ShowDispatchManualCashAmount"))
            properties.Add(.GetProperty("ShowDispatchManualCheckAmount"))
            properties.Add(.GetProperty("ShowDispatchDepositAmount"))
            properties.Add(.GetProperty("ShowDispatchBagNo"))
            properties.Add(.GetProperty("EnterBagNoAtDispatch"))
            properties.Add(.GetProperty("ShowDispatchedBagNo"))
            properties.Add(.GetProperty("ShowDispatchedDepositRefNo"))
            ' Reflection finds this property only under the Authorizer spelling used in its
            ' declaration.
            properties.Add(.GetProperty("ShowDispatchedAuthorizerFullName"))
            properties.Add(.GetProperty("ShowDispatchedDepositDate"))
            properties.Add(.GetProperty("BankingTabOrder"))
            ' The PropertyType of this entry is Nullable(Of Decimal), the only nullable type in
            ' the list. Code that builds columns from these types must handle it separately.
            properties.Add(.GetProperty("DropAmountDefault"))
            properties.Add(.GetProperty("ShowWitnessName"))
            properties.Add(.GetProperty("ShowAutoBillAmount"))
            properties.Add(.GetProperty("ShowManualCashAmount"))
            properties.Add(.GetProperty("ShowManualCheckAmount"))
            properties.Add(.GetProperty("ShowDepositBagNo"))
            properties.Add(.GetProperty("AutoFillUserNameWhenConfirmDrop"))
            properties.Add(.GetProperty("ShowRebankDeposit"))
            properties.Add(.GetProperty("ShowCashierDeposit"))
            properties.Add(.GetProperty("CheckDropAmountEqualTopSafeAmount"))
            properties.Add(.GetProperty("ShowIncompleteDeposits"))
            properties.Add(.GetProperty("AuthoriseBankingWhenConfirmMorningDrop"))

            ' This is the last lookup. A setting added after ShowCouponOverShort needs its own
            ' line here, or it is left out of the collection.
            properties.Add(.GetProperty("ShowCouponOverShort"))
        End With
        ' The count equals the number of Items entries only while the two lists are kept
        ' identical.
        Return properties
    End Function

    ''' <summary>
    ''' This returns the same list as PropertyInformation because the reader columns are named
    ''' exactly like the properties. A setting whose column name differed from its property name
    ''' could not be matched through this list.
    ''' </summary>
    Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection
        ' Each call builds a new collection through PropertyInformation, repeating every
        ' reflection lookup.
        Return PropertyInformation()
    End Function
End Class
