' Exposes the LiveLink settings for several point-of-sale integrations as shared, typed properties
' backed by the application settings store that MxAppSettingsBase provides. Most settings come as
' a pair. One member is a read/write property whose getter calls GetStringValue, GetBooleanValue
' or GetIntegerValue with the property's own NameOf name as the key, mostly with a default
' argument, and whose setter writes back under that same key. The other is a read-only _KeyExists
' property that looks the key up directly in Provider.AppSettings. Because keys come from NameOf,
' the property name and the configuration key are one string, so renaming a property changes which
' entry it reads. The members here keep no state of their own and need no call order.
Imports Brinofen.Configuration.MxAppSettingsBase

Partial Public NotInheritable Class LiveLinkConfiguration
    Inherits Brinofen.Configuration.MxAppSettingsBase

    ' Partial Property Prototypes, accessor functions, and storage declarations for LiveLinkConfiguration
    ' class

    ' Intouch
    Public Shared ReadOnly Property IntouchDiscountPaymentKey_KeyExists As Boolean
        Get
            ' Parses as (lookup Is Nothing) = False, because Is and = share precedence and
            ' evaluate left to right, so it returns True exactly when the key is present. The
            ' later IsNot Nothing form makes the same test.
            Return Provider.AppSettings(NameOf(IntouchDiscountPaymentKey)) Is Nothing = False
        End Get
    End Property

    Public Shared Property IntouchTimeStampCheckFile As String
        Get
            ' The key is whatever NameOf yields, here the text IntouchTimeStampCheckFile. The
            ' string literal is the default argument handed to the base getter.
            Return GetStringValue(NameOf(IntouchTimeStampCheckFile), "MMT")
        End Get
        Set(ByVal value As String)
            ' Writes under the identical NameOf key the getter reads, so both accessors always
            ' address one settings entry.
            SetStringValue(NameOf(IntouchTimeStampCheckFile), value)
        End Set
    End Property
    ''' <summary>
    ''' Reads Provider.AppSettings directly instead of going through GetStringValue. This lets
    ''' callers tell an absent key from one explicitly stored with a value equal to the getter's
    ''' default.
    ''' </summary>
    Public Shared ReadOnly Property IntouchTimeStampCheckFile_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(IntouchTimeStampCheckFile)) Is Nothing = False
        End Get
    End Property

    Public Shared Property IntouchComboParentItemEnabled As Boolean
        Get
            ' Passes True as the default argument. Most flags in this class pass False, so this
            ' setting differs from its neighbours when the key is absent.
            Return GetBooleanValue(NameOf(IntouchComboParentItemEnabled), True)
        End Get
        Set(ByVal value As Boolean)
            ' The Boolean is handed to SetBooleanValue as is; how it is rendered as text in the
            ' store is decided by the base class.
            SetBooleanValue(NameOf(IntouchComboParentItemEnabled), value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchComboParentItemEnabled_KeyExists As Boolean
        Get
            ' The same presence test as the other _KeyExists members; it tells an absent key from
            ' one stored as False or True.
            Return Provider.AppSettings(NameOf(IntouchComboParentItemEnabled)) Is Nothing = False
        End Get
    End Property

    Public Shared Property IntouchComboCodeAsDescriptionEnabled As Boolean
        Get
            ' Passes False as the default argument, the opposite of the combo parent flag above
            ' it, so the two combo flags start from different values.
            Return GetBooleanValue(NameOf(IntouchComboCodeAsDescriptionEnabled), False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue(NameOf(IntouchComboCodeAsDescriptionEnabled), value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchComboCodeAsDescriptionEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(IntouchComboCodeAsDescriptionEnabled)) Is Nothing = False
        End Get
    End Property

    Public Shared Property IntouchMenuPackageOutputFilePath As String
        Get
            ' The default is a UNC directory path that ends in a backslash, so a caller that
            ' appends a file name directly gets a separator between the two.
            Return GetStringValue(NameOf(IntouchMenuPackageOutputFilePath), "\\PARTECH\ICM\Package\Out\")
        End Get
        Set(ByVal value As String)
            ' No trailing separator is added or checked on write; a stored path without a final
            ' backslash is returned exactly as written.
            SetStringValue(NameOf(IntouchMenuPackageOutputFilePath), value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchMenuPackageOutputFilePath_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(IntouchMenuPackageOutputFilePath)) Is Nothing = False
        End Get
    End Property

    Public Shared Property IntouchMenuPackageEnabled As Boolean
        Get
            ' Passes False as the default argument; the output path above is read the same way
            ' whatever this flag holds.
            Return GetBooleanValue(NameOf(IntouchMenuPackageEnabled), False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue(NameOf(IntouchMenuPackageEnabled), value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchMenuPackageEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(IntouchMenuPackageEnabled)) Is Nothing = False
        End Get
    End Property

    Public Shared Property IntouchMenuPackagePollInterval As Integer
        Get
            ' Passes 10 as the default argument. The other poll intervals in this class pass 5 or
            ' 15, so this one is not interchangeable with them.
            Return GetIntegerValue(NameOf(IntouchMenuPackagePollInterval), 10)
        End Get
        Set(ByVal value As Integer)
            ' The integer is stored without any range check, so zero or negative values reach
            ' whoever reads the property.
            SetIntegerValue(NameOf(IntouchMenuPackagePollInterval), value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchMenuPackagePollInterval_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(IntouchMenuPackagePollInterval)) Is Nothing = False
        End Get
    End Property


    Public Shared Property IntouchWaitingPeriodForValidTransaction As Integer
        Get
            ' Passes 0 as the default argument, the only integer setting here whose default is
            ' zero.
            Return GetIntegerValue(NameOf(IntouchWaitingPeriodForValidTransaction), 0)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue(NameOf(IntouchWaitingPeriodForValidTransaction), value)
        End Set
    End Property
    Public Shared ReadOnly Property IntouchWaitingPeriodForValidTransaction_KeyExists As Boolean
        Get
            ' The only way to tell an unset waiting period from one explicitly configured as 0,
            ' since both read back the same through the getter.
            Return Provider.AppSettings(NameOf(IntouchWaitingPeriodForValidTransaction)) Is Nothing = False
        End Get
    End Property

    ' Octane
    Public Shared Property OctaneEnabled As Boolean
        Get
            ' Opens the Octane group, which follows the enabled / gateway enabled / poll interval
            ' pattern that the Radiant, ICG, RMS, NewPOS and iPOS groups repeat under their own
            ' key prefixes.
            Return GetBooleanValue(NameOf(OctaneEnabled), False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue(NameOf(OctaneEnabled), value)
        End Set
    End Property
    Public Shared ReadOnly Property OctaneEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(OctaneEnabled)) Is Nothing = False
        End Get
    End Property

    Public Shared Property OctaneGatewayEnabled As Boolean
        Get
            ' Read under a key separate from OctaneEnabled, so the two flags can be set
            ' independently; nothing here links one to the other.
            Return GetBooleanValue(NameOf(OctaneGatewayEnabled), False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue(NameOf(OctaneGatewayEnabled), value)
        End Set
    End Property
    Public Shared ReadOnly Property OctaneGatewayEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(OctaneGatewayEnabled)) Is Nothing = False
        End Get
    End Property

    Public Shared Property OctanePollInterval As Integer
        Get
            ' Passes 5 as the default argument, the same as the Radiant, ICG, RMS and iPOS poll
            ' intervals.
            Return GetIntegerValue(NameOf(OctanePollInterval), 5)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue(NameOf(OctanePollInterval), value)
        End Set
    End Property
    Public Shared ReadOnly Property OctanePollInterval_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(OctanePollInterval)) Is Nothing = False
        End Get
    End Property

    Public Shared Property OctaneExportFilePath As String
        Get
            ' Calls the GetStringValue overload that takes no default argument, unlike most string
            ' settings here. What it returns for an absent key is decided by that base overload,
            ' so checking OctaneExportFilePath_KeyExists first is the way to detect a missing
            ' entry.
            Return GetStringValue(NameOf(OctaneExportFilePath))
        End Get
        Set(ByVal value As String)
            SetStringValue(NameOf(OctaneExportFilePath), value)
        End Set
    End Property
    Public Shared ReadOnly Property OctaneExportFilePath_KeyExists As Boolean
        Get
            ' Especially useful for this setting and the working path below, because neither
            ' getter supplies a default of its own.
            Return Provider.AppSettings(NameOf(OctaneExportFilePath)) Is Nothing = False
        End Get
    End Property

    Public Shared Property OctaneWorkingFilePath As String
        Get
            ' Also uses the overload with no default argument, so it behaves like the export path
            ' when the key is missing.
            Return GetStringValue(NameOf(OctaneWorkingFilePath))
        End Get
        Set(ByVal value As String)
            SetStringValue(NameOf(OctaneWorkingFilePath), value)
        End Set
    End Property
    Public Shared ReadOnly Property OctaneWorkingFilePath_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(OctaneWorkingFilePath)) Is Nothing = False
        End Get
    End Property

    ' Radiant
    Public Shared Property RadiantEnabled As Boolean
        Get
            ' Radiant group: the two flags and the poll interval pass the same defaults as the
            ' Octane group, under keys prefixed with Radiant.
            Return GetBooleanValue(NameOf(RadiantEnabled), False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue(NameOf(RadiantEnabled), value)
        End Set
    End Property
    Public Shared ReadOnly Property RadiantEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(RadiantEnabled)) Is Nothing = False
        End Get
    End Property

    Public Shared Property RadiantGatewayEnabled As Boolean
        Get
            ' An independent key from RadiantEnabled; setting one never changes the other.
            Return GetBooleanValue(NameOf(RadiantGatewayEnabled), False)
        End Get
        Set(ByVal value As Boolean)
            SetBooleanValue(NameOf(RadiantGatewayEnabled), value)
        End Set
    End Property
    Public Shared ReadOnly Property RadiantGatewayEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(RadiantGatewayEnabled)) Is Nothing = False
        End Get
    End Property

    Public Shared Property RadiantPollInterval As Integer
        Get
            ' Passes 5 as the default argument; the key differs from OctanePollInterval, so the
            ' two intervals are configured separately.
            Return GetIntegerValue(NameOf(RadiantPollInterval), 5)
        End Get
        Set(ByVal value As Integer)
            SetIntegerValue(NameOf(RadiantPollInterval), value)
        End Set
    End Property
    Public Shared ReadOnly Property RadiantPollInterval_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(RadiantPollInterval)) Is Nothing = False
        End Get
    End Property

    Public Shared Property RadiantXMLFilePath As String
        Get
            ' The default directory ends in a backslash, like the other directory defaults in this
            ' class, so a file name can be appended directly.
            Return GetStringValue(NameOf(RadiantXMLFilePath), "C:\Program Files\ObleTia\XML\")
        End Get
        Set(ByVal value As String)
            SetStringValue(NameOf(RadiantXMLFilePath), value)
        End Set
    End Property
    Public Shared ReadOnly Property RadiantXMLFilePath_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(RadiantXMLFilePath)) Is Nothing = False
        End Get
    End Property

    Public Shared Property RadiantPunchXMLFilePath As String
        Get
            ' A second, separate directory default that also ends in a backslash; it is read under
            ' its own key and does not derive from RadiantXMLFilePath.
            Return GetStringValue(NameOf(RadiantPunchXMLFilePath), "C:\Program Files\Radiant\Lighthouse\Data\Exports\QUAREBEXPunch\")
        End Get
        Set(ByVal value As String)
            SetStringValue(NameOf(RadiantPunchXMLFilePath), value)
        End Set
    End Property
    Public Shared ReadOnly Property RadiantPunchXMLFilePath_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(RadiantPunchXMLFilePath)) Is Nothing = False
        End Get
    End Property

    Public Shared Property RadiantServiceTypeMappings As String
        Get
            ' The default is a list of Name=Label pairs separated by semicolons. For example, the
            ' first pair maps TakeOut to CARRY OUT, and the last maps AltTaxJurisdiction to Alt
            ' Tax Jurisdiction. A configured value replaces the whole list, not single pairs, so
            ' an override must repeat every pair it still needs.
            Return GetStringValue(NameOf(RadiantServiceTypeMappings), "TakeOut=CARRY OUT;PickUp=PICK UP;Delivery=DELIVERY;EatIn=EAT IN;DriveThru=DRIVE THRU;Catering=CATERING;FullService=FULL SERVE;AltTaxJurisdiction=Alt Tax Jurisdiction")
        End Get
        Set(ByVal value As String)
            ' Stores the string exactly as given; the pair format is not checked on write, so a
            ' malformed list is only noticed by whatever code splits it.
            SetStringValue(NameOf(RadiantServiceTypeMappings), value)
        End Set
    End Property
    Public Shared ReadOnly Property RadiantServiceTypeMappings_KeyExists As Boolean
        Get
            ' Uses IsNot Nothing, which returns the same result as the "Is Nothing = False" form
            ' used above; all _KeyExists members from here on take this form.
            Return Provider.AppSettings(NameOf(RadiantServiceTypeMappings)) IsNot Nothing
        End Get
    End Property

    ' ICG
    Public Shared Property ICGEnabled As Boolean
        Get
            ' Passes False as the default argument, like the other enabled flags in the
            ' integration groups.
            Return GetBooleanValue(NameOf(ICGEnabled), False)
        End Get
        Set
            ' From here on the setters omit the parameter list, so Visual Basic supplies the
            ' implicit Value parameter typed as the property's type. The behaviour matches the
            ' explicit ByVal value form above.
            SetBooleanValue(NameOf(ICGEnabled), Value)
        End Set
    End Property
    Public Shared ReadOnly Property ICGEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(ICGEnabled)) IsNot Nothing
        End Get
    End Property

    Public Shared Property ICGGatewayEnabled As Boolean
        Get
            Return GetBooleanValue(NameOf(ICGGatewayEnabled), False)
        End Get
        Set
            SetBooleanValue(NameOf(ICGGatewayEnabled), Value)
        End Set
    End Property
    Public Shared ReadOnly Property ICGGatewayEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(ICGGatewayEnabled)) IsNot Nothing
        End Get
    End Property

    Public Shared Property ICGPollInterval As Integer
        Get
            ' Passes 5 as the default argument under the ICG key, separate from the other groups'
            ' intervals.
            Return GetIntegerValue(NameOf(ICGPollInterval), 5)
        End Get
        Set
            SetIntegerValue(NameOf(ICGPollInterval), Value)
        End Set
    End Property
    Public Shared ReadOnly Property ICGPollInterval_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(ICGPollInterval)) IsNot Nothing
        End Get
    End Property

    Public Shared Property ICGMaximumTransactionsPerRead As Integer
        Get
            ' Passes 1000 as the default argument. This is read under a key of its own, separate
            ' from ICGMaximumTransactionsPerDelete.
            Return GetIntegerValue(NameOf(ICGMaximumTransactionsPerRead), 1000)
        End Get
        Set
            SetIntegerValue(NameOf(ICGMaximumTransactionsPerRead), Value)
        End Set
    End Property
    Public Shared ReadOnly Property ICGMaximumTransactionsPerRead_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(ICGMaximumTransactionsPerRead)) IsNot Nothing
        End Get
    End Property

    Public Shared Property ICGMaximumTransactionsPerDelete As Integer
        Get
            ' Also passes 1000 as the default argument, but changing the read limit never changes
            ' this one, because each has its own key.
            Return GetIntegerValue(NameOf(ICGMaximumTransactionsPerDelete), 1000)
        End Get
        Set
            ' No check ties this value to the read limit; each integer is stored as given.
            SetIntegerValue(NameOf(ICGMaximumTransactionsPerDelete), Value)
        End Set
    End Property
    Public Shared ReadOnly Property ICGMaximumTransactionsPerDelete_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(ICGMaximumTransactionsPerDelete)) IsNot Nothing
        End Get
    End Property

    ' Service Report
    Public Shared Property ServiceReportEnabled As Boolean
        Get
            ' Passes False as the default argument, so the service report settings below stay
            ' configured even while this flag reads False.
            Return GetBooleanValue(NameOf(ServiceReportEnabled), False)
        End Get
        Set
            SetBooleanValue(NameOf(ServiceReportEnabled), Value)
        End Set
    End Property
    Public Shared ReadOnly Property ServiceReportEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(ServiceReportEnabled)) IsNot Nothing
        End Get
    End Property

    Public Shared Property ServiceReportInterval As Integer
        Get
            ' Passes 15 as the default argument, the same as NewPOSPollInterval and larger than
            ' the common 5.
            Return GetIntegerValue(NameOf(ServiceReportInterval), 15)
        End Get
        Set
            SetIntegerValue(NameOf(ServiceReportInterval), Value)
        End Set
    End Property
    Public Shared ReadOnly Property ServiceReportInterval_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(ServiceReportInterval)) IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Read under its own key and not combined with ServiceReportPath here; any joining of the two
    ''' happens in the caller.
    ''' </summary>
    Public Shared Property ServiceReportScript As String
        Get
            ' Holds a file name with no directory. ServiceReportPath ends in a backslash, so the
            ' two defaults joined directly give C:\Program Files\ObleTia\LiveLink\Dashboard.vbs.
            Return GetStringValue(NameOf(ServiceReportScript), "Dashboard.vbs")
        End Get
        Set
            SetStringValue(NameOf(ServiceReportScript), Value)
        End Set
    End Property
    Public Shared ReadOnly Property ServiceReportScript_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(ServiceReportScript)) IsNot Nothing
        End Get
    End Property

    Public Shared Property ServiceReportPath As String
        Get
            ' Like the other directory defaults, the default path ends in a backslash.
            Return GetStringValue(NameOf(ServiceReportPath), "C:\Program Files\ObleTia\LiveLink\")
        End Get
        Set
            SetStringValue(NameOf(ServiceReportPath), Value)
        End Set
    End Property
    Public Shared ReadOnly Property ServiceReportPath_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(ServiceReportPath)) IsNot Nothing
        End Get
    End Property

    ' RMS
    Public Shared Property RMSEnabled As Boolean
        Get
            ' RMS group: the enabled and gateway flags pass False as the default argument, like
            ' the groups above.
            Return GetBooleanValue(NameOf(RMSEnabled), False)
        End Get
        Set
            SetBooleanValue(NameOf(RMSEnabled), Value)
        End Set
    End Property
    Public Shared ReadOnly Property RMSEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(RMSEnabled)) IsNot Nothing
        End Get
    End Property

    Public Shared Property RMSGatewayEnabled As Boolean
        Get
            ' Read under its own key, independent of RMSEnabled.
            Return GetBooleanValue(NameOf(RMSGatewayEnabled), False)
        End Get
        Set
            SetBooleanValue(NameOf(RMSGatewayEnabled), Value)
        End Set
    End Property
    Public Shared ReadOnly Property RMSGatewayEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(RMSGatewayEnabled)) IsNot Nothing
        End Get
    End Property

    Public Shared Property RMSPollInterval As Integer
        Get
            ' Passes 5 as the default argument.
            Return GetIntegerValue(NameOf(RMSPollInterval), 5)
        End Get
        Set
            SetIntegerValue(NameOf(RMSPollInterval), Value)
        End Set
    End Property
    Public Shared ReadOnly Property RMSPollInterval_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(RMSPollInterval)) IsNot Nothing
        End Get
    End Property

    Public Shared Property RMSGetTimeCards As Boolean
        Get
            ' Passes True as the default argument, one of the few flags in this class that does.
            Return GetBooleanValue(NameOf(RMSGetTimeCards), True)
        End Get
        Set
            SetBooleanValue(NameOf(RMSGetTimeCards), Value)
        End Set
    End Property
    Public Shared ReadOnly Property RMSGetTimeCards_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(RMSGetTimeCards)) IsNot Nothing
        End Get
    End Property

    Public Shared Property RMSConnectionString As String
        Get
            ' The default is an ordinary SQL Server connection string: the local default instance,
            ' Windows integrated authentication through SSPI, and a database named RMS. A stored
            ' value replaces the whole string.
            Return GetStringValue(NameOf(RMSConnectionString), "server=(local);Integrated Security=SSPI;Database=RMS")
        End Get
        Set
            ' Writes the full connection string under one key, so any credentials placed in it are
            ' stored as plain text in the same settings store as every other value here.
            SetStringValue(NameOf(RMSConnectionString), Value)
        End Set
    End Property
    Public Shared ReadOnly Property RMSConnectionString_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(RMSConnectionString)) IsNot Nothing
        End Get
    End Property

    Public Shared Property RMSMaximumTransactionsPerRead As Integer
        Get
            ' Passes 1000 as the default argument, matching the ICG read limit, but it is read
            ' under a separate RMS key.
            Return GetIntegerValue(NameOf(RMSMaximumTransactionsPerRead), 1000)
        End Get
        Set
            SetIntegerValue(NameOf(RMSMaximumTransactionsPerRead), Value)
        End Set
    End Property
    Public Shared ReadOnly Property RMSMaximumTransactionsPerRead_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(RMSMaximumTransactionsPerRead)) IsNot Nothing
        End Get
    End Property

    Public Shared Property RMSInventoryCountEnabled As Boolean
        Get
            ' Passes False as the default argument.
            Return GetBooleanValue(NameOf(RMSInventoryCountEnabled), False)
        End Get
        Set
            SetBooleanValue(NameOf(RMSInventoryCountEnabled), Value)
        End Set
    End Property
    Public Shared ReadOnly Property RMSInventoryCountEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(RMSInventoryCountEnabled)) IsNot Nothing
        End Get
    End Property

    Public Shared Property RMSCustomerAccountNumberEnabled As Boolean
        Get
            ' Passes True as the default argument, like RMSGetTimeCards.
            Return GetBooleanValue(NameOf(RMSCustomerAccountNumberEnabled), True)
        End Get
        Set
            SetBooleanValue(NameOf(RMSCustomerAccountNumberEnabled), Value)
        End Set
    End Property
    Public Shared ReadOnly Property RMSCustomerAccountNumberEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(RMSCustomerAccountNumberEnabled)) IsNot Nothing
        End Get
    End Property

    'RMS-T4385
    Public Shared Property RMSNonSalesDepartment As String
        Get
            Return GetStringValue(NameOf(RMSNonSalesDepartment), "")
        End Get
        Set(ByVal value As String)
            ' Uses the explicit ByVal value setter form even though the neighbouring RMS setters
            ' use the implicit Value; both forms behave the same.
            SetStringValue(NameOf(RMSNonSalesDepartment), value)
        End Set
    End Property
    Public Shared ReadOnly Property RMSNonSalesDepartment_KeyExists As Boolean
        Get
            ' Callers can use this to tell an absent department setting from one explicitly
            ' stored, which the getter alone cannot show.
            Return Provider.AppSettings(NameOf(RMSNonSalesDepartment)) IsNot Nothing
        End Get
    End Property


    ' NewPOS
    Public Shared Property NewPOSEnabled As Boolean
        Get
            ' NewPOS group: the enabled and gateway flags pass False as the default argument.
            Return GetBooleanValue(NameOf(NewPOSEnabled), False)
        End Get
        Set
            SetBooleanValue(NameOf(NewPOSEnabled), Value)
        End Set
    End Property
    Public Shared ReadOnly Property NewPOSEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(NewPOSEnabled)) IsNot Nothing
        End Get
    End Property

    Public Shared Property NewPOSGatewayEnabled As Boolean
        Get
            ' Read under its own key, independent of NewPOSEnabled.
            Return GetBooleanValue(NameOf(NewPOSGatewayEnabled), False)
        End Get
        Set
            SetBooleanValue(NameOf(NewPOSGatewayEnabled), Value)
        End Set
    End Property
    Public Shared ReadOnly Property NewPOSGatewayEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(NewPOSGatewayEnabled)) IsNot Nothing
        End Get
    End Property

    Public Shared Property NewPOSPollInterval As Integer
        Get
            ' Passes 15 as the default argument, unlike the 5 used by most other integration
            ' groups.
            Return GetIntegerValue(NameOf(NewPOSPollInterval), 15)
        End Get
        Set
            SetIntegerValue(NameOf(NewPOSPollInterval), Value)
        End Set
    End Property
    Public Shared ReadOnly Property NewPOSPollInterval_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(NewPOSPollInterval)) IsNot Nothing
        End Get
    End Property

    Public Shared Property NewPOSExportFilePath As String
        Get
            ' The default directory ends in a backslash, so file names can be appended directly.
            Return GetStringValue(NameOf(NewPOSExportFilePath), "C:\Program Files\ObleTia\NewPOS\")
        End Get
        Set
            SetStringValue(NameOf(NewPOSExportFilePath), Value)
        End Set
    End Property
    Public Shared ReadOnly Property NewPOSExportFilePath_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(NewPOSExportFilePath)) IsNot Nothing
        End Get
    End Property

    Public Shared Property NewPOSRegisterListFile As String
        Get
            ' Unlike the directory defaults, this default names a single file, including its file
            ' name and extension, not a folder.
            Return GetStringValue(NameOf(NewPOSRegisterListFile), "C:\NewPOS\PosData\ativos.txt")
        End Get
        Set
            SetStringValue(NameOf(NewPOSRegisterListFile), Value)
        End Set
    End Property
    Public Shared ReadOnly Property NewPOSRegisterListFile_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(NewPOSRegisterListFile)) IsNot Nothing
        End Get
    End Property

    Public Shared Property NewPOSPipeName As String
        Get
            ' The default is a fixed name string returned unchanged; a configured value replaces
            ' it.
            Return GetStringValue(NameOf(NewPOSPipeName), "MXNEWPOS")
        End Get
        Set
            SetStringValue(NameOf(NewPOSPipeName), Value)
        End Set
    End Property
    Public Shared ReadOnly Property NewPOSPipeName_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(NewPOSPipeName)) IsNot Nothing
        End Get
    End Property

    Public Shared Property NewPOSTableVersion As Integer
        Get
            ' Passes 1 as the default argument.
            Return GetIntegerValue(NameOf(NewPOSTableVersion), 1)
        End Get
        Set
            SetIntegerValue(NameOf(NewPOSTableVersion), Value)
        End Set
    End Property
    Public Shared ReadOnly Property NewPOSTableVersion_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(NewPOSTableVersion)) IsNot Nothing
        End Get
    End Property

    Public Shared Property NewPOSDaysToRecover As Integer
        Get
            ' Passes 5 as the default argument, separate from the iPOS day counts below.
            Return GetIntegerValue(NameOf(NewPOSDaysToRecover), 5)
        End Get
        Set
            SetIntegerValue(NameOf(NewPOSDaysToRecover), Value)
        End Set
    End Property
    Public Shared ReadOnly Property NewPOSDaysToRecover_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(NewPOSDaysToRecover)) IsNot Nothing
        End Get
    End Property

    Public Shared Property NewPOSOtherPaymentMapping As String
        Get
            Return GetStringValue(NameOf(NewPOSOtherPaymentMapping), "")
        End Get
        Set
            ' Stores the string exactly as given; any structure inside it is left to whatever code
            ' reads it.
            SetStringValue(NameOf(NewPOSOtherPaymentMapping), Value)
        End Set
    End Property
    Public Shared ReadOnly Property NewPOSOtherPaymentMapping_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(NewPOSOtherPaymentMapping)) IsNot Nothing
        End Get
    End Property

    Public Shared Property NewPOSCustomEventMappings As String
        Get
            Return GetStringValue(NameOf(NewPOSCustomEventMappings), "")
        End Get
        Set
            ' Stored verbatim like the other mapping strings; nothing here checks its format.
            SetStringValue(NameOf(NewPOSCustomEventMappings), Value)
        End Set
    End Property
    Public Shared ReadOnly Property NewPOSCustomEventMappings_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(NewPOSCustomEventMappings)) IsNot Nothing
        End Get
    End Property

    Public Shared Property NewPOSCheckDuplicateOldTransactionId As Boolean
        Get
            ' Passes True as the default argument, so this NewPOS flag differs from the group's
            ' False defaults.
            Return GetBooleanValue(NameOf(NewPOSCheckDuplicateOldTransactionId), True)
        End Get
        Set
            SetBooleanValue(NameOf(NewPOSCheckDuplicateOldTransactionId), Value)
        End Set
    End Property
    Public Shared ReadOnly Property NewPOSCheckDuplicateOldTransactionId_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(NewPOSCheckDuplicateOldTransactionId)) IsNot Nothing
        End Get
    End Property


    ' iPOS
    Public Shared Property iPOSEnabled As Boolean
        Get
            ' iPOS group: the enabled and gateway flags pass False as the default argument.
            Return GetBooleanValue(NameOf(iPOSEnabled), False)
        End Get
        Set
            SetBooleanValue(NameOf(iPOSEnabled), Value)
        End Set
    End Property
    Public Shared ReadOnly Property iPOSEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(iPOSEnabled)) IsNot Nothing
        End Get
    End Property

    Public Shared Property iPOSGatewayEnabled As Boolean
        Get
            ' Read under its own key, independent of iPOSEnabled.
            Return GetBooleanValue(NameOf(iPOSGatewayEnabled), False)
        End Get
        Set
            SetBooleanValue(NameOf(iPOSGatewayEnabled), Value)
        End Set
    End Property
    Public Shared ReadOnly Property iPOSGatewayEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(iPOSGatewayEnabled)) IsNot Nothing
        End Get
    End Property

    Public Shared Property iPOSPollInterval As Integer
        Get
            ' Passes 5 as the default argument.
            Return GetIntegerValue(NameOf(iPOSPollInterval), 5)
        End Get
        Set
            SetIntegerValue(NameOf(iPOSPollInterval), Value)
        End Set
    End Property
    Public Shared ReadOnly Property iPOSPollInterval_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(iPOSPollInterval)) IsNot Nothing
        End Get
    End Property

    Public Shared Property iPOSDaysToRecover As Integer
        Get
            ' Passes 2 as the default argument. The key is separate from
            ' iPOSDaysToRecoverOnStartup, whose default is 7, so the two day counts are set
            ' independently.
            Return GetIntegerValue(NameOf(iPOSDaysToRecover), 2)
        End Get
        Set
            SetIntegerValue(NameOf(iPOSDaysToRecover), Value)
        End Set
    End Property
    Public Shared ReadOnly Property iPOSDaysToRecover_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(iPOSDaysToRecover)) IsNot Nothing
        End Get
    End Property

    Public Shared Property iPOSDaysToRecoverOnStartup As Integer
        Get
            ' Passes 7 as the default argument. No check keeps it at or above iPOSDaysToRecover;
            ' each integer is stored as given.
            Return GetIntegerValue(NameOf(iPOSDaysToRecoverOnStartup), 7)
        End Get
        Set
            SetIntegerValue(NameOf(iPOSDaysToRecoverOnStartup), Value)
        End Set
    End Property
    Public Shared ReadOnly Property iPOSDaysToRecoverOnStartup_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(iPOSDaysToRecoverOnStartup)) IsNot Nothing
        End Get
    End Property

    Public Shared Property iPOSAutoRecoverHour As Integer
        Get
            ' Passes 3 as the default argument; the setter below stores any integer without
            ' limiting it to a range.
            Return GetIntegerValue(NameOf(iPOSAutoRecoverHour), 3)
        End Get
        Set
            SetIntegerValue(NameOf(iPOSAutoRecoverHour), Value)
        End Set
    End Property
    Public Shared ReadOnly Property iPOSAutoRecoverHour_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(iPOSAutoRecoverHour)) IsNot Nothing
        End Get
    End Property

    Public Shared Property iPOSAllowManualUpdates As Boolean
        Get
            ' Passes False as the default argument.
            Return GetBooleanValue(NameOf(iPOSAllowManualUpdates), False)
        End Get
        Set
            SetBooleanValue(NameOf(iPOSAllowManualUpdates), Value)
        End Set
    End Property
    Public Shared ReadOnly Property iPOSAllowManualUpdates_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(iPOSAllowManualUpdates)) IsNot Nothing
        End Get
    End Property

    Public Shared Property iPOSWebConfigPath As String
        Get
            ' The default names a single file, not a directory, so it is not meant to have a file
            ' name appended.
            Return GetStringValue(NameOf(iPOSWebConfigPath), "C:\iPOS\Code\Security\web.config")
        End Get
        Set
            SetStringValue(NameOf(iPOSWebConfigPath), Value)
        End Set
    End Property
    Public Shared ReadOnly Property iPOSWebConfigPath_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(iPOSWebConfigPath)) IsNot Nothing
        End Get
    End Property

    Public Shared Property iPOSUseAccessPassword As Boolean
        Get
            ' Passes False as the default argument.
            Return GetBooleanValue(NameOf(iPOSUseAccessPassword), False)
        End Get
        Set
            SetBooleanValue(NameOf(iPOSUseAccessPassword), Value)
        End Set
    End Property
    Public Shared ReadOnly Property iPOSUseAccessPassword_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(iPOSUseAccessPassword)) IsNot Nothing
        End Get
    End Property

    Public Shared Property iPOSPromoGroupKeyEnabled As Boolean
        Get
            ' Passes False as the default argument, like the other iPOS feature flags that follow.
            Return GetBooleanValue(NameOf(iPOSPromoGroupKeyEnabled), False)
        End Get
        Set
            SetBooleanValue(NameOf(iPOSPromoGroupKeyEnabled), Value)
        End Set
    End Property
    Public Shared ReadOnly Property iPOSPromoGroupKeyEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(iPOSPromoGroupKeyEnabled)) IsNot Nothing
        End Get
    End Property

    Public Shared Property iPOSProductsMxCodeEnabled As Boolean
        Get
            ' Passes False as the default argument under its own key.
            Return GetBooleanValue(NameOf(iPOSProductsMxCodeEnabled), False)
        End Get
        Set
            SetBooleanValue(NameOf(iPOSProductsMxCodeEnabled), Value)
        End Set
    End Property
    Public Shared ReadOnly Property iPOSProductsMxCodeEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(iPOSProductsMxCodeEnabled)) IsNot Nothing
        End Get
    End Property

    Public Shared Property iPOSDispatchToppingEnabled As Boolean
        Get
            ' Passes False as the default argument.
            Return GetBooleanValue(NameOf(iPOSDispatchToppingEnabled), False)
        End Get
        Set
            SetBooleanValue(NameOf(iPOSDispatchToppingEnabled), Value)
        End Set
    End Property
    Public Shared ReadOnly Property iPOSDispatchToppingEnabled_KeyExists As Boolean
        Get
            Return Provider.AppSettings(NameOf(iPOSDispatchToppingEnabled)) IsNot Nothing
        End Get
    End Property

    Public Shared Property iPOSRebuildURL As String
        Get
            ' The default is a fixed string returned unchanged; a configured value replaces it
            ' whole, and nothing here parses or checks its form.
            Return GetStringValue(NameOf(iPOSRebuildURL), "http:\\localhost\custom\pos\build_pos.asp")
        End Get
        Set
            SetStringValue(NameOf(iPOSRebuildURL), Value)
        End Set
    End Property
    Public Shared ReadOnly Property iPOSRebuildURL_KeyExists As Boolean
        Get
            ' The last presence check; like every _KeyExists member, it tells an absent key from
            ' one explicitly stored with a value equal to the default.
            Return Provider.AppSettings(NameOf(iPOSRebuildURL)) IsNot Nothing
        End Get
    End Property

End Class
