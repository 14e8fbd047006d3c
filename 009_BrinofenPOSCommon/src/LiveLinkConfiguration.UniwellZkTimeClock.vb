Imports Brinofen.Configuration

Partial Public NotInheritable Class LiveLinkConfiguration
  Inherits MxAppSettingsBase

  ''' <summary>
  ''' Timer between order template creation and permanent order generation. Default Value = 60 (Minutes)
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks></remarks>
  Public Shared Property iPOSTimedOrderProcessDelay() As Integer
    Get
      ' The key text is written out three times: in the getter, the setter and the _KeyExists
      ' check. Every setting below follows the same pattern. Renaming a key means changing all
      ' three strings; otherwise reads, writes and presence checks address different entries.
      ' The value is in minutes, so the default of 60 is one hour.
      Return GetIntegerValue("iPOSTimedOrderProcessDelay", 60)
    End Get
    Set(ByVal value As Integer)
      ' Setters hand the value straight to the base class with no range check. Zero or negative
      ' delays, intervals, timeouts and ports are accepted at this point.
      SetIntegerValue("iPOSTimedOrderProcessDelay", value)
    End Set
  End Property
  Public Shared ReadOnly Property iPOSTimedOrderProcessDelay_KeyExists() As Boolean
    Get
      ' This reads the raw entry from Provider.AppSettings instead of going through the typed
      ' getter, so it is the only way to tell a missing key from one that holds the default
      ' value. It reports True for any present entry without checking that the entry parses as
      ' an Integer.
      Return (Provider.AppSettings.Item("iPOSTimedOrderProcessDelay") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Default Prepaid Delivery Product to be used in POS. Default Value = 746
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks></remarks>
  Public Shared Property iPOSPrepaidDeliveryProductKey() As Integer
    Get
      Return GetIntegerValue("iPOSPrepaidDeliveryProductKey", 746)
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("iPOSPrepaidDeliveryProductKey", value)
    End Set
  End Property
  Public Shared ReadOnly Property iPOSPrepaidDeliveryProductKey_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("iPOSPrepaidDeliveryProductKey") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Flag to check POS mode   Default is False. When set to True, runs in Standard POS mode. When set to False, it runs in Light Mode
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property iPOSStandardMode() As Boolean
      Get
          Return GetBooleanValue("iPOSStandardMode", False)
      End Get
      Set(ByVal value As Boolean)
          SetBooleanValue("iPOSStandardMode", value)
      End Set
  End Property
  Public Shared ReadOnly Property iPOSStandardMode_KeyExists As Boolean
      Get
          Return (Provider.AppSettings.Item("iPOSStandardMode") IsNot Nothing)
      End Get
  End Property

  ''' <summary>
  ''' Flag to Department disocunt  Default is 36,37
  ''' </summary>
  ''' <value>string</value>
  ''' <remarks></remarks>
  Public Shared Property iPOSStandardModeDepartmentDiscount() As String
      Get
          ' The departments are kept as one comma-separated string, not a list, so callers must
          ' split it. The default holds two entries, 36 and 37.
          Return GetStringValue("iPOSStandardModeDepartmentDiscount", "36,37")
      End Get
      Set(ByVal value As String)
          SetStringValue("iPOSStandardModeDepartmentDiscount", value)
      End Set
  End Property
  Public Shared ReadOnly Property iPOSStandardModeDepartmentDiscount_KeyExists As Boolean
      Get
          Return (Provider.AppSettings.Item("iPOSStandardModeDepartmentDiscount") IsNot Nothing)
      End Get
  End Property

  ''' <summary>
  ''' Department Discount Key List 
  ''' </summary>
  ''' <value>String</value>
  ''' <remarks></remarks>
  Public Shared Property iPOSStandardModeDepartmentPromo() As String
      Get
          ' This uses the same comma-separated string format as
          ' iPOSStandardModeDepartmentDiscount. The default holds a single entry.
          Return GetStringValue("iPOSStandardModeDepartmentPromo", "38")
      End Get
      Set(ByVal value As String)
          SetStringValue("iPOSStandardModeDepartmentPromo", value)
      End Set
  End Property
  Public Shared ReadOnly Property iPOSStandardModeDepartmentPromo_KeyExists As Boolean
      Get
          Return (Provider.AppSettings.Item("iPOSStandardModeDepartmentPromo") IsNot Nothing)
      End Get
  End Property


  ''' <summary>
  ''' Default is True. Flag to enable and disable ODBC data access methods
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property iPOSDataAccessODBCEnabled() As Boolean
      Get
          ' This flag and iPOSSQLDataAccessEnabled are separate keys with opposite defaults:
          ' True here, False there. Nothing in this class stops both being True or both being
          ' False.
          Return GetBooleanValue("iPOSDataAccessODBCEnabled", True)
      End Get
      Set(ByVal value As Boolean)
          SetBooleanValue("iPOSDataAccessODBCEnabled", value)
      End Set
  End Property
  Public Shared ReadOnly Property iPOSDataAccessODBCEnabled_KeyExists As Boolean
      Get
          Return (Provider.AppSettings.Item("iPOSDataAccessODBCEnabled") IsNot Nothing)
      End Get
  End Property

  ''' <summary>
  ''' Flag to enable and disable MSSQL data access methods    Default is False. 
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property iPOSSQLDataAccessEnabled() As Boolean
      Get
          Return GetBooleanValue("iPOSSQLDataAccessEnabled", False)
      End Get
      Set(ByVal value As Boolean)
          SetBooleanValue("iPOSSQLDataAccessEnabled", value)
      End Set
  End Property
  Public Shared ReadOnly Property iPOSSQLDataAccessEnabled_KeyExists As Boolean
    Get
      Return (Provider.AppSettings.Item("iPOSSQLDataAccessEnabled") IsNot Nothing)
    End Get
  End Property
  ''' <summary>
  ''' FLG_ENABLE_UNIWELL. Enable Uniwell File Processing. Default Value = 0
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property UniwellEnabled() As Boolean
    Get
      Return GetBooleanValue("UniwellEnabled", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("UniwellEnabled", value)
    End Set
  End Property
  Public Shared ReadOnly Property UniwellEnabled_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("UniwellEnabled") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Enable Uniwell Gateway Processing. Default Value = 0
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property UniwellGatewayEnabled() As Boolean
    Get
      Return GetBooleanValue("UniwellGatewayEnabled", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("UniwellGatewayEnabled", value)
    End Set
  End Property
  Public Shared ReadOnly Property UniwellGatewayEnabled_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("UniwellGatewayEnabled") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Uniwell Polling Interval. Default Value = 15 (Minutes)
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks></remarks>
  Public Shared Property UniwellPollInterval() As Integer
    Get
      Return GetIntegerValue("UniwellPollInterval", 15)
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("UniwellPollInterval", value)
    End Set
  End Property
  Public Shared ReadOnly Property UniwellPollInterval_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("UniwellPollInterval") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Uniwell file path. Default Value = "C:\Contoso Apps\ObleTia\"
  ''' </summary>
  ''' <value>String</value>
  ''' <remarks></remarks>
  Public Shared Property UniwellReportFilePath() As String
    Get
      Return GetStringValue("UniwellReportFilePath", "C:\Contoso Apps\ObleTia\")
    End Get
    Set(ByVal value As String)
      SetStringValue("UniwellReportFilePath", value)
    End Set
  End Property
  Public Shared ReadOnly Property UniwellReportFilePath_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("UniwellReportFilePath") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Uniwell Business Date Window in hours. Default Value = 12
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks></remarks>
  Public Shared Property UniwellReportFileBusinessDateWindow() As Integer
    Get
      ' The value is in hours, so the default of 12 covers half a day.
      Return GetIntegerValue("UniwellReportFileBusinessDateWindow", 12)
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("UniwellReportFileBusinessDateWindow", value)
    End Set
  End Property
  Public Shared ReadOnly Property UniwellReportFileBusinessDateWindow_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("UniwellReportFileBusinessDateWindow") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' FLG_ENABLE_ZKFINGERPRINT_IMPORT. Enable ZKFingerprint File Processing. Default Value = 0
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property ZKFingerprintEnabled() As Boolean
    Get
      Return GetBooleanValue("ZKFingerprintEnabled", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("ZKFingerprintEnabled", value)
    End Set
  End Property
  Public Shared ReadOnly Property ZKFingerprintEnabled_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("ZKFingerprintEnabled") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Enable ZKFingerprint Gateway Processing. Default Value = 0
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property ZKFingerprintGatewayEnabled() As Boolean
    Get
      Return GetBooleanValue("ZKFingerprintGatewayEnabled", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("ZKFingerprintGatewayEnabled", value)
    End Set
  End Property
  Public Shared ReadOnly Property ZKFingerprintGatewayEnabled_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("ZKFingerprintGatewayEnabled") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' ZKFingerprint Polling Interval. Default Value = 30 (Seconds)
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks></remarks>
  Public Shared Property ZKFingerprintPollInterval() As Integer
    Get
      ' Units differ between the poll intervals. This one is in seconds, while
      ' UniwellPollInterval and TimePunchImportPollInterval are in minutes. The default of 30
      ' here is half a minute, not half an hour.
      Return GetIntegerValue("ZKFingerprintPollInterval", 30)
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("ZKFingerprintPollInterval", value)
    End Set
  End Property
  Public Shared ReadOnly Property ZKFingerprintPollInterval_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("ZKFingerprintPollInterval") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' ZKFingerprint IP. Default Value = 192.168.70.65 
  ''' </summary>
  ''' <value>String</value>
  ''' <remarks>This is for settings the default IP for the Fingerprint connection</remarks>
  Public Shared Property ZKFingerprintIP() As String
    Get
      Return GetStringValue("ZKFingerprintIP", "192.168.70.65")
    End Get
    Set(ByVal value As String)
      SetStringValue("ZKFingerprintIP", value)
    End Set
  End Property
  Public Shared ReadOnly Property ZKFingerprintIP_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("ZKFingerprintIP") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' ZKFingerprint Port. Default Value = 4370 
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks>This is for settings the default port for the Fingerprint connection</remarks>
  Public Shared Property ZKFingerprintPort() As Integer
    Get
      ' The port is stored as a plain Integer, and the setter does not restrict it to the TCP
      ' port range of 0 to 65535.
      Return GetIntegerValue("ZKFingerprintPort", 4370)
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("ZKFingerprintPort", value)
    End Set
  End Property
  Public Shared ReadOnly Property ZKFingerprintPort_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("ZKFingerprintPort") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Enable ZKFingerprint User Form processing. If enabled, the UserForm will be displayed when an Incorrect AuthCode is entered at the 
  ''' POS Login prompt and a Fingerprint Device is connected. Allows the user to perform fingerprint authorisation offline. Default Value = 0
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property ZKFingerprintUserFormEnabled() As Boolean
    Get
      Return GetBooleanValue("ZKFingerprintUserFormEnabled", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("ZKFingerprintUserFormEnabled", value)
    End Set
  End Property
  Public Shared ReadOnly Property ZKFingerprintUserFormEnabled_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("ZKFingerprintUserFormEnabled") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' If a connection exists with the ZK Device, this determines the timeout in ZK Import to disconnect the
  ''' connection so that it does not block the MX Gateway Processing. Default Value = 5 (Minutes)
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks></remarks>
  Public Shared Property ZKFingerprintConnectionTimeoutMinutes() As Integer
    Get
      Return GetIntegerValue("ZKFingerprintConnectionTimeoutMinutes", 5)
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("ZKFingerprintConnectionTimeoutMinutes", value)
    End Set
  End Property
  Public Shared ReadOnly Property ZKFingerprintConnectionTimeoutMinutes_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("ZKFingerprintConnectionTimeoutMinutes") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' If a connection exists with the ZK Device, this determines the timeout in ZK Import to remove the entry
  ''' from the Timeclock so that users can continue to be fingerprint authorised. Default Value = 3 (Minutes)
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks></remarks>
  Public Shared Property ZKFingerprintAuthorisationTimeoutMinutes() As Integer
    Get
      ' The default of 3 minutes is shorter than the 5-minute default of
      ' ZKFingerprintConnectionTimeoutMinutes. The two keys are independent, so that ordering is
      ' not enforced here.
      Return GetIntegerValue("ZKFingerprintAuthorisationTimeoutMinutes", 3)
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("ZKFingerprintAuthorisationTimeoutMinutes", value)
    End Set
  End Property
  Public Shared ReadOnly Property ZKFingerprintAuthorisationTimeoutMinutes_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("ZKFingerprintAuthorisationTimeoutMinutes") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Enable ZKFingerprint Authentication Server. Default Value = 0
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property ZKFingerprintAuthServerEnabled() As Boolean
    Get
      Return GetBooleanValue("ZKFingerprintAuthServerEnabled", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("ZKFingerprintAuthServerEnabled", value)
    End Set
  End Property
  Public Shared ReadOnly Property ZKFingerprintAuthServerEnabled_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("ZKFingerprintAuthServerEnabled") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' ZKFingerprint Authentication Server port. Default Value = 9999
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks></remarks>
  Public Shared Property ZKFingerprintAuthServerPort() As Integer
    Get
      Return GetIntegerValue("ZKFingerprintAuthServerPort", 9999)
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("ZKFingerprintAuthServerPort", value)
    End Set
  End Property
  Public Shared ReadOnly Property ZKFingerprintAuthServerPort_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("ZKFingerprintAuthServerPort") IsNot Nothing)
    End Get
  End Property


  ''' <summary>
  ''' Enable Fingerprint Remote Validation in POS and TimeClock. Default Value = 0
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property ZKRemoteValidation() As Boolean
    Get
      Return GetBooleanValue("ZKRemoteValidation", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("ZKRemoteValidation", value)
    End Set
  End Property
  Public Shared ReadOnly Property ZKRemoteValidation_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("ZKRemoteValidation") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Fingerprint Authentication Timelaps Hours. Default Value = 0 (Hours)
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks></remarks>
  Public Shared Property ZKFingerprintAuthorisationTimelapsHours() As Integer
    Get
      Return GetIntegerValue("ZKFingerprintAuthorisationTimelapsHours", 0)
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("ZKFingerprintAuthorisationTimelapsHours", value)
    End Set
  End Property
  Public Shared ReadOnly Property ZKFingerprintAuthorisationTimelapsHours_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("ZKFingerprintAuthorisationTimelapsHours") IsNot Nothing)
    End Get
  End Property

  ' TimeClock Settings
  ''' <summary>
  ''' Set the TimeClock as available in June
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockAvailable() As Boolean
    Get
      Return GetBooleanValue("TimeClockAvailable", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("TimeClockAvailable", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockAvailable_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockAvailable") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Set the interval in June between automatic syncs of the Timeclock Server. Defaults to 2 minutes.
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockSyncInterval() As Integer
    Get
      Return GetIntegerValue("TimeClockSyncInterval", 2)
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("TimeClockSyncInterval", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockSyncInterval_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockSyncInterval") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Set the interval in Hours that the TimeClock will look back on the Punch table to detect a matching clock in or out for the employee.
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockLoginWindow() As Integer
    Get
      ' The value is in hours, so the default of 14 looks back 14 hours in the Punch table.
      Return GetIntegerValue("TimeClockLoginWindow", 14)
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("TimeClockLoginWindow", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockLoginWindow_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockLoginWindow") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' If true will allow the employee to cancel out from the TimeClock dialog.
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockAllowClose() As Boolean
    Get
      Return GetBooleanValue("TimeClockAllowClose", True)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("TimeClockAllowClose", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockAllowClose_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockAllowClose") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' If true will automatically open the TimeClock dialog when a POS login occurs. Only if the LoginMethod is set to UserCode.
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockAutoShow() As Boolean
    Get
      Return GetBooleanValue("TimeClockAutoShow", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("TimeClockAutoShow", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockAutoShow_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockAutoShow") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' The Type of TimeClock to be started when AutoShow occurs. TimeClock will show a manual user input interface.
  ''' </summary>
  ''' <value>String</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockType() As String
    Get
      ' This is free text. The setter accepts any string, so a misspelt type name is not
      ' rejected here.
      Return GetStringValue("TimeClockType", "TimeClock")
    End Get
    Set(ByVal value As String)
      SetStringValue("TimeClockType", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockType_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockType") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' If true will allow the employee to record a short break using the TimeClock.
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockAllowBreaks() As Boolean
    Get
      ' This key is separate from TimeClockBreaksEnabled, which defaults to False while this one
      ' defaults to True. Nothing in this class links the two, so each must be set on its own.
      Return GetBooleanValue("TimeClockAllowBreaks", True)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("TimeClockAllowBreaks", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockAllowBreaks_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockAllowBreaks") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' If true will allow the TimeClock Manager to add New Employees.
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockAllowNewEmployees() As Boolean
    Get
      Return GetBooleanValue("TimeClockAllowNewEmployees", True)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("TimeClockAllowNewEmployees", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockAllowNewEmployees_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockAllowNewEmployees") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' If true will look for employees that have remote validation turn on to read their fingerprint.
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockRemoteValidation() As Boolean
    Get
      Return GetBooleanValue("TimeClockRemoteValidation", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("TimeClockRemoteValidation", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockRemoteValidation_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockRemoteValidation") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' The name of the file that stores the options added in the TimeClock Manager.
  ''' </summary>
  ''' <value>String</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockSetupFile() As String
    Get
      ' The default is a bare file name with no directory, so where it resolves depends on how
      ' callers open it.
      Return GetStringValue("TimeClockSetupFile", "UserClockSetup.xml")
    End Get
    Set(ByVal value As String)
      SetStringValue("TimeClockSetupFile", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockSetupFile_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockSetupFile") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' The type of Login method that will be displayed.
  ''' </summary>
  ''' <value>String</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockLoginMethod() As String
    Get
      Return GetStringValue("TimeClockLoginMethod", "UserName")
    End Get
    Set(ByVal value As String)
      SetStringValue("TimeClockLoginMethod", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockLoginMethod_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockLoginMethod") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' If 'Password' will display a password login textbox.
  ''' If 'Fingerprint' will verify an employee by reading their thumb against the PictureID stored in the database. 
  ''' </summary>
  ''' <value>String</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockAuthenticationMethod() As String
    Get
      ' Only 'Password' and 'Fingerprint' are described above. The setter accepts any string
      ' without checking it against them.
      Return GetStringValue("TimeClockAuthenticationMethod", "Password")
    End Get
    Set(ByVal value As String)
      SetStringValue("TimeClockAuthenticationMethod", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockAuthenticationMethod_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockAuthenticationMethod") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' If true will show the JobCode in the TimeClock.
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockJobCodeEnabled() As Boolean
    Get
      Return GetBooleanValue("TimeClockJobCodeEnabled", True)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("TimeClockJobCodeEnabled", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockJobCodeEnabled_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockJobCodeEnabled") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' If true will show the JobRole in the TimeClock.
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockJobRoleEnabled() As Boolean
    Get
      Return GetBooleanValue("TimeClockJobRoleEnabled", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("TimeClockJobRoleEnabled", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockJobRoleEnabled_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockJobRoleEnabled") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' If true will only show JobCode and JobRole in the TimeClock.
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockJobsOnlyEnabled() As Boolean
    Get
      Return GetBooleanValue("TimeClockJobsOnlyEnabled", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("TimeClockJobsOnlyEnabled", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockJobsOnlyEnabled_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockJobsOnlyEnabled") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' If true will enable the employee to record a short break in the TimeClock.
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockBreaksEnabled() As Boolean
    Get
      ' This is read independently of TimeClockAllowBreaks and TimeClockRestPauseEnabled. All
      ' three keys can hold different values at the same time.
      Return GetBooleanValue("TimeClockBreaksEnabled", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("TimeClockBreaksEnabled", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockBreaksEnabled_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockBreaksEnabled") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Set as True if passwords need to be encrypted in the Employee table.
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockEncryptPassword() As Boolean
    Get
      Return GetBooleanValue("TimeClockEncryptPassword", True)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("TimeClockEncryptPassword", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockEncryptPassword_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockEncryptPassword") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Enable the employee table to be reloaded if it is empty. Only applies in Mode = Machine and MachineDepartment.
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockReloadEmptyEmployees() As Boolean
    Get
      Return GetBooleanValue("TimeClockReloadEmptyEmployees", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("TimeClockReloadEmptyEmployees", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimeClockReloadEmptyEmployees_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimeClockReloadEmptyEmployees") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Enable Processing of TimeClock Import File. Default Value = 0
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimePunchImportEnabled() As Boolean
    Get
      Return GetBooleanValue("TimePunchImportEnabled", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("TimePunchImportEnabled", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimePunchImportEnabled_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimePunchImportEnabled") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Enable TimePunchImport Gateway Processing. Default Value = 0
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimePunchImportGatewayEnabled() As Boolean
    Get
      Return GetBooleanValue("TimePunchImportGatewayEnabled", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("TimePunchImportGatewayEnabled", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimePunchImportGatewayEnabled_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimePunchImportGatewayEnabled") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' TimePunchImport Polling Interval. Default Value = 10 (Minutes)
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks></remarks>
  Public Shared Property TimePunchImportPollInterval() As Integer
    Get
      Return GetIntegerValue("TimePunchImportPollInterval", 10)
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("TimePunchImportPollInterval", value)
    End Set
  End Property
  Public Shared ReadOnly Property TimePunchImportPollInterval_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("TimePunchImportPollInterval") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' If value is true, then employee can clock in 1 hour before the start time. 
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockEmployeeCanClockInEarly() As Boolean
      Get
          Return GetBooleanValue("TimeClockEmployeeCanClockInEarly", False)
      End Get
      Set(ByVal value As Boolean)
          SetBooleanValue("TimeClockEmployeeCanClockInEarly", value)
      End Set
  End Property
  Public Shared ReadOnly Property TimeClockEmployeeCanClockInEarly_KeyExists() As Boolean
      Get
          Return (Provider.AppSettings.Item("TimeClockEmployeeCanClockInEarly") IsNot Nothing)
      End Get
  End Property

  ''' <summary>
  ''' Enabled by Flag to allow employees to record short breaks without being clocked out 
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockRestPauseEnabled() As Boolean
      Get
          Return GetBooleanValue("TimeClockRestPauseEnabled", False)
      End Get
      Set(ByVal value As Boolean)
          SetBooleanValue("TimeClockRestPauseEnabled", value)
      End Set
  End Property
  Public Shared ReadOnly Property TimeClockRestPauseEnabled_KeyExists() As Boolean
      Get
          Return (Provider.AppSettings.Item("TimeClockRestPauseEnabled") IsNot Nothing)
      End Get
  End Property

  ''' <summary>
  ''' Rest Pause Interval in Minutes. This settings is TimeClockID related 
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockRestPauseInterval() As Integer
      Get
          Return GetIntegerValue("TimeClockRestPauseInterval", 10)
      End Get
      Set(ByVal value As Integer)
          SetIntegerValue("TimeClockRestPauseInterval", value)
      End Set
  End Property
  Public Shared ReadOnly Property TimeClockRestPauseInterval_KeyExists() As Boolean
      Get
          Return (Provider.AppSettings.Item("TimeClockRestPauseInterval") IsNot Nothing)
      End Get
  End Property

  ''' <summary>
  ''' Enabled by Flag to Show Breaks in Time Punch History screen 
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property TimeClockShowBreaksInTimePunchHistory() As Boolean
      Get
          Return GetBooleanValue("TimeClockShowBreaksInTimePunchHistory", False)
      End Get
      Set(ByVal value As Boolean)
          SetBooleanValue("TimeClockShowBreaksInTimePunchHistory", value)
      End Set
  End Property
  Public Shared ReadOnly Property TimeClockShowBreaksInTimePunchHistory_KeyExists() As Boolean
      Get
          Return (Provider.AppSettings.Item("TimeClockShowBreaksInTimePunchHistory") IsNot Nothing)
      End Get
  End Property

  ''' <summary>
  ''' Logo for the Main Tab in FastFood Mode 
  ''' </summary>
  ''' <value>String</value>
  ''' <remarks></remarks>
  Public Shared Property LogoImage() As String
      Get
          Return GetStringValue("LogoImage", "")
      End Get
      Set(ByVal value As String)
          SetStringValue("LogoImage", value)
      End Set
  End Property
  Public Shared ReadOnly Property LogoImage_KeyExists() As Boolean
      Get
          Return (Provider.AppSettings.Item("LogoImage") IsNot Nothing)
      End Get
  End Property

  ''' <summary>
  ''' Logo Color for the Main Tab in FastFood Mode 
  ''' </summary>
  ''' <value>String</value>
  ''' <remarks></remarks>
  Public Shared Property LogoColor() As String
      Get
          Return GetStringValue("LogoColor", "")
      End Get
      Set(ByVal value As String)
          SetStringValue("LogoColor", value)
      End Set
  End Property
  Public Shared ReadOnly Property LogoColor_KeyExists() As Boolean
      Get
          Return (Provider.AppSettings.Item("LogoColor") IsNot Nothing)
      End Get
  End Property

  ''' <summary>
  ''' Do Not Process today's orders prior to this time. 
  ''' </summary>
  ''' <value>String</value>
  ''' <remarks></remarks>
  Public Shared Property DontProcessBefore() As String
    Get
      ' The value is held as text, not a DateTime. Callers must parse it, and a badly formatted
      ' entry is not caught here. The default names the first day of year 1, the earliest date
      ' DateTime can hold. If it is parsed and compared, no order time falls before it.
      Return GetStringValue("DontProcessBefore", "01-Jan-0001")
    End Get
    Set(ByVal value As String)
      SetStringValue("DontProcessBefore", value)
    End Set
  End Property
  Public Shared ReadOnly Property DontProcessBefore_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("DontProcessBefore") IsNot Nothing)
    End Get
  End Property
  ''' <summary>
  ''' Process for running Icrs_set_order_ehnced_data proc before send
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Shared Property PreSendProcess() As String
    Get
      Return GetStringValue("PreSendProcess", "")
    End Get
    Set(ByVal value As String)
      SetStringValue("PreSendProcess", value)
    End Set
  End Property
  Public Shared ReadOnly Property PreSendProcess_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("PreSendProcess") IsNot Nothing)
    End Get
  End Property
  Public Shared Property ODBC_DB_Connect() As String
    Get
      Return GetStringValue("ODBC_DB_Connect", "")
    End Get
    Set(ByVal value As String)
      SetStringValue("ODBC_DB_Connect", value)
    End Set
  End Property
  Public Shared ReadOnly Property ODBC_DB_Connect_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("ODBC_DB_Connect") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Flag to Use Offline Cash up   Default is False 
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks></remarks>
  Public Shared Property UseOfflineCashup() As Boolean
    Get
      Return GetBooleanValue("UseOfflineCashup", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("UseOfflineCashup", value)
    End Set
  End Property
  Public Shared ReadOnly Property UseOfflineCashup_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("UseOfflineCashup") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Process of reading Offline Cash up   Default is 50
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks></remarks>
  Public Shared Property OfflineCashupBatchSize() As Integer
    Get
      Return GetIntegerValue("OfflineCashupBatchSize", 50)
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("OfflineCashupBatchSize", value)
    End Set
  End Property
  Public Shared ReadOnly Property OfflineCashupBatchSize_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("OfflineCashupBatchSize") IsNot Nothing)
    End Get
  End Property
  Public Shared Property OfflineCashupBatchIterations() As Integer
    Get
      ' This is read separately from OfflineCashupBatchSize. If each iteration reads one batch,
      ' the defaults cover at most 50 × 5 = 250 records per run.
      Return GetIntegerValue("OfflineCashupBatchIterations", 5)
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("OfflineCashupBatchIterations", value)
    End Set
  End Property
  Public Shared ReadOnly Property OfflineCashupBatchIterations_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("OfflineCashupBatchIterations") IsNot Nothing)
    End Get
  End Property

  Public Shared Property WebRequestKeepAlive() As Boolean
    Get
      Return GetBooleanValue("WebRequestKeepAlive", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("WebRequestKeepAlive", value)
    End Set
  End Property
  Public Shared ReadOnly Property WebRequestKeepAlive_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("WebRequestKeepAlive") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Session and Connection Ping Monitor Interval
  ''' </summary>
  ''' <value>Integer</value>
  ''' <remarks>Set to 0 to disable pinging.</remarks>
  Public Shared Property PingInterval() As Integer
    Get
      ' No default is passed here, unlike every other getter in this class, so a missing key
      ' yields whatever the one-argument overload of GetIntegerValue returns. Use
      ' PingInterval_KeyExists to tell an absent key from an explicit 0, which the remarks say
      ' turns pinging off.
      Return GetIntegerValue("PingInterval")
    End Get
    Set(ByVal value As Integer)
      SetIntegerValue("PingInterval", value)
    End Set
  End Property
  Public Shared ReadOnly Property PingInterval_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("PingInterval") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Enables Enhanced Session data refresh from Server.
  ''' </summary>
  ''' <value>Boolean</value>
  ''' <remarks>Default False</remarks>
  Public Shared Property PingEnhancedEnabled() As Boolean
    Get
      Return GetBooleanValue("PingEnhancedEnabled", False)
    End Get
    Set(ByVal value As Boolean)
      SetBooleanValue("PingEnhancedEnabled", value)
    End Set
  End Property
  Public Shared ReadOnly Property PingEnhancedEnabled_KeyExists() As Boolean
    Get
      Return (Provider.AppSettings.Item("PingEnhancedEnabled") IsNot Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Brand for the Main Tab in FastFood Mode 
  ''' </summary>
  ''' <value>String</value>
  ''' <remarks></remarks>
  Public Shared Property Brand() As String
      Get
          Return GetStringValue("Brand", "")
      End Get
      Set(ByVal value As String)
          SetStringValue("Brand", value)
      End Set
  End Property
  Public Shared ReadOnly Property Brand_KeyExists() As Boolean
      Get
          Return (Provider.AppSettings.Item("Brand") IsNot Nothing)
      End Get
  End Property

End Class
