Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports RENVATEC.Utilities
Imports RENVATEC.Base
Imports Brinofen.Common.Data
Imports System.Data.SqlClient
Imports System.Reflection

''' <summary>
''' Holds the settings for the till cash-up screen, one field per setting. A new setting has to be
''' added in eight places, all with the same name string: the field, the property, the full
''' constructor, the reader constructor, the dictionary constructor, Items, Empty and
''' PropertyInformation. Every setter raises OnPropertyChanged and drops the Items cache only when
''' the value actually changes.
''' </summary>
<Serializable()> Public Class CashUpSettings
    Inherits Brinofen.Common.Domain.EntityBase

#Region "Cashup Card Type"
    ''' <summary>
    ''' The various card types used in the CashUpSettings.ShowCardIndividual setting
    ''' </summary>
    Public Enum CardType
        ''' <summary>
        ''' These values are bit positions. ShowCardType and CalculateShowCardIndividualSetting turn
        ''' them into the masks that ShowCardIndividual stores, so renumbering or reordering the
        ''' members changes which card an already stored mask turns on.
        ''' </summary>
        Visa = 0
        ''' <summary>
        ''' Master is bit 1, so its mask weight is 2 ^ 1 = 2, which is the amount
        ''' CalculateShowCardIndividualSetting adds for showMaster. A stored ShowCardIndividual of 3
        ''' turns on Visa and Master and nothing else. ShowCardType confirms this: 3 And 1 = 1 for
        ''' Visa, 3 And 2 = 2 for Master, and 3 And 4 = 0 for Amex.
        ''' </summary>
        Master = 1
        ''' <summary>
        ''' Amex is bit 2, with weight 4. A mask of 4 shows Amex alone. A mask of 6 shows Master and
        ''' Amex, because 6 And 4 = 4 and 6 And 2 = 2, while 6 And 1 = 0 leaves Visa off.
        ''' </summary>
        Amex = 2
        ''' <summary>
        ''' Diners is bit 3, with weight 8. A large mask does not by itself turn Diners on. For
        ''' example, 16 And 8 = 0, so a mask of 16 leaves Diners off and shows only Other.
        ''' </summary>
        Diners = 3
        ''' <summary>
        ''' Other is bit 4, with weight 16. The mask treats it as one more bit with no special
        ''' meaning. A mask of 16 turns it on alone, and 48 (16 + 32) turns on Other and Debit.
        ''' </summary>
        Other = 4
        ''' <summary>
        ''' Debit is the highest member, bit 5, with weight 32. So 63 (1 + 2 + 4 + 8 + 16 + 32) is
        ''' the largest mask that names only known cards. A new member must also get its weight
        ''' added in CalculateShowCardIndividualSetting. For example, a member with value 6 would
        ''' need a term worth 64 there, or it could never be turned on through that function.
        ''' </summary>
        Debit = 5
    End Enum

    ''' <summary>
    ''' Returns if a specific card type is enabled in the ShowCardIndividual setting.
    ''' </summary>
    ''' <param name="cardType">Type of Card to check</param>
    ''' <returns>Boolean to indicate if the requested card is enabled</returns>
    Public Function ShowCardType(ByVal cardType As CardType) As Boolean
        ' Each CardType value is a bit position, so 2 ^ cardType picks that card's mask bit. The
        ' power is computed as a Double, and CInt turns it back into an exact Integer. With
        ' ShowCardIndividual = 37 (Visa, Amex, Debit), Amex gives 37 And 4 = 4, so True, while
        ' Diners gives 37 And 8 = 0, so False. A cardType of 31 or more makes CInt(2 ^ cardType)
        ' exceed Integer and throw OverflowException.
        Return (ShowCardIndividual And CInt(2 ^ cardType)) <> 0
    End Function

    ''' <summary>
    ''' Returns the correct binary setting for the ShowCardIndividual setting
    ''' </summary>
    ''' <param name="showVisa">Boolean value to indicate if visa will be displayed in the cards tab</param>
    ''' <param name="showMaster">Boolean value to indicate if master will be displayed in the cards tab</param>
    ''' <param name="showAmex">Boolean value to indicate if amex will be displayed in the cards tab</param>
    ''' <param name="showDiners">Boolean value to indicate if diners will be displayed in the cards tab</param>
    ''' <param name="showOther">Boolean value to indicate if other will be displayed in the cards tab</param>
    ''' <param name="showDebit">Boolean value to indicate if debit/eft will be displayed in the cards tab</param>
    ''' <returns>The correct binary setting for the desired individual cards to be displayed</returns>
    Public Function CalculateShowCardIndividualSetting(ByVal showVisa As Boolean, _
                                                       ByVal showMaster As Boolean, _
                                                       ByVal showAmex As Boolean, _
                                                       ByVal showDiners As Boolean, _
                                                       ByVal showOther As Boolean, _
                                                       ByVal showDebit As Boolean) As Integer
        ' Each weight here must stay equal to 2 ^ the matching CardType value, or ShowCardType
        ' will read back a different card from the one chosen. For example, Visa, Amex and Debit
        ' give 1 + 4 + 32 = 37, all six give 63, and none gives 0. The function uses no instance
        ' state, so every instance, Empty included, returns the same number. It does not assign
        ' ShowCardIndividual; the caller stores the result.
        Return (If(showVisa, 1, 0)) + _
                    (If(showMaster, 2, 0)) + _
                    (If(showAmex, 4, 0)) + _
                    (If(showDiners, 8, 0)) + _
                    (If(showOther, 16, 0)) + _
                    (If(showDebit, 32, 0))
    End Function

#End Region

