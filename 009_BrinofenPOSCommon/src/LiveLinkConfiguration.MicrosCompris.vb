' Wraps Micros and Compris application settings as shared, strongly typed properties on the
' partial LiveLinkConfiguration class, so callers never handle raw keys. Each setting follows one
' pattern. A read-write property's getter calls a typed Get*Value helper on MxAppSettingsBase with
' a fixed key and a literal second argument, and its setter calls the matching Set*Value helper
' with the same key. All but the last setting also have a read-only _KeyExists companion that
' queries Provider.AppSettings directly. Nothing is cached or held here: every access goes through
' MxAppSettingsBase, so every caller in the process shares one store, and no call order between
' properties is required.
Imports Brinofen.Configuration

Partial Public NotInheritable Class LiveLinkConfiguration
    Inherits MxAppSettingsBase

    ''' <summary>
    ''' Boolean setting under the key "MicrosTaxTypeEnabled", with False as the getter's second
    ''' argument. The same key literal is repeated in the getter, the setter and the _KeyExists
    ''' companion, so renaming a key means editing all three places. Otherwise reads, writes and
    ''' presence checks would address different entries.
    ''' </summary>
    Public Shared Property MicrosTaxTypeEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosTaxTypeEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosTaxTypeEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Indexes Provider.AppSettings by the key and compares the result with Nothing instead of
    ''' calling GetBooleanValue. It therefore reports whether the entry is present regardless of
    ''' what text it holds, which the Boolean getter cannot show by itself.
    ''' </summary>
    Public Shared ReadOnly Property MicrosTaxTypeEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosTaxTypeEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean for the item-discount tax setting, with False passed as the getter's second
    ''' argument. Its key literal also appears in the setter and the companion below, and the three
    ''' must stay identical.
    ''' </summary>
    Public Shared Property MicrosRemoveItemDiscountTaxFromItemTax() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosRemoveItemDiscountTaxFromItemTax", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosRemoveItemDiscountTaxFromItemTax", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence test for the key above, done straight against Provider.AppSettings. It never
    ''' converts the value, so a present but non-Boolean entry still yields True.
    ''' </summary>
    Public Shared ReadOnly Property MicrosRemoveItemDiscountTaxFromItemTax_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosRemoveItemDiscountTaxFromItemTax") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosModifiersEnabled", read through GetBooleanValue with False as the
    ''' second argument and written through SetBooleanValue.
    ''' </summary>
    Public Shared Property MicrosModifiersEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosModifiersEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosModifiersEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of "MicrosModifiersEnabled" in Provider.AppSettings, independent of the value
    ''' stored there.
    ''' </summary>
    Public Shared ReadOnly Property MicrosModifiersEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosModifiersEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosModifiersWithValueAsNormalItems", with second argument False. It is a
    ''' separate key from MicrosModifiersEnabled; nothing in this file links the two, so each is
    ''' read and written on its own.
    ''' </summary>
    Public Shared Property MicrosModifiersWithValueAsNormalItems() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosModifiersWithValueAsNormalItems", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosModifiersWithValueAsNormalItems", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for "MicrosModifiersWithValueAsNormalItems", made directly on the provider
    ''' without value conversion.
    ''' </summary>
    Public Shared ReadOnly Property MicrosModifiersWithValueAsNormalItems_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosModifiersWithValueAsNormalItems") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosAlternateClerkID", with False as the getter's second argument. The
    ''' setter writes through to the shared store, so the change is visible to every reader in the
    ''' process.
    ''' </summary>
    Public Shared Property MicrosAlternateClerkID() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosAlternateClerkID", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosAlternateClerkID", value)
        End Set
    End Property

    ''' <summary>
    ''' True when Provider.AppSettings returns an entry for "MicrosAlternateClerkID", whatever its
    ''' contents.
    ''' </summary>
    Public Shared ReadOnly Property MicrosAlternateClerkID_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosAlternateClerkID") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosIncrementTransactionCountForNoSale", second argument False. It is
    ''' independent of the cancelled-sale counterpart further down, which uses its own key.
    ''' </summary>
    Public Shared Property MicrosIncrementTransactionCountForNoSale() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosIncrementTransactionCountForNoSale", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosIncrementTransactionCountForNoSale", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the no-sale key, checked without reading its value.
    ''' </summary>
    Public Shared ReadOnly Property MicrosIncrementTransactionCountForNoSale_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosIncrementTransactionCountForNoSale") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String setting whose getter passes "chk_paid_ttl" as the second argument. The key literal
    ''' must match the stored key exactly as written, including its spelling, in all three places it
    ''' appears; correcting it in only one would split reads from writes.
    ''' </summary>
    Public Shared Property MicrosDayTotalComparisionField() As String
        Get
            Return MxAppSettingsBase.GetStringValue("MicrosDayTotalComparisionField", "chk_paid_ttl")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("MicrosDayTotalComparisionField", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for the day-total key, using the same literal spelling as the getter and
    ''' setter.
    ''' </summary>
    Public Shared ReadOnly Property MicrosDayTotalComparisionField_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosDayTotalComparisionField") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosItemVoidEnabled", read with False as the second argument.
    ''' </summary>
    Public Shared Property MicrosItemVoidEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosItemVoidEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosItemVoidEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence test for "MicrosItemVoidEnabled", done on Provider.AppSettings directly.
    ''' </summary>
    Public Shared ReadOnly Property MicrosItemVoidEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosItemVoidEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosModifierPrefixEnabled", second argument False.
    ''' </summary>
    Public Shared Property MicrosModifierPrefixEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosModifierPrefixEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosModifierPrefixEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Reports whether "MicrosModifierPrefixEnabled" is present, not what it holds.
    ''' </summary>
    Public Shared ReadOnly Property MicrosModifierPrefixEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosModifierPrefixEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosStoredValueValidationEnabled", with False as the getter's second
    ''' argument and written back through SetBooleanValue.
    ''' </summary>
    Public Shared Property MicrosStoredValueValidationEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosStoredValueValidationEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosStoredValueValidationEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the stored-value validation key in Provider.AppSettings.
    ''' </summary>
    Public Shared ReadOnly Property MicrosStoredValueValidationEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosStoredValueValidationEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosIgnorePriceOverrideLevelEnabled", second argument False.
    ''' </summary>
    Public Shared Property MicrosIgnorePriceOverrideLevelEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosIgnorePriceOverrideLevelEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosIgnorePriceOverrideLevelEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for the price-override key, without conversion.
    ''' </summary>
    Public Shared ReadOnly Property MicrosIgnorePriceOverrideLevelEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosIgnorePriceOverrideLevelEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosIncrementTransactionCountForCancelledSale", second argument False. It
    ''' sits beside MicrosCancelledSaleEnabled below, but each has its own key and neither property
    ''' reads the other.
    ''' </summary>
    Public Shared Property MicrosIncrementTransactionCountForCancelledSale() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosIncrementTransactionCountForCancelledSale", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosIncrementTransactionCountForCancelledSale", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the cancelled-sale counting key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosIncrementTransactionCountForCancelledSale_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosIncrementTransactionCountForCancelledSale") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosCancelledSaleEnabled", with False as the getter's second argument.
    ''' </summary>
    Public Shared Property MicrosCancelledSaleEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosCancelledSaleEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosCancelledSaleEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of "MicrosCancelledSaleEnabled", checked directly on the provider.
    ''' </summary>
    Public Shared ReadOnly Property MicrosCancelledSaleEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosCancelledSaleEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosApplyTransactionDiscountToItems", second argument False.
    ''' </summary>
    Public Shared Property MicrosApplyTransactionDiscountToItems() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosApplyTransactionDiscountToItems", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosApplyTransactionDiscountToItems", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence test for the transaction-discount key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosApplyTransactionDiscountToItems_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosApplyTransactionDiscountToItems") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String field name under "MicrosFirstNameField", with "first_name" as the getter's second
    ''' argument. The setter replaces the whole stored string.
    ''' </summary>
    Public Shared Property MicrosFirstNameField() As String
        Get
            Return MxAppSettingsBase.GetStringValue("MicrosFirstNameField", "first_name")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("MicrosFirstNameField", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of "MicrosFirstNameField", which tells a caller whether an entry exists at all.
    ''' </summary>
    Public Shared ReadOnly Property MicrosFirstNameField_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosFirstNameField") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String under "MicrosLastNameField", with "last_name" as the second argument. It mirrors the
    ''' first-name setting above but uses a separate key.
    ''' </summary>
    Public Shared Property MicrosLastNameField() As String
        Get
            Return MxAppSettingsBase.GetStringValue("MicrosLastNameField", "last_name")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("MicrosLastNameField", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of "MicrosLastNameField" in Provider.AppSettings.
    ''' </summary>
    Public Shared ReadOnly Property MicrosLastNameField_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosLastNameField") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosAlternateCheckClosedTimeEnabled", second argument False.
    ''' </summary>
    Public Shared Property MicrosAlternateCheckClosedTimeEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosAlternateCheckClosedTimeEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosAlternateCheckClosedTimeEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for the alternate closed-time key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosAlternateCheckClosedTimeEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosAlternateCheckClosedTimeEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosIgnoreSkipItems", second argument False.
    ''' </summary>
    Public Shared Property MicrosIgnoreSkipItems() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosIgnoreSkipItems", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosIgnoreSkipItems", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of "MicrosIgnoreSkipItems", independent of its value.
    ''' </summary>
    Public Shared ReadOnly Property MicrosIgnoreSkipItems_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosIgnoreSkipItems") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosSequenceValidationEnabled", second argument False.
    ''' </summary>
    Public Shared Property MicrosSequenceValidationEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosSequenceValidationEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosSequenceValidationEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence test for the sequence-validation key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosSequenceValidationEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosSequenceValidationEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Integer setting read through GetIntegerValue with -1 as the second argument. The first
    ''' Integer in the class, it uses the integer helpers rather than the Boolean or String ones, so
    ''' changing its type means changing both the getter and setter calls.
    ''' </summary>
    Public Shared Property MicrosGiftCardRevenueCentre() As Integer
        Get
            Return MxAppSettingsBase.GetIntegerValue("MicrosGiftCardRevenueCentre", -1)
        End Get
        Set(value As Integer)
            MxAppSettingsBase.SetIntegerValue("MicrosGiftCardRevenueCentre", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of "MicrosGiftCardRevenueCentre", checked without integer conversion, so a present
    ''' non-numeric entry still reports True.
    ''' </summary>
    Public Shared ReadOnly Property MicrosGiftCardRevenueCentre_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosGiftCardRevenueCentre") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String whose getter's second argument, "701=SVC;702=PNC", is written as two name=value pairs
    ''' joined by a semicolon: 701 with SVC and 702 with PNC. The setter stores the whole string
    ''' under one key, so adding or changing a single pair means writing the complete list again.
    ''' </summary>
    Public Shared Property MicrosGiftCardPaymentTypeMapping() As String
        Get
            Return MxAppSettingsBase.GetStringValue("MicrosGiftCardPaymentTypeMapping", "701=SVC;702=PNC")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("MicrosGiftCardPaymentTypeMapping", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the gift-card payment mapping key, regardless of its contents.
    ''' </summary>
    Public Shared ReadOnly Property MicrosGiftCardPaymentTypeMapping_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosGiftCardPaymentTypeMapping") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosOverrideGiftCardPaymentType", second argument False. This file does not
    ''' connect it to the mapping string above.
    ''' </summary>
    Public Shared Property MicrosOverrideGiftCardPaymentType() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosOverrideGiftCardPaymentType", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosOverrideGiftCardPaymentType", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for the gift-card override key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosOverrideGiftCardPaymentType_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosOverrideGiftCardPaymentType") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String whose second argument lists five semicolon-separated name=number pairs: Carryout=1,
    ''' Delivery=2, EatIn=3, OnlineDelivery=5 and OnlinePickup=6. The number 4 does not appear in
    ''' it. The setter overwrites the whole list, not individual pairs.
    ''' </summary>
    Public Shared Property MicrosServiceTypeMapping() As String
        Get
            Return MxAppSettingsBase.GetStringValue("MicrosServiceTypeMapping", "Carryout=1;Delivery=2;EatIn=3;OnlineDelivery=5;OnlinePickup=6")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("MicrosServiceTypeMapping", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of "MicrosServiceTypeMapping", which shows whether the stored list or the getter's
    ''' second argument is in play.
    ''' </summary>
    Public Shared ReadOnly Property MicrosServiceTypeMapping_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosServiceTypeMapping") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String under "MicrosCombineServiceTypeMapping", with an empty string as the getter's second
    ''' argument.
    ''' </summary>
    Public Shared Property MicrosCombineServiceTypeMapping() As String
        Get
            Return MxAppSettingsBase.GetStringValue("MicrosCombineServiceTypeMapping", "")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("MicrosCombineServiceTypeMapping", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence test for the combine-service-type key; an entry holding an empty string still
    ''' reports True.
    ''' </summary>
    Public Shared ReadOnly Property MicrosCombineServiceTypeMapping_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosCombineServiceTypeMapping") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosServiceTypeEnabled", second argument False. It is read independently of
    ''' the two mapping strings above.
    ''' </summary>
    Public Shared Property MicrosServiceTypeEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosServiceTypeEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosServiceTypeEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of "MicrosServiceTypeEnabled" in Provider.AppSettings.
    ''' </summary>
    Public Shared ReadOnly Property MicrosServiceTypeEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosServiceTypeEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String whose second argument has five name=number pairs numbered 0 to 4 in order: Unknown=0,
    ''' DigitalTransactions=1, PhoneTransactions=2, CallCentreTransactions=3 and
    ''' InStoreTransaction=4. A stored value replaces the entire string.
    ''' </summary>
    Public Shared Property MicrosOrderChannelMapping() As String
        Get
            Return MxAppSettingsBase.GetStringValue("MicrosOrderChannelMapping", "Unknown=0;DigitalTransactions=1;PhoneTransactions=2;CallCentreTransactions=3;InStoreTransaction=4")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("MicrosOrderChannelMapping", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the order-channel mapping key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosOrderChannelMapping_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosOrderChannelMapping") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosOrderChannelEnabled", second argument False.
    ''' </summary>
    Public Shared Property MicrosOrderChannelEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosOrderChannelEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosOrderChannelEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for "MicrosOrderChannelEnabled".
    ''' </summary>
    Public Shared ReadOnly Property MicrosOrderChannelEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosOrderChannelEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosItemMappingEnabled", second argument False. The three family-group list
    ''' strings that follow use separate keys and are not read here.
    ''' </summary>
    Public Shared Property MicrosItemMappingEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosItemMappingEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosItemMappingEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of "MicrosItemMappingEnabled", without value conversion.
    ''' </summary>
    Public Shared ReadOnly Property MicrosItemMappingEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosItemMappingEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String under "MicrosItemMappingBaseFamilyGroupSeqList", with an empty string as the second
    ''' argument. Like the variety and topping lists below, it is stored and returned as one string.
    ''' </summary>
    Public Shared Property MicrosItemMappingBaseFamilyGroupSeqList() As String
        Get
            Return MxAppSettingsBase.GetStringValue("MicrosItemMappingBaseFamilyGroupSeqList", "")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("MicrosItemMappingBaseFamilyGroupSeqList", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the base family-group list key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosItemMappingBaseFamilyGroupSeqList_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosItemMappingBaseFamilyGroupSeqList") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String under "MicrosItemMappingVarietyFamilyGroupSeqList", second argument empty.
    ''' </summary>
    Public Shared Property MicrosItemMappingVarietyFamilyGroupSeqList() As String
        Get
            Return MxAppSettingsBase.GetStringValue("MicrosItemMappingVarietyFamilyGroupSeqList", "")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("MicrosItemMappingVarietyFamilyGroupSeqList", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence test for the variety list key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosItemMappingVarietyFamilyGroupSeqList_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosItemMappingVarietyFamilyGroupSeqList") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String under "MicrosItemMappingToppingFamilyGroupSeqList", second argument empty.
    ''' </summary>
    Public Shared Property MicrosItemMappingToppingFamilyGroupSeqList() As String
        Get
            Return MxAppSettingsBase.GetStringValue("MicrosItemMappingToppingFamilyGroupSeqList", "")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("MicrosItemMappingToppingFamilyGroupSeqList", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the topping list key; true even when the stored list is empty.
    ''' </summary>
    Public Shared ReadOnly Property MicrosItemMappingToppingFamilyGroupSeqList_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosItemMappingToppingFamilyGroupSeqList") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosItemUseObjectNumber", second argument False. It is separate from the
    ''' register-ID setting below, which has its own key.
    ''' </summary>
    Public Shared Property MicrosItemUseObjectNumber() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosItemUseObjectNumber", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosItemUseObjectNumber", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for "MicrosItemUseObjectNumber".
    ''' </summary>
    Public Shared ReadOnly Property MicrosItemUseObjectNumber_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosItemUseObjectNumber") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosRegisterIdUseObjectNumber", second argument False.
    ''' </summary>
    Public Shared Property MicrosRegisterIdUseObjectNumber() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosRegisterIdUseObjectNumber", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosRegisterIdUseObjectNumber", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the register-ID key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosRegisterIdUseObjectNumber_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosRegisterIdUseObjectNumber") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosProcessDrawerSkims", second argument False.
    ''' </summary>
    Public Shared Property MicrosProcessDrawerSkims() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosProcessDrawerSkims", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosProcessDrawerSkims", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for "MicrosProcessDrawerSkims".
    ''' </summary>
    Public Shared ReadOnly Property MicrosProcessDrawerSkims_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosProcessDrawerSkims") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String under "MicrosDrawerSkimNameField", with "Cash Pull" as the getter's second argument.
    ''' The embedded space is part of the literal.
    ''' </summary>
    Public Shared Property MicrosDrawerSkimNameField() As String
        Get
            Return MxAppSettingsBase.GetStringValue("MicrosDrawerSkimNameField", "Cash Pull")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("MicrosDrawerSkimNameField", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the drawer-skim name key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosDrawerSkimNameField_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosDrawerSkimNameField") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosSpeedOfServiceEnabled", second argument False. The matching
    ''' waiting-window integer further down uses its own key.
    ''' </summary>
    Public Shared Property MicrosSpeedOfServiceEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosSpeedOfServiceEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosSpeedOfServiceEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for "MicrosSpeedOfServiceEnabled".
    ''' </summary>
    Public Shared ReadOnly Property MicrosSpeedOfServiceEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosSpeedOfServiceEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosGetDeliveryDetailEnabled", second argument False.
    ''' </summary>
    Public Shared Property MicrosGetDeliveryDetailEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosGetDeliveryDetailEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosGetDeliveryDetailEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the delivery-detail key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosGetDeliveryDetailEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosGetDeliveryDetailEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Integer under "MicrosWaitingWindowForDeliveryInfo", read with 180 as the second argument and
    ''' written through SetIntegerValue.
    ''' </summary>
    Public Shared Property MicrosWaitingWindowForDeliveryInfo() As Integer
        Get
            Return MxAppSettingsBase.GetIntegerValue("MicrosWaitingWindowForDeliveryInfo", 180)
        End Get
        Set(value As Integer)
            MxAppSettingsBase.SetIntegerValue("MicrosWaitingWindowForDeliveryInfo", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence test for the delivery waiting-window key, done without parsing the value.
    ''' </summary>
    Public Shared ReadOnly Property MicrosWaitingWindowForDeliveryInfo_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosWaitingWindowForDeliveryInfo") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Integer under "MicrosWaitingWindowForSpeedOfServiceInfo", with 10 as the second argument. It
    ''' is a different key and literal from the delivery window above, so the two are changed
    ''' separately.
    ''' </summary>
    Public Shared Property MicrosWaitingWindowForSpeedOfServiceInfo() As Integer
        Get
            Return MxAppSettingsBase.GetIntegerValue("MicrosWaitingWindowForSpeedOfServiceInfo", 10)
        End Get
        Set(value As Integer)
            MxAppSettingsBase.SetIntegerValue("MicrosWaitingWindowForSpeedOfServiceInfo", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the speed-of-service waiting-window key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosWaitingWindowForSpeedOfServiceInfo_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosWaitingWindowForSpeedOfServiceInfo") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "MicrosVoidAndReturnReasonsEnabled", second argument False.
    ''' </summary>
    Public Shared Property MicrosVoidAndReturnReasonsEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosVoidAndReturnReasonsEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosVoidAndReturnReasonsEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for the void and return reasons key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosVoidAndReturnReasonsEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosVoidAndReturnReasonsEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String under "MicrosSurchargeCategoryIdFilter", with an empty string as the second argument.
    ''' </summary>
    Public Shared Property MicrosSurchargeCategoryIdFilter() As String
        Get
            Return MxAppSettingsBase.GetStringValue("MicrosSurchargeCategoryIdFilter", "")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("MicrosSurchargeCategoryIdFilter", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the surcharge filter key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosSurchargeCategoryIdFilter_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosSurchargeCategoryIdFilter") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String under "MicrosSurchargeCategoryMapping", with an empty string as the second argument.
    ''' It is read independently of the filter above.
    ''' </summary>
    Public Shared Property MicrosSurchargeCategoryMapping() As String
        Get
            Return MxAppSettingsBase.GetStringValue("MicrosSurchargeCategoryMapping", "")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("MicrosSurchargeCategoryMapping", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the surcharge mapping key.
    ''' </summary>
    Public Shared ReadOnly Property MicrosSurchargeCategoryMapping_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosSurchargeCategoryMapping") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' The only Boolean getter in this class that passes True rather than False as its second
    ''' argument. Anyone aligning defaults across settings must keep this difference in mind.
    ''' </summary>
    Public Shared Property MicrosAddSurchargeAsSalesItem() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("MicrosAddSurchargeAsSalesItem", True)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("MicrosAddSurchargeAsSalesItem", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of "MicrosAddSurchargeAsSalesItem", which shows whether a stored entry exists
    ''' alongside the getter's True argument.
    ''' </summary>
    Public Shared ReadOnly Property MicrosAddSurchargeAsSalesItem_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("MicrosAddSurchargeAsSalesItem") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Compris settings start here and follow the same key-literal pattern. Their keys begin with
    ''' "Compris" instead of "Micros", with False as this getter's second argument.
    ''' </summary>
    Public Shared Property ComprisEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("ComprisEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("ComprisEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for "ComprisEnabled".
    ''' </summary>
    Public Shared ReadOnly Property ComprisEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("ComprisEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String under "ComprisVariantType", with "Compris" as the second argument.
    ''' </summary>
    Public Shared Property ComprisVariantType() As String
        Get
            Return MxAppSettingsBase.GetStringValue("ComprisVariantType", "Compris")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("ComprisVariantType", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the variant-type key.
    ''' </summary>
    Public Shared ReadOnly Property ComprisVariantType_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("ComprisVariantType") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "ComprisGatewayEnabled", second argument False.
    ''' </summary>
    Public Shared Property ComprisGatewayEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("ComprisGatewayEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("ComprisGatewayEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for "ComprisGatewayEnabled".
    ''' </summary>
    Public Shared ReadOnly Property ComprisGatewayEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("ComprisGatewayEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Integer under "ComprisPollInterval", with 5 as the getter's second argument.
    ''' </summary>
    Public Shared Property ComprisPollInterval() As Integer
        Get
            Return MxAppSettingsBase.GetIntegerValue("ComprisPollInterval", 5)
        End Get
        Set(value As Integer)
            MxAppSettingsBase.SetIntegerValue("ComprisPollInterval", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the poll-interval key, without integer parsing.
    ''' </summary>
    Public Shared ReadOnly Property ComprisPollInterval_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("ComprisPollInterval") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String path under "ComprisXMLFilePath", with an empty string as the second argument.
    ''' </summary>
    Public Shared Property ComprisXMLFilePath() As String
        Get
            Return MxAppSettingsBase.GetStringValue("ComprisXMLFilePath", "")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("ComprisXMLFilePath", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the XML file path key; an entry holding an empty path still counts as present.
    ''' </summary>
    Public Shared ReadOnly Property ComprisXMLFilePath_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("ComprisXMLFilePath") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "ComprisListenerEnabled", second argument False.
    ''' </summary>
    Public Shared Property ComprisListenerEnabled() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("ComprisListenerEnabled", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("ComprisListenerEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for "ComprisListenerEnabled".
    ''' </summary>
    Public Shared ReadOnly Property ComprisListenerEnabled_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("ComprisListenerEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String field name under "ComprisSalesItemPLUCodeIdField", with "ext-link-id" as the second
    ''' argument. It is paired by name with the PLU code field below, but the two keys are separate.
    ''' </summary>
    Public Shared Property ComprisSalesItemPLUCodeIdField() As String
        Get
            Return MxAppSettingsBase.GetStringValue("ComprisSalesItemPLUCodeIdField", "ext-link-id")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("ComprisSalesItemPLUCodeIdField", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the PLU code ID field key.
    ''' </summary>
    Public Shared ReadOnly Property ComprisSalesItemPLUCodeIdField_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("ComprisSalesItemPLUCodeIdField") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String under "ComprisSalesItemPLUCodeField", with "Description" as the second argument.
    ''' </summary>
    Public Shared Property ComprisSalesItemPLUCodeField() As String
        Get
            Return MxAppSettingsBase.GetStringValue("ComprisSalesItemPLUCodeField", "Description")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("ComprisSalesItemPLUCodeField", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for the PLU code field key.
    ''' </summary>
    Public Shared ReadOnly Property ComprisSalesItemPLUCodeField_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("ComprisSalesItemPLUCodeField") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String path under "ComprisActiveConfigFile". Visual Basic string literals do not treat the
    ''' backslash as an escape, so "C:\stdnet.ini" is taken character for character.
    ''' </summary>
    Public Shared Property ComprisActiveConfigFile() As String
        Get
            Return MxAppSettingsBase.GetStringValue("ComprisActiveConfigFile", "C:\stdnet.ini")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("ComprisActiveConfigFile", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the active config file key.
    ''' </summary>
    Public Shared ReadOnly Property ComprisActiveConfigFile_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("ComprisActiveConfigFile") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String path under "ComprisActiveCurDayFile", whose second argument is likewise a literal
    ''' Windows path with unescaped backslashes.
    ''' </summary>
    Public Shared Property ComprisActiveCurDayFile() As String
        Get
            Return MxAppSettingsBase.GetStringValue("ComprisActiveCurDayFile", "C:\BACKROOM\CONSOL\CurDay.INF")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("ComprisActiveCurDayFile", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of the current-day file key.
    ''' </summary>
    Public Shared ReadOnly Property ComprisActiveCurDayFile_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("ComprisActiveCurDayFile") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String under "ComprisActiveAccessCode". The setter writes the value through SetStringValue
    ''' into the same shared store as every other setting here.
    ''' </summary>
    Public Shared Property ComprisActiveAccessCode() As String
        Get
            Return MxAppSettingsBase.GetStringValue("ComprisActiveAccessCode", "ACCESS_CODE_PLACEHOLDER")
        End Get
        Set(value As String)
            MxAppSettingsBase.SetStringValue("ComprisActiveAccessCode", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for the access-code key, made without reading its value.
    ''' </summary>
    Public Shared ReadOnly Property ComprisActiveAccessCode_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("ComprisActiveAccessCode") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean under "ComprisActiveAvailable", second argument False.
    ''' </summary>
    Public Shared Property ComprisActiveAvailable() As Boolean
        Get
            Return MxAppSettingsBase.GetBooleanValue("ComprisActiveAvailable", False)
        End Get
        Set(value As Boolean)
            MxAppSettingsBase.SetBooleanValue("ComprisActiveAvailable", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence of "ComprisActiveAvailable" in Provider.AppSettings.
    ''' </summary>
    Public Shared ReadOnly Property ComprisActiveAvailable_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("ComprisActiveAvailable") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Integer under "ComprisActiveMeKeySOD", with 1 as the getter's second argument. It pairs by
    ''' name with the EOD setting below, which passes 2.
    ''' </summary>
    Public Shared Property ComprisActiveMeKeySOD() As Integer
        Get
            Return MxAppSettingsBase.GetIntegerValue("ComprisActiveMeKeySOD", 1)
        End Get
        Set(value As Integer)
            MxAppSettingsBase.SetIntegerValue("ComprisActiveMeKeySOD", value)
        End Set
    End Property

    ''' <summary>
    ''' Presence check for the SOD key, made directly on the provider.
    ''' </summary>
    Public Shared ReadOnly Property ComprisActiveMeKeySOD_KeyExists() As Boolean
        Get
            Return MxAppSettingsBase.Provider.AppSettings("ComprisActiveMeKeySOD") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Integer under "ComprisActiveMeKeyEOD", with 2 as the getter's second argument. It is read
    ''' and written through the integer helpers like the SOD setting above.
    ''' </summary>
    Public Shared Property ComprisActiveMeKeyEOD() As Integer
        Get
            Return MxAppSettingsBase.GetIntegerValue("ComprisActiveMeKeyEOD", 2)
        End Get
        Set(value As Integer)
            MxAppSettingsBase.SetIntegerValue("ComprisActiveMeKeyEOD", value)
        End Set
    End Property

End Class
