' Exposes application settings as shared, typed properties, so callers read and write them by name
' instead of handling raw keys and text. Most settings come as a pair: a read/write property that
' hands its key string to the inherited typed helpers (GetStringValue, GetIntegerValue or
' GetBooleanValue, and the matching Set methods), and a read-only _KeyExists property that asks
' Provider.AppSettings whether the key is present at all. The class declares no fields, so every
' read and write goes straight through those inherited helpers, and because all members are
' Shared, every caller in the process uses the same entry points. The key text is repeated in each
' getter, setter and existence check, so renaming a setting means changing all three strings
' together, or they will quietly address different entries.
Imports Brinofen.Configuration

Partial Public NotInheritable Class LiveLinkConfiguration
    Inherits MxAppSettingsBase
    ''' <summary>
    ''' Reads key "WebService_URL" with "" as the default argument, so a missing key and a key
    ''' stored as an empty string look the same through this property. Use WebService_URL_KeyExists
    ''' to tell them apart.
    ''' </summary>
    Public Shared Property WebService_URL As String
        Get
            Return GetStringValue("WebService_URL", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("WebService_URL", value)
        End Set
    End Property
    ''' <summary>
    ''' Tests only whether Provider.AppSettings returns something for the key and never applies the
    ''' getter's default. That makes it the way to tell "not configured" from "configured with the
    ''' default value", for example an explicit empty URL versus no entry at all.
    ''' </summary>
    Public Shared ReadOnly Property WebService_URL_KeyExists As Boolean
        Get
            ' The literal here must stay identical to the one in the getter and setter. A typo
            ' would make this check look at a different entry from the one the property reads and
            ' writes.
            Return CBool(Provider.AppSettings("WebService_URL") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Unlike the neighbouring proxy settings, the default is the literal "NONE", not an empty
    ''' string. Code that compares the result with "" will therefore not see a missing key as blank;
    ''' it has to compare with "NONE" or use WebService_Proxy_KeyExists.
    ''' </summary>
    Public Shared Property WebService_Proxy As String
        Get
            Return GetStringValue("WebService_Proxy", "NONE")
        End Get
        Set(ByVal value As String)
            SetStringValue("WebService_Proxy", value)
        End Set
    End Property
    ''' <summary>
    ''' Shows whether a returned "NONE" came from a stored entry or from the getter's default
    ''' argument, since the getter alone cannot tell.
    ''' </summary>
    Public Shared ReadOnly Property WebService_Proxy_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("WebService_Proxy") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Stored and returned as free text rather than a Boolean, with an empty default. Nothing in
    ''' this class parses or checks its content.
    ''' </summary>
    Public Shared Property WebService_Proxy_Auth As String
        Get
            Return GetStringValue("WebService_Proxy_Auth", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("WebService_Proxy_Auth", value)
        End Set
    End Property
    Public Shared ReadOnly Property WebService_Proxy_Auth_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("WebService_Proxy_Auth") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' The proxy user, password and domain settings all default to "" and pass through unchanged.
    ''' This class neither validates them nor checks that they are set together, so a user without a
    ''' password is accepted.
    ''' </summary>
    Public Shared Property WebService_Proxy_User As String
        Get
            Return GetStringValue("WebService_Proxy_User", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("WebService_Proxy_User", value)
        End Set
    End Property
    Public Shared ReadOnly Property WebService_Proxy_User_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("WebService_Proxy_User") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Returned exactly as stored through SetStringValue. No masking or encoding is applied in this
    ''' class on either the read or the write path.
    ''' </summary>
    Public Shared Property WebService_Proxy_Password As String
        Get
            Return GetStringValue("WebService_Proxy_Password", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("WebService_Proxy_Password", value)
        End Set
    End Property
    Public Shared ReadOnly Property WebService_Proxy_Password_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("WebService_Proxy_Password") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' With the empty default, a missing domain and a domain deliberately set to "" read the same
    ''' here. WebService_Proxy_Domain_KeyExists is the only member in this class that separates
    ''' them.
    ''' </summary>
    Public Shared Property WebService_Proxy_Domain As String
        Get
            Return GetStringValue("WebService_Proxy_Domain", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("WebService_Proxy_Domain", value)
        End Set
    End Property
    Public Shared ReadOnly Property WebService_Proxy_Domain_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("WebService_Proxy_Domain") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' ClientCode and SecurityCode are plain string settings with empty defaults. This class does
    ''' not relate them to each other or check that either is filled in.
    ''' </summary>
    Public Shared Property ClientCode As String
        Get
            Return GetStringValue("ClientCode", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("ClientCode", value)
        End Set
    End Property
    Public Shared ReadOnly Property ClientCode_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("ClientCode") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Read verbatim like the other string settings. Any comparison or encoding of this code
    ''' happens outside this class.
    ''' </summary>
    Public Shared Property SecurityCode As String
        Get
            Return GetStringValue("SecurityCode", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("SecurityCode", value)
        End Set
    End Property
    Public Shared ReadOnly Property SecurityCode_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("SecurityCode") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 15 when the key is absent. The setter accepts any Integer, including zero or
    ''' negative numbers, and stores it with no range check, so the getter can hand such a value
    ''' back to callers.
    ''' </summary>
    Public Shared Property SendIntervalMinutes As Integer
        Get
            Return GetIntegerValue("SendIntervalMinutes", 15)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("SendIntervalMinutes", value)
        End Set
    End Property
    ''' <summary>
    ''' Reports True even when the stored text would not parse as an Integer, because it checks only
    ''' for presence. How such text is read is left to GetIntegerValue.
    ''' </summary>
    Public Shared ReadOnly Property SendIntervalMinutes_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("SendIntervalMinutes") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Uses the one-argument GetStringValue overload, so this class gives no default. The result
    ''' for a missing key is whatever that overload returns, which makes SQL_DB_Connect_KeyExists
    ''' the dependable presence test.
    ''' </summary>
    Public Shared Property SQL_DB_Connect As String
        Get
            Return GetStringValue("SQL_DB_Connect")
        End Get
        Set(ByVal value As String)
            SetStringValue("SQL_DB_Connect", value)
        End Set
    End Property
    Public Shared ReadOnly Property SQL_DB_Connect_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("SQL_DB_Connect") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Also read without a default argument. It is stored under its own key, separate from
    ''' SQL_DB_Connect, OleDB_DB_Connect and MRDConnectionString, so writing one never changes the
    ''' others.
    ''' </summary>
    Public Shared Property ConnectionString As String
        Get
            Return GetStringValue("ConnectionString")
        End Get
        Set(ByVal value As String)
            SetStringValue("ConnectionString", value)
        End Set
    End Property
    Public Shared ReadOnly Property ConnectionString_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("ConnectionString") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' A Boolean that reads as False when absent. The text form written to the store is decided by
    ''' SetBooleanValue, not here.
    ''' </summary>
    Public Shared Property Use_ODBC_DB_Connect As Boolean
        Get
            Return GetBooleanValue("Use_ODBC_DB_Connect", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("Use_ODBC_DB_Connect", value)
        End Set
    End Property
    Public Shared ReadOnly Property Use_ODBC_DB_Connect_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("Use_ODBC_DB_Connect") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Unlike SQL_DB_Connect and ConnectionString, this connection string passes an explicit empty
    ''' default, so a missing key reads as "".
    ''' </summary>
    Public Shared Property OleDB_DB_Connect As String
        Get
            Return GetStringValue("OleDB_DB_Connect", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("OleDB_DB_Connect", value)
        End Set
    End Property
    Public Shared ReadOnly Property OleDB_DB_Connect_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("OleDB_DB_Connect") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Reads as False when the key is absent. The setter writes only this one key and touches no
    ''' other connection setting.
    ''' </summary>
    Public Shared Property Share_DB_Connection As Boolean
        Get
            Return GetBooleanValue("Share_DB_Connection", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("Share_DB_Connection", value)
        End Set
    End Property
    Public Shared ReadOnly Property Share_DB_Connection_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("Share_DB_Connection") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 50. With both keys absent, MaxRecords (500) is ten times this value, but the two
    ''' are independent keys, so nothing here keeps that ratio when either one is changed.
    ''' </summary>
    Public Shared Property BatchSize As Integer
        Get
            Return GetIntegerValue("BatchSize", 50)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("BatchSize", value)
        End Set
    End Property
    Public Shared ReadOnly Property BatchSize_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("BatchSize") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 500 and is stored independently of BatchSize and TransactionsInBatch. Setting a
    ''' value below BatchSize is not prevented.
    ''' </summary>
    Public Shared Property MaxRecords As Integer
        Get
            Return GetIntegerValue("MaxRecords", 500)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("MaxRecords", value)
        End Set
    End Property
    Public Shared ReadOnly Property MaxRecords_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("MaxRecords") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Only stores the code as text, with an empty default. No comparison happens in this class, so
    ''' any use of AccessCodeCaseSensitive when matching input is up to the caller that reads both.
    ''' </summary>
    Public Shared Property AccessCode As String
        Get
            Return GetStringValue("AccessCode", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("AccessCode", value)
        End Set
    End Property
    Public Shared ReadOnly Property AccessCode_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("AccessCode") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Reads as False when absent. It is just a stored flag and does not change what AccessCode
    ''' returns.
    ''' </summary>
    Public Shared Property AccessCodeCaseSensitive As Boolean
        Get
            Return GetBooleanValue("AccessCodeCaseSensitive", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AccessCodeCaseSensitive", value)
        End Set
    End Property
    Public Shared ReadOnly Property AccessCodeCaseSensitive_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("AccessCodeCaseSensitive") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' An Integer read without a default argument, so the value for a missing key comes from the
    ''' one-argument GetIntegerValue overload. Check StoreID_KeyExists when a missing store number
    ''' must be told apart from a stored one.
    ''' </summary>
    Public Shared Property StoreID As Integer
        Get
            Return GetIntegerValue("StoreID")
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("StoreID", value)
        End Set
    End Property
    Public Shared ReadOnly Property StoreID_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("StoreID") IsNot Nothing)
        End Get
    End Property


    ''' <summary>
    ''' One of the Boolean settings whose default is True, so leaving the key out turns it on. Only
    ''' an explicitly stored False turns it off.
    ''' </summary>
    Public Shared Property UseCompression As Boolean
        Get
            Return GetBooleanValue("UseCompression", True)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("UseCompression", value)
        End Set
    End Property
    Public Shared ReadOnly Property UseCompression_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("UseCompression") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 30 when absent. Any Integer can be stored through the setter, including 0 or
    ''' negative values.
    ''' </summary>
    Public Shared Property DaysBeforeObsolete As Integer
        Get
            Return GetIntegerValue("DaysBeforeObsolete", 30)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("DaysBeforeObsolete", value)
        End Set
    End Property
    Public Shared ReadOnly Property DaysBeforeObsolete_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("DaysBeforeObsolete") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' String read through the one-argument overload with no default here. Its value is returned as
    ''' text and is not checked against any list in this class.
    ''' </summary>
    Public Shared Property POSType As String
        Get
            Return GetStringValue("POSType")
        End Get
        Set(ByVal value As String)
            SetStringValue("POSType", value)
        End Set
    End Property
    Public Shared ReadOnly Property POSType_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("POSType") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to True, so a configuration that leaves the key out gets this mode switched on.
    ''' </summary>
    Public Shared Property TokenMode As Boolean
        Get
            Return GetBooleanValue("TokenMode", True)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("TokenMode", value)
        End Set
    End Property
    Public Shared ReadOnly Property TokenMode_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("TokenMode") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 30. It is stored apart from AwakeCounterVerbose, KeepAliveInterval and
    ''' LiveSyncInterval, each of which has its own key and default.
    ''' </summary>
    Public Shared Property AwakeInterval As Integer
        Get
            Return GetIntegerValue("AwakeInterval", 30)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("AwakeInterval", value)
        End Set
    End Property
    Public Shared ReadOnly Property AwakeInterval_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("AwakeInterval") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 8 when absent. It is an Integer setting and is not tied to AwakeInterval by
    ''' anything in this class.
    ''' </summary>
    Public Shared Property AwakeCounterVerbose As Integer
        Get
            Return GetIntegerValue("AwakeCounterVerbose", 8)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("AwakeCounterVerbose", value)
        End Set
    End Property
    Public Shared ReadOnly Property AwakeCounterVerbose_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("AwakeCounterVerbose") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 25, half of BatchSize's default of 50. The two are separate keys, and writing
    ''' one leaves the other as it was.
    ''' </summary>
    Public Shared Property TransactionsInBatch As Integer
        Get
            Return GetIntegerValue("TransactionsInBatch", 25)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("TransactionsInBatch", value)
        End Set
    End Property
    Public Shared ReadOnly Property TransactionsInBatch_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("TransactionsInBatch") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 0, the same number an explicit 0 would produce. Only RestartFrequency_KeyExists
    ''' shows whether that 0 was actually configured.
    ''' </summary>
    Public Shared Property RestartFrequency As Integer
        Get
            Return GetIntegerValue("RestartFrequency", 0)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("RestartFrequency", value)
        End Set
    End Property
    Public Shared ReadOnly Property RestartFrequency_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("RestartFrequency") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to True, so the setting is on unless a False is stored under the key.
    ''' </summary>
    Public Shared Property AutoStartOnLogin As Boolean
        Get
            Return GetBooleanValue("AutoStartOnLogin", True)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AutoStartOnLogin", value)
        End Set
    End Property
    Public Shared ReadOnly Property AutoStartOnLogin_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("AutoStartOnLogin") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Empty by default. The user name is stored and returned as plain text, with no lookup or
    ''' validation here.
    ''' </summary>
    Public Shared Property RestrictToUser As String
        Get
            Return GetStringValue("RestrictToUser", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("RestrictToUser", value)
        End Set
    End Property
    Public Shared ReadOnly Property RestrictToUser_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("RestrictToUser") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 1000 when absent. This class does not relate it to BatchSize, MaxRecords or the
    ''' Limit settings.
    ''' </summary>
    Public Shared Property MaximumDeleteRowCount As Integer
        Get
            Return GetIntegerValue("MaximumDeleteRowCount", 1000)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("MaximumDeleteRowCount", value)
        End Set
    End Property
    Public Shared ReadOnly Property MaximumDeleteRowCount_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("MaximumDeleteRowCount") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Free-text setting with an empty default. The accepted values are not defined or enforced in
    ''' this class.
    ''' </summary>
    Public Shared Property SendDataType As String
        Get
            Return GetStringValue("SendDataType", "")
        End Get
        Set(ByVal value As String)
            SetStringValue("SendDataType", value)
        End Set
    End Property
    Public Shared ReadOnly Property SendDataType_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("SendDataType") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Reads as False when the key is absent.
    ''' </summary>
    Public Shared Property SecondInstanceAttemptKeepMinimized As Boolean
        Get
            Return GetBooleanValue("SecondInstanceAttemptKeepMinimized", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("SecondInstanceAttemptKeepMinimized", value)
        End Set
    End Property
    Public Shared ReadOnly Property SecondInstanceAttemptKeepMinimized_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("SecondInstanceAttemptKeepMinimized") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Reads as False when absent. It is an independent Boolean key with no link to other settings
    ''' here.
    ''' </summary>
    Public Shared Property CombineControlInformationDetail As Boolean
        Get
            Return GetBooleanValue("CombineControlInformationDetail", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("CombineControlInformationDetail", value)
        End Set
    End Property
    Public Shared ReadOnly Property CombineControlInformationDetail_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("CombineControlInformationDetail") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 5. It is an Integer with no range check, so 0 or a negative stored value comes
    ''' back unchanged.
    ''' </summary>
    Public Shared Property KeepAliveInterval As Integer
        Get
            Return GetIntegerValue("KeepAliveInterval", 5)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("KeepAliveInterval", value)
        End Set
    End Property
    Public Shared ReadOnly Property KeepAliveInterval_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("KeepAliveInterval") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' AutoActivationEnabled, LiveLinkSchemaEnabled and SendOriginalSourceData all default to
    ''' False, so each stays off unless its key is stored as True.
    ''' </summary>
    Public Shared Property AutoActivationEnabled As Boolean
        Get
            Return GetBooleanValue("AutoActivationEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("AutoActivationEnabled", value)
        End Set
    End Property
    Public Shared ReadOnly Property AutoActivationEnabled_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("AutoActivationEnabled") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Reads as False when absent. LiveLinkSchemaEnabled_KeyExists shows whether that False was set
    ''' deliberately.
    ''' </summary>
    Public Shared Property LiveLinkSchemaEnabled As Boolean
        Get
            Return GetBooleanValue("LiveLinkSchemaEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("LiveLinkSchemaEnabled", value)
        End Set
    End Property
    Public Shared ReadOnly Property LiveLinkSchemaEnabled_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("LiveLinkSchemaEnabled") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Reads as False when the key is absent.
    ''' </summary>
    Public Shared Property SendOriginalSourceData As Boolean
        Get
            Return GetBooleanValue("SendOriginalSourceData", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("SendOriginalSourceData", value)
        End Set
    End Property
    Public Shared ReadOnly Property SendOriginalSourceData_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("SendOriginalSourceData") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 0 when the key is absent, the same number an explicit 0 would give.
    ''' </summary>
    Public Shared Property StartUpDelaySeconds As Integer
        Get
            Return GetIntegerValue("StartUpDelaySeconds", 0)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("StartUpDelaySeconds", value)
        End Set
    End Property
    Public Shared ReadOnly Property StartUpDelaySeconds_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("StartUpDelaySeconds") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' An Integer code with default 1. This class does not limit it to any set of values, so any
    ''' Integer written through the setter is returned as is.
    ''' </summary>
    Public Shared Property DataPurgeMethod As Integer
        Get
            Return GetIntegerValue("DataPurgeMethod", 1)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("DataPurgeMethod", value)
        End Set
    End Property
    Public Shared ReadOnly Property DataPurgeMethod_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("DataPurgeMethod") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to True, so unless the key stores False this flag is on even if none of the Limit
    ''' values are configured.
    ''' </summary>
    Public Shared Property LimitDatabaseSize As Boolean
        Get
            Return GetBooleanValue("LimitDatabaseSize", True)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("LimitDatabaseSize", value)
        End Set
    End Property
    Public Shared ReadOnly Property LimitDatabaseSize_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("LimitDatabaseSize") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 10000. LimitTotalRecords defaults to 500000, fifty times as much, but the two
    ''' keys are independent and no ordering between them is enforced here.
    ''' </summary>
    Public Shared Property LimitUnsyncedRecords As Integer
        Get
            Return GetIntegerValue("LimitUnsyncedRecords", 10000)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("LimitUnsyncedRecords", value)
        End Set
    End Property
    Public Shared ReadOnly Property LimitUnsyncedRecords_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("LimitUnsyncedRecords") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 500000, which fits well within the Integer range the getter and setter use.
    ''' </summary>
    Public Shared Property LimitTotalRecords As Integer
        Get
            Return GetIntegerValue("LimitTotalRecords", 500000)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("LimitTotalRecords", value)
        End Set
    End Property
    Public Shared ReadOnly Property LimitTotalRecords_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("LimitTotalRecords") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 5 when absent. It is stored independently of the other Limit settings.
    ''' </summary>
    Public Shared Property LimitExceededPause As Integer
        Get
            Return GetIntegerValue("LimitExceededPause", 5)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("LimitExceededPause", value)
        End Set
    End Property
    Public Shared ReadOnly Property LimitExceededPause_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("LimitExceededPause") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 10. Because the setter writes back to the same key, a value stored at run time
    ''' is what the getter returns afterwards, as far as the inherited helpers keep it.
    ''' </summary>
    Public Shared Property LastTimerElapsedMinutes As Integer
        Get
            Return GetIntegerValue("LastTimerElapsedMinutes", 10)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("LastTimerElapsedMinutes", value)
        End Set
    End Property
    Public Shared ReadOnly Property LastTimerElapsedMinutes_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("LastTimerElapsedMinutes") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to True, so the setting is on unless the key explicitly stores False.
    ''' </summary>
    Public Shared Property FormLoadEnabled As Boolean
        Get
            Return GetBooleanValue("FormLoadEnabled", True)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("FormLoadEnabled", value)
        End Set
    End Property
    Public Shared ReadOnly Property FormLoadEnabled_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("FormLoadEnabled") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to False. LiveSyncInterval has its own default of 1, which the getter returns
    ''' whether or not this flag is on.
    ''' </summary>
    Public Shared Property LiveSyncEnabled As Boolean
        Get
            Return GetBooleanValue("LiveSyncEnabled", False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue("LiveSyncEnabled", value)
        End Set
    End Property
    Public Shared ReadOnly Property LiveSyncEnabled_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("LiveSyncEnabled") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 1 and is not checked against LiveSyncEnabled or SyncLocalUserInterval here.
    ''' </summary>
    Public Shared Property LiveSyncInterval As Integer
        Get
            Return GetIntegerValue("LiveSyncInterval", 1)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("LiveSyncInterval", value)
        End Set
    End Property
    Public Shared ReadOnly Property LiveSyncInterval_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("LiveSyncInterval") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 2 when the key is absent.
    ''' </summary>
    Public Shared Property SyncLocalUserInterval As Integer
        Get
            Return GetIntegerValue("SyncLocalUserInterval", 2)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("SyncLocalUserInterval", value)
        End Set
    End Property
    Public Shared ReadOnly Property SyncLocalUserInterval_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("SyncLocalUserInterval") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Kept as raw text with no default argument. This class does not convert it to any protocol
    ''' enumeration; callers interpret the string.
    ''' </summary>
    Public Shared Property SecurityProtocol As String
        Get
            Return GetStringValue("SecurityProtocol")
        End Get
        Set(ByVal value As String)
            SetStringValue("SecurityProtocol", value)
        End Set
    End Property
    Public Shared ReadOnly Property SecurityProtocol_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("SecurityProtocol") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Read without a default, so a missing key gives whatever the one-argument overload returns.
    ''' Test SignalRUrl_KeyExists before using the address.
    ''' </summary>
    Public Shared Property SignalRUrl As String
        Get
            Return GetStringValue("SignalRUrl")
        End Get
        Set(ByVal value As String)
            SetStringValue("SignalRUrl", value)
        End Set
    End Property
    Public Shared ReadOnly Property SignalRUrl_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("SignalRUrl") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Returned as text. Any mapping of the string to a trace level is done by the caller, not
    ''' here.
    ''' </summary>
    Public Shared Property SignalRTraceLevel As String
        Get
            Return GetStringValue("SignalRTraceLevel")
        End Get
        Set(ByVal value As String)
            SetStringValue("SignalRTraceLevel", value)
        End Set
    End Property
    Public Shared ReadOnly Property SignalRTraceLevel_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("SignalRTraceLevel") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Integer setting that defaults to 5 when absent.
    ''' </summary>
    Public Shared Property SignalRStopTimeoutSeconds As Integer
        Get
            Return GetIntegerValue("SignalRStopTimeoutSeconds", 5)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue("SignalRStopTimeoutSeconds", value)
        End Set
    End Property
    Public Shared ReadOnly Property SignalRStopTimeoutSeconds_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("SignalRStopTimeoutSeconds") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Another connection string read with no default argument, under a key separate from all the
    ''' other connection settings.
    ''' </summary>
    Public Shared Property MRDConnectionString As String
        Get
            Return GetStringValue("MRDConnectionString")
        End Get
        Set(ByVal value As String)
            SetStringValue("MRDConnectionString", value)
        End Set
    End Property
    Public Shared ReadOnly Property MRDConnectionString_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("MRDConnectionString") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to 1. The setter's parameter omits ByVal, which in Visual Basic still means it is
    ''' passed by value, the same as the setters that spell it out.
    ''' </summary>
    Public Shared Property MRDDeviceID As Integer
        Get
            Return GetIntegerValue("MRDDeviceID", 1)
        End Get
        Set(value As Integer)
            SetIntegerValue("MRDDeviceID", value)
        End Set
    End Property

    ''' <summary>
    ''' Tells a stored 1 apart from the default 1 that the getter returns for a missing key.
    ''' </summary>
    Public Shared ReadOnly Property MRDDeviceID_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("MRDDeviceID") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The four Freshmarx9418 settings are plain strings read without a default argument. None is
    ''' parsed or checked for consistency with the others in this class.
    ''' </summary>
    Public Shared Property Freshmarx9418ConnectionString As String
        Get
            Return GetStringValue("Freshmarx9418ConnectionString")
        End Get
        Set(ByVal value As String)
            SetStringValue("Freshmarx9418ConnectionString", value)
        End Set
    End Property
    Public Shared ReadOnly Property Freshmarx9418ConnectionString_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("Freshmarx9418ConnectionString") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Returned as stored text. An absent key yields whatever the one-argument GetStringValue
    ''' overload returns.
    ''' </summary>
    Public Shared Property Freshmarx9418FormatNameAlias As String
        Get
            Return GetStringValue("Freshmarx9418FormatNameAlias")
        End Get
        Set(ByVal value As String)
            SetStringValue("Freshmarx9418FormatNameAlias", value)
        End Set
    End Property
    Public Shared ReadOnly Property Freshmarx9418FormatNameAlias_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("Freshmarx9418FormatNameAlias") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Stored verbatim. Any control characters or layout in the header text pass through this class
    ''' untouched.
    ''' </summary>
    Public Shared Property Freshmarx9418PrinterHeader As String
        Get
            Return GetStringValue("Freshmarx9418PrinterHeader")
        End Get
        Set(ByVal value As String)
            SetStringValue("Freshmarx9418PrinterHeader", value)
        End Set
    End Property
    Public Shared ReadOnly Property Freshmarx9418PrinterHeader_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("Freshmarx9418PrinterHeader") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Text setting with no default here. Converting it to a number, if a caller needs that,
    ''' happens outside this class.
    ''' </summary>
    Public Shared Property Freshmarx9418VariableDataX As String
        Get
            Return GetStringValue("Freshmarx9418VariableDataX")
        End Get
        Set(ByVal value As String)
            SetStringValue("Freshmarx9418VariableDataX", value)
        End Set
    End Property
    Public Shared ReadOnly Property Freshmarx9418VariableDataX_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("Freshmarx9418VariableDataX") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' The DCG settings are strings read without a default argument, and their setters omit ByVal,
    ''' which behaves the same as ByVal.
    ''' </summary>
    Public Shared Property DCGUrl As String
        Get
            Return GetStringValue("DCGUrl")
        End Get
        Set(value As String)
            SetStringValue("DCGUrl", value)
        End Set
    End Property
    Public Shared ReadOnly Property DCGUrl_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("DCGUrl") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Stored and returned as plain text, independent of DCGPassword and DCGToken.
    ''' </summary>
    Public Shared Property DCGUsername As String
        Get
            Return GetStringValue("DCGUsername")
        End Get
        Set(value As String)
            SetStringValue("DCGUsername", value)
        End Set
    End Property
    Public Shared ReadOnly Property DCGUsername_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("DCGUsername") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Returned exactly as stored, with no masking or transformation in this class.
    ''' </summary>
    Public Shared Property DCGPassword As String
        Get
            Return GetStringValue("DCGPassword")
        End Get
        Set(value As String)
            SetStringValue("DCGPassword", value)
        End Set
    End Property
    Public Shared ReadOnly Property DCGPassword_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("DCGPassword") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Read and written verbatim. Replacing the token through the setter writes only this key and
    ''' leaves DCGUsername and DCGPassword alone.
    ''' </summary>
    Public Shared Property DCGToken As String
        Get
            Return GetStringValue("DCGToken")
        End Get
        Set(value As String)
            SetStringValue("DCGToken", value)
        End Set
    End Property
    Public Shared ReadOnly Property DCGToken_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("DCGToken") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Free-text setting with no default argument and no validation here.
    ''' </summary>
    Public Shared Property DCGPrinterProfile As String
        Get
            Return GetStringValue("DCGPrinterProfile")
        End Get
        Set(value As String)
            SetStringValue("DCGPrinterProfile", value)
        End Set
    End Property
    Public Shared ReadOnly Property DCGPrinterProfile_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("DCGPrinterProfile") IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Stored as text. This class neither generates nor checks the identifier.
    ''' </summary>
    Public Shared Property DCGUDID As String
        Get
            Return GetStringValue("DCGUDID")
        End Get
        Set(value As String)
            SetStringValue("DCGUDID", value)
        End Set
    End Property
    Public Shared ReadOnly Property DCGUDID_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("DCGUDID") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Holds a mapping as a single string. This class does not split or validate it, so its format
    ''' is defined by the code that reads it.
    ''' </summary>
    Public Shared Property DCGParameterMapping As String
        Get
            Return GetStringValue("DCGParameterMapping")
        End Get
        Set(value As String)
            SetStringValue("DCGParameterMapping", value)
        End Set
    End Property
    Public Shared ReadOnly Property DCGParameterMapping_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("DCGParameterMapping") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' A string naming which label provider to use. It has no default here, so callers should check
    ''' PrintLabelProvider_KeyExists or handle the one-argument overload's result for a missing key.
    ''' </summary>
    Public Shared Property PrintLabelProvider As String
        Get
            Return GetStringValue("PrintLabelProvider")
        End Get
        Set(ByVal value As String)
            SetStringValue("PrintLabelProvider", value)
        End Set
    End Property
    Public Shared ReadOnly Property PrintLabelProvider_KeyExists As Boolean
        Get
            Return CBool(Provider.AppSettings("PrintLabelProvider") IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Has no _KeyExists companion, and its default is a non-empty sample, so a missing key returns
    ''' the sample pairs. A caller cannot tell from this property alone whether real mappings were
    ''' configured.
    ''' </summary>
    Public Shared Property PrintLabelCustomItemDescriptionByCodeMapping As String
        Get
            ' The default holds two entries separated by ';', each in code=description form:
            ' ItemCode1 maps to "Custom Description" and ItemCode2 to "Custom Description2".
            ' Nothing here splits the string, so parsing is done by its reader.
            Return GetStringValue("PrintLabelCustomItemDescriptionByCodeMapping", "ItemCode1=Custom Description;ItemCode2=Custom Description2")
        End Get
        Set(ByVal value As String)
            SetStringValue("PrintLabelCustomItemDescriptionByCodeMapping", value)
        End Set
    End Property


End Class
