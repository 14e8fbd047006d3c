Imports Brinofen.Configuration

Partial Public NotInheritable Class LiveLinkConfiguration
   Inherits MxAppSettingsBase

   'See base classes for functions used for accessing config values.
   'In this class for each value add
   '  Public Shared Property <name> As <type>
   '  Public Shared ReadOnly Property <name>_KeyExists As Boolean

#Region "LiveLink System Configuration Items"
   ''' <summary>DebugMode</summary>
   ''' <remarks>Indicates we are running in debug mode.</remarks>
   Public Shared Property DebugMode As String
      Get
         ' This is a String, unlike DebugLogging, which is a Boolean. Callers get the raw text,
         ' and the default "" covers a missing key.
         Return GetStringValue("DebugMode", "")
      End Get
      Set(value As String)
         ' The key literal must match the getter and the _KeyExists check exactly. A typo in any
         ' one of the three splits the setting into two keys, and nothing here reports the
         ' mismatch.
         SetStringValue("DebugMode", value)
      End Set
   End Property
   Public Shared ReadOnly Property DebugMode_KeyExists As Boolean
      Get
         ' True whenever the provider returns anything for the key, even an empty string. This is
         ' the only way to tell a missing key from one set to "", because the getter returns "" in
         ' both cases.
         Return (Provider.AppSettings("DebugMode") IsNot Nothing)
      End Get
   End Property

   Public Shared Property ClientID As String
      Get
         ' Unlike the other string settings, no default is passed here. What a missing key returns
         ' depends on the base class overload.
         Return GetStringValue("ClientID")
      End Get
      Set(value As String)
         SetStringValue("ClientID", value)
      End Set
   End Property
   Public Shared ReadOnly Property ClientID_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("ClientID") IsNot Nothing)
      End Get
   End Property

   Public Shared Property ProTouchIniFile As String
      Get
         ' The default "" means a missing key and an empty value look the same to callers.
         ' ProTouchIniFile_KeyExists separates the two.
         Return GetStringValue("ProTouchIniFile", "")
      End Get
      Set(value As String)
         SetStringValue("ProTouchIniFile", value)
      End Set
   End Property
   Public Shared ReadOnly Property ProTouchIniFile_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("ProTouchIniFile") IsNot Nothing)
      End Get
   End Property

   ''' Debug Logging
   Public Shared Property DebugLogging As Boolean
      Get
         ' Defaults to False, so a missing key leaves debug logging off.
         Return GetBooleanValue("DebugLogging", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("DebugLogging", value)
      End Set
   End Property
   Public Shared ReadOnly Property DebugLogging_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("DebugLogging") IsNot Nothing)
      End Get
   End Property


#End Region

#Region "NAXML Values"

   Public Shared Property NAXMLEnabled As Boolean
      Get
         Return GetBooleanValue("NAXMLEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("NAXMLEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property NAXMLEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("NAXMLEnabled") IsNot Nothing)
      End Get
   End Property

   Public Shared Property NAXMLGatewayEnabled As Boolean
      Get
         Return GetBooleanValue("NAXMLGatewayEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("NAXMLGatewayEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property NAXMLGatewayEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("NAXMLGatewayEnabled") IsNot Nothing)
      End Get
   End Property

   ''' The poll interval is the fixed time interval between polls of the file system for files waiting for processing
   Public Shared Property NAXMLPollInterval As Integer
      Get
         ' No unit is stated for this interval. The SUS, Gaap and Alert Systems intervals are
         ' documented as seconds, but this code does not say that 5 here means seconds.
         Return GetIntegerValue("NAXMLPollInterval", 5)
      End Get
      Set(value As Integer)
         SetIntegerValue("NAXMLPollInterval", value)
      End Set
   End Property
   Public Shared ReadOnly Property NAXMLPollInterval_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("NAXMLPollInterval") IsNot Nothing)
      End Get
   End Property

   ''' The path on the LiveLink machine where the NAXML export files are to be exported to
   Public Shared Property NAXMLFilePath As String
      Get
         ' The default ends in a backslash. A configured path in the same form lets a file name be
         ' appended directly, as with the default.
         Return GetStringValue("NAXMLFilePath", "C:\NAXMLExportFiles\")
      End Get
      Set(value As String)
         SetStringValue("NAXMLFilePath", value)
      End Set
   End Property
   Public Shared ReadOnly Property NAXMLFilePath_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("NAXMLFilePath") IsNot Nothing)
      End Get
   End Property

   ''' The path on the LiveLink machine where the NAXML export movement files are to be exported to
   Public Shared Property NAXMLMovementFilePath As String
      Get
         ' This default is a different directory from NAXMLFilePath, so export files and movement
         ' files land apart unless both keys point to the same place.
         Return GetStringValue("NAXMLMovementFilePath", "C:\PDIExportFiles\")
      End Get
      Set(value As String)
         SetStringValue("NAXMLMovementFilePath", value)
      End Set
   End Property
   Public Shared ReadOnly Property NAXMLMovementFilePath_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("NAXMLMovementFilePath") IsNot Nothing)
      End Get
   End Property

   ''' The Tender Code value for Redbox on line tester.
   Public Shared Property NAXMLPumpTestTenderCode As String
      Get
         ' The default "" applies when the key is missing. Check NAXMLPumpTestTenderCode_KeyExists
         ' to separate a missing key from an empty one.
         Return GetStringValue("NAXMLPumpTestTenderCode", "")
      End Get
      Set(value As String)
         SetStringValue("NAXMLPumpTestTenderCode", value)
      End Set
   End Property
   Public Shared ReadOnly Property NAXMLPumpTestTenderCode_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("NAXMLPumpTestTenderCode") IsNot Nothing)
      End Get
   End Property

#Region "NAXML Radiant functionality"
   ''' A check was discovered between the primary and the secondary taxes within the TLD of Radiant. This flag tells
   ''' the system if it should be enabled.
   Public Shared Property NAXMLRadiantCheckTaxItemizerMask As Boolean
      Get
         ' This is one of the few flags that default to True. A missing key turns the check on, so
         ' only an explicit False disables it.
         Return GetBooleanValue("NAXMLRadiantCheckTaxItemizerMask", True)
      End Get
      Set(value As Boolean)
         SetBooleanValue("NAXMLRadiantCheckTaxItemizerMask", value)
      End Set
   End Property
   Public Shared ReadOnly Property NAXMLRadiantCheckTaxItemizerMask_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("NAXMLRadiantCheckTaxItemizerMask") IsNot Nothing)
      End Get
   End Property

   ''' Non taxable item flag for Merchandise tax on Taxability index
   Public Shared Property NAXMLRadiantNonTaxaxbleItemFlag As String
      Get
         ' Kept as a String, not an Integer, so the value is handled as text. The default "0"
         ' differs from the taxable flag's default "2"; swapping the two defaults reverses which
         ' items count as taxable.
         Return GetStringValue("NAXMLRadiantNonTaxaxbleItemFlag", "0")
      End Get
      Set(value As String)
         SetStringValue("NAXMLRadiantNonTaxaxbleItemFlag", value)
      End Set
   End Property
   Public Shared ReadOnly Property NAXMLRadiantNonTaxaxbleItemFlag_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("NAXMLRadiantNonTaxaxbleItemFlag") IsNot Nothing)
      End Get
   End Property

   ''' Taxable item flag for Merchandise tax on Taxability index
   Public Shared Property NAXMLRadiantTaxaxbleItemFlag As String
      Get
         ' A String, like the non-taxable flag, with the default "2". Keep both values distinct,
         ' or taxable and non-taxable items can no longer be told apart by this flag.
         Return GetStringValue("NAXMLRadiantTaxaxbleItemFlag", "2")
      End Get
      Set(value As String)
         SetStringValue("NAXMLRadiantTaxaxbleItemFlag", value)
      End Set
   End Property
   Public Shared ReadOnly Property NAXMLRadiantTaxaxbleItemFlag_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("NAXMLRadiantTaxaxbleItemFlag") IsNot Nothing)
      End Get
   End Property

#End Region

#End Region

#Region "Rico Breeze values"
   Public Shared Property BreezeEnabled As Boolean
      Get
         Return GetBooleanValue("BreezeEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("BreezeEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property BreezeEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("BreezeEnabled") IsNot Nothing)
      End Get
   End Property

   Public Shared Property BreezeGatewayEnabled As Boolean
      Get
         Return GetBooleanValue("BreezeGatewayEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("BreezeGatewayEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property BreezeGatewayEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("BreezeGatewayEnabled") IsNot Nothing)
      End Get
   End Property

   ''' The poll interval is the fixed time interval between polls of the file system for files waiting for processing
   Public Shared Property BreezePollInterval As Integer
      Get
         Return GetIntegerValue("BreezePollInterval", 5)
      End Get
      Set(value As Integer)
         SetIntegerValue("BreezePollInterval", value)
      End Set
   End Property
   Public Shared ReadOnly Property BreezePollInterval_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("BreezePollInterval") IsNot Nothing)
      End Get
   End Property

   Public Shared Property BreezeDaysToRecoverOnStartUp As Integer
      Get
         ' Default 10 days for start-up recovery, against 3 days for BreezeDaysToReprocess.
         ' Nothing here requires one to stay larger than the other.
         Return GetIntegerValue("BreezeDaysToRecoverOnStartUp", 10)
      End Get
      Set(value As Integer)
         SetIntegerValue("BreezeDaysToRecoverOnStartUp", value)
      End Set
   End Property
   Public Shared ReadOnly Property BreezeDaysToRecoverOnStartUp_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("BreezeDaysToRecoverOnStartUp") IsNot Nothing)
      End Get
   End Property

   Public Shared Property BreezeDaysToReprocess As Integer
      Get
         ' Default 3 days. This setting is read independently of BreezeDaysToRecoverOnStartUp.
         Return GetIntegerValue("BreezeDaysToReprocess", 3)
      End Get
      Set(value As Integer)
         SetIntegerValue("BreezeDaysToReprocess", value)
      End Set
   End Property
   Public Shared ReadOnly Property BreezeDaysToReprocess_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("BreezeDaysToReprocess") IsNot Nothing)
      End Get
   End Property