#Region " Private Fields "
''' <summary>
''' DebuggerBrowsable Never hides the backing fields from debugger windows so that only the
''' properties show. It has no effect at run time.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _entityID As Int64
''' <summary>
''' This is a separate id from _entityID and has a narrower type, Int32 against Int64. Nothing in
''' this class copies one into the other or checks that they agree. Both are 0 after the
''' parameterless constructor. Both become their type's MinValue when loaded without a value, and on
''' Empty.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _cashupSettingsID As Int32
''' <summary>
''' This can be Nothing or String.Empty depending on how the object was built. It is Nothing from
''' the parameterless constructor or from a reader with no value, and String.Empty from a dictionary
''' with no value or on Empty. Code that checks for "no description" has to allow for both, for
''' example with String.IsNullOrEmpty.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _description As String
''' <summary>
''' This flag is independent of _useBlindCountForStartingFloat further down. Setting one leaves the
''' other as it was, and no member of this class relates the two.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _useBlindCount As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _useStartingFloatCount As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowStartingFloatSelection As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showStartingFloatVariance As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _useFixedFloat As Boolean
''' <summary>
''' This is held as a Byte, so 0 to 255, and this class never interprets it. The setter, the loaders
''' and Items pass the number through unchanged, and the loaders and Empty use 0 when no value is
''' present.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _cashCountDisplay As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowRelease As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowSave As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowManagerOverride As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _recountAllowance As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _registerCountVisible As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _floatCountVisible As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowFloatTopUp As Boolean
''' <summary>
''' Decimal keeps amounts to their exact decimal digits. Until a value is supplied, it is 0 after
''' the parameterless constructor but Decimal.MinValue after a load with no value, or on Empty. Code
''' comparing it against a real float amount must tell those two starting points apart.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _floatMinimum As Decimal
''' <summary>
''' The cutoff is kept as a String, not a number. This class stores and compares it as text and
''' never parses it, so the setter treats "5" and "5.00" as different values and raises a change
''' between them.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _floatDenominationCutoff As String
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _floatAutoCalculate As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _registerCountIncludesSubTotal As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _registerCountIncludesFloat As Boolean
''' <summary>
''' Like _cashCountDisplay, this is a Byte that this class only stores, compares and copies into
''' Items. Its numbers carry no meaning inside this class.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _countDisplayOrder As Byte
''' <summary>
''' This Decimal tolerance falls back to Decimal.MinValue in the loaders and in Empty. With that
''' fallback, any real amount compares as greater than it: for example, 0.01 &gt; Decimal.MinValue
''' is True, and so is 0 &gt; Decimal.MinValue.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _varianceToleranceForReason As Decimal
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _varianceToleranceForNotification As Decimal
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showTeamMember As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDisclaimers As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showKPIs As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showVerificationAuthorisation As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCountByMachine As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCashCounted As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showClosingFloat As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showFloat As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showSkims As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCards As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCatering As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showVouchers As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCheques As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showVoucherCheques As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showPaidIn As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showPaidOut As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCashOut As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showGiftCertificatesSold As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showGiftCertificatesRedeemed As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showTotalTendered As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showSales As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCashOverShort As Byte
''' <summary>
''' This is a Boolean, while _showCashOverShort just above is a Byte. The detail flag and the
''' display value are stored separately, and neither setter touches the other field.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCashOverShortDetail As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showBankingEnvelope As Byte
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showVarianceExplanation As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowSalesRefresh As Boolean
''' <summary>
''' The file path is kept as plain text. This class does not check that the path exists or is well
''' formed. It stores the value exactly as given, including Nothing or String.Empty.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _printOnVarianceFilePath As String
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showFinalMessage As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showFinalMessageOnDepositThreshold As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _useBlindCountForStartingFloat As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showReport As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowDepositListRefresh As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowManualTeamMember As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _syncOffline As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _enforceContinueVarianceCheck As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _printCashierReportOnAuthorise As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _singleAuthorisationButton As Boolean
''' <summary>
''' This pair of starting-float tolerances is separate from _varianceToleranceForReason and
''' _varianceToleranceForNotification. Each of the four is stored, loaded and defaulted on its own,
''' with Decimal.MinValue as the fallback. No member here makes one follow another.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _startingFloatVarianceToleranceForReason As Decimal
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _startingFloatVarianceToleranceForNotification As Decimal
''' <summary>
''' It is declared well after _floatMinimum, so in the full constructor, Items and
''' PropertyInformation it sits near the end of the list, not next to FloatMinimum. A positional
''' caller of the full constructor must pass it in that late slot.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _floatMaximum As Decimal
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCountByMachineForRegisterCount As Boolean
''' <summary>
''' This is handled like _printOnVarianceFilePath: plain text with no path check. It is Nothing or
''' String.Empty depending on which constructor or Empty built the object.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _printOnAuthoriseFilePath As String
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowStartingFloatVariance As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowSameWitness As Boolean
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _clearCountIfVariance As Boolean
''' <summary>
''' From here on the fields carry explicit initialisers, chosen to equal the loader fallbacks and
''' Empty. ShowChequeDetailButton is the only one that is not its type's default.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showTeamMemberAuthorisation As Boolean = False
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showDeposit As Byte = 0
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowPosIDAsRegisterNumber As Boolean = False
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showLoyaltyCard As Byte = 0
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showNonSales As Byte = 0
''' <summary>
''' Bit mask of CardType flags, with bit n for the CardType whose value is n. Only bits 0 to 5 have
''' a card. CalculateShowCardIndividualSetting builds it and ShowCardType reads it.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCardIndividual As Integer = 0
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showChequeDetailButton As Boolean = True
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showManagerComment As Boolean = False
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _allowZeroCount As Boolean = False
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _useStoreClose As Boolean = False
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _fixedStartingFloatRecon As Boolean = False
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showStartingFloatVarianceReason As Boolean = False
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _createSkimsFromCashup As Boolean = False
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _createChequesFromCashup As Boolean = False
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _useStartingFloatFromPOS As Boolean = False
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCashierClose As Boolean = False
''' <summary>
''' This Byte starts at 0 and is treated as an ordinary setting. The loaders read every column the
''' same way whatever it holds, and no other member of this class reads it.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _controlVersion As Byte = 0
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCashierForCloseWithoutSales As Boolean = False
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showVouchersSales As Byte = 0
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showVouchersOver As Byte = 0
''' <summary>
''' This is typed Byte, although _registerCountIncludesSubTotal and _registerCountIncludesFloat are
''' Boolean. Code that treats it as a flag has to compare it with a number, such as 0, rather than
''' with True or False.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _registerCountIncludeSkims As Byte = 0
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCheckCount As Byte = 0
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCouponCount As Byte = 0
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showCouponOverShort As Boolean = False
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showTotalBanking As Boolean = False
''' <summary>
''' An Integer rather than a Byte, so unlike most numeric settings here it can hold values above 255
''' and below 0.
''' </summary>
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _varianceToleranceForReasonMinimumCharacters As Integer = 0
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _checkIfCashupInBanking As Boolean = False
<DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _showContinue As Boolean = False
''' <summary>
''' This is the cache behind Items. It is built on the first read and set back to Nothing by every
''' setter that changes a value. Constructors assign fields directly and leave it Nothing, so the
''' first Items read reflects the loaded values. The field is not marked NonSerialized, so under
''' binary serialisation a cache that has already been built travels with the object.
''' </summary>
Private _items As Dictionary(Of String, Object)
#End Region

#Region " Public Properties "
   
    ''' <summary>
    ''' These properties are Overridable. An override replaces the whole setter, including the
    ''' change check, the event and the cache reset.
    ''' </summary>
    Public Overridable Property EntityID() as Int64
        Get
            ' The getter returns the field as stored, with no lazy load. That is 0 after the
            ' parameterless constructor, Int64.MinValue after a load with no value, or whatever
            ' the full constructor or a setter last gave it.
            Return _entityID
        End Get
        Set
            ' In VB, = binds tighter than Not, so this reads as Not (_entityID = Value) and stays
            ' a Boolean test even for the Integer and Int64 properties. The same holds for every
            ' setter below. Setting the value already stored raises no event and keeps the cached
            ' Items.
            If Not _entityID = Value Then
                ' The field is written before the event is raised, so a PropertyChanged handler
                ' that reads EntityID already sees the new value.
                _entityID = Value
                ' OnPropertyChanged runs before _items is cleared. If handling the change leads to
                ' a read of Items, that read still gets the dictionary holding the old value.
                ' Every setter in this class uses this same order.
                OnPropertyChanged("EntityID")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' This follows the same change-check pattern as EntityID, on an Int32. Assigning
    ''' Int32.MinValue (-2147483648) to a fresh instance counts as a change from 0 and raises the
    ''' event, which is what happens when Empty is built.
    ''' </summary>
    Public Overridable Property CashupSettingsID() as Int32
        Get
            Return _cashupSettingsID
        End Get
        Set
            If Not _cashupSettingsID = Value Then
                _cashupSettingsID = Value
                OnPropertyChanged("CashupSettingsID")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property Description() as String
        Get
            ' The result can be Nothing. A caller that goes straight on to a String member, such
            ' as Length or Trim, must first rule out Nothing.
            Return _description
        End Get
        Set
            ' The OrElse chain is ordered so that Equals is only reached when _description is not
            ' Nothing. If _description is Nothing and Value is not, the first test is already True
            ' and short-circuits the rest. Nothing and String.Empty count as different values.
            ' String.Equals is ordinal and case-sensitive, so changing "Till" to "till" raises a
            ' change.
            If (_description Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _description.Equals(Value)) OrElse (Value Is Nothing AndAlso _description IsNot Nothing) Then
                ' The new reference is stored as it is. Strings are immutable, so if the caller
                ' later assigns a different string to its own variable, the stored Description
                ' does not change.
                _description = Value
                OnPropertyChanged("Description")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property UseBlindCount() as Boolean
        Get
            Return _useBlindCount
        End Get
        Set
            ' With _useBlindCount already False, assigning False does nothing: no event is raised
            ' and the Items cache is kept. Only a switch from False to True or from True to False
            ' reaches the body.
            If Not _useBlindCount = Value Then
                _useBlindCount = Value
                OnPropertyChanged("UseBlindCount")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property UseStartingFloatCount() as Boolean
        Get
            Return _useStartingFloatCount
        End Get
        Set
            If Not _useStartingFloatCount = Value Then
                _useStartingFloatCount = Value
                OnPropertyChanged("UseStartingFloatCount")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property AllowStartingFloatSelection() as Boolean
        Get
            Return _allowStartingFloatSelection
        End Get
        Set
            If Not _allowStartingFloatSelection = Value Then
                _allowStartingFloatSelection = Value
                OnPropertyChanged("AllowStartingFloatSelection")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowStartingFloatVariance() as Boolean
        Get
            Return _showStartingFloatVariance
        End Get
        Set
            If Not _showStartingFloatVariance = Value Then
                _showStartingFloatVariance = Value
                OnPropertyChanged("ShowStartingFloatVariance")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property UseFixedFloat() as Boolean
        Get
            Return _useFixedFloat
        End Get
        Set
            If Not _useFixedFloat = Value Then
                _useFixedFloat = Value
                OnPropertyChanged("UseFixedFloat")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' The Byte is stored and returned unchanged. This class maps no number to any kind of display,
    ''' so any value from 0 to 255 is accepted and round-trips through Items and the loaders.
    ''' </summary>
    Public Overridable Property CashCountDisplay() as Byte
        Get
            Return _cashCountDisplay
        End Get
        Set
            If Not _cashCountDisplay = Value Then
                _cashCountDisplay = Value
                OnPropertyChanged("CashCountDisplay")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property AllowRelease() as Boolean
        Get
            Return _allowRelease
        End Get
        Set
            If Not _allowRelease = Value Then
                _allowRelease = Value
                OnPropertyChanged("AllowRelease")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property AllowSave() as Boolean
        Get
            Return _allowSave
        End Get
        Set
            If Not _allowSave = Value Then
                _allowSave = Value
                OnPropertyChanged("AllowSave")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property AllowManagerOverride() as Boolean
        Get
            Return _allowManagerOverride
        End Get
        Set
            If Not _allowManagerOverride = Value Then
                _allowManagerOverride = Value
                OnPropertyChanged("AllowManagerOverride")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Byte limits this to 0 to 255. A caller converting a larger number with CByte gets an
    ''' OverflowException before the setter runs.
    ''' </summary>
    Public Overridable Property RecountAllowance() as Byte
        Get
            Return _recountAllowance
        End Get
        Set
            If Not _recountAllowance = Value Then
                _recountAllowance = Value
                OnPropertyChanged("RecountAllowance")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property RegisterCountVisible() as Boolean
        Get
            Return _registerCountVisible
        End Get
        Set
            If Not _registerCountVisible = Value Then
                _registerCountVisible = Value
                OnPropertyChanged("RegisterCountVisible")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property FloatCountVisible() as Boolean
        Get
            Return _floatCountVisible
        End Get
        Set
            If Not _floatCountVisible = Value Then
                _floatCountVisible = Value
                OnPropertyChanged("FloatCountVisible")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property AllowFloatTopUp() as Boolean
        Get
            Return _allowFloatTopUp
        End Get
        Set
            If Not _allowFloatTopUp = Value Then
                _allowFloatTopUp = Value
                OnPropertyChanged("AllowFloatTopUp")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property FloatMinimum() as Decimal
        Get
            Return _floatMinimum
        End Get
        Set
            ' Decimal equality ignores scale, so setting 5.00 when 5.0 is stored counts as no
            ' change. No event is raised, and the stored value keeps its old scale.
            If Not _floatMinimum = Value Then
                ' The stored value takes the new value's scale. Setting 5.5 over 5.0 stores 5.5
                ' exactly, and Items boxes 5.5 on its next rebuild.
                _floatMinimum = Value
                OnPropertyChanged("FloatMinimum")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property FloatDenominationCutoff() as String
        Get
            Return _floatDenominationCutoff
        End Get
        Set
            ' Same null-aware comparison as Description: Nothing and String.Empty differ, and the
            ' comparison is case-sensitive.
            If (_floatDenominationCutoff Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _floatDenominationCutoff.Equals(Value)) OrElse (Value Is Nothing AndAlso _floatDenominationCutoff IsNot Nothing) Then
                ' Because of the null-aware test above, this line is reached for Nothing to "10",
                ' for "10" to Nothing, and for "10" to "20". It is not reached for "10" to "10",
                ' even when the two strings are separate instances.
                _floatDenominationCutoff = Value
                OnPropertyChanged("FloatDenominationCutoff")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property FloatAutoCalculate() as Boolean
        Get
            Return _floatAutoCalculate
        End Get
        Set
            If Not _floatAutoCalculate = Value Then
                _floatAutoCalculate = Value
                OnPropertyChanged("FloatAutoCalculate")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property RegisterCountIncludesSubTotal() as Boolean
        Get
            Return _registerCountIncludesSubTotal
        End Get
        Set
            If Not _registerCountIncludesSubTotal = Value Then
                _registerCountIncludesSubTotal = Value
                OnPropertyChanged("RegisterCountIncludesSubTotal")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property RegisterCountIncludesFloat() as Boolean
        Get
            Return _registerCountIncludesFloat
        End Get
        Set
            If Not _registerCountIncludesFloat = Value Then
                _registerCountIncludesFloat = Value
                OnPropertyChanged("RegisterCountIncludesFloat")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' This is a Byte that this class only stores. Values run from 0 to 255, and 0 is the fallback
    ''' in the loaders and Empty.
    ''' </summary>
    Public Overridable Property CountDisplayOrder() as Byte
        Get
            Return _countDisplayOrder
        End Get
        Set
            If Not _countDisplayOrder = Value Then
                _countDisplayOrder = Value
                OnPropertyChanged("CountDisplayOrder")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' The loaders and Empty set Decimal.MinValue here when no value is supplied. No range check is
    ''' made in this class.
    ''' </summary>
    Public Overridable Property VarianceToleranceForReason() as Decimal
        Get
            Return _varianceToleranceForReason
        End Get
        Set
            ' Decimal.MinValue equals itself, so assigning the fallback again to an object that
            ' already holds it raises no event and keeps the cached Items.
            If Not _varianceToleranceForReason = Value Then
                _varianceToleranceForReason = Value
                OnPropertyChanged("VarianceToleranceForReason")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' This tolerance and VarianceToleranceForReason are independent. The class does not require
    ''' either one to be the larger, and both fall back to Decimal.MinValue.
    ''' </summary>
    Public Overridable Property VarianceToleranceForNotification() as Decimal
        Get
            Return _varianceToleranceForNotification
        End Get
        Set
            If Not _varianceToleranceForNotification = Value Then
                _varianceToleranceForNotification = Value
                OnPropertyChanged("VarianceToleranceForNotification")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' ShowTeamMember and ShowTeamMemberAuthorisation further down are separate flags. Each has its
    ''' own field, its own event name and its own Items key.
    ''' </summary>
    Public Overridable Property ShowTeamMember() as Boolean
        Get
            Return _showTeamMember
        End Get
        Set
            If Not _showTeamMember = Value Then
                _showTeamMember = Value
                OnPropertyChanged("ShowTeamMember")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowDisclaimers() as Boolean
        Get
            Return _showDisclaimers
        End Get
        Set
            If Not _showDisclaimers = Value Then
                _showDisclaimers = Value
                OnPropertyChanged("ShowDisclaimers")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowKPIs() as Boolean
        Get
            Return _showKPIs
        End Get
        Set
            If Not _showKPIs = Value Then
                _showKPIs = Value
                OnPropertyChanged("ShowKPIs")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowVerificationAuthorisation() as Boolean
        Get
            Return _showVerificationAuthorisation
        End Get
        Set
            If Not _showVerificationAuthorisation = Value Then
                _showVerificationAuthorisation = Value
                OnPropertyChanged("ShowVerificationAuthorisation")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' This and the other Show settings typed Byte are not plain on/off flags. This class only
    ''' stores and compares them and interprets none of their values.
    ''' </summary>
    Public Overridable Property ShowCountByMachine() as Byte
        Get
            Return _showCountByMachine
        End Get
        Set
            ' As with every Byte setter here, the comparison is between two Bytes. Setting 3 over
            ' 3 is no change, and setting 4 over 3 raises exactly one ShowCountByMachine event.
            If Not _showCountByMachine = Value Then
                _showCountByMachine = Value
                OnPropertyChanged("ShowCountByMachine")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowCashCounted() as Byte
        Get
            Return _showCashCounted
        End Get
        Set
            If Not _showCashCounted = Value Then
                _showCashCounted = Value
                OnPropertyChanged("ShowCashCounted")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowClosingFloat() as Byte
        Get
            Return _showClosingFloat
        End Get
        Set
            If Not _showClosingFloat = Value Then
                _showClosingFloat = Value
                OnPropertyChanged("ShowClosingFloat")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowFloat() as Byte
        Get
            Return _showFloat
        End Get
        Set
            If Not _showFloat = Value Then
                _showFloat = Value
                OnPropertyChanged("ShowFloat")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowSkims() as Byte
        Get
            Return _showSkims
        End Get
        Set
            If Not _showSkims = Value Then
                _showSkims = Value
                OnPropertyChanged("ShowSkims")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' ShowCards is a Byte stored separately from ShowCardIndividual. Changing one raises only its
    ''' own event and leaves the other as it was, so this class does not keep the display value and
    ''' the per-card mask consistent with each other.
    ''' </summary>
    Public Overridable Property ShowCards() as Byte
        Get
            Return _showCards
        End Get
        Set
            If Not _showCards = Value Then
                _showCards = Value
                OnPropertyChanged("ShowCards")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowCatering() as Byte
        Get
            Return _showCatering
        End Get
        Set
            If Not _showCatering = Value Then
                _showCatering = Value
                OnPropertyChanged("ShowCatering")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' ShowVouchers, ShowVoucherCheques, ShowVouchersSales and ShowVouchersOver are four separate
    ''' Byte settings. Setting one of them never changes the others.
    ''' </summary>
    Public Overridable Property ShowVouchers() as Byte
        Get
            Return _showVouchers
        End Get
        Set
            If Not _showVouchers = Value Then
                _showVouchers = Value
                OnPropertyChanged("ShowVouchers")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowCheques() as Byte
        Get
            Return _showCheques
        End Get
        Set
            If Not _showCheques = Value Then
                _showCheques = Value
                OnPropertyChanged("ShowCheques")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowVoucherCheques() as Byte
        Get
            Return _showVoucherCheques
        End Get
        Set
            If Not _showVoucherCheques = Value Then
                _showVoucherCheques = Value
                OnPropertyChanged("ShowVoucherCheques")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowPaidIn() as Byte
        Get
            Return _showPaidIn
        End Get
        Set
            If Not _showPaidIn = Value Then
                _showPaidIn = Value
                OnPropertyChanged("ShowPaidIn")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowPaidOut() as Byte
        Get
            Return _showPaidOut
        End Get
        Set
            If Not _showPaidOut = Value Then
                _showPaidOut = Value
                OnPropertyChanged("ShowPaidOut")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowCashOut() as Byte
        Get
            Return _showCashOut
        End Get
        Set
            If Not _showCashOut = Value Then
                _showCashOut = Value
                OnPropertyChanged("ShowCashOut")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowGiftCertificatesSold() as Byte
        Get
            Return _showGiftCertificatesSold
        End Get
        Set
            If Not _showGiftCertificatesSold = Value Then
                _showGiftCertificatesSold = Value
                OnPropertyChanged("ShowGiftCertificatesSold")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowGiftCertificatesRedeemed() as Byte
        Get
            Return _showGiftCertificatesRedeemed
        End Get
        Set
            If Not _showGiftCertificatesRedeemed = Value Then
                _showGiftCertificatesRedeemed = Value
                OnPropertyChanged("ShowGiftCertificatesRedeemed")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowTotalTendered() as Byte
        Get
            Return _showTotalTendered
        End Get
        Set
            If Not _showTotalTendered = Value Then
                _showTotalTendered = Value
                OnPropertyChanged("ShowTotalTendered")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowSales() as Byte
        Get
            Return _showSales
        End Get
        Set
            If Not _showSales = Value Then
                _showSales = Value
                OnPropertyChanged("ShowSales")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' This is the Byte display value. ShowCashOverShortDetail below is a Boolean with its own
    ''' field and event.
    ''' </summary>
    Public Overridable Property ShowCashOverShort() as Byte
        Get
            Return _showCashOverShort
        End Get
        Set
            If Not _showCashOverShort = Value Then
                _showCashOverShort = Value
                OnPropertyChanged("ShowCashOverShort")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowCashOverShortDetail() as Boolean
        Get
            Return _showCashOverShortDetail
        End Get
        Set
            If Not _showCashOverShortDetail = Value Then
                _showCashOverShortDetail = Value
                OnPropertyChanged("ShowCashOverShortDetail")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowBankingEnvelope() as Byte
        Get
            Return _showBankingEnvelope
        End Get
        Set
            If Not _showBankingEnvelope = Value Then
                _showBankingEnvelope = Value
                OnPropertyChanged("ShowBankingEnvelope")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowVarianceExplanation() as Boolean
        Get
            Return _showVarianceExplanation
        End Get
        Set
            If Not _showVarianceExplanation = Value Then
                _showVarianceExplanation = Value
                OnPropertyChanged("ShowVarianceExplanation")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property AllowSalesRefresh() as Boolean
        Get
            Return _allowSalesRefresh
        End Get
        Set
            If Not _allowSalesRefresh = Value Then
                _allowSalesRefresh = Value
                OnPropertyChanged("AllowSalesRefresh")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property PrintOnVarianceFilePath() as String
        Get
            ' The getter can return Nothing or String.Empty depending on how the object was built.
            ' Callers that pass it on as a path must handle both.
            Return _printOnVarianceFilePath
        End Get
        Set
            ' Same null-aware comparison as Description. Replacing Nothing with String.Empty
            ' counts as a change and clears Items.
            If (_printOnVarianceFilePath Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _printOnVarianceFilePath.Equals(Value)) OrElse (Value Is Nothing AndAlso _printOnVarianceFilePath IsNot Nothing) Then
                _printOnVarianceFilePath = Value
                OnPropertyChanged("PrintOnVarianceFilePath")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowFinalMessage() as Boolean
        Get
            Return _showFinalMessage
        End Get
        Set
            If Not _showFinalMessage = Value Then
                _showFinalMessage = Value
                OnPropertyChanged("ShowFinalMessage")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowFinalMessageOnDepositThreshold() as Boolean
        Get
            Return _showFinalMessageOnDepositThreshold
        End Get
        Set
            If Not _showFinalMessageOnDepositThreshold = Value Then
                _showFinalMessageOnDepositThreshold = Value
                OnPropertyChanged("ShowFinalMessageOnDepositThreshold")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property UseBlindCountForStartingFloat() as Boolean
        Get
            Return _useBlindCountForStartingFloat
        End Get
        Set
            If Not _useBlindCountForStartingFloat = Value Then
                _useBlindCountForStartingFloat = Value
                OnPropertyChanged("UseBlindCountForStartingFloat")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowReport() as Boolean
        Get
            Return _showReport
        End Get
        Set
            If Not _showReport = Value Then
                _showReport = Value
                OnPropertyChanged("ShowReport")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property AllowDepositListRefresh() as Boolean
        Get
            Return _allowDepositListRefresh
        End Get
        Set
            If Not _allowDepositListRefresh = Value Then
                _allowDepositListRefresh = Value
                OnPropertyChanged("AllowDepositListRefresh")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property AllowManualTeamMember() as Boolean
        Get
            Return _allowManualTeamMember
        End Get
        Set
            If Not _allowManualTeamMember = Value Then
                _allowManualTeamMember = Value
                OnPropertyChanged("AllowManualTeamMember")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' SyncOffline is a plain stored flag. Nothing in this class behaves differently when it is
    ''' True.
    ''' </summary>
    Public Overridable Property SyncOffline() as Boolean
        Get
            Return _syncOffline
        End Get
        Set
            If Not _syncOffline = Value Then
                _syncOffline = Value
                OnPropertyChanged("SyncOffline")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property EnforceContinueVarianceCheck() as Boolean
        Get
            Return _enforceContinueVarianceCheck
        End Get
        Set
            If Not _enforceContinueVarianceCheck = Value Then
                _enforceContinueVarianceCheck = Value
                OnPropertyChanged("EnforceContinueVarianceCheck")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' This Boolean is separate from the PrintOnAuthoriseFilePath string. Setting the flag does not
    ''' require a path, and setting a path does not turn the flag on.
    ''' </summary>
    Public Overridable Property PrintCashierReportOnAuthorise() as Boolean
        Get
            Return _printCashierReportOnAuthorise
        End Get
        Set
            If Not _printCashierReportOnAuthorise = Value Then
                _printCashierReportOnAuthorise = Value
                OnPropertyChanged("PrintCashierReportOnAuthorise")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property SingleAuthorisationButton() as Boolean
        Get
            Return _singleAuthorisationButton
        End Get
        Set
            If Not _singleAuthorisationButton = Value Then
                _singleAuthorisationButton = Value
                OnPropertyChanged("SingleAuthorisationButton")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property StartingFloatVarianceToleranceForReason() as Decimal
        Get
            Return _startingFloatVarianceToleranceForReason
        End Get
        Set
            If Not _startingFloatVarianceToleranceForReason = Value Then
                _startingFloatVarianceToleranceForReason = Value
                OnPropertyChanged("StartingFloatVarianceToleranceForReason")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property StartingFloatVarianceToleranceForNotification() as Decimal
        Get
            Return _startingFloatVarianceToleranceForNotification
        End Get
        Set
            If Not _startingFloatVarianceToleranceForNotification = Value Then
                _startingFloatVarianceToleranceForNotification = Value
                OnPropertyChanged("StartingFloatVarianceToleranceForNotification")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' No check here ties FloatMaximum to FloatMinimum, so either one can be set above the other.
    ''' </summary>
    Public Overridable Property FloatMaximum() as Decimal
        Get
            Return _floatMaximum
        End Get
        Set
            ' The stored maximum can be Decimal.MinValue, the loader and Empty fallback, even
            ' while FloatMinimum holds a real amount. No setter here adjusts one to match the
            ' other.
            If Not _floatMaximum = Value Then
                _floatMaximum = Value
                OnPropertyChanged("FloatMaximum")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowCountByMachineForRegisterCount() as Boolean
        Get
            Return _showCountByMachineForRegisterCount
        End Get
        Set
            If Not _showCountByMachineForRegisterCount = Value Then
                _showCountByMachineForRegisterCount = Value
                OnPropertyChanged("ShowCountByMachineForRegisterCount")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property PrintOnAuthoriseFilePath() as String
        Get
            ' This has the same Nothing or String.Empty behaviour as PrintOnVarianceFilePath,
            ' depending on the constructor or on Empty.
            Return _printOnAuthoriseFilePath
        End Get
        Set
            ' Same null-aware comparison as Description.
            If (_printOnAuthoriseFilePath Is Nothing AndAlso Value IsNot Nothing) OrElse (Value IsNot Nothing AndAlso Not _printOnAuthoriseFilePath.Equals(Value)) OrElse (Value Is Nothing AndAlso _printOnAuthoriseFilePath IsNot Nothing) Then
                _printOnAuthoriseFilePath = Value
                OnPropertyChanged("PrintOnAuthoriseFilePath")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' AllowStartingFloatVariance, ShowStartingFloatVariance and ShowStartingFloatVarianceReason
    ''' are three independent flags. This class does not make one depend on another.
    ''' </summary>
    Public Overridable Property AllowStartingFloatVariance() as Boolean
        Get
            Return _allowStartingFloatVariance
        End Get
        Set
            If Not _allowStartingFloatVariance = Value Then
                _allowStartingFloatVariance = Value
                OnPropertyChanged("AllowStartingFloatVariance")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property AllowSameWitness() as Boolean
        Get
            Return _allowSameWitness
        End Get
        Set
            If Not _allowSameWitness = Value Then
                _allowSameWitness = Value
                OnPropertyChanged("AllowSameWitness")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ClearCountIfVariance() as Boolean
        Get
            Return _clearCountIfVariance
        End Get
        Set
            If Not _clearCountIfVariance = Value Then
                _clearCountIfVariance = Value
                OnPropertyChanged("ClearCountIfVariance")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowTeamMemberAuthorisation() as Boolean
        Get
            Return _showTeamMemberAuthorisation
        End Get
        Set
            If Not _showTeamMemberAuthorisation = Value Then
                _showTeamMemberAuthorisation = Value
                OnPropertyChanged("ShowTeamMemberAuthorisation")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowDeposit() as Byte
        Get
            Return _showDeposit
        End Get
        Set
            If Not _showDeposit = Value Then
                _showDeposit = Value
                OnPropertyChanged("ShowDeposit")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property AllowPosIDAsRegisterNumber() as Boolean
        Get
            Return _allowPosIDAsRegisterNumber
        End Get
        Set
            If Not _allowPosIDAsRegisterNumber = Value Then
                _allowPosIDAsRegisterNumber = Value
                OnPropertyChanged("AllowPosIDAsRegisterNumber")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowLoyaltyCard() as Byte
        Get
            Return _showLoyaltyCard
        End Get
        Set
            If Not _showLoyaltyCard = Value Then
                _showLoyaltyCard = Value
                OnPropertyChanged("ShowLoyaltyCard")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowNonSales() as Byte
        Get
            Return _showNonSales
        End Get
        Set
            If Not _showNonSales = Value Then
                _showNonSales = Value
                OnPropertyChanged("ShowNonSales")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Any Integer is accepted. Nothing here limits the value to 0 to 63; bits above 5 are stored
    ''' but match no CardType.
    ''' </summary>
    Public Overridable Property ShowCardIndividual() as Integer
        Get
            ' This returns the raw mask, including any bits above 5 that a loader or caller
            ' stored. ShowCardType ignores those bits because no CardType maps to them.
            Return _showCardIndividual
        End Get
        Set
            ' Changing the mask raises a single change for ShowCardIndividual. The per-card
            ' answers from ShowCardType raise no notification of their own.
            If Not _showCardIndividual = Value Then
                _showCardIndividual = Value
                OnPropertyChanged("ShowCardIndividual")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowChequeDetailButton() as Boolean
        Get
            Return _showChequeDetailButton
        End Get
        Set
            ' This is the only Boolean setting that starts as True. On a fresh instance, setting
            ' False is a change and raises the event, while setting True is not.
            If Not _showChequeDetailButton = Value Then
                _showChequeDetailButton = Value
                OnPropertyChanged("ShowChequeDetailButton")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowManagerComment() as Boolean
        Get
            Return _showManagerComment
        End Get
        Set
            If Not _showManagerComment = Value Then
                _showManagerComment = Value
                OnPropertyChanged("ShowManagerComment")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property AllowZeroCount() as Boolean
        Get
            Return _allowZeroCount
        End Get
        Set
            If Not _allowZeroCount = Value Then
                _allowZeroCount = Value
                OnPropertyChanged("AllowZeroCount")
                _items = nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setters from here use Nothing where earlier ones use nothing. VB keywords are
    ''' case-insensitive, so both clear the cache in the same way.
    ''' </summary>
    Public Overridable Property UseStoreClose() As Boolean
        Get
            Return _useStoreClose
        End Get
        Set
            If Not _useStoreClose = Value Then
                _useStoreClose = Value
                OnPropertyChanged("UseStoreClose")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property FixedStartingFloatRecon() As Boolean
        Get
            Return _fixedStartingFloatRecon
        End Get
        Set
            If Not _fixedStartingFloatRecon = Value Then
                _fixedStartingFloatRecon = Value
                OnPropertyChanged("FixedStartingFloatRecon")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property ShowStartingFloatVarianceReason() As Boolean
        Get
            Return _showStartingFloatVarianceReason
        End Get
        Set
            If Not _showStartingFloatVarianceReason = Value Then
                _showStartingFloatVarianceReason = Value
                OnPropertyChanged("ShowStartingFloatVarianceReason")
                _items = Nothing
            End If
        End Set
    End Property

    Public Overridable Property CreateSkimsFromCashup() As Boolean
        Get
            Return _createSkimsFromCashup
        End Get
        Set
            If Not _createSkimsFromCashup = Value Then
                _createSkimsFromCashup = Value
                OnPropertyChanged("CreateSkimsFromCashup")
                _items = Nothing
            End If
        End Set
    End Property


    Public Overridable Property CreateChequesFromCashup() As Boolean
        Get
            Return _createChequesFromCashup
        End Get
        Set
            If Not _createChequesFromCashup = Value Then
                _createChequesFromCashup = Value
                OnPropertyChanged("CreateChequesFromCashup")
                _items = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' This flag is independent of UseStartingFloatCount and UseFixedFloat. Each has its own field
    ''' and event, and none of the three setters reads the others.
    ''' </summary>
    Public Overridable Property UseStartingFloatFromPOS() As Boolean
        Get
            Return _useStartingFloatFromPOS
        End Get
        Set
            If Not _useStartingFloatFromPOS = Value Then
                _useStartingFloatFromPOS = Value
                OnPropertyChanged("UseStartingFloatFromPOS")
                _items = Nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowCashierClose() as Boolean
        Get
            Return _showCashierClose
        End Get
        Set
            If Not _showCashierClose = Value Then
                _showCashierClose = Value
                OnPropertyChanged("ShowCashierClose")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' This is a Byte starting at 0. The setter treats it like any other setting, so a change
    ''' raises ControlVersion and clears Items.
    ''' </summary>
    Public Overridable Property ControlVersion() as Byte
        Get
            Return _controlVersion
        End Get
        Set
            If Not _controlVersion = Value Then
                _controlVersion = Value
                OnPropertyChanged("ControlVersion")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowCashierForCloseWithoutSales() as Boolean
        Get
            Return _showCashierForCloseWithoutSales
        End Get
        Set
            If Not _showCashierForCloseWithoutSales = Value Then
                _showCashierForCloseWithoutSales = Value
                OnPropertyChanged("ShowCashierForCloseWithoutSales")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowVouchersSales() as Byte
        Get
            Return _showVouchersSales
        End Get
        Set
            If Not _showVouchersSales = Value Then
                _showVouchersSales = Value
                OnPropertyChanged("ShowVouchersSales")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowVouchersOver() as Byte
        Get
            Return _showVouchersOver
        End Get
        Set
            If Not _showVouchersOver = Value Then
                _showVouchersOver = Value
                OnPropertyChanged("ShowVouchersOver")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' The property is Byte, not Boolean like RegisterCountIncludesSubTotal and
    ''' RegisterCountIncludesFloat. Its values are numbers from 0 to 255, and this class interprets
    ''' none of them.
    ''' </summary>
    Public Overridable Property RegisterCountIncludeSkims() as Byte
        Get
            Return _registerCountIncludeSkims
        End Get
        Set
            If Not _registerCountIncludeSkims = Value Then
                _registerCountIncludeSkims = Value
                OnPropertyChanged("RegisterCountIncludeSkims")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowCheckCount() as Byte
        Get
            Return _showCheckCount
        End Get
        Set
            If Not _showCheckCount = Value Then
                _showCheckCount = Value
                OnPropertyChanged("ShowCheckCount")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowCouponCount() as Byte
        Get
            Return _showCouponCount
        End Get
        Set
            If Not _showCouponCount = Value Then
                _showCouponCount = Value
                OnPropertyChanged("ShowCouponCount")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' This is a Boolean, whereas ShowCashOverShort is a Byte. The coupon and cash over/short
    ''' settings are stored differently and are independent.
    ''' </summary>
    Public Overridable Property ShowCouponOverShort() as Boolean
        Get
            Return _showCouponOverShort
        End Get
        Set
            If Not _showCouponOverShort = Value Then
                _showCouponOverShort = Value
                OnPropertyChanged("ShowCouponOverShort")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property ShowTotalBanking() as Boolean
        Get
            Return _showTotalBanking
        End Get
        Set
            If Not _showTotalBanking = Value Then
                _showTotalBanking = Value
                OnPropertyChanged("ShowTotalBanking")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Integer with no range check here, so negative values are stored as given. The loaders and
    ''' Empty use 0 when no value is supplied.
    ''' </summary>
    Public Overridable Property VarianceToleranceForReasonMinimumCharacters() as Integer
        Get
            Return _varianceToleranceForReasonMinimumCharacters
        End Get
        Set
            ' The test compares two Integers. Setting -1 over 0 counts as a change and is stored,
            ' because nothing here clamps the value.
            If Not _varianceToleranceForReasonMinimumCharacters = Value Then
                _varianceToleranceForReasonMinimumCharacters = Value
                OnPropertyChanged("VarianceToleranceForReasonMinimumCharacters")
                _items = nothing
            End If
        End Set
    End Property
    
    Public Overridable Property CheckIfCashupInBanking() as Boolean
        Get
            Return _checkIfCashupInBanking
        End Get
        Set
            If Not _checkIfCashupInBanking = Value Then
                _checkIfCashupInBanking = Value
                OnPropertyChanged("CheckIfCashupInBanking")
                _items = nothing
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' This is the last setting. A new one added after it must also be added to the full
    ''' constructor's parameter list, both loaders, Items, Empty and PropertyInformation, all with
    ''' the same name string.
    ''' </summary>
    Public Overridable Property ShowContinue() as Boolean
        Get
            Return _showContinue
        End Get
        Set
            If Not _showContinue = Value Then
                _showContinue = Value
                OnPropertyChanged("ShowContinue")
                _items = nothing
            End If
        End Set
    End Property
    
