' Exposes typed, shared settings for several point-of-sale interfaces as static properties of the
' LiveLinkConfiguration partial class, grouped by key prefix. Most settings pair two properties.
' The first is a read/write property that reads through GetBooleanValue, GetIntegerValue or
' GetStringValue with a literal key, usually with a fallback, and writes through the matching Set
' helper. The second is a read-only _KeyExists property that asks Provider.AppSettings directly
' whether that key is present. Because the getter substitutes the fallback, only the companion can
' tell an absent key from one holding the default. No fields are declared here, so every read goes
' back to the helpers.
Imports Brinofen.Configuration

Partial Public NotInheritable Class LiveLinkConfiguration
    Inherits MxAppSettingsBase

#Region "Component-Level Settings"


    ' Settings for Micros Compris Interface
    Public Shared Property ComprisBreakInBreakOutReverse() As Boolean
        Get
            ' The second argument is the value handed back when the key is missing, so an
            ' unconfigured installation reads False here. Nothing is stored in this class, so each
            ' access reads the setting again.
            Return LiveLinkConfiguration.GetBooleanValue("ComprisBreakInBreakOutReverse", False)
        End Get
        Set(ByVal value As Boolean)
            ' The setter must use exactly the same literal key as the getter and the _KeyExists
            ' check. A spelling difference in any one of the three would make them address
            ' different settings without any error.
            LiveLinkConfiguration.SetBooleanValue("ComprisBreakInBreakOutReverse", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisBreakInBreakOutReverse_KeyExists() As Boolean
        Get
            ' This goes straight to Provider.AppSettings and skips the fallback. For example, the
            ' getter above yields False both when the key is missing and when it is stored as
            ' False. This check returns False only in the first case and True in the second.
            Return Provider.AppSettings("ComprisBreakInBreakOutReverse") IsNot Nothing
        End Get
    End Property

    Public Shared Property ComprisApplyVoidedCondimentQuantity() As Boolean
        Get
            Return LiveLinkConfiguration.GetBooleanValue("ComprisApplyVoidedCondimentQuantity", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("ComprisApplyVoidedCondimentQuantity", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisApplyVoidedCondimentQuantity_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisApplyVoidedCondimentQuantity") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Every Boolean setting in this group up to the EFT debit card mapping falls back to False.
    ''' Enabling any of them therefore needs an explicit True in configuration.
    ''' </summary>
    Public Shared Property ComprisApplyTaxableSalesCalculation() As Boolean 'RQC-195
        Get
            Return LiveLinkConfiguration.GetBooleanValue("ComprisApplyTaxableSalesCalculation", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("ComprisApplyTaxableSalesCalculation", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisApplyTaxableSalesCalculation_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisApplyTaxableSalesCalculation") IsNot Nothing
        End Get
    End Property

    Public Shared Property ComprisSendValidationRecords() As Boolean
        Get
            Return LiveLinkConfiguration.GetBooleanValue("ComprisSendValidationRecords", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("ComprisSendValidationRecords", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisSendValidationRecords_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisSendValidationRecords") IsNot Nothing
        End Get
    End Property

    Public Shared Property ComprisMatchGiftCardValidationFailByTransactionID() As Boolean
        Get
            Return LiveLinkConfiguration.GetBooleanValue("ComprisMatchGiftCardValidationFailByTransactionID", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("ComprisMatchGiftCardValidationFailByTransactionID", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisMatchGiftCardValidationFailByTransactionID_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisMatchGiftCardValidationFailByTransactionID") IsNot Nothing
        End Get
    End Property

    Public Shared Property ComprisItemVoidEnabled() As Boolean
        Get
            ' Whether item voids are enabled and which void type is used are two separate keys.
            ' Neither getter consults the other, so the type below is returned even when this flag
            ' reads False.
            Return LiveLinkConfiguration.GetBooleanValue("ComprisItemVoidEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("ComprisItemVoidEnabled", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisItemVoidEnabled_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisItemVoidEnabled") IsNot Nothing
        End Get
    End Property

    Public Shared Property ComprisItemVoidType() As String
        Get
            ' When the key is absent, this getter returns the literal text including its space and
            ' capitalisation. A configured value replaces it wholesale, and nothing here checks it
            ' against a list of allowed values.
            Return LiveLinkConfiguration.GetStringValue("ComprisItemVoidType", "Internal Void")
        End Get
        Set(ByVal value As String)
            ' The value is passed on as given, with no trimming or validation at this level, so
            ' any string the caller supplies becomes the stored setting.
            LiveLinkConfiguration.SetStringValue("ComprisItemVoidType", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisItemVoidType_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisItemVoidType") IsNot Nothing
        End Get
    End Property

    Public Shared Property ComprisUseTransactionIdToMapOriginalTransaction() As Boolean
        Get
            ' This flag and the sales-total setting below are separate keys. Turning on one does
            ' not change what the other returns.
            Return LiveLinkConfiguration.GetBooleanValue("ComprisUseTransactionIdToMapOriginalTransaction", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("ComprisUseTransactionIdToMapOriginalTransaction", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisUseTransactionIdToMapOriginalTransaction_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisUseTransactionIdToMapOriginalTransaction") IsNot Nothing
        End Get
    End Property
    Public Shared Property ComprisUseSalesTotalAmountInPostTenderVoid() As Boolean
        Get
            Return LiveLinkConfiguration.GetBooleanValue("ComprisUseSalesTotalAmountInPostTenderVoid", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("ComprisUseSalesTotalAmountInPostTenderVoid", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisUseSalesTotalAmountInPostTenderVoid_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisUseSalesTotalAmountInPostTenderVoid") IsNot Nothing
        End Get
    End Property
    Public Shared Property ComprisExcludeTheIncludedTaxFromPrice() As Boolean
        Get
            Return LiveLinkConfiguration.GetBooleanValue("ComprisExcludeTheIncludedTaxFromPrice", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("ComprisExcludeTheIncludedTaxFromPrice", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisExcludeTheIncludedTaxFromPrice_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisExcludeTheIncludedTaxFromPrice") IsNot Nothing
        End Get
    End Property
    Public Shared Property ComprisMapEftDebitCardType() As Boolean
        Get
            ' This is one of only two Boolean settings in this file whose fallback is True. An
            ' installation without the key behaves as if it were enabled, so turning it off needs
            ' an explicit False in configuration.
            Return LiveLinkConfiguration.GetBooleanValue("ComprisMapEftDebitCardType", True)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("ComprisMapEftDebitCardType", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisMapEftDebitCardType_KeyExists() As Boolean
        Get
            ' For this key, the companion check matters more than for the False-defaulting flags.
            ' A getter result of True cannot show whether anyone configured it, while this
            ' property can.
            Return Provider.AppSettings("ComprisMapEftDebitCardType") IsNot Nothing
        End Get
    End Property

    Public Shared Property ComprisFieldToUseForPluNumber() As String
        Get
            ' The fallback is an empty string, so the getter alone cannot tell an unset key from
            ' one configured as empty. Callers that need that distinction should also read the
            ' _KeyExists companion.
            Return LiveLinkConfiguration.GetStringValue("ComprisFieldToUseForPluNumber", "")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("ComprisFieldToUseForPluNumber", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisFieldToUseForPluNumber_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisFieldToUseForPluNumber") IsNot Nothing
        End Get
    End Property

    Public Shared Property ComprisProcessEODIgnoreOpenOrdersOrOfflineTerminals() As Boolean
        Get
            ' This Boolean falls back to False like most others here. With the key absent, the
            ' getter and the companion check both return False, for different reasons.
            Return LiveLinkConfiguration.GetBooleanValue("ComprisProcessEODIgnoreOpenOrdersOrOfflineTerminals", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("ComprisProcessEODIgnoreOpenOrdersOrOfflineTerminals", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisProcessEODIgnoreOpenOrdersOrOfflineTerminals_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisProcessEODIgnoreOpenOrdersOrOfflineTerminals") IsNot Nothing
        End Get
    End Property
    Public Shared Property ComprisOperatorIdLength As Integer
        Get
            ' The fallback is 4 when the key is missing. The shown code applies no range check in
            ' either direction, so zero or a negative number set through the setter would be
            ' returned unchanged.
            Return LiveLinkConfiguration.GetIntegerValue("ComprisOperatorIdLength", 4)
        End Get
        Set(value As Integer)
            ' The setter hands the integer straight to SetIntegerValue without bounds, so callers
            ' that rely on a positive length must enforce it themselves.
            LiveLinkConfiguration.SetIntegerValue("ComprisOperatorIdLength", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisOperatorIdLength_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisOperatorIdLength") IsNot Nothing
        End Get
    End Property
    ' Settings for Micros Compris Pickup
    Public Shared Property ComprisProcessSalesSurchargeAsSalesItem() As Boolean
        Get
            ' This flag and the item id below are independent keys. The id is returned with its
            ' own fallback whether or not this flag is True.
            Return LiveLinkConfiguration.GetBooleanValue("ComprisProcessSalesSurchargeAsSalesItem", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("ComprisProcessSalesSurchargeAsSalesItem", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisProcessSalesSurchargeAsSalesItem_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisProcessSalesSurchargeAsSalesItem") IsNot Nothing
        End Get
    End Property
    Public Shared Property ComprisSurchargeSalesItemId() As Integer
        Get
            ' With the key missing, the getter returns 999999, a six-digit value. Any configured
            ' integer replaces it, and nothing here checks that it refers to an existing item.
            Return LiveLinkConfiguration.GetIntegerValue("ComprisSurchargeSalesItemId", 999999)
        End Get
        Set(ByVal value As Integer)
            LiveLinkConfiguration.SetIntegerValue("ComprisSurchargeSalesItemId", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisSurchargeSalesItemId_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisSurchargeSalesItemId") IsNot Nothing
        End Get
    End Property

    ' Settings for Micros Compris Multi Tender EFT for Mobile
    Public Shared Property ComprisMobileEftMask() As String
        Get
            ' The fallback is a sixteen-character string, twelve asterisks followed by four
            ' digits. A configured value replaces the whole string, and no length or pattern check
            ' happens here.
            Return LiveLinkConfiguration.GetStringValue("ComprisMobileEftMask", "************1111")
        End Get
        Set(ByVal value As String)
            ' Any string is accepted and stored as given. The getter then returns it verbatim on
            ' the next read.
            LiveLinkConfiguration.SetStringValue("ComprisMobileEftMask", value)
        End Set
    End Property
    Public Shared ReadOnly Property ComprisMobileEftMask_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("ComprisMobileEftMask") IsNot Nothing
        End Get
    End Property


    ' Home properties for Y-IS
    Public Shared Property DorlezaEnabled() As Boolean
        Get
            ' This enable flag falls back to False. The port and timeout getters below do not
            ' consult it, so they return their values even when this flag reads False.
            Return LiveLinkConfiguration.GetBooleanValue("DorlezaEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("DorlezaEnabled", value)
        End Set
    End Property
    Public Shared ReadOnly Property DorlezaEnabled_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("DorlezaEnabled") IsNot Nothing
        End Get
    End Property

    Public Shared Property DorlezaDMCServerPort() As Integer
        Get
            ' The fallback 5000 lies outside the 6000 to 6003 block used by the consumer ports
            ' below. With all defaults in place, no two Dorleza ports share a number.
            Return LiveLinkConfiguration.GetIntegerValue("DorlezaDMCServerPort", 5000)
        End Get
        Set(ByVal value As Integer)
            ' The setter stores whatever port number it is given. There is no range or clash check
            ' against the four consumer ports below.
            LiveLinkConfiguration.SetIntegerValue("DorlezaDMCServerPort", value)
        End Set
    End Property
    Public Shared ReadOnly Property DorlezaDMCServerPort_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("DorlezaDMCServerPort") IsNot Nothing
        End Get
    End Property

    Public Shared Property DorlezaDayOpenTimeout() As Integer
        Get
            ' The day-open and day-close timeouts both fall back to 25 but use separate keys.
            ' Overriding one, say to 40, leaves the other at 25 unless it is set too.
            Return LiveLinkConfiguration.GetIntegerValue("DorlezaDayOpenTimeout", 25)
        End Get
        Set(ByVal value As Integer)
            LiveLinkConfiguration.SetIntegerValue("DorlezaDayOpenTimeout", value)
        End Set
    End Property
    Public Shared ReadOnly Property DorlezaDayOpenTimeout_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("DorlezaDayOpenTimeout") IsNot Nothing
        End Get
    End Property

    Public Shared Property DorlezaDayCloseTimeout() As Integer
        Get
            ' This is independent of the day-open timeout above, although both share the same
            ' fallback of 25. The unit is not fixed by this code.
            Return LiveLinkConfiguration.GetIntegerValue("DorlezaDayCloseTimeout", 25)
        End Get
        Set(ByVal value As Integer)
            LiveLinkConfiguration.SetIntegerValue("DorlezaDayCloseTimeout", value)
        End Set
    End Property
    Public Shared ReadOnly Property DorlezaDayCloseTimeout_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("DorlezaDayCloseTimeout") IsNot Nothing
        End Get
    End Property

    Public Shared Property DorlezaEmployeeUpdateTimeout() As Integer
        Get
            ' The employee update timeout falls back to 15, lower than the two day timeouts of 25.
            ' Each of the three is read on its own key.
            Return LiveLinkConfiguration.GetIntegerValue("DorlezaEmployeeUpdateTimeout", 15)
        End Get
        Set(ByVal value As Integer)
            LiveLinkConfiguration.SetIntegerValue("DorlezaEmployeeUpdateTimeout", value)
        End Set
    End Property
    Public Shared ReadOnly Property DorlezaEmployeeUpdateTimeout_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("DorlezaEmployeeUpdateTimeout") IsNot Nothing
        End Get
    End Property


    Public Shared Property DorlezaConsumerPOSControlPort() As Integer
        Get
            ' The four consumer ports default to the consecutive values 6000, 6001, 6002 and
            ' 6003. Each one is read on its own and nothing here checks for clashes.
            ' Overriding one to 6001, for example, makes it equal to DorlezaConsumerRDSDisplayPort
            ' unless that port is also changed.
            Return LiveLinkConfiguration.GetIntegerValue("DorlezaConsumerPOSControlPort", 6000)
        End Get
        Set(ByVal value As Integer)
            LiveLinkConfiguration.SetIntegerValue("DorlezaConsumerPOSControlPort", value)
        End Set
    End Property
    Public Shared ReadOnly Property DorlezaConsumerPOSControlPort_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("DorlezaConsumerPOSControlPort") IsNot Nothing
        End Get
    End Property

    Public Shared Property DorlezaConsumerRDSDisplayPort() As Integer
        Get
            Return LiveLinkConfiguration.GetIntegerValue("DorlezaConsumerRDSDisplayPort", 6001)
        End Get
        Set(ByVal value As Integer)
            ' The setter writes only this one port, so changing it to an adjacent number can
            ' collide with a neighbouring consumer port, since no check is made here.
            LiveLinkConfiguration.SetIntegerValue("DorlezaConsumerRDSDisplayPort", value)
        End Set
    End Property
    Public Shared ReadOnly Property DorlezaConsumerRDSDisplayPort_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("DorlezaConsumerRDSDisplayPort") IsNot Nothing
        End Get
    End Property

    Public Shared Property DorlezaConsumerHMETimerPort() As Integer
        Get
            Return LiveLinkConfiguration.GetIntegerValue("DorlezaConsumerHMETimerPort", 6002)
        End Get
        Set(ByVal value As Integer)
            LiveLinkConfiguration.SetIntegerValue("DorlezaConsumerHMETimerPort", value)
        End Set
    End Property
    Public Shared ReadOnly Property DorlezaConsumerHMETimerPort_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("DorlezaConsumerHMETimerPort") IsNot Nothing
        End Get
    End Property

    Public Shared Property DorlezaConsumerQSRTimerPort() As Integer
        Get
            ' This is the last of the four consecutive consumer port fallbacks, 6003. Like the
            ' others, it is read from its own key with no comparison to its siblings.
            Return LiveLinkConfiguration.GetIntegerValue("DorlezaConsumerQSRTimerPort", 6003)
        End Get
        Set(ByVal value As Integer)
            LiveLinkConfiguration.SetIntegerValue("DorlezaConsumerQSRTimerPort", value)
        End Set
    End Property
    Public Shared ReadOnly Property DorlezaConsumerQSRTimerPort_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("DorlezaConsumerQSRTimerPort") IsNot Nothing
        End Get
    End Property

    ' Settings for Panasonic interface
    Public Shared Property PanasonicEnabled() As Boolean
        Get
            ' This enable flag and the gateway flag below are separate keys that both fall back to
            ' False. Neither getter reads the other, so a configuration can hold any combination
            ' of the two.
            Return LiveLinkConfiguration.GetBooleanValue("PanasonicEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("PanasonicEnabled", value)
        End Set
    End Property
    Public Shared ReadOnly Property PanasonicEnabled_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("PanasonicEnabled") IsNot Nothing
        End Get
    End Property
    Public Shared Property PanasonicGatewayEnabled() As Boolean
        Get
            Return LiveLinkConfiguration.GetBooleanValue("PanasonicGatewayEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("PanasonicGatewayEnabled", value)
        End Set
    End Property
    Public Shared ReadOnly Property PanasonicGatewayEnabled_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("PanasonicGatewayEnabled") IsNot Nothing
        End Get
    End Property

    Public Shared Property PanasonicPollInterval() As Integer
        Get
            ' The poll interval falls back to 5 here, while the corresponding interval in the
            ' later group falls back to 10. The two keys are independent.
            Return LiveLinkConfiguration.GetIntegerValue("PanasonicPollInterval", 5)
        End Get
        Set(ByVal value As Integer)
            ' Any integer passes through the setter, including zero or negative values, since no
            ' bounds are applied at this level.
            LiveLinkConfiguration.SetIntegerValue("PanasonicPollInterval", value)
        End Set
    End Property
    Public Shared ReadOnly Property PanasonicPollInterval_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("PanasonicPollInterval") IsNot Nothing
        End Get
    End Property
    Public Shared Property PanasonicTaxFieldEatIn() As String
        Get
            ' The eat-in tax field falls back to a name ending in 2. The take-out and default
            ' fields below both fall back to a name ending in 3.
            Return LiveLinkConfiguration.GetStringValue("PanasonicTaxFieldEatIn", "ejod_bApplyTax2")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("PanasonicTaxFieldEatIn", value)
        End Set
    End Property
    Public Shared ReadOnly Property PanasonicTaxFieldEatIn_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("PanasonicTaxFieldEatIn") IsNot Nothing
        End Get
    End Property
    Public Shared Property PanasonicTaxFieldTakeOut() As String
        Get
            ' The take-out fallback is the same string as the default tax field below. With no
            ' keys configured, only eat-in resolves to a different field name.
            Return LiveLinkConfiguration.GetStringValue("PanasonicTaxFieldTakeOut", "ejod_bApplyTax3")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("PanasonicTaxFieldTakeOut", value)
        End Set
    End Property
    Public Shared ReadOnly Property PanasonicTaxFieldTakeOut_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("PanasonicTaxFieldTakeOut") IsNot Nothing
        End Get
    End Property
    Public Shared Property PanasonicTaxFieldDefault() As String
        Get
            ' Changing this key alone does not move take-out. For example, setting this to the
            ' eat-in name still leaves take-out on its own fallback, because each getter reads
            ' only its own key.
            Return LiveLinkConfiguration.GetStringValue("PanasonicTaxFieldDefault", "ejod_bApplyTax3")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("PanasonicTaxFieldDefault", value)
        End Set
    End Property
    Public Shared ReadOnly Property PanasonicTaxFieldDefault_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("PanasonicTaxFieldDefault") IsNot Nothing
        End Get
    End Property
    Public Shared Property PanasonicPollDateField() As String
        Get
            ' The fallback field name is returned verbatim. Nothing here quotes it or checks it
            ' against a schema, so a configured value must match exactly whatever the consumer
            ' expects.
            Return LiveLinkConfiguration.GetStringValue("PanasonicPollDateField", "ejo_dtStartTime")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("PanasonicPollDateField", value)
        End Set
    End Property
    Public Shared ReadOnly Property PanasonicPollDateField_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("PanasonicPollDateField") IsNot Nothing
        End Get
    End Property

    Public Shared Property PanasonicDatabaseName() As String
        Get
            ' With an empty-string fallback, an unconfigured database name and one explicitly set
            ' to empty look the same to the getter. The companion check below separates the two
            ' cases.
            Return LiveLinkConfiguration.GetStringValue("PanasonicDatabaseName", "")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("PanasonicDatabaseName", value)
        End Set
    End Property
    Public Shared ReadOnly Property PanasonicDatabaseName_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("PanasonicDatabaseName") IsNot Nothing
        End Get
    End Property

    ' Settings for Intouch interface
    Public Shared Property IntouchEnabled() As Boolean
        Get
            Return LiveLinkConfiguration.GetBooleanValue("IntouchEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("IntouchEnabled", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchEnabled_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchEnabled") IsNot Nothing
        End Get
    End Property
    Public Shared Property IntouchGatewayEnabled() As Boolean
        Get
            ' As in the previous group, the gateway flag is read independently of the enable flag
            ' above, and both fall back to False.
            Return LiveLinkConfiguration.GetBooleanValue("IntouchGatewayEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("IntouchGatewayEnabled", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchGatewayEnabled_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchGatewayEnabled") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchPollInterval() As Integer
        Get
            ' The fallback here is 10, twice the 5 used by the other poll interval. Overriding one
            ' does not affect the other.
            Return LiveLinkConfiguration.GetIntegerValue("IntouchPollInterval", 10)
        End Get
        Set(ByVal value As Integer)
            LiveLinkConfiguration.SetIntegerValue("IntouchPollInterval", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchPollInterval_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchPollInterval") IsNot Nothing
        End Get
    End Property


    Public Shared Property IntouchAutomatedExport() As Boolean
        Get
            Return LiveLinkConfiguration.GetBooleanValue("IntouchAutomatedExport", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("IntouchAutomatedExport", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchAutomatedExport_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchAutomatedExport") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchDrawerPullsEnabled() As Boolean
        Get
            Return LiveLinkConfiguration.GetBooleanValue("IntouchDrawerPullsEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("IntouchDrawerPullsEnabled", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchDrawerPullsEnabled_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchDrawerPullsEnabled") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchExportExe() As String
        Get
            ' This getter uses the single-argument overload and passes no fallback. What comes
            ' back for a missing key is decided by that overload, not here.
            Return LiveLinkConfiguration.GetStringValue("IntouchExportExe")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("IntouchExportExe", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchExportExe_KeyExists() As Boolean
        Get
            ' Since the getter above supplies no fallback of its own, checking this property first
            ' lets a caller know whether a configured value is actually present.
            Return Provider.AppSettings("IntouchExportExe") IsNot Nothing
        End Get
    End Property
    Public Shared Property IntouchExportFilePath() As String
        Get
            ' This is the same single-argument form as the export executable setting. No fallback
            ' path is supplied in this class.
            Return LiveLinkConfiguration.GetStringValue("IntouchExportFilePath")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("IntouchExportFilePath", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchExportFilePath_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchExportFilePath") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchUseOverrideTerminalID() As Boolean
        Get
            Return LiveLinkConfiguration.GetBooleanValue("IntouchUseOverrideTerminalID", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("IntouchUseOverrideTerminalID", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchUseOverrideTerminalID_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchUseOverrideTerminalID") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchCalculateCoversFromItems() As Boolean
        Get
            ' This flag, like the neighbouring flags in this group, falls back to False and is
            ' read from its own key without reference to the others.
            Return LiveLinkConfiguration.GetBooleanValue("IntouchCalculateCoversFromItems", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("IntouchCalculateCoversFromItems", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchCalculateCoversFromItems_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchCalculateCoversFromItems") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchLoyaltyEnabled() As Boolean
        Get
            Return LiveLinkConfiguration.GetBooleanValue("IntouchLoyaltyEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("IntouchLoyaltyEnabled", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchLoyaltyEnabled_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchLoyaltyEnabled") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchCombineVoidItemTotals() As Boolean
        Get
            Return LiveLinkConfiguration.GetBooleanValue("IntouchCombineVoidItemTotals", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("IntouchCombineVoidItemTotals", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchCombineVoidItemTotals_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchCombineVoidItemTotals") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchRefundMethod() As Integer
        Get
            ' The fallback is the integer 0. Any integer can be stored through the setter, and the
            ' getter returns it without mapping or range checking.
            Return LiveLinkConfiguration.GetIntegerValue("IntouchRefundMethod", 0)
        End Get
        Set(ByVal value As Integer)
            LiveLinkConfiguration.SetIntegerValue("IntouchRefundMethod", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchRefundMethod_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchRefundMethod") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchRefundUsingCalcOrderTotal() As Boolean
        Get
            ' This flag and the refund method above are separate keys. The getter returns its own
            ' value whatever the refund method is set to.
            Return LiveLinkConfiguration.GetBooleanValue("IntouchRefundUsingCalcOrderTotal", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("IntouchRefundUsingCalcOrderTotal", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchRefundUsingCalcOrderTotal_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchRefundUsingCalcOrderTotal") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchUsePaymentCashier() As Boolean
        Get
            Return LiveLinkConfiguration.GetBooleanValue("IntouchUsePaymentCashier", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("IntouchUsePaymentCashier", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchUsePaymentCashier_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchUsePaymentCashier") IsNot Nothing
        End Get
    End Property
    Public Shared Property IntouchUseLocalCulture() As Boolean
        Get
            ' This falls back to False. The culture choice itself is not applied here; the
            ' property only reports the stored flag.
            Return LiveLinkConfiguration.GetBooleanValue("IntouchUseLocalCulture", False)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("IntouchUseLocalCulture", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchUseLocalCulture_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchUseLocalCulture") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchItemCodeField() As String
        Get
            ' The four field-name settings that start here all fall back to an empty string and
            ' are read independently. Setting the code field does not fill the description field,
            ' or the reverse.
            Return LiveLinkConfiguration.GetStringValue("IntouchItemCodeField", "")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("IntouchItemCodeField", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchItemCodeField_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchItemCodeField") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchItemDescriptionField() As String
        Get
            Return LiveLinkConfiguration.GetStringValue("IntouchItemDescriptionField", "")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("IntouchItemDescriptionField", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchItemDescriptionField_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchItemDescriptionField") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchModifierCodeField() As String
        Get
            ' The modifier fields mirror the two item fields above, each with its own key and an
            ' empty-string fallback.
            Return LiveLinkConfiguration.GetStringValue("IntouchModifierCodeField", "")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("IntouchModifierCodeField", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchModifierCodeField_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchModifierCodeField") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchModifierDescriptionField() As String
        Get
            Return LiveLinkConfiguration.GetStringValue("IntouchModifierDescriptionField", "")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("IntouchModifierDescriptionField", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchModifierDescriptionField_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchModifierDescriptionField") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchServiceTypeMappings() As String
        Get
            ' The fallback is a single string of five semicolon-separated Name=Value pairs, for
            ' example EatIn=EAT IN, whose value contains a space. A configured value replaces the
            ' whole string, so an override that lists only three pairs leaves the other two out
            ' rather than merging with this default.
            Return LiveLinkConfiguration.GetStringValue("IntouchServiceTypeMappings", "TakeOut=TAKE OUT;PickUp=PICKUP;Delivery=DELIVERY;EatIn=EAT IN;DriveThru=DRIVE THRU")
        End Get
        Set(ByVal value As String)
            ' The string is stored exactly as given, and no pair syntax is checked at this level.
            ' A malformed mapping is only noticed by whatever parses it later.
            LiveLinkConfiguration.SetStringValue("IntouchServiceTypeMappings", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchServiceTypeMappings_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchServiceTypeMappings") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchGiftCertificateSoldPLU() As String
        Get
            Return LiveLinkConfiguration.GetStringValue("IntouchGiftCertificateSoldPLU", "")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("IntouchGiftCertificateSoldPLU", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchGiftCertificateSoldPLU_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchGiftCertificateSoldPLU") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchNonSalesItemCategoryOption() As String
        Get
            ' The category text falls back to a literal with a space in it. A configured value
            ' replaces it entirely, including spacing and case.
            Return LiveLinkConfiguration.GetStringValue("IntouchNonSalesItemCategoryOption", "NON SALE")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("IntouchNonSalesItemCategoryOption", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchNonSalesItemCategoryOption_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchNonSalesItemCategoryOption") IsNot Nothing
        End Get
    End Property

    Public Shared Property IntouchProcessPaymentWithNoDetail() As Boolean
        Get
            ' This is the second Boolean here whose fallback is True. With the key missing, this
            ' setting is on, and turning it off needs an explicit False.
            Return LiveLinkConfiguration.GetBooleanValue("IntouchProcessPaymentWithNoDetail", True)
        End Get
        Set(ByVal value As Boolean)
            LiveLinkConfiguration.SetBooleanValue("IntouchProcessPaymentWithNoDetail", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchProcessPaymentWithNoDetail_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchProcessPaymentWithNoDetail") IsNot Nothing
        End Get
    End Property
    Public Shared Property IntouchVIPDiscount() As String
        Get
            ' The discount name falls back to a literal label. A configured value replaces it
            ' verbatim, with no normalisation applied here.
            Return LiveLinkConfiguration.GetStringValue("IntouchVIPDiscount", "VIP DISCOUNT")
        End Get
        Set(ByVal value As String)
            LiveLinkConfiguration.SetStringValue("IntouchVIPDiscount", value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchVIPDiscount_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("IntouchVIPDiscount") IsNot Nothing
        End Get
    End Property
    Public Shared Property IntouchDiscountPaymentKey() As String
        Get
            ' The empty-string fallback means an unset key reads the same as one explicitly
            ' configured as empty.
            Return LiveLinkConfiguration.GetStringValue("IntouchDiscountPaymentKey", "")
        End Get
        Set(ByVal value As String)
            ' The setter writes under the same literal key the getter reads, so both strings must
            ' change together if the key is ever renamed.
            LiveLinkConfiguration.SetStringValue("IntouchDiscountPaymentKey", value)
        End Set
    End Property
#End Region


End Class
