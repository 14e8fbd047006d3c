' Presents a set of named settings as shared, typed properties of LiveLinkConfiguration, each
' backed by one key read through the inherited Provider and the GetStringValue, GetBooleanValue
' and GetIntegerValue helpers of MxAppSettingsBase. Most settings come as a pair: a read-write
' property whose getter passes a fallback for when the key yields nothing, and a read-only
' _KeyExists property that asks Provider.AppSettings directly whether the key is there at all.
' Because every member is Shared and nothing is cached here, each read goes back to the provider,
' so all callers in the process see the same values. The key text is written out separately in
' each getter, setter and _KeyExists check, so those spellings must stay identical for a setting
' to act as one.
Imports Brinofen.Configuration

Partial Public NotInheritable Class LiveLinkConfiguration
    Inherits MxAppSettingsBase

    ''' <summary>
    ''' Reports only whether this key is present; no typed property in this file reads or writes it.
    ''' </summary>
    Public Shared ReadOnly Property ComprisActiveMeKeyEOD_KeyExists As Boolean
        Get
            ' True whenever Provider.AppSettings gives back anything other than Nothing for the
            ' key. The stored text is never parsed here, so even text that a typed getter could
            ' not turn into its type still counts as present.
            Return (Provider.AppSettings("ComprisActiveMeKeyEOD") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The fallback is an empty string, so the string alone cannot show whether the key was
    ''' configured; ComprisActiveScriptPreSOD_KeyExists answers that question.
    ''' </summary>
    Public Shared Property ComprisActiveScriptPreSOD As String
        Get
            ' Each read calls GetStringValue again rather than keeping a copy, so a value written
            ' later through the setter, or changed in the provider, is what the next read returns.
            Return GetStringValue("ComprisActiveScriptPreSOD", "")
        End Get
        Set(value As String)
            ' Writes through the base helper under the same key text the getter reads, so a value
            ' set here comes back from the getter as long as the provider keeps it.
            SetStringValue("ComprisActiveScriptPreSOD", value)
        End Set
    End Property

    ''' <summary>
    ''' Uses the same key text as the getter and setter above. If the key is renamed, all three
    ''' spellings must change together; otherwise this reports on a key other than the one being
    ''' read and written.
    ''' </summary>
    Public Shared ReadOnly Property ComprisActiveScriptPreSOD_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisActiveScriptPreSOD") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This is one of four script keys, Pre and Post for SOD and for EOD. Each has its own empty
    ''' fallback, and setting one leaves the other three as they were.
    ''' </summary>
    Public Shared Property ComprisActiveScriptPostSOD As String
        Get
            Return GetStringValue("ComprisActiveScriptPostSOD", "")
        End Get
        Set(value As String)
            SetStringValue("ComprisActiveScriptPostSOD", value)
        End Set
    End Property

    ''' <summary>
    ''' Separates a key stored with an empty value from an absent key, which the getter alone cannot
    ''' do because both read back as the empty fallback.
    ''' </summary>
    Public Shared ReadOnly Property ComprisActiveScriptPostSOD_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisActiveScriptPostSOD") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This key is independent of ComprisActiveScriptPreSOD; configuring the SOD scripts does not
    ''' fill in the EOD ones.
    ''' </summary>
    Public Shared Property ComprisActiveScriptPreEOD As String
        Get
            Return GetStringValue("ComprisActiveScriptPreEOD", "")
        End Get
        Set(value As String)
            SetStringValue("ComprisActiveScriptPreEOD", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisActiveScriptPreEOD_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisActiveScriptPreEOD") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' As with the other three script keys, nothing here checks that the text names anything;
    ''' whatever is stored is returned unchanged.
    ''' </summary>
    Public Shared Property ComprisActiveScriptPostEOD As String
        Get
            Return GetStringValue("ComprisActiveScriptPostEOD", "")
        End Get
        Set(value As String)
            SetStringValue("ComprisActiveScriptPostEOD", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisActiveScriptPostEOD_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisActiveScriptPostEOD") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other Integer settings in this file, the fallback here is 1, so a missing key
    ''' reads as one register rather than zero.
    ''' </summary>
    Public Shared Property ComprisActiveRegisterCount As Integer
        Get
            ' Example: with no key configured this returns 1; after ComprisActiveRegisterCount = 4
            ' it returns 4 on every later read, from any caller, because the property is Shared.
            Return GetIntegerValue("ComprisActiveRegisterCount", 1)
        End Get
        Set(value As Integer)
            ' The value goes straight to SetIntegerValue with no range check in this property, so
            ' 0 or a negative count is passed on as given.
            SetIntegerValue("ComprisActiveRegisterCount", value)
        End Set
    End Property

    ''' <summary>
    ''' The only way to tell a count deliberately set to 1 from the fallback 1.
    ''' </summary>
    Public Shared ReadOnly Property ComprisActiveRegisterCount_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisActiveRegisterCount") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This is a separate key from the four script strings. Turning it on does not supply a script,
    ''' and setting a script does not turn it on; out of the box it reads False.
    ''' </summary>
    Public Shared Property ComprisActiveScriptBlockingEnabled As Boolean
        Get
            Return GetBooleanValue("ComprisActiveScriptBlockingEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisActiveScriptBlockingEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' False here means the False from the getter is the fallback rather than a stored choice.
    ''' </summary>
    Public Shared ReadOnly Property ComprisActiveScriptBlockingEnabled_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisActiveScriptBlockingEnabled") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The fallback packs seven pairs into one string. Semicolons separate the pairs, and each pair
    ''' is written as name=label, for example CarryOut=TO GO; several labels contain spaces.
    ''' </summary>
    Public Shared Property ComprisServiceTypeMappings As String
        Get
            ' A stored value replaces the whole string. Any pair left out of it is not filled in
            ' from this fallback, so overriding one label means writing out every pair that is
            ' still wanted.
            Return GetStringValue("ComprisServiceTypeMappings", "CarryOut=TO GO;PickUp=PICK UP;Delivery=DELIVERY;EatIn=DINE IN;DriveThru=DRIVE THRU;KioskDineIn=KIOSK DINE IN;KioskTakeOut=KIOSK TAKE OUT")
        End Get
        Set(value As String)
            ' Stores the text exactly as given. This property neither splits nor checks the pairs,
            ' so a malformed entry is kept unchanged until something reads and parses it.
            SetStringValue("ComprisServiceTypeMappings", value)
        End Set
    End Property

    ''' <summary>
    ''' True once any mapping string has been configured, even one identical to the fallback.
    ''' </summary>
    Public Shared ReadOnly Property ComprisServiceTypeMappings_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisServiceTypeMappings") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' ComprisApplyMealDealCombo, ComprisUseMealDealPrice and ComprisProcessMealDealAsSalesItem are
    ''' separate keys, each with a False fallback, and no property here derives one from another.
    ''' </summary>
    Public Shared Property ComprisApplyMealDealCombo As Boolean
        Get
            Return GetBooleanValue("ComprisApplyMealDealCombo", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisApplyMealDealCombo", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisApplyMealDealCombo_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisApplyMealDealCombo") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Read on its own; reading it True does not imply that ComprisApplyMealDealCombo is True,
    ''' since each comes from its own key.
    ''' </summary>
    Public Shared Property ComprisUseMealDealPrice As Boolean
        Get
            Return GetBooleanValue("ComprisUseMealDealPrice", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisUseMealDealPrice", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisUseMealDealPrice_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisUseMealDealPrice") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Another independent meal-deal flag with a False fallback; any combination of the meal-deal
    ''' flags can be stored.
    ''' </summary>
    Public Shared Property ComprisProcessMealDealAsSalesItem As Boolean
        Get
            Return GetBooleanValue("ComprisProcessMealDealAsSalesItem", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisProcessMealDealAsSalesItem", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisProcessMealDealAsSalesItem_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisProcessMealDealAsSalesItem") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Unlike most flags in this class, this one falls back to True, so an absent key reads as
    ''' enabled. It can read False only once the key is present.
    ''' </summary>
    Public Shared Property ComprisUseMealDealDefaultDiscountName As Boolean
        Get
            Return GetBooleanValue("ComprisUseMealDealDefaultDiscountName", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisUseMealDealDefaultDiscountName", value)
        End Set
    End Property

    ''' <summary>
    ''' With a True fallback, this tells a missing key apart from one explicitly set to True.
    ''' </summary>
    Public Shared ReadOnly Property ComprisUseMealDealDefaultDiscountName_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisUseMealDealDefaultDiscountName") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This also falls back to True, so with no keys set it reads True while
    ''' ComprisApplyMealDealCombo reads False.
    ''' </summary>
    Public Shared Property ComprisApplyMealDealDiscountAsComboItem As Boolean
        Get
            Return GetBooleanValue("ComprisApplyMealDealDiscountAsComboItem", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisApplyMealDealDiscountAsComboItem", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisApplyMealDealDiscountAsComboItem_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisApplyMealDealDiscountAsComboItem") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This is a String, not a flag like the void and cancel counting settings. Its fallback is
    ''' empty, and the text is returned as stored with no splitting or validation here.
    ''' </summary>
    Public Shared Property ComprisExcludeTotalTypeFromTransactionCount As String
        Get
            Return GetStringValue("ComprisExcludeTotalTypeFromTransactionCount", "")
        End Get
        Set(value As String)
            SetStringValue("ComprisExcludeTotalTypeFromTransactionCount", value)
        End Set
    End Property

    ''' <summary>
    ''' Needed because an empty configured value and an absent key both read back as the empty
    ''' fallback.
    ''' </summary>
    Public Shared ReadOnly Property ComprisExcludeTotalTypeFromTransactionCount_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisExcludeTotalTypeFromTransactionCount") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This key is separate from ComprisIncrementVoidsTransactionCount. Both fall back to False,
    ''' and nothing in this class stops both from being stored as True at the same time.
    ''' </summary>
    Public Shared Property ComprisExcludeVoidsFromTransactionCount As Boolean
        Get
            Return GetBooleanValue("ComprisExcludeVoidsFromTransactionCount", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisExcludeVoidsFromTransactionCount", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisExcludeVoidsFromTransactionCount_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisExcludeVoidsFromTransactionCount") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This flag falls back to True, so it reads as on unless the key is present with a value that
    ''' reads False.
    ''' </summary>
    Public Shared Property ComprisHandleVoidByTicketNumberEvent As Boolean
        Get
            Return GetBooleanValue("ComprisHandleVoidByTicketNumberEvent", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisHandleVoidByTicketNumberEvent", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisHandleVoidByTicketNumberEvent_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisHandleVoidByTicketNumberEvent") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This flag falls back to True and is read separately from ComprisExcludeTaxFromRefund, which
    ''' falls back to False; each can be set without affecting the other.
    ''' </summary>
    Public Shared Property ComprisUseGrossSalesAmountForRefund As Boolean
        Get
            Return GetBooleanValue("ComprisUseGrossSalesAmountForRefund", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisUseGrossSalesAmountForRefund", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisUseGrossSalesAmountForRefund_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisUseGrossSalesAmountForRefund") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The balloon and dialog flags are separate keys with opposite fallbacks. With neither key
    ''' set, this one reads True and ComprisActiveErrorDialogEnabled reads False.
    ''' </summary>
    Public Shared Property ComprisActiveErrorBalloonTipEnabled As Boolean
        Get
            Return GetBooleanValue("ComprisActiveErrorBalloonTipEnabled", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisActiveErrorBalloonTipEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisActiveErrorBalloonTipEnabled_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisActiveErrorBalloonTipEnabled") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Turning this on does not turn the balloon flag off; both can read True together.
    ''' </summary>
    Public Shared Property ComprisActiveErrorDialogEnabled As Boolean
        Get
            Return GetBooleanValue("ComprisActiveErrorDialogEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisActiveErrorDialogEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisActiveErrorDialogEnabled_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisActiveErrorDialogEnabled") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The fallback is a bare file name with no folder. This property does not join it to any path,
    ''' so the location used depends on whoever reads it.
    ''' </summary>
    Public Shared Property ComprisActiveErrorMessagesFile As String
        Get
            Return GetStringValue("ComprisActiveErrorMessagesFile", "ComprisActiveMessages.xml")
        End Get
        Set(value As String)
            SetStringValue("ComprisActiveErrorMessagesFile", value)
        End Set
    End Property

    ''' <summary>
    ''' Shows whether the file name came from configuration or from the built-in fallback name.
    ''' </summary>
    Public Shared ReadOnly Property ComprisActiveErrorMessagesFile_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisActiveErrorMessagesFile") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' A plain flag with a False fallback; no other setting in this file reads or sets it.
    ''' </summary>
    Public Shared Property ComprisSiteInfoUpdateEnabled As Boolean
        Get
            Return GetBooleanValue("ComprisSiteInfoUpdateEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisSiteInfoUpdateEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisSiteInfoUpdateEnabled_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisSiteInfoUpdateEnabled") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This flag and ComprisPddFilesDLL are independent keys. The DLL name is returned whether or
    ''' not this flag is on.
    ''' </summary>
    Public Shared Property ComprisAutoRegisterPddFiles As Boolean
        Get
            Return GetBooleanValue("ComprisAutoRegisterPddFiles", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisAutoRegisterPddFiles", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisAutoRegisterPddFiles_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisAutoRegisterPddFiles") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The fallback is a file name without a folder, and a stored value is returned exactly as
    ''' written, with no check here that such a file exists.
    ''' </summary>
    Public Shared Property ComprisPddFilesDLL As String
        Get
            Return GetStringValue("ComprisPddFilesDLL", "PddFiles.dll")
        End Get
        Set(value As String)
            SetStringValue("ComprisPddFilesDLL", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisPddFilesDLL_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisPddFilesDLL") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Returns the configured text unchanged. The fallback is a fixed literal that this class does
    ''' not build or interpret.
    ''' </summary>
    Public Shared Property ComprisPosDBServiceRegistryKey As String
        Get
            Return GetStringValue("ComprisPosDBServiceRegistryKey", "Component2")
        End Get
        Set(value As String)
            SetStringValue("ComprisPosDBServiceRegistryKey", value)
        End Set
    End Property

    ''' <summary>
    ''' True when a key name other than the built-in fallback may be in use.
    ''' </summary>
    Public Shared ReadOnly Property ComprisPosDBServiceRegistryKey_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisPosDBServiceRegistryKey") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The fallback is False. ComprisIXVEVIKUpdatesEnabled and ComprisPollFilesEnabled are separate
    ''' keys with their own False fallbacks, and none of the three turns on another.
    ''' </summary>
    Public Shared Property ComprisIXVEVIKEnabled As Boolean
        Get
            Return GetBooleanValue("ComprisIXVEVIKEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisIXVEVIKEnabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Lets a caller tell a stored False from a missing key, which both read False through the
    ''' getter.
    ''' </summary>
    Public Shared ReadOnly Property ComprisIXVEVIKEnabled_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisIXVEVIKEnabled") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The fallback is 60, and the same number is used for ComprisIXVEVIKUpdatesPollInterval,
    ''' ComprisPollFilesPollInterval and ComprisSpeedOfServiceSyncWait. No range is enforced, so
    ''' zero or a negative number is stored and returned as written.
    ''' </summary>
    Public Shared Property ComprisIXVEVIKPollInterval As Integer
        Get
            Return GetIntegerValue("ComprisIXVEVIKPollInterval", 60)
        End Get
        Set(value As Integer)
            SetIntegerValue("ComprisIXVEVIKPollInterval", value)
        End Set
    End Property

    ''' <summary>
    ''' Needed to tell a configured 60 from the fallback 60, since the getter returns the same
    ''' number for both.
    ''' </summary>
    Public Shared ReadOnly Property ComprisIXVEVIKPollInterval_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisIXVEVIKPollInterval") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' A separate flag with a False fallback; it is read whether or not ComprisIXVEVIKEnabled is
    ''' on.
    ''' </summary>
    Public Shared Property ComprisIXVEVIKUseCurDayFile As Boolean
        Get
            Return GetBooleanValue("ComprisIXVEVIKUseCurDayFile", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisIXVEVIKUseCurDayFile", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisIXVEVIKUseCurDayFile_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisIXVEVIKUseCurDayFile") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Only this key decides the value; ComprisIXVEVIKEnabled being True does not make this read
    ''' True.
    ''' </summary>
    Public Shared Property ComprisIXVEVIKUpdatesEnabled As Boolean
        Get
            Return GetBooleanValue("ComprisIXVEVIKUpdatesEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisIXVEVIKUpdatesEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisIXVEVIKUpdatesEnabled_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisIXVEVIKUpdatesEnabled") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This has its own key, so changing ComprisIXVEVIKPollInterval does not move this value even
    ''' though both fall back to 60. Example: set the first to 30 and this still reads 60 until its
    ''' own key is written.
    ''' </summary>
    Public Shared Property ComprisIXVEVIKUpdatesPollInterval As Integer
        Get
            Return GetIntegerValue("ComprisIXVEVIKUpdatesPollInterval", 60)
        End Get
        Set(value As Integer)
            SetIntegerValue("ComprisIXVEVIKUpdatesPollInterval", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisIXVEVIKUpdatesPollInterval_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisIXVEVIKUpdatesPollInterval") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other IXVEVIK flags, this one falls back to True.
    ''' </summary>
    Public Shared Property ComprisIXVEVIKUpdatesUseDepartmentCategory As Boolean
        Get
            Return GetBooleanValue("ComprisIXVEVIKUpdatesUseDepartmentCategory", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisIXVEVIKUpdatesUseDepartmentCategory", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisIXVEVIKUpdatesUseDepartmentCategory_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisIXVEVIKUpdatesUseDepartmentCategory") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The fallback is the literal item_id. A stored value replaces it as a whole and is returned
    ''' with no change of case.
    ''' </summary>
    Public Shared Property ComprisIXVEVIKUpdatesSalesItemIDField As String
        Get
            Return GetStringValue("ComprisIXVEVIKUpdatesSalesItemIDField", "item_id")
        End Get
        Set(value As String)
            SetStringValue("ComprisIXVEVIKUpdatesSalesItemIDField", value)
        End Set
    End Property

    ''' <summary>
    ''' Shows whether item_id is coming from configuration or from the fallback.
    ''' </summary>
    Public Shared ReadOnly Property ComprisIXVEVIKUpdatesSalesItemIDField_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisIXVEVIKUpdatesSalesItemIDField") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This is an Integer code with a fallback of 0. This file gives the numbers no names, and the
    ''' setter stores any Integer without checking it against a list.
    ''' </summary>
    Public Shared Property ComprisIXVEVIKUpdatesSyncType As Integer
        Get
            Return GetIntegerValue("ComprisIXVEVIKUpdatesSyncType", 0)
        End Get
        Set(value As Integer)
            SetIntegerValue("ComprisIXVEVIKUpdatesSyncType", value)
        End Set
    End Property

    ''' <summary>
    ''' Separates a stored 0 from the fallback 0.
    ''' </summary>
    Public Shared ReadOnly Property ComprisIXVEVIKUpdatesSyncType_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisIXVEVIKUpdatesSyncType") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The fallback connects to the local server with Windows integrated authentication and holds
    ''' no user name or password. It works only when the account running the process can reach the
    ''' IXVEVIK database.
    ''' </summary>
    Public Shared Property ComprisIXVEVIKConnectionString As String
        Get
            Return GetStringValue("ComprisIXVEVIKConnectionString", "server=(local);Integrated Security=SSPI;Database=IXVEVIK")
        End Get
        Set(value As String)
            SetStringValue("ComprisIXVEVIKConnectionString", value)
        End Set
    End Property

    ''' <summary>
    ''' True means a connection string was configured. False means readers get the local-server
    ''' fallback from the getter.
    ''' </summary>
    Public Shared ReadOnly Property ComprisIXVEVIKConnectionString_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisIXVEVIKConnectionString") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Same form as ComprisIXVEVIKConnectionString, but it points at the Site5 database. The two
    ''' strings are configured separately, and nothing here keeps them on the same server.
    ''' </summary>
    Public Shared Property ComprisSite5ConnectionString As String
        Get
            Return GetStringValue("ComprisSite5ConnectionString", "server=(local);Integrated Security=SSPI;Database=Site5")
        End Get
        Set(value As String)
            SetStringValue("ComprisSite5ConnectionString", value)
        End Set
    End Property

    ''' <summary>
    ''' Checked separately from ComprisIXVEVIKConnectionString_KeyExists, so one database can be
    ''' configured while the other still uses its fallback.
    ''' </summary>
    Public Shared ReadOnly Property ComprisSite5ConnectionString_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisSite5ConnectionString") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Only its own key decides this flag; polling-related intervals and paths are returned whether
    ''' it is on or off.
    ''' </summary>
    Public Shared Property ComprisPollFilesEnabled As Boolean
        Get
            Return GetBooleanValue("ComprisPollFilesEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisPollFilesEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisPollFilesEnabled_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisPollFilesEnabled") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This has its own key with a fallback of 60, so it does not follow either IXVEVIK interval
    ''' when those are changed.
    ''' </summary>
    Public Shared Property ComprisPollFilesPollInterval As Integer
        Get
            Return GetIntegerValue("ComprisPollFilesPollInterval", 60)
        End Get
        Set(value As Integer)
            SetIntegerValue("ComprisPollFilesPollInterval", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisPollFilesPollInterval_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisPollFilesPollInterval") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The fallback is an absolute folder path ending in a backslash. A stored value is returned
    ''' exactly as written, so one without a trailing backslash keeps that form, and nothing here
    ''' checks that the folder exists.
    ''' </summary>
    Public Shared Property ComprisPollFilePath As String
        Get
            Return GetStringValue("ComprisPollFilePath", "C:\Program Files\Compris Technologies\AMWS\Polling\")
        End Get
        Set(value As String)
            SetStringValue("ComprisPollFilePath", value)
        End Set
    End Property

    ''' <summary>
    ''' Tells whether the folder above is configured or is the built-in absolute path.
    ''' </summary>
    Public Shared ReadOnly Property ComprisPollFilePath_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisPollFilePath") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' ComprisCalculateItemTax and ComprisItemIncludedTax are separate keys, both False by
    ''' fallback, and either can be True without the other.
    ''' </summary>
    Public Shared Property ComprisCalculateItemTax As Boolean
        Get
            Return GetBooleanValue("ComprisCalculateItemTax", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisCalculateItemTax", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisCalculateItemTax_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisCalculateItemTax") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This is read independently of ComprisCalculateItemTax; setting it does not change that flag.
    ''' </summary>
    Public Shared Property ComprisItemIncludedTax As Boolean
        Get
            Return GetBooleanValue("ComprisItemIncludedTax", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisItemIncludedTax", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisItemIncludedTax_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisItemIncludedTax") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' A plain flag with a False fallback, stored and read under its own key only.
    ''' </summary>
    Public Shared Property ComprisAppendCardType As Boolean
        Get
            Return GetBooleanValue("ComprisAppendCardType", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisAppendCardType", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisAppendCardType_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisAppendCardType") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This is separate from the ComprisServiceTypeMappings string; turning it on neither changes
    ''' nor checks the mapping text.
    ''' </summary>
    Public Shared Property ComprisServiceTypeUseTotalDepartment As Boolean
        Get
            Return GetBooleanValue("ComprisServiceTypeUseTotalDepartment", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisServiceTypeUseTotalDepartment", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisServiceTypeUseTotalDepartment_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisServiceTypeUseTotalDepartment") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The fallback is a lowercase, hyphenated word. The value is returned exactly as stored, with
    ''' no change of case or trimming here, so a stored value keeps whatever spelling it was given.
    ''' </summary>
    Public Shared Property ComprisFinalSpeedOfServiceEventType As String
        Get
            Return GetStringValue("ComprisFinalSpeedOfServiceEventType", "drawer-closed")
        End Get
        Set(value As String)
            SetStringValue("ComprisFinalSpeedOfServiceEventType", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisFinalSpeedOfServiceEventType_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisFinalSpeedOfServiceEventType") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This pairs with ComprisFinalSpeedOfServiceEventType. The two keys are independent, and
    ''' nothing here stops them from being set to the same text.
    ''' </summary>
    Public Shared Property ComprisFirstSpeedOfServiceEventType As String
        Get
            Return GetStringValue("ComprisFirstSpeedOfServiceEventType", "first-key")
        End Get
        Set(value As String)
            SetStringValue("ComprisFirstSpeedOfServiceEventType", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisFirstSpeedOfServiceEventType_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisFirstSpeedOfServiceEventType") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This flag falls back to False, while ComprisFirstSpeedOfServiceEventType always has text to
    ''' return because its fallback is non-empty. Reading this flag does not depend on that text.
    ''' </summary>
    Public Shared Property ComprisUpdateSpeedOfServiceFromFirstEvent As Boolean
        Get
            Return GetBooleanValue("ComprisUpdateSpeedOfServiceFromFirstEvent", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisUpdateSpeedOfServiceFromFirstEvent", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisUpdateSpeedOfServiceFromFirstEvent_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisUpdateSpeedOfServiceFromFirstEvent") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This has its own key, distinct from the poll intervals that share the same fallback of 60.
    ''' Like them, it has no range check in this property.
    ''' </summary>
    Public Shared Property ComprisSpeedOfServiceSyncWait As Integer
        Get
            Return GetIntegerValue("ComprisSpeedOfServiceSyncWait", 60)
        End Get
        Set(value As Integer)
            SetIntegerValue("ComprisSpeedOfServiceSyncWait", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisSpeedOfServiceSyncWait_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisSpeedOfServiceSyncWait") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' A plain flag with a False fallback, read from its own key only.
    ''' </summary>
    Public Shared Property ComprisTimePunchEnabled As Boolean
        Get
            Return GetBooleanValue("ComprisTimePunchEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisTimePunchEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisTimePunchEnabled_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisTimePunchEnabled") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Another independent flag with a False fallback; no other property here reads it.
    ''' </summary>
    Public Shared Property ComprisBusinessDayEnabled As Boolean
        Get
            Return GetBooleanValue("ComprisBusinessDayEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisBusinessDayEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisBusinessDayEnabled_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisBusinessDayEnabled") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This falls back to False, the opposite of ComprisUseGrossSalesAmountForRefund, so with
    ''' neither key set only the gross-amount flag reads True.
    ''' </summary>
    Public Shared Property ComprisExcludeTaxFromRefund As Boolean
        Get
            Return GetBooleanValue("ComprisExcludeTaxFromRefund", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisExcludeTaxFromRefund", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisExcludeTaxFromRefund_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisExcludeTaxFromRefund") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Independent of ComprisExcludeVoidsFromTransactionCount; each is read from its own key, and
    ''' both can be True at once.
    ''' </summary>
    Public Shared Property ComprisIncrementVoidsTransactionCount As Boolean
        Get
            Return GetBooleanValue("ComprisIncrementVoidsTransactionCount", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisIncrementVoidsTransactionCount", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisIncrementVoidsTransactionCount_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisIncrementVoidsTransactionCount") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The cancelled and void counting flags are separate keys with False fallbacks; setting one
    ''' leaves the other unchanged.
    ''' </summary>
    Public Shared Property ComprisIncrementCancelledTransactionCount As Boolean
        Get
            Return GetBooleanValue("ComprisIncrementCancelledTransactionCount", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisIncrementCancelledTransactionCount", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisIncrementCancelledTransactionCount_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisIncrementCancelledTransactionCount") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This falls back to True. The speed-of-service event types, the first-event flag and the sync
    ''' wait are returned whether this reads True or False.
    ''' </summary>
    Public Shared Property ComprisSpeedOfServiceEnabled As Boolean
        Get
            Return GetBooleanValue("ComprisSpeedOfServiceEnabled", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisSpeedOfServiceEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisSpeedOfServiceEnabled_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisSpeedOfServiceEnabled") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The fallback is a hyphenated lowercase word, unlike the underscore style of
    ''' ComprisIXVEVIKUpdatesSalesItemIDField. Each value is returned exactly as stored.
    ''' </summary>
    Public Shared Property ComprisMealDealCodeField As String
        Get
            Return GetStringValue("ComprisMealDealCodeField", "promotion-code")
        End Get
        Set(value As String)
            SetStringValue("ComprisMealDealCodeField", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisMealDealCodeField_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisMealDealCodeField") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' A plain flag with a False fallback; it is read apart from every meal-deal setting above.
    ''' </summary>
    Public Shared Property ComprisApplyParentItemQuantityToCoupon As Boolean
        Get
            Return GetBooleanValue("ComprisApplyParentItemQuantityToCoupon", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisApplyParentItemQuantityToCoupon", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisApplyParentItemQuantityToCoupon_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisApplyParentItemQuantityToCoupon") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' A string with an empty fallback, returned unchanged; this property does not split it or
    ''' check it against any list of options.
    ''' </summary>
    Public Shared Property ComprisNonSalesItemFoodTypeOption As String
        Get
            Return GetStringValue("ComprisNonSalesItemFoodTypeOption", "")
        End Get
        Set(value As String)
            SetStringValue("ComprisNonSalesItemFoodTypeOption", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisNonSalesItemFoodTypeOption_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisNonSalesItemFoodTypeOption") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This flag and ComprisReturnGiftCardID are separate keys; turning this on does not supply an
    ''' ID, and setting the ID does not turn this on.
    ''' </summary>
    Public Shared Property ComprisReturnGiftCardFailedActivation As Boolean
        Get
            Return GetBooleanValue("ComprisReturnGiftCardFailedActivation", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ComprisReturnGiftCardFailedActivation", value)
        End Set
    End Property

    Public Shared ReadOnly Property ComprisReturnGiftCardFailedActivation_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisReturnGiftCardFailedActivation") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The fallback is -999, a negative number rather than 0. Any Integer the setter receives is
    ''' stored without checking.
    ''' </summary>
    Public Shared Property ComprisReturnGiftCardID As Integer
        Get
            Return GetIntegerValue("ComprisReturnGiftCardID", -999)
        End Get
        Set(value As Integer)
            ' Stores the value as given; this property has no range check.
            SetIntegerValue("ComprisReturnGiftCardID", value)
        End Set
    End Property

    ''' <summary>
    ''' This is the reliable way to learn whether an ID was configured, since a stored -999 reads
    ''' the same as the fallback.
    ''' </summary>
    Public Shared ReadOnly Property ComprisReturnGiftCardID_KeyExists As Boolean
        Get
            Return (Provider.AppSettings("ComprisReturnGiftCardID") IsNot Nothing)
        End Get
    End Property
End Class