#End Region 

#Region "Intouch values"
   Public Shared Property IntouchChangeDescriptionExtension As String
      Get
         ' The default "" applies when the key is missing.
         ' IntouchChangeDescriptionExtension_KeyExists tells that case apart from an empty value.
         Return GetStringValue("IntouchChangeDescriptionExtension", "")
      End Get
      Set(value As String)
         SetStringValue("IntouchChangeDescriptionExtension", value)
      End Set
   End Property
   Public Shared ReadOnly Property IntouchChangeDescriptionExtension_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("IntouchChangeDescriptionExtension") IsNot Nothing)
      End Get
   End Property
#End Region

#Region "Evralin Values"
   Public Shared Property EvralinEnabled As Boolean
      Get
         Return GetBooleanValue("EvralinEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("EvralinEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property EvralinEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("EvralinEnabled") IsNot Nothing)
      End Get
   End Property

   Public Shared Property EvralinGatewayEnabled As Boolean
      Get
         Return GetBooleanValue("EvralinGatewayEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("EvralinGatewayEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property EvralinGatewayEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("EvralinGatewayEnabled") IsNot Nothing)
      End Get
   End Property

   ''' The poll interval is the fixed time interval between polls of the file system for files waiting for processing
   Public Shared Property EvralinPollInterval As Integer
      Get
         Return GetIntegerValue("EvralinPollInterval", 5)
      End Get
      Set(value As Integer)
         SetIntegerValue("EvralinPollInterval", value)
      End Set
   End Property
   Public Shared ReadOnly Property EvralinPollInterval_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("EvralinPollInterval") IsNot Nothing)
      End Get
   End Property
#End Region

#Region "Retalix Values"
   Public Shared Property RetalixEnabled As Boolean
      Get
         Return GetBooleanValue("RetalixEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("RetalixEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property RetalixEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("RetalixEnabled") IsNot Nothing)
      End Get
   End Property

   Public Shared Property RetalixGatewayEnabled As Boolean
      Get
         Return GetBooleanValue("RetalixGatewayEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("RetalixGatewayEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property RetalixGatewayEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("RetalixGatewayEnabled") IsNot Nothing)
      End Get
   End Property

   ''' The poll interval is the fixed time interval between polls of the file system for files waiting for processing
   Public Shared Property RetalixPollInterval As Integer
      Get
         Return GetIntegerValue("RetalixPollInterval", 5)
      End Get
      Set(value As Integer)
         SetIntegerValue("RetalixPollInterval", value)
      End Set
   End Property
   Public Shared ReadOnly Property RetalixPollInterval_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("RetalixPollInterval") IsNot Nothing)
      End Get
   End Property