#End Region 'Public Properties 

#Region " Public Methods "

   ''' <summary>
   ''' This constructor keeps the field initialisers: ids and Decimal settings are 0, strings are
   ''' Nothing, and ShowChequeDetailButton is True. That differs from Empty, which uses MinValue and
   ''' String.Empty. XmlSerializer needs a public parameterless constructor to rebuild the object.
   ''' </summary>
   Public Sub New()
   End Sub

   ''' <summary>
   ''' Every argument is positional, and most are Boolean or Byte, so two swapped arguments of the
   ''' same type still compile. The order follows the field list. Fields are assigned directly, so
   ''' no OnPropertyChanged is raised and no Items cache exists yet.
   ''' </summary>
   Public Sub New( _
      ByVal entityID As Int64, _
      ByVal cashupSettingsID As Int32, _
      ByVal description As String, _
      ByVal useBlindCount As Boolean, _
      ByVal useStartingFloatCount As Boolean, _
      ByVal allowStartingFloatSelection As Boolean, _
      ByVal showStartingFloatVariance As Boolean, _
      ByVal useFixedFloat As Boolean, _
      ByVal cashCountDisplay As Byte, _
      ByVal allowRelease As Boolean, _
      ByVal allowSave As Boolean, _
      ByVal allowManagerOverride As Boolean, _
      ByVal recountAllowance As Byte, _
      ByVal registerCountVisible As Boolean, _
      ByVal floatCountVisible As Boolean, _
      ByVal allowFloatTopUp As Boolean, _
      ByVal floatMinimum As Decimal, _
      ByVal floatDenominationCutoff As String, _
      ByVal floatAutoCalculate As Boolean, _
      ByVal registerCountIncludesSubTotal As Boolean, _
      ByVal registerCountIncludesFloat As Boolean, _
      ByVal countDisplayOrder As Byte, _
      ByVal varianceToleranceForReason As Decimal, _
      ByVal varianceToleranceForNotification As Decimal, _
      ByVal showTeamMember As Boolean, _
      ByVal showDisclaimers As Boolean, _
      ByVal showKPIs As Boolean, _
      ByVal showVerificationAuthorisation As Boolean, _
      ByVal showCountByMachine As Byte, _
      ByVal showCashCounted As Byte, _
      ByVal showClosingFloat As Byte, _
      ByVal showFloat As Byte, _
      ByVal showSkims As Byte, _
      ByVal showCards As Byte, _
      ByVal showCatering As Byte, _
      ByVal showVouchers As Byte, _
      ByVal showCheques As Byte, _
      ByVal showVoucherCheques As Byte, _
      ByVal showPaidIn As Byte, _
      ByVal showPaidOut As Byte, _
      ByVal showCashOut As Byte, _
      ByVal showGiftCertificatesSold As Byte, _
      ByVal showGiftCertificatesRedeemed As Byte, _
      ByVal showTotalTendered As Byte, _
      ByVal showSales As Byte, _
      ByVal showCashOverShort As Byte, _
      ByVal showCashOverShortDetail As Boolean, _
      ByVal showBankingEnvelope As Byte, _
      ByVal showVarianceExplanation As Boolean, _
      ByVal allowSalesRefresh As Boolean, _
      ByVal printOnVarianceFilePath As String, _
      ByVal showFinalMessage As Boolean, _
      ByVal showFinalMessageOnDepositThreshold As Boolean, _
      ByVal useBlindCountForStartingFloat As Boolean, _
      ByVal showReport As Boolean, _
      ByVal allowDepositListRefresh As Boolean, _
      ByVal allowManualTeamMember As Boolean, _
      ByVal syncOffline As Boolean, _
      ByVal enforceContinueVarianceCheck As Boolean, _
      ByVal printCashierReportOnAuthorise As Boolean, _
      ByVal singleAuthorisationButton As Boolean, _
      ByVal startingFloatVarianceToleranceForReason As Decimal, _
      ByVal startingFloatVarianceToleranceForNotification As Decimal, _
      ByVal floatMaximum As Decimal, _
      ByVal showCountByMachineForRegisterCount As Boolean, _
      ByVal printOnAuthoriseFilePath As String, _
      ByVal allowStartingFloatVariance As Boolean, _
      ByVal allowSameWitness As Boolean, _
      ByVal clearCountIfVariance As Boolean, _
      ByVal showTeamMemberAuthorisation As Boolean, _
      ByVal showDeposit As Byte, _
      ByVal allowPosIDAsRegisterNumber As Boolean, _
      ByVal showLoyaltyCard As Byte, _
      ByVal showNonSales As Byte, _
      ByVal showCardIndividual As Integer, _
      ByVal showChequeDetailButton As Boolean, _
      ByVal showManagerComment As Boolean, _
      ByVal allowZeroCount As Boolean, _
      ByVal useStoreClose As Boolean, _
      ByVal fixedStartingFloatRecon As Boolean, _
      ByVal showStartingFloatVarianceReason As Boolean, _
      ByVal createSkimsFromCashup As Boolean, _
      ByVal createChequesFromCashup As Boolean, _
      ByVal useStartingFloatFromPOS As Boolean, _
      ByVal showCashierClose As Boolean, _
      ByVal controlVersion As Byte, _
      ByVal showCashierForCloseWithoutSales As Boolean, _
      ByVal showVouchersSales As Byte, _
      ByVal showVouchersOver As Byte, _
      ByVal registerCountIncludeSkims As Byte, _
      ByVal showCheckCount As Byte, _
      ByVal showCouponCount As Byte, _
      ByVal showCouponOverShort As Boolean, _
      ByVal showTotalBanking As Boolean, _
      ByVal varianceToleranceForReasonMinimumCharacters As Integer, _
      ByVal checkIfCashupInBanking As Boolean, _
      ByVal showContinue As Boolean _
   )
      ' VB names are case-insensitive, so _entityId is the field _entityID and entityId is the
      ' parameter entityID.
      _entityId = entityId
      _cashupSettingsID = cashupSettingsID
      ' The description is stored exactly as passed. A Nothing argument stays Nothing, which
      ' differs from Empty and from the dictionary constructor, where a missing value becomes
      ' String.Empty.
      _description = description
      _useBlindCount = useBlindCount
      _useStartingFloatCount = useStartingFloatCount
      _allowStartingFloatSelection = allowStartingFloatSelection
      _showStartingFloatVariance = showStartingFloatVariance
      _useFixedFloat = useFixedFloat
      _cashCountDisplay = cashCountDisplay
      _allowRelease = allowRelease
      _allowSave = allowSave
      _allowManagerOverride = allowManagerOverride
      _recountAllowance = recountAllowance
      _registerCountVisible = registerCountVisible
      _floatCountVisible = floatCountVisible
      _allowFloatTopUp = allowFloatTopUp
      ' The amount is stored exactly as given. A caller passing 0 gets 0, not the Decimal.MinValue
      ' that the loaders and Empty use when no value is present.
      _floatMinimum = floatMinimum
      _floatDenominationCutoff = floatDenominationCutoff
      _floatAutoCalculate = floatAutoCalculate
      _registerCountIncludesSubTotal = registerCountIncludesSubTotal
      _registerCountIncludesFloat = registerCountIncludesFloat
      _countDisplayOrder = countDisplayOrder
      _varianceToleranceForReason = varianceToleranceForReason
      _varianceToleranceForNotification = varianceToleranceForNotification
      _showTeamMember = showTeamMember
      _showDisclaimers = showDisclaimers
      _showKPIs = showKPIs
      _showVerificationAuthorisation = showVerificationAuthorisation
      _showCountByMachine = showCountByMachine
      _showCashCounted = showCashCounted
      _showClosingFloat = showClosingFloat
      _showFloat = showFloat
      _showSkims = showSkims
      _showCards = showCards
      _showCatering = showCatering
      _showVouchers = showVouchers
      _showCheques = showCheques
      _showVoucherCheques = showVoucherCheques
      _showPaidIn = showPaidIn
      _showPaidOut = showPaidOut
      _showCashOut = showCashOut
      _showGiftCertificatesSold = showGiftCertificatesSold
      _showGiftCertificatesRedeemed = showGiftCertificatesRedeemed
      _showTotalTendered = showTotalTendered
      _showSales = showSales
      _showCashOverShort = showCashOverShort
      _showCashOverShortDetail = showCashOverShortDetail
      _showBankingEnvelope = showBankingEnvelope
      _showVarianceExplanation = showVarianceExplanation
      _allowSalesRefresh = allowSalesRefresh
      _printOnVarianceFilePath = printOnVarianceFilePath
      _showFinalMessage = showFinalMessage
      _showFinalMessageOnDepositThreshold = showFinalMessageOnDepositThreshold
      _useBlindCountForStartingFloat = useBlindCountForStartingFloat
      _showReport = showReport
      _allowDepositListRefresh = allowDepositListRefresh
      _allowManualTeamMember = allowManualTeamMember
      _syncOffline = syncOffline
      _enforceContinueVarianceCheck = enforceContinueVarianceCheck
      _printCashierReportOnAuthorise = printCashierReportOnAuthorise
      _singleAuthorisationButton = singleAuthorisationButton
      _startingFloatVarianceToleranceForReason = startingFloatVarianceToleranceForReason
      _startingFloatVarianceToleranceForNotification = startingFloatVarianceToleranceForNotification
      ' No check against floatMinimum is made here either. Both arguments are stored as passed.
      _floatMaximum = floatMaximum
      _showCountByMachineForRegisterCount = showCountByMachineForRegisterCount
      _printOnAuthoriseFilePath = printOnAuthoriseFilePath
      _allowStartingFloatVariance = allowStartingFloatVariance
      _allowSameWitness = allowSameWitness
      _clearCountIfVariance = clearCountIfVariance
      _showTeamMemberAuthorisation = showTeamMemberAuthorisation
      _showDeposit = showDeposit
      _allowPosIDAsRegisterNumber = allowPosIDAsRegisterNumber
      _showLoyaltyCard = showLoyaltyCard
      _showNonSales = showNonSales
      ' The mask is stored unchecked. Passing 64 stores 64, and ShowCardType then reports every
      ' CardType as off, because 64 And 2 ^ n = 0 for n from 0 to 5.
      _showCardIndividual = showCardIndividual
      ' The caller's value replaces the True initialiser. Passing False is enough to turn it off,
      ' with no event raised.
      _showChequeDetailButton = showChequeDetailButton
      _showManagerComment = showManagerComment
      _allowZeroCount = allowZeroCount
      _useStoreClose = useStoreClose
      _fixedStartingFloatRecon = fixedStartingFloatRecon
      _showStartingFloatVarianceReason = showStartingFloatVarianceReason
      _createSkimsFromCashup = createSkimsFromCashup
      _createChequesFromCashup = createChequesFromCashup
      _useStartingFloatFromPOS = useStartingFloatFromPOS
      _showCashierClose = showCashierClose
      _controlVersion = controlVersion
      _showCashierForCloseWithoutSales = showCashierForCloseWithoutSales
      _showVouchersSales = showVouchersSales
      _showVouchersOver = showVouchersOver
      _registerCountIncludeSkims = registerCountIncludeSkims
      _showCheckCount = showCheckCount
      _showCouponCount = showCouponCount
      _showCouponOverShort = showCouponOverShort
      _showTotalBanking = showTotalBanking
      _varianceToleranceForReasonMinimumCharacters = varianceToleranceForReasonMinimumCharacters
      _checkIfCashupInBanking = checkIfCashupInBanking
      ' This is the last assignment. Since no setter ran, _items is still Nothing, and the first
      ' read of Items builds the dictionary from these fields.
      _showContinue = showContinue
   End Sub

   ''' <summary>
   ''' This is a shortcut for a single-row load. The reader is closed after this row, so it cannot
   ''' be reused to load further rows.
   ''' </summary>
   Public Sub New(ByVal reader As IDataReader)
        ' Passes closeAfterRead = True, so the reader is closed once the row is loaded. Use the
        ' two-argument overload with False to keep it open for more rows.
        MyClass.New(reader, True)
   End Sub

   ''' <summary>
   ''' This reads the row the reader is already on. No Read call is made here, so the caller
   ''' positions the reader first. Each third argument is the fallback given to
   ''' DataHelper.TryGetValueFromReader and is typed to match its field: CByte(0) for Byte, plain 0
   ''' for Integer, and CType(Nothing, String) so that string fallbacks are a String rather than an
   ''' untyped Nothing.
   ''' </summary>
   Public Sub New(ByVal reader As IDataReader, ByVal closeAfterRead As Boolean)
      ' When the helper falls back here, EntityID becomes Int64.MinValue (-9223372036854775808),
      ' not the 0 of the parameterless constructor. Code can use that value to tell that no id was
      ' supplied.
      _entityID = DataHelper.TryGetValueFromReader(reader, "EntityID", Int64.MinValue)
      ' The fallback is Int32.MinValue (-2147483648), matching Empty's CashupSettingsID.
      _cashupSettingsID = DataHelper.TryGetValueFromReader(reader, "CashupSettingsID", Int32.MinValue)
      ' Strings fall back to Nothing here, but to String.Empty in the dictionary constructor and
      ' in Empty. The string setters treat those two as different values, so the load path decides
      ' which one a caller sees.
      _description = DataHelper.TryGetValueFromReader(reader, "Description", CType(Nothing, String))
      ' Booleans fall back to False, so a missing flag reads as off. ShowChequeDetailButton
      ' further down is the one exception.
      _useBlindCount = DataHelper.TryGetValueFromReader(reader, "UseBlindCount", False)
      _useStartingFloatCount = DataHelper.TryGetValueFromReader(reader, "UseStartingFloatCount", False)
      _allowStartingFloatSelection = DataHelper.TryGetValueFromReader(reader, "AllowStartingFloatSelection", False)
      _showStartingFloatVariance = DataHelper.TryGetValueFromReader(reader, "ShowStartingFloatVariance", False)
      _useFixedFloat = DataHelper.TryGetValueFromReader(reader, "UseFixedFloat", False)
      ' A Byte setting falls back to 0, the same as its field initialiser and Empty.
      _cashCountDisplay = DataHelper.TryGetValueFromReader(reader, "CashCountDisplay", CByte(0))
      _allowRelease = DataHelper.TryGetValueFromReader(reader, "AllowRelease", False)
      _allowSave = DataHelper.TryGetValueFromReader(reader, "AllowSave", False)
      _allowManagerOverride = DataHelper.TryGetValueFromReader(reader, "AllowManagerOverride", False)
      _recountAllowance = DataHelper.TryGetValueFromReader(reader, "RecountAllowance", CByte(0))
      _registerCountVisible = DataHelper.TryGetValueFromReader(reader, "RegisterCountVisible", False)
      _floatCountVisible = DataHelper.TryGetValueFromReader(reader, "FloatCountVisible", False)
      _allowFloatTopUp = DataHelper.TryGetValueFromReader(reader, "AllowFloatTopUp", False)
      ' Decimal settings fall back to Decimal.MinValue rather than 0, matching Empty. A 0 read
      ' from a row is therefore a stored value, not the fallback.
      _floatMinimum = DataHelper.TryGetValueFromReader(reader, "FloatMinimum", Decimal.MinValue)
      ' This falls back to Nothing, like Description. A dictionary load of the same data would
      ' give String.Empty instead.
      _floatDenominationCutoff = DataHelper.TryGetValueFromReader(reader, "FloatDenominationCutoff", CType(Nothing, String))
      _floatAutoCalculate = DataHelper.TryGetValueFromReader(reader, "FloatAutoCalculate", False)
      _registerCountIncludesSubTotal = DataHelper.TryGetValueFromReader(reader, "RegisterCountIncludesSubTotal", False)
      _registerCountIncludesFloat = DataHelper.TryGetValueFromReader(reader, "RegisterCountIncludesFloat", False)
      _countDisplayOrder = DataHelper.TryGetValueFromReader(reader, "CountDisplayOrder", CByte(0))
      ' The two cash-up tolerances fall back to Decimal.MinValue. A stored 0 stays 0.
      _varianceToleranceForReason = DataHelper.TryGetValueFromReader(reader, "VarianceToleranceForReason", Decimal.MinValue)
      _varianceToleranceForNotification = DataHelper.TryGetValueFromReader(reader, "VarianceToleranceForNotification", Decimal.MinValue)
      _showTeamMember = DataHelper.TryGetValueFromReader(reader, "ShowTeamMember", False)
      _showDisclaimers = DataHelper.TryGetValueFromReader(reader, "ShowDisclaimers", False)
      _showKPIs = DataHelper.TryGetValueFromReader(reader, "ShowKPIs", False)
      _showVerificationAuthorisation = DataHelper.TryGetValueFromReader(reader, "ShowVerificationAuthorisation", False)
      _showCountByMachine = DataHelper.TryGetValueFromReader(reader, "ShowCountByMachine", CByte(0))
      _showCashCounted = DataHelper.TryGetValueFromReader(reader, "ShowCashCounted", CByte(0))
      _showClosingFloat = DataHelper.TryGetValueFromReader(reader, "ShowClosingFloat", CByte(0))
      _showFloat = DataHelper.TryGetValueFromReader(reader, "ShowFloat", CByte(0))
      _showSkims = DataHelper.TryGetValueFromReader(reader, "ShowSkims", CByte(0))
      ' ShowCards is read independently of ShowCardIndividual. A row can supply one without the
      ' other, and each falls back separately.
      _showCards = DataHelper.TryGetValueFromReader(reader, "ShowCards", CByte(0))
      _showCatering = DataHelper.TryGetValueFromReader(reader, "ShowCatering", CByte(0))
      _showVouchers = DataHelper.TryGetValueFromReader(reader, "ShowVouchers", CByte(0))
      _showCheques = DataHelper.TryGetValueFromReader(reader, "ShowCheques", CByte(0))
      _showVoucherCheques = DataHelper.TryGetValueFromReader(reader, "ShowVoucherCheques", CByte(0))
      _showPaidIn = DataHelper.TryGetValueFromReader(reader, "ShowPaidIn", CByte(0))
      _showPaidOut = DataHelper.TryGetValueFromReader(reader, "ShowPaidOut", CByte(0))
      _showCashOut = DataHelper.TryGetValueFromReader(reader, "ShowCashOut", CByte(0))
      _showGiftCertificatesSold = DataHelper.TryGetValueFromReader(reader, "ShowGiftCertificatesSold", CByte(0))
      _showGiftCertificatesRedeemed = DataHelper.TryGetValueFromReader(reader, "ShowGiftCertificatesRedeemed", CByte(0))
      _showTotalTendered = DataHelper.TryGetValueFromReader(reader, "ShowTotalTendered", CByte(0))
      _showSales = DataHelper.TryGetValueFromReader(reader, "ShowSales", CByte(0))
      _showCashOverShort = DataHelper.TryGetValueFromReader(reader, "ShowCashOverShort", CByte(0))
      _showCashOverShortDetail = DataHelper.TryGetValueFromReader(reader, "ShowCashOverShortDetail", False)
      _showBankingEnvelope = DataHelper.TryGetValueFromReader(reader, "ShowBankingEnvelope", CByte(0))
      _showVarianceExplanation = DataHelper.TryGetValueFromReader(reader, "ShowVarianceExplanation", False)
      _allowSalesRefresh = DataHelper.TryGetValueFromReader(reader, "AllowSalesRefresh", False)
      ' The path falls back to Nothing, so after a reader load it can be Nothing where Empty would
      ' hold String.Empty.
      _printOnVarianceFilePath = DataHelper.TryGetValueFromReader(reader, "PrintOnVarianceFilePath", CType(Nothing, String))
      _showFinalMessage = DataHelper.TryGetValueFromReader(reader, "ShowFinalMessage", False)
      _showFinalMessageOnDepositThreshold = DataHelper.TryGetValueFromReader(reader, "ShowFinalMessageOnDepositThreshold", False)
      _useBlindCountForStartingFloat = DataHelper.TryGetValueFromReader(reader, "UseBlindCountForStartingFloat", False)
      _showReport = DataHelper.TryGetValueFromReader(reader, "ShowReport", False)
      _allowDepositListRefresh = DataHelper.TryGetValueFromReader(reader, "AllowDepositListRefresh", False)
      _allowManualTeamMember = DataHelper.TryGetValueFromReader(reader, "AllowManualTeamMember", False)
      _syncOffline = DataHelper.TryGetValueFromReader(reader, "SyncOffline", False)
      _enforceContinueVarianceCheck = DataHelper.TryGetValueFromReader(reader, "EnforceContinueVarianceCheck", False)
      _printCashierReportOnAuthorise = DataHelper.TryGetValueFromReader(reader, "PrintCashierReportOnAuthorise", False)
      _singleAuthorisationButton = DataHelper.TryGetValueFromReader(reader, "SingleAuthorisationButton", False)
      ' The starting-float tolerances use the same Decimal.MinValue fallback as the cash-up
      ' tolerances.
      _startingFloatVarianceToleranceForReason = DataHelper.TryGetValueFromReader(reader, "StartingFloatVarianceToleranceForReason", Decimal.MinValue)
      _startingFloatVarianceToleranceForNotification = DataHelper.TryGetValueFromReader(reader, "StartingFloatVarianceToleranceForNotification", Decimal.MinValue)
      ' FloatMaximum falls back to Decimal.MinValue, like FloatMinimum. When both are missing,
      ' they are equal.
      _floatMaximum = DataHelper.TryGetValueFromReader(reader, "FloatMaximum", Decimal.MinValue)
      _showCountByMachineForRegisterCount = DataHelper.TryGetValueFromReader(reader, "ShowCountByMachineForRegisterCount", False)
      ' This falls back to Nothing, like the other path and strings on this load path.
      _printOnAuthoriseFilePath = DataHelper.TryGetValueFromReader(reader, "PrintOnAuthoriseFilePath", CType(Nothing, String))
      _allowStartingFloatVariance = DataHelper.TryGetValueFromReader(reader, "AllowStartingFloatVariance", False)
      _allowSameWitness = DataHelper.TryGetValueFromReader(reader, "AllowSameWitness", False)
      _clearCountIfVariance = DataHelper.TryGetValueFromReader(reader, "ClearCountIfVariance", False)
      _showTeamMemberAuthorisation = DataHelper.TryGetValueFromReader(reader, "ShowTeamMemberAuthorisation", False)
      _showDeposit = DataHelper.TryGetValueFromReader(reader, "ShowDeposit", CByte(0))
      _allowPosIDAsRegisterNumber = DataHelper.TryGetValueFromReader(reader, "AllowPosIDAsRegisterNumber", False)
      _showLoyaltyCard = DataHelper.TryGetValueFromReader(reader, "ShowLoyaltyCard", CByte(0))
      _showNonSales = DataHelper.TryGetValueFromReader(reader, "ShowNonSales", CByte(0))
      ' An Integer fallback of 0 means no card bit is set, so ShowCardType returns False for every
      ' card.
      _showCardIndividual = DataHelper.TryGetValueFromReader(reader, "ShowCardIndividual", 0)
      ' This is the only Boolean whose fallback is True. It matches the field initialiser and
      ' Empty.
      _showChequeDetailButton = DataHelper.TryGetValueFromReader(reader, "ShowChequeDetailButton", True)
      _showManagerComment = DataHelper.TryGetValueFromReader(reader, "ShowManagerComment", False)
      _allowZeroCount = DataHelper.TryGetValueFromReader(reader, "AllowZeroCount", False)
      _useStoreClose = DataHelper.TryGetValueFromReader(reader, "UseStoreClose", False)
      _fixedStartingFloatRecon = DataHelper.TryGetValueFromReader(reader, "FixedStartingFloatRecon", False)
      _showStartingFloatVarianceReason = DataHelper.TryGetValueFromReader(reader, "ShowStartingFloatVarianceReason", False)
      _createSkimsFromCashup = DataHelper.TryGetValueFromReader(reader, "CreateSkimsFromCashup", False)
      _createChequesFromCashup = DataHelper.TryGetValueFromReader(reader, "CreateChequesFromCashup", False)
      _useStartingFloatFromPOS = DataHelper.TryGetValueFromReader(reader, "UseStartingFloatFromPOS", False)
      _showCashierClose = DataHelper.TryGetValueFromReader(reader, "ShowCashierClose", False)
      ' ControlVersion is read like any other Byte column, with fallback 0. No other read depends
      ' on it.
      _controlVersion = DataHelper.TryGetValueFromReader(reader, "ControlVersion", CByte(0))
      _showCashierForCloseWithoutSales = DataHelper.TryGetValueFromReader(reader, "ShowCashierForCloseWithoutSales", False)
      _showVouchersSales = DataHelper.TryGetValueFromReader(reader, "ShowVouchersSales", CByte(0))
      _showVouchersOver = DataHelper.TryGetValueFromReader(reader, "ShowVouchersOver", CByte(0))
      _registerCountIncludeSkims = DataHelper.TryGetValueFromReader(reader, "RegisterCountIncludeSkims", CByte(0))
      _showCheckCount = DataHelper.TryGetValueFromReader(reader, "ShowCheckCount", CByte(0))
      _showCouponCount = DataHelper.TryGetValueFromReader(reader, "ShowCouponCount", CByte(0))
      _showCouponOverShort = DataHelper.TryGetValueFromReader(reader, "ShowCouponOverShort", False)
      _showTotalBanking = DataHelper.TryGetValueFromReader(reader, "ShowTotalBanking", False)
      ' The fallback is a plain Integer 0, to match the Integer field.
      _varianceToleranceForReasonMinimumCharacters = DataHelper.TryGetValueFromReader(reader, "VarianceToleranceForReasonMinimumCharacters", 0)
      _checkIfCashupInBanking = DataHelper.TryGetValueFromReader(reader, "CheckIfCashupInBanking", False)
      ' This is the last column read. Any new setting read after it must come before the Close
      ' below, or it would run against a closed reader.
      _showContinue = DataHelper.TryGetValueFromReader(reader, "ShowContinue", False)
      ' Close runs only after every field has been read, and only when closeAfterRead is True. If
      ' a read throws before this line, the reader is left in whatever state it was in.
      If closeAfterRead Then reader.Close()
   End Sub


   ''' <summary>
   ''' This uses the same names and fallbacks as the reader constructor, except that strings fall
   ''' back to String.Empty. The keys are the same names that Items uses.
   ''' </summary>
   Public Sub New(ByVal dictionary As IDictionary)
      ' The fallbacks match the reader constructor, so a dictionary with no EntityID entry gives
      ' Int64.MinValue.
      _entityID = DataHelper.TryGetValueFromDictionary(dictionary, "EntityID", Int64.MinValue)
      _cashupSettingsID = DataHelper.TryGetValueFromDictionary(dictionary, "CashupSettingsID", Int32.MinValue)
      ' String.Empty here, but Nothing in the reader constructor, for the same missing value.
      _description = DataHelper.TryGetValueFromDictionary(dictionary, "Description", String.Empty)
      ' Boolean keys fall back to False, exactly as in the reader constructor.
      _useBlindCount = DataHelper.TryGetValueFromDictionary(dictionary, "UseBlindCount", False)
      _useStartingFloatCount = DataHelper.TryGetValueFromDictionary(dictionary, "UseStartingFloatCount", False)
      _allowStartingFloatSelection = DataHelper.TryGetValueFromDictionary(dictionary, "AllowStartingFloatSelection", False)
      _showStartingFloatVariance = DataHelper.TryGetValueFromDictionary(dictionary, "ShowStartingFloatVariance", False)
      _useFixedFloat = DataHelper.TryGetValueFromDictionary(dictionary, "UseFixedFloat", False)
      _cashCountDisplay = DataHelper.TryGetValueFromDictionary(dictionary, "CashCountDisplay", CByte(0))
      _allowRelease = DataHelper.TryGetValueFromDictionary(dictionary, "AllowRelease", False)
      _allowSave = DataHelper.TryGetValueFromDictionary(dictionary, "AllowSave", False)
      _allowManagerOverride = DataHelper.TryGetValueFromDictionary(dictionary, "AllowManagerOverride", False)
      _recountAllowance = DataHelper.TryGetValueFromDictionary(dictionary, "RecountAllowance", CByte(0))
      _registerCountVisible = DataHelper.TryGetValueFromDictionary(dictionary, "RegisterCountVisible", False)
      _floatCountVisible = DataHelper.TryGetValueFromDictionary(dictionary, "FloatCountVisible", False)
      _allowFloatTopUp = DataHelper.TryGetValueFromDictionary(dictionary, "AllowFloatTopUp", False)
      ' The Decimal fallback is Decimal.MinValue here too, so an absent key and Empty agree.
      _floatMinimum = DataHelper.TryGetValueFromDictionary(dictionary, "FloatMinimum", Decimal.MinValue)
      ' This falls back to String.Empty where the reader constructor uses Nothing, so
      ' FloatDenominationCutoff depends on the load path.
      _floatDenominationCutoff = DataHelper.TryGetValueFromDictionary(dictionary, "FloatDenominationCutoff", String.Empty)
      _floatAutoCalculate = DataHelper.TryGetValueFromDictionary(dictionary, "FloatAutoCalculate", False)
      _registerCountIncludesSubTotal = DataHelper.TryGetValueFromDictionary(dictionary, "RegisterCountIncludesSubTotal", False)
      _registerCountIncludesFloat = DataHelper.TryGetValueFromDictionary(dictionary, "RegisterCountIncludesFloat", False)
      _countDisplayOrder = DataHelper.TryGetValueFromDictionary(dictionary, "CountDisplayOrder", CByte(0))
      _varianceToleranceForReason = DataHelper.TryGetValueFromDictionary(dictionary, "VarianceToleranceForReason", Decimal.MinValue)
      _varianceToleranceForNotification = DataHelper.TryGetValueFromDictionary(dictionary, "VarianceToleranceForNotification", Decimal.MinValue)
      _showTeamMember = DataHelper.TryGetValueFromDictionary(dictionary, "ShowTeamMember", False)
      _showDisclaimers = DataHelper.TryGetValueFromDictionary(dictionary, "ShowDisclaimers", False)
      _showKPIs = DataHelper.TryGetValueFromDictionary(dictionary, "ShowKPIs", False)
      _showVerificationAuthorisation = DataHelper.TryGetValueFromDictionary(dictionary, "ShowVerificationAuthorisation", False)
      _showCountByMachine = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCountByMachine", CByte(0))
      _showCashCounted = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCashCounted", CByte(0))
      _showClosingFloat = DataHelper.TryGetValueFromDictionary(dictionary, "ShowClosingFloat", CByte(0))
      _showFloat = DataHelper.TryGetValueFromDictionary(dictionary, "ShowFloat", CByte(0))
      _showSkims = DataHelper.TryGetValueFromDictionary(dictionary, "ShowSkims", CByte(0))
      _showCards = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCards", CByte(0))
      _showCatering = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCatering", CByte(0))
      _showVouchers = DataHelper.TryGetValueFromDictionary(dictionary, "ShowVouchers", CByte(0))
      _showCheques = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCheques", CByte(0))
      _showVoucherCheques = DataHelper.TryGetValueFromDictionary(dictionary, "ShowVoucherCheques", CByte(0))
      _showPaidIn = DataHelper.TryGetValueFromDictionary(dictionary, "ShowPaidIn", CByte(0))
      _showPaidOut = DataHelper.TryGetValueFromDictionary(dictionary, "ShowPaidOut", CByte(0))
      _showCashOut = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCashOut", CByte(0))
      _showGiftCertificatesSold = DataHelper.TryGetValueFromDictionary(dictionary, "ShowGiftCertificatesSold", CByte(0))
      _showGiftCertificatesRedeemed = DataHelper.TryGetValueFromDictionary(dictionary, "ShowGiftCertificatesRedeemed", CByte(0))
      _showTotalTendered = DataHelper.TryGetValueFromDictionary(dictionary, "ShowTotalTendered", CByte(0))
      _showSales = DataHelper.TryGetValueFromDictionary(dictionary, "ShowSales", CByte(0))
      _showCashOverShort = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCashOverShort", CByte(0))
      _showCashOverShortDetail = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCashOverShortDetail", False)
      _showBankingEnvelope = DataHelper.TryGetValueFromDictionary(dictionary, "ShowBankingEnvelope", CByte(0))
      _showVarianceExplanation = DataHelper.TryGetValueFromDictionary(dictionary, "ShowVarianceExplanation", False)
      _allowSalesRefresh = DataHelper.TryGetValueFromDictionary(dictionary, "AllowSalesRefresh", False)
      ' String.Empty is used here. Passing the result to the PrintOnVarianceFilePath setter with
      ' Nothing would count as a change.
      _printOnVarianceFilePath = DataHelper.TryGetValueFromDictionary(dictionary, "PrintOnVarianceFilePath", String.Empty)
      _showFinalMessage = DataHelper.TryGetValueFromDictionary(dictionary, "ShowFinalMessage", False)
      _showFinalMessageOnDepositThreshold = DataHelper.TryGetValueFromDictionary(dictionary, "ShowFinalMessageOnDepositThreshold", False)
      _useBlindCountForStartingFloat = DataHelper.TryGetValueFromDictionary(dictionary, "UseBlindCountForStartingFloat", False)
      _showReport = DataHelper.TryGetValueFromDictionary(dictionary, "ShowReport", False)
      _allowDepositListRefresh = DataHelper.TryGetValueFromDictionary(dictionary, "AllowDepositListRefresh", False)
      _allowManualTeamMember = DataHelper.TryGetValueFromDictionary(dictionary, "AllowManualTeamMember", False)
      _syncOffline = DataHelper.TryGetValueFromDictionary(dictionary, "SyncOffline", False)
      _enforceContinueVarianceCheck = DataHelper.TryGetValueFromDictionary(dictionary, "EnforceContinueVarianceCheck", False)
      _printCashierReportOnAuthorise = DataHelper.TryGetValueFromDictionary(dictionary, "PrintCashierReportOnAuthorise", False)
      _singleAuthorisationButton = DataHelper.TryGetValueFromDictionary(dictionary, "SingleAuthorisationButton", False)
      _startingFloatVarianceToleranceForReason = DataHelper.TryGetValueFromDictionary(dictionary, "StartingFloatVarianceToleranceForReason", Decimal.MinValue)
      _startingFloatVarianceToleranceForNotification = DataHelper.TryGetValueFromDictionary(dictionary, "StartingFloatVarianceToleranceForNotification", Decimal.MinValue)
      _floatMaximum = DataHelper.TryGetValueFromDictionary(dictionary, "FloatMaximum", Decimal.MinValue)
      _showCountByMachineForRegisterCount = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCountByMachineForRegisterCount", False)
      ' Same String.Empty fallback as the other strings in this constructor.
      _printOnAuthoriseFilePath = DataHelper.TryGetValueFromDictionary(dictionary, "PrintOnAuthoriseFilePath", String.Empty)
      _allowStartingFloatVariance = DataHelper.TryGetValueFromDictionary(dictionary, "AllowStartingFloatVariance", False)
      _allowSameWitness = DataHelper.TryGetValueFromDictionary(dictionary, "AllowSameWitness", False)
      _clearCountIfVariance = DataHelper.TryGetValueFromDictionary(dictionary, "ClearCountIfVariance", False)
      _showTeamMemberAuthorisation = DataHelper.TryGetValueFromDictionary(dictionary, "ShowTeamMemberAuthorisation", False)
      _showDeposit = DataHelper.TryGetValueFromDictionary(dictionary, "ShowDeposit", CByte(0))
      _allowPosIDAsRegisterNumber = DataHelper.TryGetValueFromDictionary(dictionary, "AllowPosIDAsRegisterNumber", False)
      _showLoyaltyCard = DataHelper.TryGetValueFromDictionary(dictionary, "ShowLoyaltyCard", CByte(0))
      _showNonSales = DataHelper.TryGetValueFromDictionary(dictionary, "ShowNonSales", CByte(0))
      ' The mask falls back to 0, so with no entry every card is off.
      _showCardIndividual = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCardIndividual", 0)
      ' The True fallback matches the reader constructor, the field initialiser and Empty.
      _showChequeDetailButton = DataHelper.TryGetValueFromDictionary(dictionary, "ShowChequeDetailButton", True)
      _showManagerComment = DataHelper.TryGetValueFromDictionary(dictionary, "ShowManagerComment", False)
      _allowZeroCount = DataHelper.TryGetValueFromDictionary(dictionary, "AllowZeroCount", False)
      _useStoreClose = DataHelper.TryGetValueFromDictionary(dictionary, "UseStoreClose", False)
      _fixedStartingFloatRecon = DataHelper.TryGetValueFromDictionary(dictionary, "FixedStartingFloatRecon", False)
      _showStartingFloatVarianceReason = DataHelper.TryGetValueFromDictionary(dictionary, "ShowStartingFloatVarianceReason", False)
      _createSkimsFromCashup = DataHelper.TryGetValueFromDictionary(dictionary, "CreateSkimsFromCashup", False)
      _createChequesFromCashup = DataHelper.TryGetValueFromDictionary(dictionary, "CreateChequesFromCashup", False)
      _useStartingFloatFromPOS = DataHelper.TryGetValueFromDictionary(dictionary, "UseStartingFloatFromPOS", False)
      _showCashierClose = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCashierClose", False)
      ' ControlVersion falls back to CByte(0), as in the reader constructor.
      _controlVersion = DataHelper.TryGetValueFromDictionary(dictionary, "ControlVersion", CByte(0))
      _showCashierForCloseWithoutSales = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCashierForCloseWithoutSales", False)
      _showVouchersSales = DataHelper.TryGetValueFromDictionary(dictionary, "ShowVouchersSales", CByte(0))
      _showVouchersOver = DataHelper.TryGetValueFromDictionary(dictionary, "ShowVouchersOver", CByte(0))
      _registerCountIncludeSkims = DataHelper.TryGetValueFromDictionary(dictionary, "RegisterCountIncludeSkims", CByte(0))
      _showCheckCount = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCheckCount", CByte(0))
      _showCouponCount = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCouponCount", CByte(0))
      _showCouponOverShort = DataHelper.TryGetValueFromDictionary(dictionary, "ShowCouponOverShort", False)
      _showTotalBanking = DataHelper.TryGetValueFromDictionary(dictionary, "ShowTotalBanking", False)
      ' The Integer fallback is 0, the same as the field and Empty.
      _varianceToleranceForReasonMinimumCharacters = DataHelper.TryGetValueFromDictionary(dictionary, "VarianceToleranceForReasonMinimumCharacters", 0)
      _checkIfCashupInBanking = DataHelper.TryGetValueFromDictionary(dictionary, "CheckIfCashupInBanking", False)
      ' There is no closeAfterRead step in this constructor. It only reads from the dictionary and
      ' has nothing to close.
      _showContinue = DataHelper.TryGetValueFromDictionary(dictionary, "ShowContinue", False)
   End Sub


   ''' <summary>
   ''' XmlIgnore keeps this dictionary out of XML serialisation; the properties carry the values
   ''' there. The keys are the property names, which are also the column names and dictionary keys
   ''' the loaders read. The same dictionary instance is returned until a setter clears it. A caller
   ''' that keeps a reference therefore sees old values after a change. Editing the returned
   ''' dictionary changes what later reads return without touching the fields.
   ''' </summary>
   <XmlIgnore()> _
   Public Overrides ReadOnly Property Items() As Dictionary(Of String, Object)
      Get
         ' The dictionary is rebuilt only when a setter has cleared it, or on the first read. Each
         ' key is added once; Dictionary.Add throws ArgumentException if the same key is added
         ' twice.
         If _items Is Nothing Then
            ' A new Dictionary built without a comparer matches keys by exact, case-sensitive
            ' text. Looking up "entityid" instead of "EntityID" fails, even though VB property
            ' names are case-insensitive.
            _items = New Dictionary(Of String, Object)
            ' Each value type is boxed when added, so the dictionary holds its own copy of the
            ' Int64. Reading Items("EntityID") gives back an Object that must be unboxed as Int64.
            _items.Add("EntityID", _entityID)
            _items.Add("CashupSettingsID", _cashupSettingsID)
            ' A Nothing description is stored as a Nothing value under its key. Dictionary allows
            ' Nothing values, so the key is still present.
            _items.Add("Description", _description)
            _items.Add("UseBlindCount", _useBlindCount)
            _items.Add("UseStartingFloatCount", _useStartingFloatCount)
            _items.Add("AllowStartingFloatSelection", _allowStartingFloatSelection)
            _items.Add("ShowStartingFloatVariance", _showStartingFloatVariance)
            _items.Add("UseFixedFloat", _useFixedFloat)
            ' The box keeps the Byte type. DirectCast(Items("CashCountDisplay"), Integer) throws
            ' InvalidCastException, while CInt or CType converts the boxed Byte to an Integer.
            _items.Add("CashCountDisplay", _cashCountDisplay)
            _items.Add("AllowRelease", _allowRelease)
            _items.Add("AllowSave", _allowSave)
            _items.Add("AllowManagerOverride", _allowManagerOverride)
            _items.Add("RecountAllowance", _recountAllowance)
            _items.Add("RegisterCountVisible", _registerCountVisible)
            _items.Add("FloatCountVisible", _floatCountVisible)
            _items.Add("AllowFloatTopUp", _allowFloatTopUp)
            ' Decimal.MinValue is boxed like any other Decimal. A reader of Items sees the
            ' fallback value, not a missing key.
            _items.Add("FloatMinimum", _floatMinimum)
            _items.Add("FloatDenominationCutoff", _floatDenominationCutoff)
            _items.Add("FloatAutoCalculate", _floatAutoCalculate)
            _items.Add("RegisterCountIncludesSubTotal", _registerCountIncludesSubTotal)
            _items.Add("RegisterCountIncludesFloat", _registerCountIncludesFloat)
            _items.Add("CountDisplayOrder", _countDisplayOrder)
            ' The tolerances are added as Decimal values, so a fallback shows up here as
            ' Decimal.MinValue.
            _items.Add("VarianceToleranceForReason", _varianceToleranceForReason)
            _items.Add("VarianceToleranceForNotification", _varianceToleranceForNotification)
            _items.Add("ShowTeamMember", _showTeamMember)
            _items.Add("ShowDisclaimers", _showDisclaimers)
            _items.Add("ShowKPIs", _showKPIs)
            _items.Add("ShowVerificationAuthorisation", _showVerificationAuthorisation)
            _items.Add("ShowCountByMachine", _showCountByMachine)
            _items.Add("ShowCashCounted", _showCashCounted)
            _items.Add("ShowClosingFloat", _showClosingFloat)
            _items.Add("ShowFloat", _showFloat)
            _items.Add("ShowSkims", _showSkims)
            _items.Add("ShowCards", _showCards)
            _items.Add("ShowCatering", _showCatering)
            _items.Add("ShowVouchers", _showVouchers)
            _items.Add("ShowCheques", _showCheques)
            _items.Add("ShowVoucherCheques", _showVoucherCheques)
            _items.Add("ShowPaidIn", _showPaidIn)
            _items.Add("ShowPaidOut", _showPaidOut)
            _items.Add("ShowCashOut", _showCashOut)
            _items.Add("ShowGiftCertificatesSold", _showGiftCertificatesSold)
            _items.Add("ShowGiftCertificatesRedeemed", _showGiftCertificatesRedeemed)
            _items.Add("ShowTotalTendered", _showTotalTendered)
            _items.Add("ShowSales", _showSales)
            _items.Add("ShowCashOverShort", _showCashOverShort)
            _items.Add("ShowCashOverShortDetail", _showCashOverShortDetail)
            _items.Add("ShowBankingEnvelope", _showBankingEnvelope)
            _items.Add("ShowVarianceExplanation", _showVarianceExplanation)
            _items.Add("AllowSalesRefresh", _allowSalesRefresh)
            _items.Add("PrintOnVarianceFilePath", _printOnVarianceFilePath)
            _items.Add("ShowFinalMessage", _showFinalMessage)
            _items.Add("ShowFinalMessageOnDepositThreshold", _showFinalMessageOnDepositThreshold)
            _items.Add("UseBlindCountForStartingFloat", _useBlindCountForStartingFloat)
            _items.Add("ShowReport", _showReport)
            _items.Add("AllowDepositListRefresh", _allowDepositListRefresh)
            _items.Add("AllowManualTeamMember", _allowManualTeamMember)
            _items.Add("SyncOffline", _syncOffline)
            _items.Add("EnforceContinueVarianceCheck", _enforceContinueVarianceCheck)
            _items.Add("PrintCashierReportOnAuthorise", _printCashierReportOnAuthorise)
            _items.Add("SingleAuthorisationButton", _singleAuthorisationButton)
            _items.Add("StartingFloatVarianceToleranceForReason", _startingFloatVarianceToleranceForReason)
            _items.Add("StartingFloatVarianceToleranceForNotification", _startingFloatVarianceToleranceForNotification)
            _items.Add("FloatMaximum", _floatMaximum)
            _items.Add("ShowCountByMachineForRegisterCount", _showCountByMachineForRegisterCount)
            _items.Add("PrintOnAuthoriseFilePath", _printOnAuthoriseFilePath)
            _items.Add("AllowStartingFloatVariance", _allowStartingFloatVariance)
            _items.Add("AllowSameWitness", _allowSameWitness)
            _items.Add("ClearCountIfVariance", _clearCountIfVariance)
            _items.Add("ShowTeamMemberAuthorisation", _showTeamMemberAuthorisation)
            _items.Add("ShowDeposit", _showDeposit)
            _items.Add("AllowPosIDAsRegisterNumber", _allowPosIDAsRegisterNumber)
            _items.Add("ShowLoyaltyCard", _showLoyaltyCard)
            _items.Add("ShowNonSales", _showNonSales)
            ' The mask is boxed as an Integer. Callers reading it from Items can test bits after
            ' unboxing, just as ShowCardType does on the field.
            _items.Add("ShowCardIndividual", _showCardIndividual)
            ' ShowChequeDetailButton is True here after the parameterless constructor and on
            ' Empty.
            _items.Add("ShowChequeDetailButton", _showChequeDetailButton)
            _items.Add("ShowManagerComment", _showManagerComment)
            _items.Add("AllowZeroCount", _allowZeroCount)
            _items.Add("UseStoreClose", _useStoreClose)
            _items.Add("FixedStartingFloatRecon", _fixedStartingFloatRecon)
            _items.Add("ShowStartingFloatVarianceReason", _showStartingFloatVarianceReason)
            _items.Add("CreateSkimsFromCashup", _createSkimsFromCashup)
            _items.Add("CreateChequesFromCashup", _createChequesFromCashup)
            _items.Add("UseStartingFloatFromPOS", _useStartingFloatFromPOS)
            _items.Add("ShowCashierClose", _showCashierClose)
            _items.Add("ControlVersion", _controlVersion)
            _items.Add("ShowCashierForCloseWithoutSales", _showCashierForCloseWithoutSales)
            _items.Add("ShowVouchersSales", _showVouchersSales)
            _items.Add("ShowVouchersOver", _showVouchersOver)
            _items.Add("RegisterCountIncludeSkims", _registerCountIncludeSkims)
            _items.Add("ShowCheckCount", _showCheckCount)
            _items.Add("ShowCouponCount", _showCouponCount)
            _items.Add("ShowCouponOverShort", _showCouponOverShort)
            _items.Add("ShowTotalBanking", _showTotalBanking)
            _items.Add("VarianceToleranceForReasonMinimumCharacters", _varianceToleranceForReasonMinimumCharacters)
            _items.Add("CheckIfCashupInBanking", _checkIfCashupInBanking)
            ' This is the last key. _items is assigned before the first Add, so if a later edit
            ' made an Add throw on a duplicate key, the half-filled dictionary would stay in
            ' _items and be returned by later reads.
            _items.Add("ShowContinue", _showContinue)

         End If
         ' The instance is returned directly, without copying. Repeated reads with no setter call
         ' in between return the same object, so reference comparison shows whether it was
         ' rebuilt.
         Return _items
      End Get
   End Property

   ''' <summary>
   ''' Empty is built on first access and then shared. The same instance is returned on every call,
   ''' and its properties are publicly settable, so a value changed through Empty is seen by every
   ''' later caller.
   ''' </summary>
   <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private Shared _empty As CashUpSettings
   ''' <summary>
   ''' Empty always holds a plain CashUpSettings. It is built with New CashUpSettings(), so no
   ''' override of a derived class takes part in it.
   ''' </summary>
   Public Shared ReadOnly Property Empty() As CashUpSettings
      Get
         ' This check runs on every read. Once _empty is set, nothing in this class replaces it.
         If _empty Is Nothing Then
            ' The instance starts from the field initialisers, with 0 ids, Nothing strings and
            ' ShowChequeDetailButton True. The assignments that follow overwrite those starting
            ' values.
            _empty = New CashUpSettings()
            With _empty
               ' These values are set through the properties rather than the fields. Each one that
               ' differs from the field initialiser, such as the MinValue ids, String.Empty
               ' strings and Decimal.MinValue amounts, raises OnPropertyChanged on this new
               ' object. Values equal to the initialiser raise nothing.
               .EntityID = Int64.MinValue
               ' Int32.MinValue differs from the starting 0, so this raises a CashupSettingsID
               ' change on the new instance.
               .CashupSettingsID = Int32.MinValue
               ' String.Empty replaces Nothing here. The null-aware test counts that as a change,
               ' so Description raises its event.
               .Description = String.Empty
               ' False equals the starting value, so this assignment raises nothing and leaves the
               ' field as it was.
               .UseBlindCount = False
               .UseStartingFloatCount = False
               .AllowStartingFloatSelection = False
               .ShowStartingFloatVariance = False
               .UseFixedFloat = False
               .CashCountDisplay = CByte(0)
               .AllowRelease = False
               .AllowSave = False
               .AllowManagerOverride = False
               .RecountAllowance = CByte(0)
               .RegisterCountVisible = False
               .FloatCountVisible = False
               .AllowFloatTopUp = False
               ' FloatMinimum goes from 0 to Decimal.MinValue, which is a change and raises the
               ' event.
               .FloatMinimum = Decimal.MinValue
               .FloatDenominationCutoff = String.Empty
               .FloatAutoCalculate = False
               .RegisterCountIncludesSubTotal = False
               .RegisterCountIncludesFloat = False
               .CountDisplayOrder = CByte(0)
               .VarianceToleranceForReason = Decimal.MinValue
               .VarianceToleranceForNotification = Decimal.MinValue
               .ShowTeamMember = False
               .ShowDisclaimers = False
               .ShowKPIs = False
               .ShowVerificationAuthorisation = False
               .ShowCountByMachine = CByte(0)
               .ShowCashCounted = CByte(0)
               .ShowClosingFloat = CByte(0)
               .ShowFloat = CByte(0)
               .ShowSkims = CByte(0)
               .ShowCards = CByte(0)
               .ShowCatering = CByte(0)
               .ShowVouchers = CByte(0)
               .ShowCheques = CByte(0)
               .ShowVoucherCheques = CByte(0)
               .ShowPaidIn = CByte(0)
               .ShowPaidOut = CByte(0)
               .ShowCashOut = CByte(0)
               .ShowGiftCertificatesSold = CByte(0)
               .ShowGiftCertificatesRedeemed = CByte(0)
               .ShowTotalTendered = CByte(0)
               .ShowSales = CByte(0)
               .ShowCashOverShort = CByte(0)
               .ShowCashOverShortDetail = False
               .ShowBankingEnvelope = CByte(0)
               .ShowVarianceExplanation = False
               .AllowSalesRefresh = False
               ' String.Empty replaces Nothing here too, so Empty's paths are String.Empty, while
               ' a reader load without those columns gives Nothing.
               .PrintOnVarianceFilePath = String.Empty
               .ShowFinalMessage = False
               .ShowFinalMessageOnDepositThreshold = False
               .UseBlindCountForStartingFloat = False
               .ShowReport = False
               .AllowDepositListRefresh = False
               .AllowManualTeamMember = False
               .SyncOffline = False
               .EnforceContinueVarianceCheck = False
               .PrintCashierReportOnAuthorise = False
               .SingleAuthorisationButton = False
               .StartingFloatVarianceToleranceForReason = Decimal.MinValue
               .StartingFloatVarianceToleranceForNotification = Decimal.MinValue
               ' FloatMaximum on Empty equals FloatMinimum, since both are Decimal.MinValue.
               .FloatMaximum = Decimal.MinValue
               .ShowCountByMachineForRegisterCount = False
               .PrintOnAuthoriseFilePath = String.Empty
               .AllowStartingFloatVariance = False
               .AllowSameWitness = False
               .ClearCountIfVariance = False
               .ShowTeamMemberAuthorisation = False
               .ShowDeposit = CByte(0)
               .AllowPosIDAsRegisterNumber = False
               .ShowLoyaltyCard = CByte(0)
               .ShowNonSales = CByte(0)
               ' With 0, ShowCardType returns False for every card on Empty.
               .ShowCardIndividual = 0
               ' True equals the field initialiser, so this assignment raises no event on the new
               ' instance.
               .ShowChequeDetailButton = True
               .ShowManagerComment = False
               .AllowZeroCount = False
               .UseStoreClose = False
               .FixedStartingFloatRecon = False
               .ShowStartingFloatVarianceReason = False
               .CreateSkimsFromCashup = False
               .CreateChequesFromCashup = False
               .UseStartingFloatFromPOS = False
               .ShowCashierClose = False
               ' 0 equals the starting value, so ControlVersion raises no event.
               .ControlVersion = CByte(0)
               .ShowCashierForCloseWithoutSales = False
               .ShowVouchersSales = CByte(0)
               .ShowVouchersOver = CByte(0)
               .RegisterCountIncludeSkims = CByte(0)
               .ShowCheckCount = CByte(0)
               .ShowCouponCount = CByte(0)
               .ShowCouponOverShort = False
               .ShowTotalBanking = False
               ' 0 here matches the Integer initialiser, so no event is raised.
               .VarianceToleranceForReasonMinimumCharacters = 0
               .CheckIfCashupInBanking = False
               ' After the last assignment, _items is still Nothing, because the setters that ran
               ' only ever set it to Nothing. Empty's Items is built on its first read.
               .ShowContinue = False
            End With
         End If
         ' Every caller gets this same instance. Changing a property on it changes what every
         ' later Empty read sees.
         Return _empty
      End Get
   End Property

   ''' <summary>
   ''' Builds a new collection by reflection on every call, in the same order as Items and the
   ''' constructors. GetProperty returns Nothing for a misspelled or removed name, and that Nothing
   ''' is passed to Add rather than failing here.
   ''' </summary>
   Public Shared Function PropertyInformation() As PropertyInfoCollection
      ' A new collection is created on each call. Callers can modify their copy without affecting
      ' another caller's.
      Dim pic As New PropertyInfoCollection()
      ' The type is fixed as CashUpSettings, so a derived class still gets this class's
      ' PropertyInfo objects. Reflection calls through them still dispatch to any override of an
      ' Overridable property.
      Dim ty As Type = GetType(CashUpSettings)
      ' GetProperty(String) matches the name case-sensitively among public properties. "entityid"
      ' would return Nothing.
      pic.Add(ty.GetProperty("EntityID"))
      pic.Add(ty.GetProperty("CashupSettingsID"))
      ' The string here must match the property name exactly. It is also the Items key and the
      ' column name the loaders read.
      pic.Add(ty.GetProperty("Description"))
      pic.Add(ty.GetProperty("UseBlindCount"))
      pic.Add(ty.GetProperty("UseStartingFloatCount"))
      pic.Add(ty.GetProperty("AllowStartingFloatSelection"))
      pic.Add(ty.GetProperty("ShowStartingFloatVariance"))
      pic.Add(ty.GetProperty("UseFixedFloat"))
      pic.Add(ty.GetProperty("CashCountDisplay"))
      pic.Add(ty.GetProperty("AllowRelease"))
      pic.Add(ty.GetProperty("AllowSave"))
      pic.Add(ty.GetProperty("AllowManagerOverride"))
      pic.Add(ty.GetProperty("RecountAllowance"))
      pic.Add(ty.GetProperty("RegisterCountVisible"))
      pic.Add(ty.GetProperty("FloatCountVisible"))
      pic.Add(ty.GetProperty("AllowFloatTopUp"))
      pic.Add(ty.GetProperty("FloatMinimum"))
      pic.Add(ty.GetProperty("FloatDenominationCutoff"))
      pic.Add(ty.GetProperty("FloatAutoCalculate"))
      pic.Add(ty.GetProperty("RegisterCountIncludesSubTotal"))
      pic.Add(ty.GetProperty("RegisterCountIncludesFloat"))
      pic.Add(ty.GetProperty("CountDisplayOrder"))
      pic.Add(ty.GetProperty("VarianceToleranceForReason"))
      pic.Add(ty.GetProperty("VarianceToleranceForNotification"))
      pic.Add(ty.GetProperty("ShowTeamMember"))
      pic.Add(ty.GetProperty("ShowDisclaimers"))
      pic.Add(ty.GetProperty("ShowKPIs"))
      pic.Add(ty.GetProperty("ShowVerificationAuthorisation"))
      pic.Add(ty.GetProperty("ShowCountByMachine"))
      pic.Add(ty.GetProperty("ShowCashCounted"))
      pic.Add(ty.GetProperty("ShowClosingFloat"))
      pic.Add(ty.GetProperty("ShowFloat"))
      pic.Add(ty.GetProperty("ShowSkims"))
      pic.Add(ty.GetProperty("ShowCards"))
      pic.Add(ty.GetProperty("ShowCatering"))
      pic.Add(ty.GetProperty("ShowVouchers"))
      pic.Add(ty.GetProperty("ShowCheques"))
      pic.Add(ty.GetProperty("ShowVoucherCheques"))
      pic.Add(ty.GetProperty("ShowPaidIn"))
      pic.Add(ty.GetProperty("ShowPaidOut"))
      pic.Add(ty.GetProperty("ShowCashOut"))
      pic.Add(ty.GetProperty("ShowGiftCertificatesSold"))
      pic.Add(ty.GetProperty("ShowGiftCertificatesRedeemed"))
      pic.Add(ty.GetProperty("ShowTotalTendered"))
      pic.Add(ty.GetProperty("ShowSales"))
      pic.Add(ty.GetProperty("ShowCashOverShort"))
      pic.Add(ty.GetProperty("ShowCashOverShortDetail"))
      pic.Add(ty.GetProperty("ShowBankingEnvelope"))
      pic.Add(ty.GetProperty("ShowVarianceExplanation"))
      pic.Add(ty.GetProperty("AllowSalesRefresh"))
      pic.Add(ty.GetProperty("PrintOnVarianceFilePath"))
      pic.Add(ty.GetProperty("ShowFinalMessage"))
      pic.Add(ty.GetProperty("ShowFinalMessageOnDepositThreshold"))
      pic.Add(ty.GetProperty("UseBlindCountForStartingFloat"))
      pic.Add(ty.GetProperty("ShowReport"))
      pic.Add(ty.GetProperty("AllowDepositListRefresh"))
      pic.Add(ty.GetProperty("AllowManualTeamMember"))
      pic.Add(ty.GetProperty("SyncOffline"))
      pic.Add(ty.GetProperty("EnforceContinueVarianceCheck"))
      pic.Add(ty.GetProperty("PrintCashierReportOnAuthorise"))
      pic.Add(ty.GetProperty("SingleAuthorisationButton"))
      pic.Add(ty.GetProperty("StartingFloatVarianceToleranceForReason"))
      pic.Add(ty.GetProperty("StartingFloatVarianceToleranceForNotification"))
      ' FloatMaximum appears here, late in the list, in the same place as in Items and the full
      ' constructor.
      pic.Add(ty.GetProperty("FloatMaximum"))
      pic.Add(ty.GetProperty("ShowCountByMachineForRegisterCount"))
      pic.Add(ty.GetProperty("PrintOnAuthoriseFilePath"))
      pic.Add(ty.GetProperty("AllowStartingFloatVariance"))
      pic.Add(ty.GetProperty("AllowSameWitness"))
      pic.Add(ty.GetProperty("ClearCountIfVariance"))
      pic.Add(ty.GetProperty("ShowTeamMemberAuthorisation"))
      pic.Add(ty.GetProperty("ShowDeposit"))
      pic.Add(ty.GetProperty("AllowPosIDAsRegisterNumber"))
      pic.Add(ty.GetProperty("ShowLoyaltyCard"))
      pic.Add(ty.GetProperty("ShowNonSales"))
      ' ShowCardIndividual is listed as an Integer property. ShowCardType and
      ' CalculateShowCardIndividualSetting are methods, so they are not part of this list.
      pic.Add(ty.GetProperty("ShowCardIndividual"))
      pic.Add(ty.GetProperty("ShowChequeDetailButton"))
      pic.Add(ty.GetProperty("ShowManagerComment"))
      pic.Add(ty.GetProperty("AllowZeroCount"))
      pic.Add(ty.GetProperty("UseStoreClose"))
      pic.Add(ty.GetProperty("FixedStartingFloatRecon"))
      pic.Add(ty.GetProperty("ShowStartingFloatVarianceReason"))
      pic.Add(ty.GetProperty("CreateSkimsFromCashup"))
      pic.Add(ty.GetProperty("CreateChequesFromCashup"))
      pic.Add(ty.GetProperty("UseStartingFloatFromPOS"))
      pic.Add(ty.GetProperty("ShowCashierClose"))
      pic.Add(ty.GetProperty("ControlVersion"))
      pic.Add(ty.GetProperty("ShowCashierForCloseWithoutSales"))
      pic.Add(ty.GetProperty("ShowVouchersSales"))
      pic.Add(ty.GetProperty("ShowVouchersOver"))
      pic.Add(ty.GetProperty("RegisterCountIncludeSkims"))
      pic.Add(ty.GetProperty("ShowCheckCount"))
      pic.Add(ty.GetProperty("ShowCouponCount"))
      pic.Add(ty.GetProperty("ShowCouponOverShort"))
      pic.Add(ty.GetProperty("ShowTotalBanking"))
      pic.Add(ty.GetProperty("VarianceToleranceForReasonMinimumCharacters"))
      pic.Add(ty.GetProperty("CheckIfCashupInBanking"))
      ' This is the last entry. A new setting is added after it in the same position as in Items,
      ' to keep the lists aligned.
      pic.Add(ty.GetProperty("ShowContinue"))
      ' The collection returned holds one entry per Add call above, in that order.
      Return pic
   End Function

   ''' <summary>
	''' Provides an alternate PropertyInformation list to be used for a view.
	''' </summary>
   Public Shared Function ReaderPropertyInformation() As PropertyInfoCollection

		' Returns exactly the PropertyInformation list, as a new collection on each call.
		Return CashUpSettings.PropertyInformation()

	End Function

#End Region 'Public Methods 

End Class 'CashUpSettings
