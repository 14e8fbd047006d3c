' Exposes the Aloha and Micros point-of-sale settings as shared, typed properties on one partial
' piece of LiveLinkConfiguration, which inherits MxAppSettingsBase. Each setting is a read/write
' property whose getter passes a literal key and a fallback argument to the base class's
' GetIntegerValue, GetBooleanValue or GetStringValue, and whose setter passes the same key and the
' new value to the matching Set method. Each setting also has a read-only _KeyExists partner that
' asks Provider.AppSettings whether the key is present at all. The key text therefore appears
' three times per setting, so renaming a setting means changing all three literals together. No
' member keeps a field of its own, so every read and write goes through the base-class helpers and
' Provider, and these properties need no particular call order.
Imports System.Configuration
Imports Brinofen.Configuration
Imports System.Collections.Generic
Imports System.Security.Authentication
Imports System.Web.Services.Protocols
Imports Brinofen.Services.LiveLink
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.Common

Partial Public NotInheritable Class LiveLinkConfiguration
    Inherits MxAppSettingsBase

    ''' <summary>
    ''' Integer setting read through GetIntegerValue with 0 as the fallback argument, and written
    ''' back under the same key by SetIntegerValue. It is typed as a single Integer, unlike the
    ''' String-typed ID settings further down, so only one ID fits in it.
    ''' </summary>
    Public Shared Property AlohaExcludeTenderTypeID As Integer
        Get
            Return GetIntegerValue("AlohaExcludeTenderTypeID", 0)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("AlohaExcludeTenderTypeID", value)
        End Set
    End Property

    ''' <summary>
    ''' True when Provider.AppSettings returns something other than Nothing for the key. Because the
    ''' getter above passes 0 as its fallback, this is how a caller tells a missing key from one
    ''' explicitly set to 0.
    ''' </summary>
    Public Shared ReadOnly Property AlohaExcludeTenderTypeID_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaExcludeTenderTypeID") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' The fallback packs five Name=Number pairs separated by semicolons: splitting on ";" gives
    ''' "EatIn=1" through "PickUp=5", and splitting "DriveThru=4" on "=" gives the name and 4. The
    ''' property returns the whole string unparsed, so a site-supplied value has to keep the same
    ''' pair layout for whatever code splits it.
    ''' </summary>
    Public Shared Property AlohaServiceTypeMapping As String
        Get
            Return GetStringValue("AlohaServiceTypeMapping", "EatIn=1;CarryOut=2;Delivery=3;DriveThru=4;PickUp=5")
        End Get
        Set(ByVal value As String)
            SetStringValue("AlohaServiceTypeMapping", value)
        End Set
    End Property

    ''' <summary>
    ''' Lets a caller tell whether a site supplied its own mapping or is relying on the built-in
    ''' five-pair fallback.
    ''' </summary>
    Public Shared ReadOnly Property AlohaServiceTypeMapping_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaServiceTypeMapping") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean with a False fallback, so this behaviour is off unless the key is present with a
    ''' true value.
    ''' </summary>
    Public Shared Property AlohaItemLevelPromoComp As Boolean
        Get
            Return GetBooleanValue("AlohaItemLevelPromoComp", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaItemLevelPromoComp", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaItemLevelPromoComp_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaItemLevelPromoComp") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Integer day count with a 0 fallback. This property adds no range check of its own, so
    ''' negative or very large configured values pass straight through to the caller.
    ''' </summary>
    Public Shared Property AlohaPreviousDaysToIncludeInProcess As Integer
        Get
            Return GetIntegerValue("AlohaPreviousDaysToIncludeInProcess", 0)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("AlohaPreviousDaysToIncludeInProcess", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaPreviousDaysToIncludeInProcess_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaPreviousDaysToIncludeInProcess") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean with a False fallback. Like the other Aloha flags, writing it goes through
    ''' SetBooleanValue under the identical key text.
    ''' </summary>
    Public Shared Property AlohaGetTipsSummary As Boolean
        Get
            Return GetBooleanValue("AlohaGetTipsSummary", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaGetTipsSummary", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaGetTipsSummary_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaGetTipsSummary") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Integer minute count with a 0 fallback and no range check here, so a site value such as 15
    ''' reaches the caller exactly as written.
    ''' </summary>
    Public Shared Property AlohaMinutesToWaitAfterEOD As Integer
        Get
            Return GetIntegerValue("AlohaMinutesToWaitAfterEOD", 0)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("AlohaMinutesToWaitAfterEOD", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaMinutesToWaitAfterEOD_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaMinutesToWaitAfterEOD") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean with a False fallback. Check AlohaSyncDataOnEOD_KeyExists to see whether a site
    ''' turned this off deliberately or never set it.
    ''' </summary>
    Public Shared Property AlohaSyncDataOnEOD As Boolean
        Get
            Return GetBooleanValue("AlohaSyncDataOnEOD", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaSyncDataOnEOD", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaSyncDataOnEOD_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaSyncDataOnEOD") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Boolean with a False fallback. The key string must match the _KeyExists lookup below
    ''' character for character, or that check will report a missing key even when this one is set.
    ''' </summary>
    Public Shared Property AlohaPLUCodeConcatenateWithModCode As Boolean
        Get
            Return GetBooleanValue("AlohaPLUCodeConcatenateWithModCode", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaPLUCodeConcatenateWithModCode", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaPLUCodeConcatenateWithModCode_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaPLUCodeConcatenateWithModCode") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' One of the few Aloha flags whose fallback is True, so leaving the key out turns the
    ''' behaviour on. A site has to store False explicitly to disable it, and the _KeyExists partner
    ''' shows whether that was done.
    ''' </summary>
    Public Shared Property AlohaSetRefundedInventoryUsageToZero As Boolean
        Get
            Return GetBooleanValue("AlohaSetRefundedInventoryUsageToZero", True)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaSetRefundedInventoryUsageToZero", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaSetRefundedInventoryUsageToZero_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaSetRefundedInventoryUsageToZero") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Integer with a 0 fallback. Because 0 is also a plausible configured value, use the
    ''' _KeyExists partner to distinguish an unset key from a deliberate 0.
    ''' </summary>
    Public Shared Property AlohaModCodeDepletionValue As Integer
        Get
            Return GetIntegerValue("AlohaModCodeDepletionValue", 0)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("AlohaModCodeDepletionValue", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaModCodeDepletionValue_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaModCodeDepletionValue") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Like AlohaSetRefundedInventoryUsageToZero, this flag falls back to True, so it is on
    ''' wherever the key is absent.
    ''' </summary>
    Public Shared Property AlohaCaptureDiscountedPriceForAlaCarteItem As Boolean
        Get
            Return GetBooleanValue("AlohaCaptureDiscountedPriceForAlaCarteItem", True)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaCaptureDiscountedPriceForAlaCarteItem", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaCaptureDiscountedPriceForAlaCarteItem_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaCaptureDiscountedPriceForAlaCarteItem") IsNot Nothing
        End Get
    End Property

    'Aloha suspenss GRIND till next day. Since the vendor is not responsive and that we have been experiencing timeout issues executing GRIND, the default timeout at GRIND will allow them to continue to sell
    'However we had to increase this default to 120 seconds in order to accommodate our environment
    Public Shared Property AlohaGrindProcessTimeout As Integer
        Get
            ' The fallback argument is 120. A site value replaces it outright, whether higher or
            ' lower, because this property applies no minimum or maximum of its own.
            Return GetIntegerValue("AlohaGrindProcessTimeout", 120)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("AlohaGrindProcessTimeout", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaGrindProcessTimeout_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaGrindProcessTimeout") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaOccuranceCounterFormat As String
        Get
            ' Composite format string with two slots. {0} takes the first argument as-is, and
            ' {1:D3} formats the second as an integer padded with leading zeros to at least three
            ' digits. For example, "A" and 7 give "A007", while "A" and 1234 give "A1234". A
            ' replacement must keep the argument indexes callers supply, and the D specifier
            ' throws FormatException when handed a non-integral value such as a Double.
            Return GetStringValue("AlohaOccuranceCounterFormat", "{0}{1:D3}")
        End Get
        Set(ByVal value As String)
            SetStringValue("AlohaOccuranceCounterFormat", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaOccuranceCounterFormat_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaOccuranceCounterFormat") IsNot Nothing
        End Get
    End Property

    'Aloha TenderMediaID's to map to skim, loans and no exchange
    'For aloha, default returns is 4
    Public Shared Property AlohaPettyCashDrawerSkimIDs As String
        Get
            ' Typed as a String rather than an Integer, so the value can hold more than one ID.
            ' How multiple IDs are separated is decided by the code that reads it, not here.
            Return GetStringValue("AlohaPettyCashDrawerSkimIDs", "4")
        End Get
        Set(ByVal value As String)
            SetStringValue("AlohaPettyCashDrawerSkimIDs", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaPettyCashDrawerSkimIDs_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaPettyCashDrawerSkimIDs") IsNot Nothing
        End Get
    End Property

    'For aloha, default loans is 1
    Public Shared Property AlohaPettyCashDrawerLoanIDs As String
        Get
            ' Same String form as the skim IDs, with "1" as the fallback text.
            Return GetStringValue("AlohaPettyCashDrawerLoanIDs", "1")
        End Get
        Set(ByVal value As String)
            SetStringValue("AlohaPettyCashDrawerLoanIDs", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaPettyCashDrawerLoanIDs_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaPettyCashDrawerLoanIDs") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaPettyCashStartFloatIDs As String
        Get
            ' Unlike the skim and loan settings, this and the two paid-in/paid-out ID settings
            ' below have an empty-string fallback rather than a preset ID.
            Return GetStringValue("AlohaPettyCashStartFloatIDs", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("AlohaPettyCashStartFloatIDs", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaPettyCashStartFloatIDs_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaPettyCashStartFloatIDs") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaPettyCashPaidInIDs As String
        Get
            ' Same String ID-list form as the other petty-cash settings, with an empty-string
            ' fallback.
            Return GetStringValue("AlohaPettyCashPaidInIDs", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("AlohaPettyCashPaidInIDs", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaPettyCashPaidInIDs_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaPettyCashPaidInIDs") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaPettyCashPaidOutIDs As String
        Get
            ' Same String ID-list form as the other petty-cash settings. Its _KeyExists partner is
            ' the only way to see whether a site supplied a value.
            Return GetStringValue("AlohaPettyCashPaidOutIDs", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("AlohaPettyCashPaidOutIDs", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaPettyCashPaidOutIDs_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaPettyCashPaidOutIDs") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaRefundPositive As Boolean
        Get
            ' Boolean with a False fallback. The property only stores the flag, and any sign
            ' handling of refund amounts happens in the code that reads it.
            Return GetBooleanValue("AlohaRefundPositive", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaRefundPositive", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaRefundPositive_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaRefundPositive") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaRefundTransactionCoverCount As Integer
        Get
            ' Integer with a 0 fallback and no range check here, so whatever count a site stores
            ' is returned unchanged.
            Return GetIntegerValue("AlohaRefundTransactionCoverCount", 0)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("AlohaRefundTransactionCoverCount", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaRefundTransactionCoverCount_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaRefundTransactionCoverCount") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaGetClosedChecksFromGNDTurn As Boolean
        Get
            ' Boolean with a False fallback, read and written under the key
            ' "AlohaGetClosedChecksFromGNDTurn".
            Return GetBooleanValue("AlohaGetClosedChecksFromGNDTurn", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaGetClosedChecksFromGNDTurn", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaGetClosedChecksFromGNDTurn_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaGetClosedChecksFromGNDTurn") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaRecordThesePromosOnItemLevel As String
        Get
            ' String with an empty-string fallback. Like the comps setting below, it is handed
            ' back unparsed, so any list format is fixed by the caller.
            Return GetStringValue("AlohaRecordThesePromosOnItemLevel", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("AlohaRecordThesePromosOnItemLevel", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaRecordThesePromosOnItemLevel_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaRecordThesePromosOnItemLevel") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaRecordTheseCompsOnItemLevel As String
        Get
            ' Counterpart of the promos setting above, with the same empty-string fallback and the
            ' same unparsed return.
            Return GetStringValue("AlohaRecordTheseCompsOnItemLevel", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("AlohaRecordTheseCompsOnItemLevel", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaRecordTheseCompsOnItemLevel_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaRecordTheseCompsOnItemLevel") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaBlockPromos As Boolean
        Get
            ' Boolean with a False fallback. This flag is read independently of the two item-level
            ' promo settings above, and this class does not combine them.
            Return GetBooleanValue("AlohaBlockPromos", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaBlockPromos", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaBlockPromos_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaBlockPromos") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaCaptureGSTInvoiceNumber As Boolean
        Get
            ' Boolean with a False fallback under the key "AlohaCaptureGSTInvoiceNumber".
            Return GetBooleanValue("AlohaCaptureGSTInvoiceNumber", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaCaptureGSTInvoiceNumber", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaCaptureGSTInvoiceNumber_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaCaptureGSTInvoiceNumber") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaUseGndPettyCashFile As Boolean
        Get
            ' Boolean with a False fallback. It is separate from the petty-cash ID-list settings
            ' above, and this property does not consult them.
            Return GetBooleanValue("AlohaUseGndPettyCashFile", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaUseGndPettyCashFile", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaUseGndPettyCashFile_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaUseGndPettyCashFile") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaCaptureDeliveryInformation As Boolean
        Get
            ' Boolean with a False fallback. Its _KeyExists partner follows directly with no blank
            ' line between them, but it works the same as the others.
            Return GetBooleanValue("AlohaCaptureDeliveryInformation", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaCaptureDeliveryInformation", value)
        End Set
    End Property
    Public Shared ReadOnly Property AlohaCaptureDeliveryInformation_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaCaptureDeliveryInformation") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaATOConnectionString As String
        Get
            ' The connection string is returned as plain text from the settings source, with an
            ' empty-string fallback. Opening or validating the connection is left to callers.
            Return GetStringValue("AlohaATOConnectionString", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("AlohaATOConnectionString", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaATOConnectionString_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaATOConnectionString") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaUseOrderNumberForPOSTransactionID As Boolean
        Get
            ' Boolean with a False fallback, read and written under the key
            ' "AlohaUseOrderNumberForPOSTransactionID".
            Return GetBooleanValue("AlohaUseOrderNumberForPOSTransactionID", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaUseOrderNumberForPOSTransactionID", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaUseOrderNumberForPOSTransactionID_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaUseOrderNumberForPOSTransactionID") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaUseComprisDayProcessKeywords As Boolean
        Get
            ' Boolean with a False fallback under the key "AlohaUseComprisDayProcessKeywords".
            Return GetBooleanValue("AlohaUseComprisDayProcessKeywords", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaUseComprisDayProcessKeywords", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaUseComprisDayProcessKeywords_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaUseComprisDayProcessKeywords") IsNot Nothing
        End Get
    End Property

    'Use to control whether to perform net/tax calculations in check preparation for each check.
    Public Shared Property AlohaCheckNetSalesTax As Boolean
        Get
            ' Boolean with a False fallback, so the per-check calculation described above is off
            ' unless a site turns it on.
            Return GetBooleanValue("AlohaCheckNetSalesTax", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaCheckNetSalesTax", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaCheckNetSalesTax_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaCheckNetSalesTax") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaOrderChannelEnabled As Boolean
        Get
            ' Boolean with a False fallback. It is read separately from
            ' AlohaUseOrderModeAsRevenueCenter below, and this class enforces no link between the
            ' two.
            Return GetBooleanValue("AlohaOrderChannelEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaOrderChannelEnabled", value)
        End Set
    End Property
    Public Shared ReadOnly Property AlohaOrderChannelEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaOrderChannelEnabled") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaUseOrderModeAsRevenueCenter As Boolean
        Get
            ' Boolean with a False fallback under the key "AlohaUseOrderModeAsRevenueCenter".
            Return GetBooleanValue("AlohaUseOrderModeAsRevenueCenter", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AlohaUseOrderModeAsRevenueCenter", value)
        End Set
    End Property
    Public Shared ReadOnly Property AlohaUseOrderModeAsRevenueCenter_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaUseOrderModeAsRevenueCenter") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaPluCodeForOrderModeChanges As String
        Get
            ' String PLU code with an empty-string fallback. It is one of three PLU-code settings
            ' here that share this form and are each read independently.
            Return GetStringValue("AlohaPluCodeForOrderModeChanges", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("AlohaPluCodeForOrderModeChanges", value)
        End Set
    End Property
    Public Shared ReadOnly Property AlohaPluCodeForOrderModeChanges_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaPluCodeForOrderModeChanges") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaPluCodeForNonCollectedSurcharges As String
        Get
            ' String PLU code with an empty-string fallback, kept apart from the
            ' collected-surcharge code below so that the two can differ.
            Return GetStringValue("AlohaPluCodeForNonCollectedSurcharges", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("AlohaPluCodeForNonCollectedSurcharges", value)
        End Set
    End Property
    Public Shared ReadOnly Property AlohaPluCodeForNonCollectedSurcharges_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaPluCodeForNonCollectedSurcharges") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaPluCodeForCollectedSurcharges As String
        Get
            ' String PLU code with an empty-string fallback under the key
            ' "AlohaPluCodeForCollectedSurcharges".
            Return GetStringValue("AlohaPluCodeForCollectedSurcharges", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("AlohaPluCodeForCollectedSurcharges", value)
        End Set
    End Property
    Public Shared ReadOnly Property AlohaPluCodeForCollectedSurcharges_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaPluCodeForCollectedSurcharges") IsNot Nothing
        End Get
    End Property

    Public Shared Property MicrosEnabled As Boolean
        Get
            ' Boolean with a False fallback. No other property in this class checks it, so whether
            ' the Micros settings below take effect is decided by the callers.
            Return GetBooleanValue("MicrosEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("MicrosEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosEnabled") IsNot Nothing
        End Get
    End Property

    Public Shared Property MicrosGatewayEnabled As Boolean
        Get
            ' Boolean with a False fallback. Nothing here requires MicrosImportFilePath to be set
            ' when this is True; that pairing is left to the callers.
            Return GetBooleanValue("MicrosGatewayEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("MicrosGatewayEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosGatewayEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosGatewayEnabled") IsNot Nothing
        End Get
    End Property

    'Only MicrosGatewayVersion=V2 is supported currently
    Public Shared Property MicrosGatewayVersion As String
        Get
            ' Returns whatever text is stored, with an empty-string fallback. This property does
            ' not compare the value against the supported one.
            Return GetStringValue("MicrosGatewayVersion", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("MicrosGatewayVersion", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosGatewayVersion_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosGatewayVersion") IsNot Nothing
        End Get
    End Property

    'Interval at which to obtain checks and send to LiveLink
    Public Shared Property MicrosPollInterval As Integer
        Get
            ' Integer with a fallback of 60. The unit is not fixed by this property, and it
            ' applies no minimum, so a configured 0 or negative value is returned as-is.
            Return GetIntegerValue("MicrosPollInterval", 60)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("MicrosPollInterval", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosPollInterval_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosPollInterval") IsNot Nothing
        End Get
    End Property

    'Works with earlier property MicrosPreviousDaysToCheck
    'MicrosPreviousDaysToCheck is useful when the price is not at the location. For locations with wheel pricing and multiple prices per store, today's date is checked for the correct price. Do not process counts prior to this date, sales will not be correct.
    'Allows specific date when checks should start processing
    Public Shared Property MicrosDontProcessBefore As String
        Get
            ' The fallback text names the first day of year 1, the same date as DateTime.MinValue.
            ' The value is kept as a String, so any date parsing, and the culture rules that come
            ' with it, happen in the caller.
            Return GetStringValue("MicrosDontProcessBefore", "01-Jan-0001")
        End Get
        Set(ByVal value As String)
            SetStringValue("MicrosDontProcessBefore", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosDontProcessBefore_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosDontProcessBefore") IsNot Nothing
        End Get
    End Property

    'This is used to find last days processed
    Public Shared Property MicrosPreviousDaysToCheck As Integer
        Get
            ' Integer with a fallback of 14 and no range check here. A caller that counts back
            ' from today gets exactly the configured number of days.
            Return GetIntegerValue("MicrosPreviousDaysToCheck", 14)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("MicrosPreviousDaysToCheck", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosPreviousDaysToCheck_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosPreviousDaysToCheck") IsNot Nothing
        End Get
    End Property

    'For Micros the opening and closing time may be several hours offset from midnight. 
    ' This means there may be more than one business day to process.
    'if this config value is set, 
    'calculate the current business day if the current time is before 6am. Ex: If the current time is 3am on Monday morning,
    'then MicrosBusinessDayOffsetHours is set, then Sunday would be considered the current business day.
    Public Shared Property MicrosBusinessDayOffsetHours As Integer
        Get
            ' Integer with a fallback of 6 that holds a count of hours. This property only stores
            ' the offset and does not compute a business date itself.
            Return GetIntegerValue("MicrosBusinessDayOffsetHours", 6)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("MicrosBusinessDayOffsetHours", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosBusinessDayOffsetHours_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosBusinessDayOffsetHours") IsNot Nothing
        End Get
    End Property


    'Setting it to 6, the default, would calculate that at Monday 11am, the current busines day is Monday. 
    'Tuesday at 2am it would still be Monday, and Tuesday at 7am it would be considered to be Tuesday.

    'If enabled, only these Revenue Centers will be imported (comma seperated list of ID's). If not set (default)
    'then all Revenue Centers will be processed. This is useful for a site where cash registers are updated from suites/backoffice,
    'and the store-created data does not need to be processed.
    Public Shared Property MicrosRevenueCentreFilter As String
        Get
            ' Returns the raw list text with an empty-string fallback. Splitting it on commas and
            ' trimming the IDs are left to the code that applies the filter.
            Return GetStringValue("MicrosRevenueCentreFilter", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("MicrosRevenueCentreFilter", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosRevenueCentreFilter_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosRevenueCentreFilter") IsNot Nothing
        End Get
    End Property

    'required if MicrosGatewayEnabled is true
    Public Shared Property MicrosImportFilePath As String
        Get
            ' String path with an empty-string fallback. Nothing here checks that the path exists
            ' or that MicrosGatewayEnabled is on.
            Return GetStringValue("MicrosImportFilePath", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("MicrosImportFilePath", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosImportFilePath_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosImportFilePath") IsNot Nothing
        End Get
    End Property

    'True if taxes should be determined by the check detail data instead of taxes configured at LiveLink.
    Public Shared Property MicrosUseCheckDetailTax As Boolean
        Get
            ' Boolean with a False fallback, so the LiveLink-configured taxes stay in use unless a
            ' site opts in.
            Return GetBooleanValue("MicrosUseCheckDetailTax", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("MicrosUseCheckDetailTax", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosUseCheckDetailTax_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosUseCheckDetailTax") IsNot Nothing
        End Get
    End Property

    Public Shared Property MicrosShiftsEnabled() As Boolean
        Get
            ' The empty parentheses after the property name are optional VB syntax, so this
            ' property reads and writes exactly like the parameterless properties above.
            Return GetBooleanValue("MicrosShiftsEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("MicrosShiftsEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosShiftsEnabled_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("MicrosShiftsEnabled") IsNot Nothing
        End Get
    End Property

    Public Shared Property MicrosShiftsPreviousDaysToProcess() As Integer
        Get
            ' Integer with a fallback of 1, unlike MicrosPreviousDaysToCheck, which falls back to
            ' 14. Each setting is read separately, so the two ranges can differ.
            Return GetIntegerValue("MicrosShiftsPreviousDaysToProcess", 1)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("MicrosShiftsPreviousDaysToProcess", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosShiftsPreviousDaysToProcess_KeyExists() As Boolean
        Get
            Return Provider.AppSettings("MicrosShiftsPreviousDaysToProcess") IsNot Nothing
        End Get
    End Property

    Public Shared Property MicrosPaidInOutEnabled As Boolean
        Get
            ' Boolean with a False fallback under the key "MicrosPaidInOutEnabled".
            Return GetBooleanValue("MicrosPaidInOutEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("MicrosPaidInOutEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosPaidInOutEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosPaidInOutEnabled") IsNot Nothing
        End Get
    End Property


    'Verify the count of check details to ensure that all check details are saved in the tables and in LiveLink.
    'It is possible in Micros to have duplicate itemoccurances and cause inaccuracies when updated in revenue occurance and not fact table.
    Public Shared Property MicrosVerifyDetailCount As Boolean
        Get
            ' Boolean with a False fallback, so the detail-count verification described above runs
            ' only where a site enables it.
            Return GetBooleanValue("MicrosVerifyDetailCount", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("MicrosVerifyDetailCount", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosVerifyDetailCount_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosVerifyDetailCount") IsNot Nothing
        End Get
    End Property

    'required if MicrosVerifyDetailCount is TRUE
    'When MicrosReprocessDetailCount is true then duplicate itemoccurences can occur and verification logic can be skipped.
    Public Shared Property MicrosAllowDuplicateDetailCount As Boolean
        Get
            ' Read independently of MicrosVerifyDetailCount. This property does not consult that
            ' setting, so callers have to combine the two flags themselves.
            Return GetBooleanValue("MicrosAllowDuplicateDetailCount", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("MicrosAllowDuplicateDetailCount", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosAllowDuplicateDetailCount_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosAllowDuplicateDetailCount") IsNot Nothing
        End Get
    End Property

    'If present, this value (ex: 66778899) will be prepended to the fidelity card number before sending to LiveLink.
    Public Shared Property MicrosCardNumberPrefix As String
        Get
            ' String with an empty-string fallback. If a caller joins it to a card number by plain
            ' concatenation, prefix "99" and card "12345" give "9912345".
            Return GetStringValue("MicrosCardNumberPrefix", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("MicrosCardNumberPrefix", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosCardNumberPrefix_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosCardNumberPrefix") IsNot Nothing
        End Get
    End Property

    'If present, this string will be considered the loyalty status, making the transaction loyalty activity
    Public Shared Property MicrosLoyaltyStatusPrefix As String
        Get
            ' String with an empty-string fallback. It is returned unchanged, and any matching
            ' against transaction text is done by the caller.
            Return GetStringValue("MicrosLoyaltyStatusPrefix", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("MicrosLoyaltyStatusPrefix", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosLoyaltyStatusPrefix_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosLoyaltyStatusPrefix") IsNot Nothing
        End Get
    End Property

    'If present, these detail names will be treated as loyalty benefits. Similar to the condiment count setting.
    Public Shared Property MicrosLoyaltyBenefitPrefix As String
        Get
            ' String with an empty-string fallback. It is used together with
            ' MicrosLoyaltyBenefitDivider below, which supplies the separator.
            Return GetStringValue("MicrosLoyaltyBenefitPrefix", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("MicrosLoyaltyBenefitPrefix", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosLoyaltyBenefitPrefix_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosLoyaltyBenefitPrefix") IsNot Nothing
        End Get
    End Property

    'Required if using LoyaltyBenefitPrefix, default is a comma.
    Public Shared Property MicrosLoyaltyBenefitDivider As String
        Get
            ' The fallback is a single comma, so splitting "A,B" on it gives the two entries "A"
            ' and "B". A site value of any length is returned unchanged.
            Return GetStringValue("MicrosLoyaltyBenefitDivider", ",")
        End Get
        Set(ByVal value As String)
            SetStringValue("MicrosLoyaltyBenefitDivider", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosLoyaltyBenefitDivider_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosLoyaltyBenefitDivider") IsNot Nothing
        End Get
    End Property

    'If present, use the specified CardCode to look up value to try and determine the Type of Loyalty from cardnumber to allow proper processing of Loyalty as per AcceptLoyaltyPayments
    Public Shared Property MicrosLoyaltyCardCode As String
        Get
            ' String with an empty-string fallback. Looking up the card type from it is done by
            ' the caller, not here.
            Return GetStringValue("MicrosLoyaltyCardCode", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("MicrosLoyaltyCardCode", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosLoyaltyCardCode_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosLoyaltyCardCode") IsNot Nothing
        End Get
    End Property

    Public Shared Property MicrosTransDetailCategoryField As String
        Get
            ' The fallback names the field dtl_name. Whatever field name is configured is returned
            ' unchecked, so a misspelled name shows up only where the field is actually read.
            Return GetStringValue("MicrosTransDetailCategoryField", "dtl_name")
        End Get
        Set(ByVal value As String)
            SetStringValue("MicrosTransDetailCategoryField", value)
        End Set
    End Property

    Public Shared ReadOnly Property MicrosTransDetailCategoryField_KeyExists As Boolean
        Get
            Return Provider.AppSettings("MicrosTransDetailCategoryField") IsNot Nothing
        End Get
    End Property

End Class