#End Region

#Region "ARTS values"
   Public Shared Property ArtsEnabled As Boolean
      Get
         Return GetBooleanValue("ArtsEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("ArtsEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property ArtsEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("ArtsEnabled") IsNot Nothing)
      End Get
   End Property

   Public Shared Property ArtsGatewayEnabled As Boolean
      Get
         Return GetBooleanValue("ArtsGatewayEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("ArtsGatewayEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property ArtsGatewayEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("ArtsGatewayEnabled") IsNot Nothing)
      End Get
   End Property

   ''' The poll interval is the fixed time interval between polls of the file system for files waiting for processing
   Public Shared Property ArtsPollInterval As Integer
      Get
         Return GetIntegerValue("ArtsPollInterval", 5)
      End Get
      Set(value As Integer)
         SetIntegerValue("ArtsPollInterval", value)
      End Set
   End Property
   Public Shared ReadOnly Property ArtsPollInterval_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("ArtsPollInterval") IsNot Nothing)
      End Get
   End Property
#End Region

#Region "POSixml values"
   Public Shared Property POSixmlEnabled As Boolean
      Get
         Return GetBooleanValue("POSixmlEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("POSixmlEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property POSixmlEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("POSixmlEnabled") IsNot Nothing)
      End Get
   End Property

   Public Shared Property POSixmlGatewayEnabled As Boolean
      Get
         Return GetBooleanValue("POSixmlGatewayEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("POSixmlGatewayEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property POSixmlGatewayEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("POSixmlGatewayEnabled") IsNot Nothing)
      End Get
   End Property

   ''' The poll interval is the fixed time interval between polls of the file system for files waiting for processing
   Public Shared Property POSixmlPollInterval As Integer
      Get
         Return GetIntegerValue("POSixmlPollInterval", 5)
      End Get
      Set(value As Integer)
         SetIntegerValue("POSixmlPollInterval", value)
      End Set
   End Property
   Public Shared ReadOnly Property POSixmlPollInterval_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("POSixmlPollInterval") IsNot Nothing)
      End Get
   End Property
