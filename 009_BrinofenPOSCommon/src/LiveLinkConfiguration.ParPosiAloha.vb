' Exposes the PAR, POSI, DCA price set, Aloha, SignalR, mode and print-label application settings
' as shared, typed properties on LiveLinkConfiguration. Each value property reads its key through
' the base class's GetBooleanValue, GetIntegerValue or GetStringValue, passing a fallback default,
' and writes back through the matching Set helper. A companion _KeyExists property asks
' Provider.AppSettings whether the key is present at all. The properties hold no state of their
' own, so every read goes back to the provider and base helpers, and no call order between them is
' required. Each setting's key appears as a string literal in up to three places, and those copies
' must stay identical.
Imports System.Configuration
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.Configuration

Partial Public NotInheritable Class LiveLinkConfiguration
    Inherits MxAppSettingsBase


#Region "Configuration"

    ''' <summary>
    ''' The test compares the raw AppSettings entry with Nothing, so it reports presence only and
    ''' says nothing about whether the stored text parses or is usable.
    ''' </summary>
    Public Shared ReadOnly Property PrintLabelCustomItemDescriptionByCodeMapping_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PrintLabelCustomItemDescriptionByCodeMapping") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Integer setting whose getter yields 0 when the key is absent. An explicit entry of 0 reads
    ''' the same way, so only PrintLabelDelay_KeyExists can tell the two cases apart.
    ''' </summary>
    Public Shared Property PrintLabelDelay As Integer
        Get
            Return GetIntegerValue("PrintLabelDelay", 0)
        End Get
        Set(value As Integer)
            ' The setter writes under the same literal key the getter reads. If one of the three
            ' key strings for this setting is renamed and the others are not, writes land under a
            ' key that reads never see.
            SetIntegerValue("PrintLabelDelay", value)
        End Set
    End Property

    ''' <summary>
    ''' Traced example: with no PrintLabelDelay entry, PrintLabelDelay returns 0 and this returns
    ''' False. With an entry of 0, PrintLabelDelay still returns 0 but this returns True.
    ''' </summary>
    Public Shared ReadOnly Property PrintLabelDelay_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PrintLabelDelay") IsNot Nothing
        End Get
    End Property

    Public Shared Property LiveLinkSignalRUrl As String
        Get
            ' The literal passed here is the only fallback for the SignalR address. Changing it
            ' changes the address used by every deployment whose configuration omits the key.
            Return GetStringValue("LiveLinkSignalRUrl", "http://localhost:5000")
        End Get
        Set(value As String)
            SetStringValue("LiveLinkSignalRUrl", value)
        End Set
    End Property

    Public Shared ReadOnly Property LiveLinkSignalRUrl_KeyExists As Boolean
        Get
            Return Provider.AppSettings("LiveLinkSignalRUrl") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Free-text setting whose default is ManagerOverride. Callers receive the raw string, and the
    ''' setter accepts any text without checking it against a list of known actions.
    ''' </summary>
    Public Shared Property LiveLinkSignalRCommsFailureAction As String
        Get
            ' Callers comparing this value must match the exact spelling of the default, because
            ' nothing here normalises case or trims whitespace.
            Return GetStringValue("LiveLinkSignalRCommsFailureAction", "ManagerOverride")
        End Get
        Set(value As String)
            SetStringValue("LiveLinkSignalRCommsFailureAction", value)
        End Set
    End Property

    Public Shared ReadOnly Property LiveLinkSignalRCommsFailureAction_KeyExists As Boolean
        Get
            Return Provider.AppSettings("LiveLinkSignalRCommsFailureAction") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' PAREnabled and PARGatewayEnabled are read separately and both default to False. Setting one
    ''' never changes the other, so a configuration can enable the gateway while PAREnabled stays
    ''' False.
    ''' </summary>
    Public Shared Property PAREnabled As Boolean
        Get
            Return GetBooleanValue("PAREnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("PAREnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property PAREnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PAREnabled") IsNot Nothing
        End Get
    End Property

    Public Shared Property PARGatewayEnabled As Boolean
        Get
            Return GetBooleanValue("PARGatewayEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("PARGatewayEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARGatewayEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARGatewayEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' The PAR executable and path settings below all fall back to an empty string. The getters do
    ''' not check that a file or folder exists, so callers must handle both an empty value and a
    ''' missing path.
    ''' </summary>
    Public Shared Property PARGetAllTLDsExe As String
        Get
            Return GetStringValue("PARGetAllTLDsExe", "")
        End Get
        Set(value As String)
            SetStringValue("PARGetAllTLDsExe", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARGetAllTLDsExe_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARGetAllTLDsExe") IsNot Nothing
        End Get
    End Property

    Public Shared Property PARGetTLDExe As String
        Get
            Return GetStringValue("PARGetTLDExe", "")
        End Get
        Set(value As String)
            SetStringValue("PARGetTLDExe", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARGetTLDExe_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARGetTLDExe") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' PARImportFilePath and PARArchiveFolderPath are independent keys. Nothing here stops them
    ''' from holding the same folder.
    ''' </summary>
    Public Shared Property PARImportFilePath As String
        Get
            Return GetStringValue("PARImportFilePath", "")
        End Get
        Set(value As String)
            SetStringValue("PARImportFilePath", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARImportFilePath_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARImportFilePath") IsNot Nothing
        End Get
    End Property

    Public Shared Property PARArchiveFolderPath As String
        Get
            Return GetStringValue("PARArchiveFolderPath", "")
        End Get
        Set(value As String)
            SetStringValue("PARArchiveFolderPath", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARArchiveFolderPath_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARArchiveFolderPath") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Default 10 when absent. Example: a configuration with PARPollInterval set to 10 and one
    ''' without the key both read 10, and only PARPollInterval_KeyExists, True versus False,
    ''' separates them.
    ''' </summary>
    Public Shared Property PARPollInterval As Integer
        Get
            Return GetIntegerValue("PARPollInterval", 10)
        End Get
        Set(value As Integer)
            SetIntegerValue("PARPollInterval", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARPollInterval_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARPollInterval") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' PARTLDUseServer and PARTLDListen are two separate flags that both default to False. Reading
    ''' one never consults the other.
    ''' </summary>
    Public Shared Property PARTLDUseServer As Boolean
        Get
            Return GetBooleanValue("PARTLDUseServer", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("PARTLDUseServer", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARTLDUseServer_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARTLDUseServer") IsNot Nothing
        End Get
    End Property

    Public Shared Property PARTLDListen As Boolean
        Get
            Return GetBooleanValue("PARTLDListen", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("PARTLDListen", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARTLDListen_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARTLDListen") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' This and the two settings after it are separate day counts, with defaults of 7, 10 and 5
    ''' respectively. None of the getters or setters applies a range check, so zero or negative
    ''' values pass through as stored.
    ''' </summary>
    Public Shared Property PARTLDNumberOfDaysToRecover As Integer
        Get
            Return GetIntegerValue("PARTLDNumberOfDaysToRecover", 7)
        End Get
        Set(value As Integer)
            SetIntegerValue("PARTLDNumberOfDaysToRecover", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARTLDNumberOfDaysToRecover_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARTLDNumberOfDaysToRecover") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Startup recovery defaults to 10, more than the 7 used by PARTLDNumberOfDaysToRecover and the
    ''' 5 used on error. The three keys never fall back on one another.
    ''' </summary>
    Public Shared Property PARDaysToRecoverOnStartUp As Integer
        Get
            Return GetIntegerValue("PARDaysToRecoverOnStartUp", 10)
        End Get
        Set(value As Integer)
            SetIntegerValue("PARDaysToRecoverOnStartUp", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARDaysToRecoverOnStartUp_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARDaysToRecoverOnStartUp") IsNot Nothing
        End Get
    End Property

    Public Shared Property PARDaysToRecoverOnError As Integer
        Get
            Return GetIntegerValue("PARDaysToRecoverOnError", 5)
        End Get
        Set(value As Integer)
            SetIntegerValue("PARDaysToRecoverOnError", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARDaysToRecoverOnError_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARDaysToRecoverOnError") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' PARTLDServerLogLevel and PARLogLevel both default to 2 but are read from separate keys.
    ''' Raising one leaves the other at its own value.
    ''' </summary>
    Public Shared Property PARTLDServerLogLevel As Integer
        Get
            Return GetIntegerValue("PARTLDServerLogLevel", 2)
        End Get
        Set(value As Integer)
            SetIntegerValue("PARTLDServerLogLevel", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARTLDServerLogLevel_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARTLDServerLogLevel") IsNot Nothing
        End Get
    End Property

    Public Shared Property PARLogLevel As Integer
        Get
            Return GetIntegerValue("PARLogLevel", 2)
        End Get
        Set(value As Integer)
            SetIntegerValue("PARLogLevel", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARLogLevel_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARLogLevel") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Integer defaulting to 20 when the key is absent. The number is returned exactly as stored,
    ''' with no conversion.
    ''' </summary>
    Public Shared Property PARTimeToLive As Integer
        Get
            Return GetIntegerValue("PARTimeToLive", 20)
        End Get
        Set(value As Integer)
            SetIntegerValue("PARTimeToLive", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARTimeToLive_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARTimeToLive") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Unlike most flags in this file, this one defaults to True, so a configuration that omits the
    ''' key gets automatic recovery at close enabled.
    ''' </summary>
    Public Shared Property PARAutoRecoverAtClose As Boolean
        Get
            Return GetBooleanValue("PARAutoRecoverAtClose", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("PARAutoRecoverAtClose", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARAutoRecoverAtClose_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARAutoRecoverAtClose") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 10. It is read independently of PARAutoRecoverAtClose, so it still returns its
    ''' value when that flag is False.
    ''' </summary>
    Public Shared Property PARAutoRecoverDelay As Integer
        Get
            Return GetIntegerValue("PARAutoRecoverDelay", 10)
        End Get
        Set(value As Integer)
            SetIntegerValue("PARAutoRecoverDelay", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARAutoRecoverDelay_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARAutoRecoverDelay") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' This flag and the two after it, for event, status and data errors, each default to True. A
    ''' missing key therefore enables recovery for that error kind, and turning one off requires an
    ''' explicit False entry.
    ''' </summary>
    Public Shared Property PARRecoverOnEventError As Boolean
        Get
            Return GetBooleanValue("PARRecoverOnEventError", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("PARRecoverOnEventError", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARRecoverOnEventError_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARRecoverOnEventError") IsNot Nothing
        End Get
    End Property

    Public Shared Property PARRecoverOnStatusError As Boolean
        Get
            Return GetBooleanValue("PARRecoverOnStatusError", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("PARRecoverOnStatusError", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARRecoverOnStatusError_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARRecoverOnStatusError") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Same pattern as the two flags above: the default is True, and _KeyExists shows whether the
    ''' True came from the configuration or from the fallback.
    ''' </summary>
    Public Shared Property PARRecoverOnDataError As Boolean
        Get
            Return GetBooleanValue("PARRecoverOnDataError", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("PARRecoverOnDataError", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARRecoverOnDataError_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARRecoverOnDataError") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' PARRecoveryMinimumInterval defaults to 10 and PARRecoveryMaxRunTime to 60. The two are read
    ''' separately, and nothing here checks one against the other.
    ''' </summary>
    Public Shared Property PARRecoveryMinimumInterval As Integer
        Get
            Return GetIntegerValue("PARRecoveryMinimumInterval", 10)
        End Get
        Set(value As Integer)
            SetIntegerValue("PARRecoveryMinimumInterval", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARRecoveryMinimumInterval_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARRecoveryMinimumInterval") IsNot Nothing
        End Get
    End Property

    Public Shared Property PARRecoveryMaxRunTime As Integer
        Get
            Return GetIntegerValue("PARRecoveryMaxRunTime", 60)
        End Get
        Set(value As Integer)
            SetIntegerValue("PARRecoveryMaxRunTime", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARRecoveryMaxRunTime_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARRecoveryMaxRunTime") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' PARCacheTransactions and PARClearTransactionCache default to True, while
    ''' PARClearCacheWhileRecovering below defaults to False. A configuration with none of the three
    ''' keys therefore caches, clears, and does not clear during recovery.
    ''' </summary>
    Public Shared Property PARCacheTransactions As Boolean
        Get
            Return GetBooleanValue("PARCacheTransactions", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("PARCacheTransactions", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARCacheTransactions_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARCacheTransactions") IsNot Nothing
        End Get
    End Property

    Public Shared Property PARClearTransactionCache As Boolean
        Get
            Return GetBooleanValue("PARClearTransactionCache", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("PARClearTransactionCache", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARClearTransactionCache_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARClearTransactionCache") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to False, the opposite of the two cache flags above, so clearing during recovery
    ''' happens only when a configuration sets this key to True.
    ''' </summary>
    Public Shared Property PARClearCacheWhileRecovering As Boolean
        Get
            Return GetBooleanValue("PARClearCacheWhileRecovering", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("PARClearCacheWhileRecovering", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARClearCacheWhileRecovering_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARClearCacheWhileRecovering") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 7. The number is returned as stored and is not limited to a minimum here.
    ''' </summary>
    Public Shared Property PARCacheClearFrequency As Integer
        Get
            Return GetIntegerValue("PARCacheClearFrequency", 7)
        End Get
        Set(value As Integer)
            SetIntegerValue("PARCacheClearFrequency", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARCacheClearFrequency_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARCacheClearFrequency") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 120, the largest integer fallback in this file. Callers that change the default
    ''' should note that absent keys pick up the new literal immediately.
    ''' </summary>
    Public Shared Property PARCacheClearDelayOnClose As Integer
        Get
            Return GetIntegerValue("PARCacheClearDelayOnClose", 120)
        End Get
        Set(value As Integer)
            SetIntegerValue("PARCacheClearDelayOnClose", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARCacheClearDelayOnClose_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARCacheClearDelayOnClose") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 5 when absent. A stored value of 0 or less is returned unchanged, because the
    ''' getter does not clamp it.
    ''' </summary>
    Public Shared Property PARLockTimeout As Integer
        Get
            Return GetIntegerValue("PARLockTimeout", 5)
        End Get
        Set(value As Integer)
            SetIntegerValue("PARLockTimeout", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARLockTimeout_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARLockTimeout") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Flag defaulting to False, read from its own key with no link to the other PAR settings.
    ''' </summary>
    Public Shared Property PARDriveThruUseJournalRegisterID As Boolean
        Get
            Return GetBooleanValue("PARDriveThruUseJournalRegisterID", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("PARDriveThruUseJournalRegisterID", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARDriveThruUseJournalRegisterID_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARDriveThruUseJournalRegisterID") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String setting rather than integer, defaulting to the text 2. Comparisons are text
    ''' comparisons, so an entry of 2.0 does not equal the default.
    ''' </summary>
    Public Shared Property PARExaltVersion As String
        Get
            Return GetStringValue("PARExaltVersion", "2")
        End Get
        Set(value As String)
            SetStringValue("PARExaltVersion", value)
        End Set
    End Property

    Public Shared ReadOnly Property PARExaltVersion_KeyExists As Boolean
        Get
            Return Provider.AppSettings("PARExaltVersion") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' The key is written Par rather than PAR, unlike its neighbours. Keep the getter, setter and
    ''' _KeyExists strings spelled exactly this way when editing.
    ''' </summary>
    Public Shared Property ParExaltValidateTransactionTime As Boolean
        Get
            Return GetBooleanValue("ParExaltValidateTransactionTime", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ParExaltValidateTransactionTime", value)
        End Set
    End Property

    Public Shared ReadOnly Property ParExaltValidateTransactionTime_KeyExists As Boolean
        Get
            Return Provider.AppSettings("ParExaltValidateTransactionTime") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 6. It is read without regard to ParExaltValidateTransactionTime, so it returns a
    ''' value even when that flag is False.
    ''' </summary>
    Public Shared Property ParExaltValidateTransactionTimeThreshold As Integer
        Get
            Return GetIntegerValue("ParExaltValidateTransactionTimeThreshold", 6)
        End Get
        Set(value As Integer)
            SetIntegerValue("ParExaltValidateTransactionTimeThreshold", value)
        End Set
    End Property

    Public Shared ReadOnly Property ParExaltValidateTransactionTimeThreshold_KeyExists As Boolean
        Get
            Return Provider.AppSettings("ParExaltValidateTransactionTimeThreshold") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' POSIEnabled and POSIGatewayEnabled are independent flags, both defaulting to False. This
    ''' matches the PAR and Aloha pairs.
    ''' </summary>
    Public Shared Property POSIEnabled As Boolean
        Get
            Return GetBooleanValue("POSIEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("POSIEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property POSIEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings("POSIEnabled") IsNot Nothing
        End Get
    End Property

    Public Shared Property POSIGatewayEnabled As Boolean
        Get
            Return GetBooleanValue("POSIGatewayEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("POSIGatewayEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property POSIGatewayEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings("POSIGatewayEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Connection text falls back to an empty string when absent. The getter returns the stored
    ''' text without parsing or validating it.
    ''' </summary>
    Public Shared Property POSIConnectionString As String
        Get
            Return GetStringValue("POSIConnectionString", "")
        End Get
        Set(value As String)
            SetStringValue("POSIConnectionString", value)
        End Set
    End Property

    Public Shared ReadOnly Property POSIConnectionString_KeyExists As Boolean
        Get
            Return Provider.AppSettings("POSIConnectionString") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 10, the same fallback as PARPollInterval but read from its own key, so the two
    ''' can differ.
    ''' </summary>
    Public Shared Property POSIPollInterval As Integer
        Get
            Return GetIntegerValue("POSIPollInterval", 10)
        End Get
        Set(value As Integer)
            SetIntegerValue("POSIPollInterval", value)
        End Set
    End Property

    Public Shared ReadOnly Property POSIPollInterval_KeyExists As Boolean
        Get
            Return Provider.AppSettings("POSIPollInterval") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' The key is spelled GateWay with a capital W, unlike the Gateway keys elsewhere in this file.
    ''' All three literals for this setting use that spelling and must stay matched.
    ''' </summary>
    Public Shared Property DCAPriceSetGateWayEnabled As Boolean
        Get
            Return GetBooleanValue("DCAPriceSetGateWayEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("DCAPriceSetGateWayEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property DCAPriceSetGateWayEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings("DCAPriceSetGateWayEnabled") IsNot Nothing
        End Get
    End Property

    Public Shared Property DCAPriceSetEnabled As Boolean
        Get
            Return GetBooleanValue("DCAPriceSetEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("DCAPriceSetEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property DCAPriceSetEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings("DCAPriceSetEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 0, unlike the poll intervals of 10 and 60 elsewhere. A configuration without
    ''' this key reads 0, and callers must handle that value.
    ''' </summary>
    Public Shared Property DCAPriceSetCheckInterval As Integer
        Get
            Return GetIntegerValue("DCAPriceSetCheckInterval", 0)
        End Get
        Set(value As Integer)
            SetIntegerValue("DCAPriceSetCheckInterval", value)
        End Set
    End Property

    Public Shared ReadOnly Property DCAPriceSetCheckInterval_KeyExists As Boolean
        Get
            Return Provider.AppSettings("DCAPriceSetCheckInterval") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' File name falling back to an empty string. It is read separately from the two
    ''' connection-string settings below.
    ''' </summary>
    Public Shared Property DCAPriceSetImportFileName As String
        Get
            Return GetStringValue("DCAPriceSetImportFileName", "")
        End Get
        Set(value As String)
            SetStringValue("DCAPriceSetImportFileName", value)
        End Set
    End Property

    Public Shared ReadOnly Property DCAPriceSetImportFileName_KeyExists As Boolean
        Get
            Return Provider.AppSettings("DCAPriceSetImportFileName") IsNot Nothing
        End Get
    End Property

    Public Shared Property DCAPriceSetImportFileConnectionString As String
        Get
            ' Uses the single-argument GetStringValue with no default, so what an absent key
            ' yields is decided by the base helper rather than by a literal here. Check
            ' DCAPriceSetImportFileConnectionString_KeyExists before relying on the result.
            Return GetStringValue("DCAPriceSetImportFileConnectionString")
        End Get
        Set(value As String)
            SetStringValue("DCAPriceSetImportFileConnectionString", value)
        End Set
    End Property

    Public Shared ReadOnly Property DCAPriceSetImportFileConnectionString_KeyExists As Boolean
        Get
            Return Provider.AppSettings("DCAPriceSetImportFileConnectionString") IsNot Nothing
        End Get
    End Property

    Public Shared Property DCAPriceSetPOSFileConnectionString As String
        Get
            ' Same single-argument read as the import connection string. The absent-key result
            ' comes from the base helper, and _KeyExists is the reliable presence test.
            Return GetStringValue("DCAPriceSetPOSFileConnectionString")
        End Get
        Set(value As String)
            SetStringValue("DCAPriceSetPOSFileConnectionString", value)
        End Set
    End Property

    Public Shared ReadOnly Property DCAPriceSetPOSFileConnectionString_KeyExists As Boolean
        Get
            Return Provider.AppSettings("DCAPriceSetPOSFileConnectionString") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' ManualModeOnly defaults to False and AutoModeOnStartUp to True, so with neither key present
    ''' the getters report automatic mode at startup. The two are read separately, and both can be
    ''' set True at once.
    ''' </summary>
    Public Shared Property ManualModeOnly As Boolean
        Get
            Return GetBooleanValue("ManualModeOnly", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("ManualModeOnly", value)
        End Set
    End Property

    Public Shared ReadOnly Property ManualModeOnly_KeyExists As Boolean
        Get
            Return Provider.AppSettings("ManualModeOnly") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to True. An explicit False entry is needed to start outside automatic mode.
    ''' </summary>
    Public Shared Property AutoModeOnStartUp As Boolean
        Get
            Return GetBooleanValue("AutoModeOnStartUp", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("AutoModeOnStartUp", value)
        End Set
    End Property

    Public Shared ReadOnly Property AutoModeOnStartUp_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AutoModeOnStartUp") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Flag defaulting to False, so restart on this error happens only when the key is present and
    ''' set to True.
    ''' </summary>
    Public Shared Property RestartOnInitialWMIAccessError As Boolean
        Get
            Return GetBooleanValue("RestartOnInitialWMIAccessError", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("RestartOnInitialWMIAccessError", value)
        End Set
    End Property

    Public Shared ReadOnly Property RestartOnInitialWMIAccessError_KeyExists As Boolean
        Get
            Return Provider.AppSettings("RestartOnInitialWMIAccessError") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' AlohaEnabled and AlohaGatewayEnabled default to False and are read separately from each
    ''' other.
    ''' </summary>
    Public Shared Property AlohaEnabled As Boolean
        Get
            Return GetBooleanValue("AlohaEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("AlohaEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaEnabled") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaGatewayEnabled As Boolean
        Get
            Return GetBooleanValue("AlohaGatewayEnabled", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("AlohaGatewayEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaGatewayEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaGatewayEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to True, so this getter reports True even when AlohaEnabled is False and the key is
    ''' absent. Callers needing both must check both.
    ''' </summary>
    Public Shared Property AlohaTimeAttendanceEnabled As Boolean
        Get
            Return GetBooleanValue("AlohaTimeAttendanceEnabled", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("AlohaTimeAttendanceEnabled", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaTimeAttendanceEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaTimeAttendanceEnabled") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to an empty string, unlike PARExaltVersion, which falls back to the text 2.
    ''' </summary>
    Public Shared Property AlohaVersion As String
        Get
            Return GetStringValue("AlohaVersion", "")
        End Get
        Set(value As String)
            SetStringValue("AlohaVersion", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaVersion_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaVersion") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Executable path falling back to an empty string. The getter does not check that the file
    ''' exists.
    ''' </summary>
    Public Shared Property AlohaGrindExe As String
        Get
            Return GetStringValue("AlohaGrindExe", "")
        End Get
        Set(value As String)
            SetStringValue("AlohaGrindExe", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaGrindExe_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaGrindExe") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Import path defaulting to an empty string, read independently of PARImportFilePath.
    ''' </summary>
    Public Shared Property AlohaImportFilePath As String
        Get
            Return GetStringValue("AlohaImportFilePath", "")
        End Get
        Set(value As String)
            SetStringValue("AlohaImportFilePath", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaImportFilePath_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaImportFilePath") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 60, six times the 10 used by PARPollInterval and POSIPollInterval. Each interval
    ''' comes from its own key.
    ''' </summary>
    Public Shared Property AlohaPollInterval As Integer
        Get
            Return GetIntegerValue("AlohaPollInterval", 60)
        End Get
        Set(value As Integer)
            SetIntegerValue("AlohaPollInterval", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaPollInterval_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaPollInterval") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 30 when absent. The integer is returned without range checking.
    ''' </summary>
    Public Shared Property AlohaPreviousDaysToCheck As Integer
        Get
            Return GetIntegerValue("AlohaPreviousDaysToCheck", 30)
        End Get
        Set(value As Integer)
            SetIntegerValue("AlohaPreviousDaysToCheck", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaPreviousDaysToCheck_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaPreviousDaysToCheck") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' String defaulting to upper-case TABLESERVICE. Callers receive the stored text as written, so
    ''' a lower-case entry is not converted to match the default.
    ''' </summary>
    Public Shared Property AlohaServiceType As String
        Get
            Return GetStringValue("AlohaServiceType", "TABLESERVICE")
        End Get
        Set(value As String)
            SetStringValue("AlohaServiceType", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaServiceType_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaServiceType") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Flag defaulting to True. A missing key and an explicit True read the same way, so use
    ''' _KeyExists to tell them apart.
    ''' </summary>
    Public Shared Property AlohaUseEmployeeThatClosedCheck As Boolean
        Get
            Return GetBooleanValue("AlohaUseEmployeeThatClosedCheck", True)
        End Get
        Set(value As Boolean)
            SetBooleanValue("AlohaUseEmployeeThatClosedCheck", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaUseEmployeeThatClosedCheck_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaUseEmployeeThatClosedCheck") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' AlohaSkipDataDirectory and AlohaQuickServiceSOS below both default to False and are read
    ''' separately.
    ''' </summary>
    Public Shared Property AlohaSkipDataDirectory As Boolean
        Get
            Return GetBooleanValue("AlohaSkipDataDirectory", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("AlohaSkipDataDirectory", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaSkipDataDirectory_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaSkipDataDirectory") IsNot Nothing
        End Get
    End Property

    Public Shared Property AlohaQuickServiceSOS As Boolean
        Get
            Return GetBooleanValue("AlohaQuickServiceSOS", False)
        End Get
        Set(value As Boolean)
            SetBooleanValue("AlohaQuickServiceSOS", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaQuickServiceSOS_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaQuickServiceSOS") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 33 when absent. The number is passed through as stored, and only _KeyExists
    ''' shows whether it came from configuration.
    ''' </summary>
    Public Shared Property AlohaTaxTypeID As Integer
        Get
            Return GetIntegerValue("AlohaTaxTypeID", 33)
        End Get
        Set(value As Integer)
            SetIntegerValue("AlohaTaxTypeID", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaTaxTypeID_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaTaxTypeID") IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 0, read separately from AlohaTaxTypeID, so changing one ID never alters the
    ''' other.
    ''' </summary>
    Public Shared Property AlohaAdditionalTaxTypeID As Integer
        Get
            Return GetIntegerValue("AlohaAdditionalTaxTypeID", 0)
        End Get
        Set(value As Integer)
            SetIntegerValue("AlohaAdditionalTaxTypeID", value)
        End Set
    End Property

    Public Shared ReadOnly Property AlohaAdditionalTaxTypeID_KeyExists As Boolean
        Get
            Return Provider.AppSettings("AlohaAdditionalTaxTypeID") IsNot Nothing
        End Get
    End Property
#End Region

End Class