#End Region

#Region "RPOS values"
   Public Shared Property RPOSEnabled As Boolean
      Get
         Return GetBooleanValue("RPOSEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("RPOSEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property RPOSEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("RPOSEnabled") IsNot Nothing)
      End Get
   End Property

   Public Shared Property RPOSGatewayEnabled As Boolean
      Get
         Return GetBooleanValue("RPOSGatewayEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("RPOSGatewayEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property RPOSGatewayEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("RPOSGatewayEnabled") IsNot Nothing)
      End Get
   End Property

   ''' The poll interval is the fixed time interval between polls of the file system for files waiting for processing
   Public Shared Property RPOSPollInterval As Integer
      Get
         Return GetIntegerValue("RPOSPollInterval", 5)
      End Get
      Set(value As Integer)
         SetIntegerValue("RPOSPollInterval", value)
      End Set
   End Property
   Public Shared ReadOnly Property RPOSPollInterval_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("RPOSPollInterval") IsNot Nothing)
      End Get
   End Property

#End Region

#Region "Obrerix values"
   Public Shared Property ObrerixEnabled As Boolean
      Get
         Return GetBooleanValue("ObrerixEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("ObrerixEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property ObrerixEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("ObrerixEnabled") IsNot Nothing)
      End Get
   End Property
#End Region
   
#Region "New POS Input values"

   ''' The LiveLinkPOSCommandDataEnabled flag should be used to enable code that pushes data commands
   ''' from LiveLink to the POS system
   Public Shared Property LiveLinkPOSCommandDataEnabled As Boolean
      Get
         ' Defaults to False, so no commands are pushed to the POS unless this key is set to True.
         Return GetBooleanValue("LiveLinkPOSCommandDataEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("LiveLinkPOSCommandDataEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property LiveLinkPOSCommandDataEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("LiveLinkPOSCommandDataEnabled") IsNot Nothing)
      End Get
   End Property

   ''' The NewPOSTLDEnabled flag should be used to enable code that throttles back the processing
   ''' of large transactions ie transactions with more than 500 tender lines. 
   ''' See TasklinkReceived.EvalIfAllowedToProcess() and TaskLinkReceived.DiscernTransactionMode().
   ''' 
   ''' SC-2716 Without this flag it is possible for the new transaction handling to process these transactions
   ''' before the robust old process can handle them and the data base and UI can become unresponsive.
   Public Shared Property NewPOSTLDEnabled As Boolean
      Get
         ' Defaults to False, so the throttling described above is off unless this key is set to
         ' True.
         Return GetBooleanValue("NewPOSTLDEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("NewPOSTLDEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property NewPOSTLDEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("NewPOSTLDEnabled") IsNot Nothing)
      End Get
   End Property

   ''' The NewPOSSummaryEnabled flag should be used to enable code that inserts the PSA POSTransaction 
   ''' table row of a transaction that is part of a split. It also displays links to the parent and children
   ''' transactions in the View POS Transaction Form, for when the transaction is a Summary record.
   Public Shared Property NewPOSSummaryEnabled As Boolean
      Get
         ' Defaults to False. The split-transaction row insert and the parent and child links stay
         ' off unless this key is set.
         Return GetBooleanValue("NewPOSSummaryEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("NewPOSSummaryEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property NewPOSSummaryEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("NewPOSSummaryEnabled") IsNot Nothing)
      End Get
   End Property

   ''' Allows for the enabling of new functionality
   ''' The new functionality is still being developed for use in various different integrations.
   ''' This is a global switch for turning that functionality on. Most of the new sections have
   ''' their own switches.
   Public Shared Property NewPOSSOSEnabled As Boolean
      Get
         ' Defaults to False, so the global switch is off unless configured. Per the comment
         ' above, most sections also have their own flag, such as NewPOSTLDEnabled and
         ' NewPOSSummaryEnabled.
         Return GetBooleanValue("NewPOSSOSEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("NewPOSSOSEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property NewPOSSOSEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("NewPOSSOSEnabled") IsNot Nothing)
      End Get
   End Property
#End Region 

#Region "SUSImport settings"

   ''' Import transactions from within the create Gateway.
   Public Shared Property SUSImportGatewayEnabled As Boolean
      Get
         ' Defaults to False. SUSImportEnabled is a separate key, also defaulting to False, and
         ' this code does not link the two.
         Return GetBooleanValue("SUSImportGatewayEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("SUSImportGatewayEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property SUSImportGatewayEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("SUSImportGatewayEnabled") IsNot Nothing)
      End Get
   End Property

   ''' The number of seconds between SUS Imports
   Public Shared Property SUSImportPollInterval As Integer
      Get
         ' Seconds, per the comment above. MaxCommsBackoffMinutes is in minutes, so convert before
         ' comparing the two: 10 seconds here against 10 minutes there.
         Return GetIntegerValue("SUSImportPollInterval", 10)
      End Get
      Set(value As Integer)
         SetIntegerValue("SUSImportPollInterval", value)
      End Set
   End Property
   Public Shared ReadOnly Property SUSImportPollInterval_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("SUSImportPollInterval") IsNot Nothing)
      End Get
   End Property

   Public Shared Property SUSImportEnabled As Boolean
      Get
         Return GetBooleanValue("SUSImportEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("SUSImportEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property SUSImportEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("SUSImportEnabled") IsNot Nothing)
      End Get
   End Property
#End Region

#Region "Home Service configuration values"
   Public Shared Property HomeServiceEnabled As Boolean
      Get
         Return GetBooleanValue("HomeServiceEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("HomeServiceEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property HomeServiceEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("HomeServiceEnabled") IsNot Nothing)
      End Get
   End Property
#End Region

#Region "Atek fingerscanner configuration values"
   Public Shared Property ACTAtekFingerScannerEnabled As Boolean
      Get
         Return GetBooleanValue("ACTAtekFingerScannerEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("ACTAtekFingerScannerEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property ACTAtekFingerScannerEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("ACTAtekFingerScannerEnabled") IsNot Nothing)
      End Get
   End Property
#End Region

#Region "IXVIRO configuration values"
   Public Shared Property IXVIROEnabled As Boolean
      Get
         Return GetBooleanValue("IXVIROEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("IXVIROEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property IXVIROEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("IXVIROEnabled") IsNot Nothing)
      End Get
   End Property
#End Region


#Region "Alert Systems traffic data configuration values"
   ''' Should we import traffic data from Alert Systems?
   Public Shared Property AlertSystemsTrafficDataFileTransferEnabled As Boolean
      Get
         Return GetBooleanValue("AlertSystemsTrafficDataFileTransferEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("AlertSystemsTrafficDataFileTransferEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property AlertSystemsTrafficDataFileTransferEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("AlertSystemsTrafficDataFileTransferEnabled") IsNot Nothing)
      End Get
   End Property

   ''' Import traffic data from Alert Systems within the create Gateway.
   Public Shared Property AlertSystemsGatewayEnabled As Boolean
      Get
         ' Defaults to False, independently of AlertSystemsTrafficDataFileTransferEnabled, which
         ' is also False by default.
         Return GetBooleanValue("AlertSystemsGatewayEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("AlertSystemsGatewayEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property AlertSystemsGatewayEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("AlertSystemsGatewayEnabled") IsNot Nothing)
      End Get
   End Property

   ''' The number of seconds between Alert Systems traffic data imports
   Public Shared Property AlertSystemsTrafficDataPollInterval As Integer
      Get
         ' 60 seconds, one import per minute, which is six times the default SUS and Gaap
         ' intervals of 10 seconds.
         Return GetIntegerValue("AlertSystemsTrafficDataPollInterval", 60)
      End Get
      Set(value As Integer)
         SetIntegerValue("AlertSystemsTrafficDataPollInterval", value)
      End Set
   End Property
   Public Shared ReadOnly Property AlertSystemsTrafficDataPollInterval_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("AlertSystemsTrafficDataPollInterval") IsNot Nothing)
      End Get
   End Property

   ''' The directory where LiveLink reads the Alert Systems Traffic Data XML file
   Public Shared Property AlertSystemsTrafficDataFilePath As String
      Get
         ' The default path contains spaces and ends in a backslash. A configured value should
         ' keep the trailing separator to stay in the same form as the default.
         Return GetStringValue("AlertSystemsTrafficDataFilePath", "C:\Obletia\Data\Alert Systems\Traffic Data\")
      End Get
      Set(value As String)
         SetStringValue("AlertSystemsTrafficDataFilePath", value)
      End Set
   End Property
   Public Shared ReadOnly Property AlertSystemsTrafficDataFilePath_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("AlertSystemsTrafficDataFilePath") IsNot Nothing)
      End Get
   End Property
#End Region
   
#Region "VAGO configuration values"

#Region "Action Packed Gaap values"

   ''' GaapEnabled determines whether or not the option to use the LiveLink import method is available
   ''' in the gateway POS Import and store the relevant configuration settings (GaapConnectionString
   ''' and GaapPollInterval to determine when the gateway should poll the gaap sql database for orders.
   Public Shared Property GaapEnabled As Boolean
      Get
         Return GetBooleanValue("GaapEnabled", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("GaapEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property GaapEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("GaapEnabled") IsNot Nothing)
      End Get
   End Property

   ''' Import transactions from within the create Gateway.
   Public Shared Property GaapGatewayEnabled As Boolean
      Get
         ' This defaults to True, while GaapEnabled defaults to False. With neither key present,
         ' this flag reads on and GaapEnabled reads off. Use GaapGatewayEnabled_KeyExists to tell
         ' an explicit True from the default.
         Return GetBooleanValue("GaapGatewayEnabled", True)
      End Get
      Set(value As Boolean)
         SetBooleanValue("GaapGatewayEnabled", value)
      End Set
   End Property
   Public Shared ReadOnly Property GaapGatewayEnabled_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("GaapGatewayEnabled") IsNot Nothing)
      End Get
   End Property

   ''' The gaap sql connection string
   Public Shared Property GaapConnectionString As String
      Get
         ' The default "" is returned when the key is missing. GaapConnectionString_KeyExists
         ' tells a missing key apart from one set empty.
         Return GetStringValue("GaapConnectionString", "")
      End Get
      Set(value As String)
         SetStringValue("GaapConnectionString", value)
      End Set
   End Property
   Public Shared ReadOnly Property GaapConnectionString_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("GaapConnectionString") IsNot Nothing)
      End Get
   End Property

   ''' The number of seconds between Gaap DB Imports
   Public Shared Property GaapPollInterval As Integer
      Get
         ' Seconds between polls of the Gaap database, per the comment above. The default is 10.
         Return GetIntegerValue("GaapPollInterval", 10)
      End Get
      Set(value As Integer)
         SetIntegerValue("GaapPollInterval", value)
      End Set
   End Property
   Public Shared ReadOnly Property GaapPollInterval_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("GaapPollInterval") IsNot Nothing)
      End Get
   End Property

   Public Shared Property GaapPreviousDaysToIncludeInProcess As Integer
      Get
         ' The default 0 adds no earlier days to the process. Each positive value widens the range
         ' by one day.
         Return GetIntegerValue("GaapPreviousDaysToIncludeInProcess", 0)
      End Get
      Set(value As Integer)
         SetIntegerValue("GaapPreviousDaysToIncludeInProcess", value)
      End Set
   End Property
   Public Shared ReadOnly Property GaapPreviousDaysToIncludeInProcess_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("GaapPreviousDaysToIncludeInProcess") IsNot Nothing)
      End Get
   End Property

   Public Shared Property GaapPreviousDaysToCheck As Integer
      Get
         ' The default is 30 days, much wider than GaapPreviousDaysToIncludeInProcess, whose
         ' default is 0. The two settings are read separately and nothing here ties one to the
         ' other.
         Return GetIntegerValue("GaapPreviousDaysToCheck", 30)
      End Get
      Set(value As Integer)
         SetIntegerValue("GaapPreviousDaysToCheck", value)
      End Set
   End Property
   Public Shared ReadOnly Property GaapPreviousDaysToCheck_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("GaapPreviousDaysToCheck") IsNot Nothing)
      End Get
   End Property

   Public Shared Property GaapServiceTypeMapping As String
      Get
         ' The default is a list of Name=Label pairs, each ending in ';', for example
         ' CarryOut=TAKE OUT and Custom1=UBER. Labels contain spaces (TAKE OUT, DRIVE THRU, MR D),
         ' so within an entry only '=' and ';' separate fields. A configured value replaces the
         ' whole list, so any type left out of it is no longer mapped by this setting.
         Return GetStringValue("GaapServiceTypeMapping", "CarryOut=TAKE OUT;EatIn=EAT IN;Delivery=DELIVERY;DriveThru=DRIVE THRU;OnlinePickup=ONLINE;Custom1=UBER;Custom2=MR D;Pickup=COLLECTION;Custom3=CATERING;")
      End Get
      Set(value As String)
         SetStringValue("GaapServiceTypeMapping", value)
      End Set
   End Property
   Public Shared ReadOnly Property GaapServiceTypeMapping_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("GaapServiceTypeMapping") IsNot Nothing)
      End Get
   End Property

   Public Shared Property GaapItemLevelDiscounts As Boolean
      Get
         ' Defaults to False when the key is missing.
         Return GetBooleanValue("GaapItemLevelDiscounts", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("GaapItemLevelDiscounts", value)
      End Set
   End Property
   Public Shared ReadOnly Property GaapItemLevelDiscounts_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("GaapItemLevelDiscounts") IsNot Nothing)
      End Get
   End Property

   Public Shared Property GaapDiscountName As String
      Get
         ' The default label is "Discount". It applies whenever the key is missing.
         Return GetStringValue("GaapDiscountName", "Discount")
      End Get
      Set(value As String)
         SetStringValue("GaapDiscountName", value)
      End Set
   End Property
   Public Shared ReadOnly Property GaapDiscountName_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("GaapDiscountName") IsNot Nothing)
      End Get
   End Property

   Public Shared Property GaapCheckDuplicateWithOldTransactionId As Boolean
      Get
         ' Defaults to True, so duplicate checking against the old transaction id stays on unless
         ' the key is set to False.
         Return GetBooleanValue("GaapCheckDuplicateWithOldTransactionId", True)
      End Get
      Set(value As Boolean)
         SetBooleanValue("GaapCheckDuplicateWithOldTransactionId", value)
      End Set
   End Property
   Public Shared ReadOnly Property GaapCheckDuplicateWithOldTransactionId_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("GaapCheckDuplicateWithOldTransactionId") IsNot Nothing)
      End Get
   End Property

#End Region
#End Region
#Region "Global Values"

   ''' When using SUS, it will only import transactions until the point that a transaction fails validation. Depending
   ''' on configuration, that transaction will or will not be written to the PSA_Transactions table. This setting
   ''' establishes an upper limit to the amount of time the existing SUS code should back off polling pending the return
   ''' of validation failure(s). If configuration instruct SUS to leave the slot files on the device in place, then this 
   ''' setting also instructs the system not to re-use those slot information until it exceeds this many minutes. This
   ''' should keep it from constantly attempting to post a failing transaction to the LiveLink PSA tables.
   Public Shared Property MaxCommsBackoffMinutes As Integer
      Get
         ' Default 10 minutes, which is 600 seconds. Against the default SUSImportPollInterval of
         ' 10 seconds, that caps the back-off at 60 missed polls. Raising the poll interval
         ' without raising this cap shrinks that ratio.
         Return GetIntegerValue("MaxCommsBackoffMinutes", 10)
      End Get
      Set(value As Integer)
         SetIntegerValue("MaxCommsBackoffMinutes", value)
      End Set
   End Property
   Public Shared ReadOnly Property MaxCommsBackoffMinutes_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("MaxCommsBackoffMinutes") IsNot Nothing)
      End Get
   End Property

   ''' <summary>
   ''' This key is separate from ACTAtekFingerScannerEnabled. The two flags are read independently
   ''' here, and each defaults to False.
   ''' </summary>
   Public Shared Property EnableFingerprintReader As Boolean
      Get
         Return GetBooleanValue("EnableFingerprintReader", False)
      End Get
      Set(value As Boolean)
         SetBooleanValue("EnableFingerprintReader", value)
      End Set
   End Property
   Public Shared ReadOnly Property EnableFingerprintReader_KeyExists As Boolean
      Get
         Return (Provider.AppSettings("EnableFingerprintReader") IsNot Nothing)
      End Get
   End Property

#End Region

End Class
