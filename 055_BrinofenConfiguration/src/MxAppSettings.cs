using System;
using System.Configuration;

namespace Brinofen.Configuration
{
    /// <summary>
    /// Typed static facade over the application settings. Each setting has a getter, a setter and a
    /// _KeyExists probe, and all three use the same literal key, so renaming a key means changing
    /// all three strings together.
    /// </summary>
    public sealed class MxAppSettings : MxAppSettingsBase
    {
        /// <summary>
        /// Represents the configuration key 'ReportDBName' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ReportDBName'</value>
        public static string ReportDBName
        {   get { return GetStringValue("ReportDBName"  ); }
            set { SetStringValue("ReportDBName", value ); } }

        /// <summary>
        /// Looks at the raw entry rather than the getter, so callers can tell an absent key from
        /// one that is present but holds the same value the getter would fall back to.
        /// </summary>
        public static bool ReportDBName_KeyExists
        {   get { return Provider.AppSettings["ReportDBName"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ReportDBServerName' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ReportDBServerName'</value>
        public static string ReportDBServerName
        {   get { return GetStringValue("ReportDBServerName"  ); }
            set { SetStringValue("ReportDBServerName", value ); } }

        public static bool ReportDBServerName_KeyExists
        {   get { return Provider.AppSettings["ReportDBServerName"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ReportCachedDirectory' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ReportCachedDirectory'</value>
        public static string ReportCachedDirectory
        {   get { return GetStringValue("ReportCachedDirectory"  ); }
            set { SetStringValue("ReportCachedDirectory", value ); } }

        public static bool ReportCachedDirectory_KeyExists
        {   get { return Provider.AppSettings["ReportCachedDirectory"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ReportTransactionAnalyser' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ReportTransactionAnalyser'</value>
        public static string ReportTransactionAnalyser
        {   get { return GetStringValue("ReportTransactionAnalyser"  ); }
            set { SetStringValue("ReportTransactionAnalyser", value ); } }

        public static bool ReportTransactionAnalyser_KeyExists
        {   get { return Provider.AppSettings["ReportTransactionAnalyser"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ReportFilePath' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ReportFilePath'</value>
        public static string ReportFilePath
        {   get { return GetStringValue("ReportFilePath"  ); }
            set { SetStringValue("ReportFilePath", value ); } }

        public static bool ReportFilePath_KeyExists
        {   get { return Provider.AppSettings["ReportFilePath"] != null; }}

        /// <summary>
        /// Represents the configuration key 'PosIncludesTax' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'PosIncludesTax'</value>
        public static bool PosIncludesTax
        {   
			// False is the value passed to the base reader for this key; callers checking the flag
			// cannot tell "absent" from "false" without PosIncludesTax_KeyExists.
			get { return GetBooleanValue("PosIncludesTax", false); }
			set { SetBooleanValue("PosIncludesTax", value); }
		}

        public static bool PosIncludesTax_KeyExists
        {   get { return Provider.AppSettings["PosIncludesTax"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TransferControlInfo' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TransferControlInfo'</value>
        public static bool TransferControlInfo
        {   
			get { return GetBooleanValue("TransferControlInfo", false); }
			set { SetBooleanValue("TransferControlInfo", value); }
		}

        public static bool TransferControlInfo_KeyExists
        {   get { return Provider.AppSettings["TransferControlInfo"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ConnectionString' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ConnectionString'</value>
        public static string ConnectionString
        {   get { return GetStringValue("ConnectionString"  ); }
            set { SetStringValue("ConnectionString", value ); } }

        public static bool ConnectionString_KeyExists
        {   get { return Provider.AppSettings["ConnectionString"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ForecastConnectionString' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ForecastConnectionString'</value>
        public static string ForecastConnectionString
        {
            // Unlike most string settings here, no fallback is passed, so whatever the base reader
            // yields for a missing key reaches the caller unchanged.
            get { return GetStringValue("ForecastConnectionString"); }
            set { SetStringValue("ForecastConnectionString", value); }
        }

        public static bool ForecastConnectionString_KeyExists
        { get { return Provider.AppSettings["ForecastConnectionString"] != null; } }
    

        /// <summary>
        /// Represents the configuration key 'ConnectionStringRS' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ConnectionStringRS'</value>
        public static string ConnectionStringRS
        {   get { return GetStringValue("ConnectionStringRS", true); }
            // Must pass the same true flag as the getter, or the stored form and the read form of
            // this key would diverge.
            set { SetStringValue("ConnectionStringRS", value, true); } }

        public static bool ConnectionStringRS_KeyExists
        {   get { return Provider.AppSettings["ConnectionStringRS"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TempReportFolder' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TempReportFolder'</value>
        public static string TempReportFolder
        {   get { return GetStringValue("TempReportFolder"  ); }
            set { SetStringValue("TempReportFolder", value ); } }

        public static bool TempReportFolder_KeyExists
        {   get { return Provider.AppSettings["TempReportFolder"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TemplateFilePath' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TemplateFilePath'</value>
        public static string TemplateFilePath
        {   get { return GetStringValue("TemplateFilePath"  ); }
            set { SetStringValue("TemplateFilePath", value ); } }

        public static bool TemplateFilePath_KeyExists
        {   get { return Provider.AppSettings["TemplateFilePath"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ReportPortalDBConnectionString' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ReportPortalDBConnectionString'</value>
        public static string ReportPortalDBConnectionString
        {   get { return GetStringValue("ReportPortalDBConnectionString"  ); }
            set { SetStringValue("ReportPortalDBConnectionString", value ); } }

        public static bool ReportPortalDBConnectionString_KeyExists
        {   get { return Provider.AppSettings["ReportPortalDBConnectionString"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ReportPortalNtGroup' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ReportPortalNtGroup'</value>
        public static string ReportPortalNtGroup
        {   get { return GetStringValue("ReportPortalNtGroup"  ); }
            set { SetStringValue("ReportPortalNtGroup", value ); } }

        public static bool ReportPortalNtGroup_KeyExists
        {   get { return Provider.AppSettings["ReportPortalNtGroup"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ReportPortalDomain' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ReportPortalDomain'</value>
        public static string ReportPortalDomain
        {   get { return GetStringValue("ReportPortalDomain", ""  ); }
            set { SetStringValue("ReportPortalDomain", value ); } }

        public static bool ReportPortalDomain_KeyExists
        {   get { return Provider.AppSettings["ReportPortalDomain"] != null; }}

        /// <summary>
        /// Represents the configuration key 'CubeSecurityHosts' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'CubeSecurityHosts'</value>
        public static string CubeSecurityHosts
        {   get { return GetStringValue("CubeSecurityHosts"  ); }
            set { SetStringValue("CubeSecurityHosts", value ); } }

        public static bool CubeSecurityHosts_KeyExists
        {   get { return Provider.AppSettings["CubeSecurityHosts"] != null; }}

        /// <summary>
        /// Represents the configuration key 'GPGHomeDir' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'GPGHomeDir'</value>
        public static string GPGHomeDir
        {   get { return GetStringValue("GPGHomeDir"  ); }
            set { SetStringValue("GPGHomeDir", value ); } }

        public static bool GPGHomeDir_KeyExists
        {   get { return Provider.AppSettings["GPGHomeDir"] != null; }}

        /// <summary>
        /// Represents the configuration key 'SyscoDir' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'SyscoDir'</value>
        public static string SyscoDir
        {   get { return GetStringValue("SyscoDir"  ); }
            set { SetStringValue("SyscoDir", value ); } }

        public static bool SyscoDir_KeyExists
        {   get { return Provider.AppSettings["SyscoDir"] != null; }}

        /// <summary>
        /// Represents the configuration key 'BidvestDir' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'BidvestDir'</value>
        public static string BidvestDir
        {   get { return GetStringValue("BidvestDir"  ); }
            set { SetStringValue("BidvestDir", value ); } }

        public static bool BidvestDir_KeyExists
        {   get { return Provider.AppSettings["BidvestDir"] != null; }}

        /// <summary>
        /// Represents the configuration key 'VistarDir' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'VistarDir'</value>
        public static string VistarDir
        {   get { return GetStringValue("VistarDir"  ); }
            set { SetStringValue("VistarDir", value ); } }

        public static bool VistarDir_KeyExists
        {   get { return Provider.AppSettings["VistarDir"] != null; }}

        /// <summary>
        /// Represents the configuration key 'JDEDir' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'JDEDir'</value>
        public static string JDEDir
        {   get { return GetStringValue("JDEDir", "C:\\SiteData\\RENVATEC\\JDE\\"  ); }
            set { SetStringValue("JDEDir", value ); } }

        public static bool JDEDir_KeyExists
        {   get { return Provider.AppSettings["JDEDir"] != null; }}

        /// <summary>
        /// Represents the configuration key 'SyscoAckDir' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'SyscoAckDir'</value>
        public static string SyscoAckDir
        {   get { return GetStringValue("SyscoAckDir", "c:\\sitedata\\RENVATEC\\Sysco\\Ack\\"  ); }
            set { SetStringValue("SyscoAckDir", value ); } }

        public static bool SyscoAckDir_KeyExists
        {   get { return Provider.AppSettings["SyscoAckDir"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ViewStateDir' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ViewStateDir'</value>
        public static string ViewStateDir
        {   get { return GetStringValue("ViewStateDir", "C:\\Obletia\\ViewState"  ); }
            set { SetStringValue("ViewStateDir", value ); } }

        public static bool ViewStateDir_KeyExists
        {   get { return Provider.AppSettings["ViewStateDir"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DirectDebitDir' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DirectDebitDir'</value>
        public static string DirectDebitDir
        {   get { return GetStringValue("DirectDebitDir", "C:\\SiteData\\DirectDebit"  ); }
            set { SetStringValue("DirectDebitDir", value ); } }

        public static bool DirectDebitDir_KeyExists
        {   get { return Provider.AppSettings["DirectDebitDir"] != null; }}

        /// <summary>
        /// Represents the configuration key 'PersistenceStore' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'PersistenceStore'</value>
        public static string PersistenceStore
        {   get { return GetStringValue("PersistenceStore", "File"  ); }
            set { SetStringValue("PersistenceStore", value ); } }

        public static bool PersistenceStore_KeyExists
        {   get { return Provider.AppSettings["PersistenceStore"] != null; }}

        /// <summary>
        /// Represents the configuration key 'Brand' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'Brand'</value>
        public static string Brand
        {   get { return GetStringValue("Brand"  ); }
            set { SetStringValue("Brand", value ); } }

        public static bool Brand_KeyExists
        {   get { return Provider.AppSettings["Brand"] != null; }}

        /// <summary>
        /// Represents the configuration key 'WebService_URL' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'WebService_URL'</value>
        public static string WebService_URL
        {   get { return GetStringValue("WebService_URL"  ); }
            set { SetStringValue("WebService_URL", value ); } }

        public static bool WebService_URL_KeyExists
        {   get { return Provider.AppSettings["WebService_URL"] != null; }}

        /// <summary>
        /// Represents the configuration key 'PriceUpdateDirectory' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'PriceUpdateDirectory'</value>
        public static string PriceUpdateDirectory
        {   get { return GetStringValue("PriceUpdateDirectory"  ); }
            set { SetStringValue("PriceUpdateDirectory", value ); } }

        public static bool PriceUpdateDirectory_KeyExists
        {   get { return Provider.AppSettings["PriceUpdateDirectory"] != null; }}

        /// <summary>
        /// Represents the configuration key 'StockTakeFileDir' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'StockTakeFileDir'</value>
        public static string StockTakeFileDir
        {   get { return GetStringValue("StockTakeFileDir"  ); }
            set { SetStringValue("StockTakeFileDir", value ); } }

        public static bool StockTakeFileDir_KeyExists
        {   get { return Provider.AppSettings["StockTakeFileDir"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DBName' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DBName'</value>
        public static string DBName
        {   get { return GetStringValue("DBName"  ); }
            set { SetStringValue("DBName", value ); } }

        public static bool DBName_KeyExists
        {   get { return Provider.AppSettings["DBName"] != null; }}

        /// <summary>
        /// Represents the configuration key 'JirehConnectionString' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'JirehConnectionString'</value>
        public static string JirehConnectionString
        {   get { return GetStringValue("JirehConnectionString"  ); }
            set { SetStringValue("JirehConnectionString", value ); } }

        public static bool JirehConnectionString_KeyExists
        {   get { return Provider.AppSettings["JirehConnectionString"] != null; }}

        /// <summary>
        /// Represents the configuration key 'OrderEmailDir' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'OrderEmailDir'</value>
        public static string OrderEmailDir
        {   get { return GetStringValue("OrderEmailDir"  ); }
            set { SetStringValue("OrderEmailDir", value ); } }

        public static bool OrderEmailDir_KeyExists
        {   get { return Provider.AppSettings["OrderEmailDir"] != null; }}

        /// <summary>
        /// Represents the configuration key 'QuatroDir' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'QuatroDir'</value>
        public static string QuatroDir
        {   get { return GetStringValue("QuatroDir", "C:\\"  ); }
            set { SetStringValue("QuatroDir", value ); } }

        public static bool QuatroDir_KeyExists
        {   get { return Provider.AppSettings["QuatroDir"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TransactionSalesItem' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TransactionSalesItem'</value>
        public static string TransactionSalesItem
        {   get { return GetStringValue("TransactionSalesItem"  ); }
            set { SetStringValue("TransactionSalesItem", value ); } }

        public static bool TransactionSalesItem_KeyExists
        {   get { return Provider.AppSettings["TransactionSalesItem"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ForecastGenerationTimeoutSeconds' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ForecastGenerationTimeoutSeconds'</value>
        public static int ForecastGenerationTimeoutSeconds
        {   
			// Value is in seconds, as the name states; the fallback 600 is 10 minutes.
			get { return GetIntegerValue("ForecastGenerationTimeoutSeconds", 600); }
			// Stored through the integer writer, so the App.config entry holds a plain whole
			// number.
			set { SetIntegerValue("ForecastGenerationTimeoutSeconds", value); }
		}

        public static bool ForecastGenerationTimeoutSeconds_KeyExists
        {   get { return Provider.AppSettings["ForecastGenerationTimeoutSeconds"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DorlezaExportsRemotePath' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DorlezaExportsRemotePath'</value>
        public static string DorlezaExportsRemotePath
        {   get { return GetStringValue("DorlezaExportsRemotePath"  ); }
            set { SetStringValue("DorlezaExportsRemotePath", value ); } }

        public static bool DorlezaExportsRemotePath_KeyExists
        {   get { return Provider.AppSettings["DorlezaExportsRemotePath"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DorlezaExportsTaskName' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DorlezaExportsTaskName'</value>
        public static string DorlezaExportsTaskName
        {   get { return GetStringValue("DorlezaExportsTaskName"  ); }
            set { SetStringValue("DorlezaExportsTaskName", value ); } }

        public static bool DorlezaExportsTaskName_KeyExists
        {   get { return Provider.AppSettings["DorlezaExportsTaskName"] != null; }}

        /// <summary>
        /// Represents the configuration key 'CacheReports' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'CacheReports'</value>
        public static bool CacheReports
        {   
			get { return GetBooleanValue("CacheReports", false); }
			set { SetBooleanValue("CacheReports", value); }
		}

        public static bool CacheReports_KeyExists
        {   get { return Provider.AppSettings["CacheReports"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ReportPrefix' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ReportPrefix'</value>
        public static string ReportPrefix
        {   get { return GetStringValue("ReportPrefix", "", false); }
            // Written without the extra flag that the getter passes, so the getter and setter are
            // not symmetric for this key.
            set { SetStringValue("ReportPrefix", value ); } }

        public static bool ReportPrefix_KeyExists
        {   get { return Provider.AppSettings["ReportPrefix"] != null; }}

        /// <summary>
        /// Represents the configuration key 'GetDailyReportsFromCache' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'GetDailyReportsFromCache'</value>
        public static bool GetDailyReportsFromCache
        {   
			// Defaults to true, so reports are taken from the cache unless the key is present and
			// says otherwise.
			get { return GetBooleanValue("GetDailyReportsFromCache", true); }
			set { SetBooleanValue("GetDailyReportsFromCache", value); }
		}

        public static bool GetDailyReportsFromCache_KeyExists
        {   get { return Provider.AppSettings["GetDailyReportsFromCache"] != null; }}

        /// <summary>
        /// Represents the configuration key 'IxviroDataFilePath' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'IxviroDataFilePath'</value>
        public static string IxviroDataFilePath
        {   get { return GetStringValue("IxviroDataFilePath"  ); }
            set { SetStringValue("IxviroDataFilePath", value ); } }

        public static bool IxviroDataFilePath_KeyExists
        {   get { return Provider.AppSettings["IxviroDataFilePath"] != null; }}

        /// <summary>
        /// Represents the configuration key 'IxviroDataFileExportPath' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'IxviroDataFileExportPath'</value>
        public static string IxviroDataFileExportPath
        {   get { return GetStringValue("IxviroDataFileExportPath"  ); }
            set { SetStringValue("IxviroDataFileExportPath", value ); } }

        public static bool IxviroDataFileExportPath_KeyExists
        {   get { return Provider.AppSettings["IxviroDataFileExportPath"] != null; }}

        /// <summary>
        /// Represents the configuration key 'InTouchEmployeeExportManagerName' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'InTouchEmployeeExportManagerName'</value>
        public static string InTouchEmployeeExportManagerName
        {   get { return GetStringValue("InTouchEmployeeExportManagerName"  ); }
            set { SetStringValue("InTouchEmployeeExportManagerName", value ); } }

        public static bool InTouchEmployeeExportManagerName_KeyExists
        {   get { return Provider.AppSettings["InTouchEmployeeExportManagerName"] != null; }}

        /// <summary>
        /// Represents the configuration key 'InTouchEmployeeExportServerDir' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'InTouchEmployeeExportServerDir'</value>
        public static string InTouchEmployeeExportServerDir
        {   get { return GetStringValue("InTouchEmployeeExportServerDir"  ); }
            set { SetStringValue("InTouchEmployeeExportServerDir", value ); } }

        public static bool InTouchEmployeeExportServerDir_KeyExists
        {   get { return Provider.AppSettings["InTouchEmployeeExportServerDir"] != null; }}

        /// <summary>
        /// Represents the configuration key 'InTouchEmployeeExportEntityDir' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'InTouchEmployeeExportEntityDir'</value>
        public static string InTouchEmployeeExportEntityDir
        {   get { return GetStringValue("InTouchEmployeeExportEntityDir", "C:\\"  ); }
            set { SetStringValue("InTouchEmployeeExportEntityDir", value ); } }

        public static bool InTouchEmployeeExportEntityDir_KeyExists
        {   get { return Provider.AppSettings["InTouchEmployeeExportEntityDir"] != null; }}

        /// <summary>
        /// Represents the configuration key 'InTouchMenuPackageExportEntityDir' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'InTouchMenuPackageExportEntityDir'</value>
        public static string InTouchMenuPackageExportEntityDir
        {   get { return GetStringValue("InTouchMenuPackageExportEntityDir", "C:\\"  ); }
            set { SetStringValue("InTouchMenuPackageExportEntityDir", value ); } }

        public static bool InTouchMenuPackageExportEntityDir_KeyExists
        {   get { return Provider.AppSettings["InTouchMenuPackageExportEntityDir"] != null; }}

        /// <summary>
        /// Represents the configuration key 'EnforceCallDuplicateCheck' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'EnforceCallDuplicateCheck'</value>
        public static bool EnforceCallDuplicateCheck
        {   
			get { return GetBooleanValue("EnforceCallDuplicateCheck", false); }
			set { SetBooleanValue("EnforceCallDuplicateCheck", value); }
		}

        public static bool EnforceCallDuplicateCheck_KeyExists
        {   get { return Provider.AppSettings["EnforceCallDuplicateCheck"] != null; }}

        /// <summary>
        /// Represents the configuration key 'CollectedSalesAttachmentPath' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'CollectedSalesAttachmentPath'</value>
        public static string CollectedSalesAttachmentPath
        {   get { return GetStringValue("CollectedSalesAttachmentPath"  ); }
            set { SetStringValue("CollectedSalesAttachmentPath", value ); } }

        public static bool CollectedSalesAttachmentPath_KeyExists
        {   get { return Provider.AppSettings["CollectedSalesAttachmentPath"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ReportServer' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ReportServer'</value>
        public static string ReportServer
        {   get { return GetStringValue("ReportServer"  ); }
            set { SetStringValue("ReportServer", value ); } }

        public static bool ReportServer_KeyExists
        {   get { return Provider.AppSettings["ReportServer"] != null; }}

        /// <summary>
        /// Represents the configuration key 'AnalysisServicesConnectionString' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'AnalysisServicesConnectionString'</value>
        public static string AnalysisServicesConnectionString
        {   get { return GetStringValue("AnalysisServicesConnectionString"  ); }
            set { SetStringValue("AnalysisServicesConnectionString", value ); } }

        public static bool AnalysisServicesConnectionString_KeyExists
        {   get { return Provider.AppSettings["AnalysisServicesConnectionString"] != null; }}

        /// <summary>
        /// Represents the configuration key 'AnalysisServicesConnectionStringBA' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'AnalysisServicesConnectionStringBA'</value>
        public static string AnalysisServicesConnectionStringBA
        {   get { return GetStringValue("AnalysisServicesConnectionStringBA"  ); }
            set { SetStringValue("AnalysisServicesConnectionStringBA", value ); } }

        public static bool AnalysisServicesConnectionStringBA_KeyExists
        {   get { return Provider.AppSettings["AnalysisServicesConnectionStringBA"] != null; }}

        /// <summary>
        /// Represents the configuration key 'Application_URL' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'Application_URL'</value>
        public static string Application_URL
        {   get { return GetStringValue("Application_URL"  ); }
            set { SetStringValue("Application_URL", value ); } }

        public static bool Application_URL_KeyExists
        {   get { return Provider.AppSettings["Application_URL"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DumpOnCDateError' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DumpOnCDateError'</value>
        public static bool DumpOnCDateError
        {   
			get { return GetBooleanValue("DumpOnCDateError", false); }
			set { SetBooleanValue("DumpOnCDateError", value); }
		}

        public static bool DumpOnCDateError_KeyExists
        {   get { return Provider.AppSettings["DumpOnCDateError"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TaskVersion' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TaskVersion'</value>
        public static string TaskVersion
        {   get { return GetStringValue("TaskVersion", "TaskConnect"  ); }
            set { SetStringValue("TaskVersion", value ); } }

        public static bool TaskVersion_KeyExists
        {   get { return Provider.AppSettings["TaskVersion"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TaskPOSFilePath' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TaskPOSFilePath'</value>
        public static string TaskPOSFilePath
        {   get { return GetStringValue("TaskPOSFilePath"  ); }
            set { SetStringValue("TaskPOSFilePath", value ); } }

        public static bool TaskPOSFilePath_KeyExists
        {   get { return Provider.AppSettings["TaskPOSFilePath"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ProcessCategorySales' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ProcessCategorySales'</value>
        public static bool ProcessCategorySales
        {   
			// Defaults to true, so category sales are processed unless the key turns it off.
			get { return GetBooleanValue("ProcessCategorySales", true); }
			set { SetBooleanValue("ProcessCategorySales", value); }
		}

        public static bool ProcessCategorySales_KeyExists
        {   get { return Provider.AppSettings["ProcessCategorySales"] != null; }}

        /// <summary>
        /// Represents the configuration key 'MessageQueueServer' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'MessageQueueServer'</value>
        public static string MessageQueueServer
        {   get { return GetStringValue("MessageQueueServer", "."  ); }
            set { SetStringValue("MessageQueueServer", value ); } }

        public static bool MessageQueueServer_KeyExists
        {   get { return Provider.AppSettings["MessageQueueServer"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DataHubAccessCode' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DataHubAccessCode'</value>
        public static string DataHubAccessCode
        {   get { return GetStringValue("DataHubAccessCode", ""  ); }
            set { SetStringValue("DataHubAccessCode", value ); } }

        public static bool DataHubAccessCode_KeyExists
        {   get { return Provider.AppSettings["DataHubAccessCode"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DataHubFailureRetries' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DataHubFailureRetries'</value>
        public static int DataHubFailureRetries
        {   
			// Fallback of 3 retries when the key is absent.
			get { return GetIntegerValue("DataHubFailureRetries", 3); }
			set { SetIntegerValue("DataHubFailureRetries", value); }
		}

        public static bool DataHubFailureRetries_KeyExists
        {   get { return Provider.AppSettings["DataHubFailureRetries"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DataHubRetryDelay' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DataHubRetryDelay'</value>
        public static int DataHubRetryDelay
        {   
			// Fallback of 30; the unit is set by the consumer, and the name does not state it.
			get { return GetIntegerValue("DataHubRetryDelay", 30); }
			set { SetIntegerValue("DataHubRetryDelay", value); }
		}

        public static bool DataHubRetryDelay_KeyExists
        {   get { return Provider.AppSettings["DataHubRetryDelay"] != null; }}

        /// <summary>
        /// Represents the configuration key 'LabourDaysEnabled' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'LabourDaysEnabled'</value>
        public static bool LabourDaysEnabled
        {   
			get { return GetBooleanValue("LabourDaysEnabled", false); }
			set { SetBooleanValue("LabourDaysEnabled", value); }
		}

        public static bool LabourDaysEnabled_KeyExists
        {   get { return Provider.AppSettings["LabourDaysEnabled"] != null; }}

        /// <summary>
        /// Represents the configuration key 'CompressedTLDDropLocation' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'CompressedTLDDropLocation'</value>
        public static string CompressedTLDDropLocation
        {   get { return GetStringValue("CompressedTLDDropLocation"  ); }
            set { SetStringValue("CompressedTLDDropLocation", value ); } }

        public static bool CompressedTLDDropLocation_KeyExists
        {   get { return Provider.AppSettings["CompressedTLDDropLocation"] != null; }}

        /// <summary>
        /// Represents the configuration key 'QUAREBEXInventoryCostServiceEndpoint' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'QUAREBEXInventoryCostServiceEndpoint'</value>
        public static string QUAREBEXInventoryCostServiceEndpoint
        {   get { return GetStringValue("QUAREBEXInventoryCostServiceEndpoint"  ); }
            set { SetStringValue("QUAREBEXInventoryCostServiceEndpoint", value ); } }

        public static bool QUAREBEXInventoryCostServiceEndpoint_KeyExists
        {   get { return Provider.AppSettings["QUAREBEXInventoryCostServiceEndpoint"] != null; }}

        /// <summary>
        /// Represents the configuration key 'QUAREBEXInventoryCostServiceCertificate' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'QUAREBEXInventoryCostServiceCertificate'</value>
        public static string QUAREBEXInventoryCostServiceCertificate
        {   get { return GetStringValue("QUAREBEXInventoryCostServiceCertificate"  ); }
            set { SetStringValue("QUAREBEXInventoryCostServiceCertificate", value ); } }

        public static bool QUAREBEXInventoryCostServiceCertificate_KeyExists
        {   get { return Provider.AppSettings["QUAREBEXInventoryCostServiceCertificate"] != null; }}

        /// <summary>
        /// Represents the configuration key 'QUAREBEXInventoryCostServiceUsername' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'QUAREBEXInventoryCostServiceUsername'</value>
        public static string QUAREBEXInventoryCostServiceUsername
        {   get { return GetStringValue("QUAREBEXInventoryCostServiceUsername", ""  ); }
            set { SetStringValue("QUAREBEXInventoryCostServiceUsername", value ); } }

        public static bool QUAREBEXInventoryCostServiceUsername_KeyExists
        {   get { return Provider.AppSettings["QUAREBEXInventoryCostServiceUsername"] != null; }}

        /// <summary>
        /// Represents the configuration key 'QUAREBEXInventoryCostServicePassword' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'QUAREBEXInventoryCostServicePassword'</value>
        public static string QUAREBEXInventoryCostServicePassword
        {   get { return GetStringValue("QUAREBEXInventoryCostServicePassword", ""  ); }
            set { SetStringValue("QUAREBEXInventoryCostServicePassword", value ); } }

        public static bool QUAREBEXInventoryCostServicePassword_KeyExists
        {   get { return Provider.AppSettings["QUAREBEXInventoryCostServicePassword"] != null; }}

        /// <summary>
        /// Represents the configuration key 'QUAREBEXCashManagementServiceEndpoint' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'QUAREBEXCashManagementServiceEndpoint'</value>
        public static string QUAREBEXCashManagementServiceEndpoint
        {   get { return GetStringValue("QUAREBEXCashManagementServiceEndpoint", ""  ); }
            set { SetStringValue("QUAREBEXCashManagementServiceEndpoint", value ); } }

        public static bool QUAREBEXCashManagementServiceEndpoint_KeyExists
        {   get { return Provider.AppSettings["QUAREBEXCashManagementServiceEndpoint"] != null; }}

        /// <summary>
        /// Represents the configuration key 'QUAREBEXCashManagementServiceCertificate' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'QUAREBEXCashManagementServiceCertificate'</value>
        public static string QUAREBEXCashManagementServiceCertificate
        {   get { return GetStringValue("QUAREBEXCashManagementServiceCertificate", ""  ); }
            set { SetStringValue("QUAREBEXCashManagementServiceCertificate", value ); } }

        public static bool QUAREBEXCashManagementServiceCertificate_KeyExists
        {   get { return Provider.AppSettings["QUAREBEXCashManagementServiceCertificate"] != null; }}

        /// <summary>
        /// Represents the configuration key 'QUAREBEXCashManagementServiceUsername' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'QUAREBEXCashManagementServiceUsername'</value>
        public static string QUAREBEXCashManagementServiceUsername
        {   get { return GetStringValue("QUAREBEXCashManagementServiceUsername", ""  ); }
            set { SetStringValue("QUAREBEXCashManagementServiceUsername", value ); } }

        public static bool QUAREBEXCashManagementServiceUsername_KeyExists
        {   get { return Provider.AppSettings["QUAREBEXCashManagementServiceUsername"] != null; }}

        /// <summary>
        /// Represents the configuration key 'QUAREBEXCashManagementServicePassword' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'QUAREBEXCashManagementServicePassword'</value>
        public static string QUAREBEXCashManagementServicePassword
        {   get { return GetStringValue("QUAREBEXCashManagementServicePassword", ""  ); }
            set { SetStringValue("QUAREBEXCashManagementServicePassword", value ); } }

        public static bool QUAREBEXCashManagementServicePassword_KeyExists
        {   get { return Provider.AppSettings["QUAREBEXCashManagementServicePassword"] != null; }}

        /// <summary>
        /// Represents the configuration key 'QUAREBEXLaborCostServiceEndpoint' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'QUAREBEXLaborCostServiceEndpoint'</value>
        public static string QUAREBEXLaborCostServiceEndpoint
        {   get { return GetStringValue("QUAREBEXLaborCostServiceEndpoint", ""  ); }
            set { SetStringValue("QUAREBEXLaborCostServiceEndpoint", value ); } }

        public static bool QUAREBEXLaborCostServiceEndpoint_KeyExists
        {   get { return Provider.AppSettings["QUAREBEXLaborCostServiceEndpoint"] != null; }}

        /// <summary>
        /// Represents the configuration key 'QUAREBEXLaborCostServiceCertificate' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'QUAREBEXLaborCostServiceCertificate'</value>
        public static string QUAREBEXLaborCostServiceCertificate
        {   get { return GetStringValue("QUAREBEXLaborCostServiceCertificate", ""  ); }
            set { SetStringValue("QUAREBEXLaborCostServiceCertificate", value ); } }

        public static bool QUAREBEXLaborCostServiceCertificate_KeyExists
        {   get { return Provider.AppSettings["QUAREBEXLaborCostServiceCertificate"] != null; }}

        /// <summary>
        /// Represents the configuration key 'QUAREBEXLaborCostServiceUsername' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'QUAREBEXLaborCostServiceUsername'</value>
        public static string QUAREBEXLaborCostServiceUsername
        {   get { return GetStringValue("QUAREBEXLaborCostServiceUsername", ""  ); }
            set { SetStringValue("QUAREBEXLaborCostServiceUsername", value ); } }

        public static bool QUAREBEXLaborCostServiceUsername_KeyExists
        {   get { return Provider.AppSettings["QUAREBEXLaborCostServiceUsername"] != null; }}

        /// <summary>
        /// Represents the configuration key 'QUAREBEXLaborCostServicePassword' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'QUAREBEXLaborCostServicePassword'</value>
        public static string QUAREBEXLaborCostServicePassword
        {   get { return GetStringValue("QUAREBEXLaborCostServicePassword", ""  ); }
            set { SetStringValue("QUAREBEXLaborCostServicePassword", value ); } }

        public static bool QUAREBEXLaborCostServicePassword_KeyExists
        {   get { return Provider.AppSettings["QUAREBEXLaborCostServicePassword"] != null; }}

        /// <summary>
        /// Represents the configuration key 'LoyaltyEmailTemplatePath' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'LoyaltyEmailTemplatePath'</value>
        public static string LoyaltyEmailTemplatePath
        {   get { return GetStringValue("LoyaltyEmailTemplatePath"  ); }
            set { SetStringValue("LoyaltyEmailTemplatePath", value ); } }

        public static bool LoyaltyEmailTemplatePath_KeyExists
        {   get { return Provider.AppSettings["LoyaltyEmailTemplatePath"] != null; }}

        /// <summary>
        /// Represents the configuration key 'CubeConnectionString' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'CubeConnectionString'</value>
        public static string CubeConnectionString
        {   get { return GetStringValue("CubeConnectionString"  ); }
            set { SetStringValue("CubeConnectionString", value ); } }

        public static bool CubeConnectionString_KeyExists
        {   get { return Provider.AppSettings["CubeConnectionString"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ReportPortalConnectionString' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ReportPortalConnectionString'</value>
        public static string ReportPortalConnectionString
        {   get { return GetStringValue("ReportPortalConnectionString"  ); }
            set { SetStringValue("ReportPortalConnectionString", value ); } }

        public static bool ReportPortalConnectionString_KeyExists
        {   get { return Provider.AppSettings["ReportPortalConnectionString"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ProcessSalesGeneral' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ProcessSalesGeneral'</value>
        public static bool ProcessSalesGeneral
        {   
			// Defaults to true, like ProcessCategorySales; only an explicit entry disables it.
			get { return GetBooleanValue("ProcessSalesGeneral", true); }
			set { SetBooleanValue("ProcessSalesGeneral", value); }
		}

        public static bool ProcessSalesGeneral_KeyExists
        {   get { return Provider.AppSettings["ProcessSalesGeneral"] != null; }}

        /// <summary>
        /// Represents the configuration key 'BuildNHibernateConfiguration' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'BuildNHibernateConfiguration'</value>
        public static bool BuildNHibernateConfiguration
        {   
			// Defaults to true, so the configuration is built unless the key is present and false.
			get { return GetBooleanValue("BuildNHibernateConfiguration", true); }
			set { SetBooleanValue("BuildNHibernateConfiguration", value); }
		}

        public static bool BuildNHibernateConfiguration_KeyExists
        {   get { return Provider.AppSettings["BuildNHibernateConfiguration"] != null; }}

        /// <summary>
        /// Represents the configuration key 'AuditWebServiceCalls' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'AuditWebServiceCalls'</value>
        public static bool AuditWebServiceCalls
        {   
			get { return GetBooleanValue("AuditWebServiceCalls", false); }
			set { SetBooleanValue("AuditWebServiceCalls", value); }
		}

        public static bool AuditWebServiceCalls_KeyExists
        {   get { return Provider.AppSettings["AuditWebServiceCalls"] != null; }}

        /// <summary>
        /// Represents the configuration key 'FirstDataDefaultUser' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'FirstDataDefaultUser'</value>
        public static string FirstDataDefaultUser
        {   get { return GetStringValue("FirstDataDefaultUser"  ); }
            set { SetStringValue("FirstDataDefaultUser", value ); } }

        public static bool FirstDataDefaultUser_KeyExists
        {   get { return Provider.AppSettings["FirstDataDefaultUser"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ProprietaryKey' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ProprietaryKey'</value>
        public static string ProprietaryKey
        {   get { return GetStringValue("ProprietaryKey", ""  ); }
            set { SetStringValue("ProprietaryKey", value ); } }

        public static bool ProprietaryKey_KeyExists
        {   get { return Provider.AppSettings["ProprietaryKey"] != null; }}

        /// <summary>
        /// Represents the configuration key 'AssertionUrl' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'AssertionUrl'</value>
        public static string AssertionUrl
        {   get { return GetStringValue("AssertionUrl", "SAML/AssertionConsumerService.aspx"  ); }
            set { SetStringValue("AssertionUrl", value ); } }

        public static bool AssertionUrl_KeyExists
        {   get { return Provider.AppSettings["AssertionUrl"] != null; }}

        /// <summary>
        /// Represents the configuration key 'SSORedirectURL' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'SSORedirectURL'</value>
        public static string SSORedirectURL
        {   get { return GetStringValue("SSORedirectURL", "~/RENVATEC_Logon.aspx"  ); }
            set { SetStringValue("SSORedirectURL", value ); } }

        public static bool SSORedirectURL_KeyExists
        {   get { return Provider.AppSettings["SSORedirectURL"] != null; }}

        /// <summary>
        /// Represents the configuration key 'IdpssoURL' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'IdpssoURL'</value>
        public static string IdpssoURL
        {   get { return GetStringValue("IdpssoURL", ""  ); }
            set { SetStringValue("IdpssoURL", value ); } }

        public static bool IdpssoURL_KeyExists
        {   get { return Provider.AppSettings["IdpssoURL"] != null; }}

        /// <summary>
        /// Represents the configuration key 'IdpArtifactResponderURL' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'IdpArtifactResponderURL'</value>
        public static string IdpArtifactResponderURL
        {   get { return GetStringValue("IdpArtifactResponderURL"  ); }
            set { SetStringValue("IdpArtifactResponderURL", value ); } }

        public static bool IdpArtifactResponderURL_KeyExists
        {   get { return Provider.AppSettings["IdpArtifactResponderURL"] != null; }}

        /// <summary>
        /// Represents the configuration key 'IdpLogoutURL' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'IdpLogoutURL'</value>
        public static string IdpLogoutURL
        {   get { return GetStringValue("IdpLogoutURL"  ); }
            set { SetStringValue("IdpLogoutURL", value ); } }

        public static bool IdpLogoutURL_KeyExists
        {   get { return Provider.AppSettings["IdpLogoutURL"] != null; }}

        /// <summary>
        /// Represents the configuration key 'IdpLogoutSignatureMethod' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'IdpLogoutSignatureMethod'</value>
        public static string IdpLogoutSignatureMethod
        {   get { return GetStringValue("IdpLogoutSignatureMethod", "http://www.w3.org/2000/09/xmldsig#rsa-sha1"  ); }
            set { SetStringValue("IdpLogoutSignatureMethod", value ); } }

        public static bool IdpLogoutSignatureMethod_KeyExists
        {   get { return Provider.AppSettings["IdpLogoutSignatureMethod"] != null; }}

        /// <summary>
        /// Represents the configuration key 'IdpLogoutDigestMethod' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'IdpLogoutDigestMethod'</value>
        public static string IdpLogoutDigestMethod
        {   get { return GetStringValue("IdpLogoutDigestMethod", "http://www.w3.org/2000/09/xmldsig#sha1"  ); }
            set { SetStringValue("IdpLogoutDigestMethod", value ); } }

        public static bool IdpLogoutDigestMethod_KeyExists
        {   get { return Provider.AppSettings["IdpLogoutDigestMethod"] != null; }}

        /// <summary>
        /// Represents the configuration key 'IdpToSpBinding' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'IdpToSpBinding'</value>
        public static string IdpToSpBinding
        {   get { return GetStringValue("IdpToSpBinding", "Post"  ); }
            set { SetStringValue("IdpToSpBinding", value ); } }

        public static bool IdpToSpBinding_KeyExists
        {   get { return Provider.AppSettings["IdpToSpBinding"] != null; }}

        /// <summary>
        /// Represents the configuration key 'SpToIdpBinding' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'SpToIdpBinding'</value>
        public static string SpToIdpBinding
        {   get { return GetStringValue("SpToIdpBinding", "Redirect"  ); }
            set { SetStringValue("SpToIdpBinding", value ); } }

        public static bool SpToIdpBinding_KeyExists
        {   get { return Provider.AppSettings["SpToIdpBinding"] != null; }}

        /// <summary>
        /// Represents the configuration key 'SignAuthenticationRequests' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'SignAuthenticationRequests'</value>
        public static bool SignAuthenticationRequests
        {   
			// Defaults to true, so authentication requests are signed unless the key is present
			// and false.
			get { return GetBooleanValue("SignAuthenticationRequests", true); }
			set { SetBooleanValue("SignAuthenticationRequests", value); }
		}

        public static bool SignAuthenticationRequests_KeyExists
        {   get { return Provider.AppSettings["SignAuthenticationRequests"] != null; }}

        /// <summary>
        /// Represents the configuration key 'IdpCertificateName' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'IdpCertificateName'</value>
        public static string IdpCertificateName
        {   get { return GetStringValue("IdpCertificateName", "idp.cer"  ); }
            set { SetStringValue("IdpCertificateName", value ); } }

        public static bool IdpCertificateName_KeyExists
        {   get { return Provider.AppSettings["IdpCertificateName"] != null; }}

        /// <summary>
        /// Represents the configuration key 'SpCertificateName' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'SpCertificateName'</value>
        public static string SpCertificateName
        {   get { return GetStringValue("SpCertificateName", "sp.pfx"  ); }
            set { SetStringValue("SpCertificateName", value ); } }

        public static bool SpCertificateName_KeyExists
        {   get { return Provider.AppSettings["SpCertificateName"] != null; }}

        /// <summary>
        /// Represents the configuration key 'SpCertificatePassword' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'SpCertificatePassword'</value>
        public static string SpCertificatePassword
        {   get { return GetStringValue("SpCertificatePassword", ""  ); }
            set { SetStringValue("SpCertificatePassword", value ); } }

        public static bool SpCertificatePassword_KeyExists
        {   get { return Provider.AppSettings["SpCertificatePassword"] != null; }}

        /// <summary>
        /// Represents the configuration key 'SamlCertificateLocation' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'SamlCertificateLocation'</value>
        public static string SamlCertificateLocation
        {   get { return GetStringValue("SamlCertificateLocation", "~/SAML/"  ); }
            set { SetStringValue("SamlCertificateLocation", value ); } }

        public static bool SamlCertificateLocation_KeyExists
        {   get { return Provider.AppSettings["SamlCertificateLocation"] != null; }}

        /// <summary>
        /// Represents the configuration key 'SsoIssuer' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'SsoIssuer'</value>
        public static string SsoIssuer
        {   get { return GetStringValue("SsoIssuer", "http://sso-issuer.example/"  ); }
            set { SetStringValue("SsoIssuer", value ); } }

        public static bool SsoIssuer_KeyExists
        {   get { return Provider.AppSettings["SsoIssuer"] != null; }}

        /// <summary>
        /// Represents the configuration key 'SMSUser' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'SMSUser'</value>
        public static string SMSUser
        {   get { return GetStringValue("SMSUser", "sms_user", true); }
            set { SetStringValue("SMSUser", value, true); } }

        public static bool SMSUser_KeyExists
        {   get { return Provider.AppSettings["SMSUser"] != null; }}

        /// <summary>
        /// Represents the configuration key 'SMSPassword' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'SMSPassword'</value>
        public static string SMSPassword
        {   get { return GetStringValue("SMSPassword", "SMS_PASSWORD_PLACEHOLDER", true); }
            set { SetStringValue("SMSPassword", value, true); } }

        public static bool SMSPassword_KeyExists
        {   get { return Provider.AppSettings["SMSPassword"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ServiceSliceUrl' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ServiceSliceUrl'</value>
        public static string ServiceSliceUrl
        {   get { return GetStringValue("ServiceSliceUrl", "http://services.example/"  ); }
            set { SetStringValue("ServiceSliceUrl", value ); } }

        public static bool ServiceSliceUrl_KeyExists
        {   get { return Provider.AppSettings["ServiceSliceUrl"] != null; }}

        /// <summary>
        /// Represents the configuration key 'UseNewReportingSlice' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'UseNewReportingSlice'</value>
        public static bool UseNewReportingSlice
        {   
			get { return GetBooleanValue("UseNewReportingSlice", false); }
			set { SetBooleanValue("UseNewReportingSlice", value); }
		}

        public static bool UseNewReportingSlice_KeyExists
        {   get { return Provider.AppSettings["UseNewReportingSlice"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TORMENEXLabourDataServiceEndpoint' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TORMENEXLabourDataServiceEndpoint'</value>
        public static string TORMENEXLabourDataServiceEndpoint
        {   get { return GetStringValue("TORMENEXLabourDataServiceEndpoint", ""  ); }
            set { SetStringValue("TORMENEXLabourDataServiceEndpoint", value ); } }

        public static bool TORMENEXLabourDataServiceEndpoint_KeyExists
        {   get { return Provider.AppSettings["TORMENEXLabourDataServiceEndpoint"] != null; }}

        /// <summary>
        /// Represents the configuration key 'XslCompiledTranformCacheSlidingDuration' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'XslCompiledTranformCacheSlidingDuration'</value>
        public static int XslCompiledTranformCacheSlidingDuration
        {   
			// Fallback of 15; the unit of this sliding duration is decided by the cache that reads
			// it.
			get { return GetIntegerValue("XslCompiledTranformCacheSlidingDuration", 15); }
			set { SetIntegerValue("XslCompiledTranformCacheSlidingDuration", value); }
		}

        public static bool XslCompiledTranformCacheSlidingDuration_KeyExists
        {   get { return Provider.AppSettings["XslCompiledTranformCacheSlidingDuration"] != null; }}

        /// <summary>
        /// Represents the configuration key 'CustomerImportFilePath' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'CustomerImportFilePath'</value>
        public static string CustomerImportFilePath
        {   get { return GetStringValue("CustomerImportFilePath"  ); }
            set { SetStringValue("CustomerImportFilePath", value ); } }

        public static bool CustomerImportFilePath_KeyExists
        {   get { return Provider.AppSettings["CustomerImportFilePath"] != null; }}

        /// <summary>
        /// Represents the configuration key 'InternalServiceBaseUrl' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'InternalServiceBaseUrl'</value>
        public static string InternalServiceBaseUrl
        {   get { return GetStringValue("InternalServiceBaseUrl"  ); }
            set { SetStringValue("InternalServiceBaseUrl", value ); } }

        public static bool InternalServiceBaseUrl_KeyExists
        {   get { return Provider.AppSettings["InternalServiceBaseUrl"] != null; }}

        /// <summary>
        /// Represents the configuration key 'MobileBaseUrl' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'MobileBaseUrl'</value>
        public static string MobileBaseUrl
        {   get { return GetStringValue("MobileBaseUrl"  ); }
            set { SetStringValue("MobileBaseUrl", value ); } }

        public static bool MobileBaseUrl_KeyExists
        {   get { return Provider.AppSettings["MobileBaseUrl"] != null; }}

        /// <summary>
        /// Represents the configuration key 'MxConnectApiBaseUrl' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'MxConnectApiBaseUrl'</value>
        public static string MxConnectApiBaseUrl
        {   get { return GetStringValue("MxConnectApiBaseUrl"  ); }
            set { SetStringValue("MxConnectApiBaseUrl", value ); } }

        public static bool MxConnectApiBaseUrl_KeyExists
        {   get { return Provider.AppSettings["MxConnectApiBaseUrl"] != null; }}

        /// <summary>
        /// Represents the configuration key 'SecurityCode' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'SecurityCode'</value>
        public static string SecurityCode
        {   get { return GetStringValue("SecurityCode"  ); }
            set { SetStringValue("SecurityCode", value ); } }

        public static bool SecurityCode_KeyExists
        {   get { return Provider.AppSettings["SecurityCode"] != null; }}

        /// <summary>
        /// Represents the configuration key 'MobileForecastingMetricDetailPurgeDelay' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'MobileForecastingMetricDetailPurgeDelay'</value>
        public static int MobileForecastingMetricDetailPurgeDelay
        {   
			// Fallback of 14, the same as the item detail purge delay below; change both together
			// if they are meant to stay equal.
			get { return GetIntegerValue("MobileForecastingMetricDetailPurgeDelay", 14); }
			set { SetIntegerValue("MobileForecastingMetricDetailPurgeDelay", value); }
		}

        public static bool MobileForecastingMetricDetailPurgeDelay_KeyExists
        {   get { return Provider.AppSettings["MobileForecastingMetricDetailPurgeDelay"] != null; }}

        /// <summary>
        /// Represents the configuration key 'MobileForecastingItemDetailPurgeDelay' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'MobileForecastingItemDetailPurgeDelay'</value>
        public static int MobileForecastingItemDetailPurgeDelay
        {   
			get { return GetIntegerValue("MobileForecastingItemDetailPurgeDelay", 14); }
			set { SetIntegerValue("MobileForecastingItemDetailPurgeDelay", value); }
		}

        public static bool MobileForecastingItemDetailPurgeDelay_KeyExists
        {   get { return Provider.AppSettings["MobileForecastingItemDetailPurgeDelay"] != null; }}

        /// <summary>
        /// Represents the configuration key 'MobileForecastingNumberOfWeeksInAdvance' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'MobileForecastingNumberOfWeeksInAdvance'</value>
        public static int MobileForecastingNumberOfWeeksInAdvance
        {   
			get { return GetIntegerValue("MobileForecastingNumberOfWeeksInAdvance", 1); }
			set { SetIntegerValue("MobileForecastingNumberOfWeeksInAdvance", value); }
		}

        public static bool MobileForecastingNumberOfWeeksInAdvance_KeyExists
        {   get { return Provider.AppSettings["MobileForecastingNumberOfWeeksInAdvance"] != null; }}

        /// <summary>
        /// Represents the configuration key 'MobileForecastingFrequency' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'MobileForecastingFrequency'</value>
        public static int MobileForecastingFrequency
        {   
			// Fallback of 3 when the key is absent.
			get { return GetIntegerValue("MobileForecastingFrequency", 3); }
			set { SetIntegerValue("MobileForecastingFrequency", value); }
		}

        public static bool MobileForecastingFrequency_KeyExists
        {   get { return Provider.AppSettings["MobileForecastingFrequency"] != null; }}

        /// <summary>
        /// Represents the configuration key 'MobileForecastingFailedRetries' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'MobileForecastingFailedRetries'</value>
        public static int MobileForecastingFailedRetries
        {   
			// Fallback of 0, so failed runs are not retried unless the key is set.
			get { return GetIntegerValue("MobileForecastingFailedRetries", 0); }
			set { SetIntegerValue("MobileForecastingFailedRetries", value); }
		}

        public static bool MobileForecastingFailedRetries_KeyExists
        {   get { return Provider.AppSettings["MobileForecastingFailedRetries"] != null; }}

        /// <summary>
        /// Represents the configuration key 'IncidentLoggingEnabled' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'IncidentLoggingEnabled'</value>
        public static bool IncidentLoggingEnabled
        {   
			get { return GetBooleanValue("IncidentLoggingEnabled", false); }
			set { SetBooleanValue("IncidentLoggingEnabled", value); }
		}

        public static bool IncidentLoggingEnabled_KeyExists
        {   get { return Provider.AppSettings["IncidentLoggingEnabled"] != null; }}

        /// <summary>
        /// Represents the configuration key 'IncidentLoggingEmailNotification' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'IncidentLoggingEmailNotification'</value>
        public static string IncidentLoggingEmailNotification
        {   get { return GetStringValue("IncidentLoggingEmailNotification", ""  ); }
            set { SetStringValue("IncidentLoggingEmailNotification", value ); } }

        public static bool IncidentLoggingEmailNotification_KeyExists
        {   get { return Provider.AppSettings["IncidentLoggingEmailNotification"] != null; }}

        /// <summary>
        /// Represents the configuration key 'IncidentLoggingLevel' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'IncidentLoggingLevel'</value>
        public static int IncidentLoggingLevel
        {   
			get { return GetIntegerValue("IncidentLoggingLevel", 1); }
			set { SetIntegerValue("IncidentLoggingLevel", value); }
		}

        public static bool IncidentLoggingLevel_KeyExists
        {   get { return Provider.AppSettings["IncidentLoggingLevel"] != null; }}

        /// <summary>
        /// Represents the configuration key 'IncidentLoggingEntityFilter' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'IncidentLoggingEntityFilter'</value>
        public static string IncidentLoggingEntityFilter
        {   get { return GetStringValue("IncidentLoggingEntityFilter", "278,111"  ); }
            set { SetStringValue("IncidentLoggingEntityFilter", value ); } }

        public static bool IncidentLoggingEntityFilter_KeyExists
        {   get { return Provider.AppSettings["IncidentLoggingEntityFilter"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DLPSDaysAheadToCalculate' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DLPSDaysAheadToCalculate'</value>
        public static int DLPSDaysAheadToCalculate
        {   
			// Fallback of 0 days ahead, paired with a fallback of 1 day to calculate, so by
			// default a single day is calculated.
			get { return GetIntegerValue("DLPSDaysAheadToCalculate", 0); }
			set { SetIntegerValue("DLPSDaysAheadToCalculate", value); }
		}

        public static bool DLPSDaysAheadToCalculate_KeyExists
        {   get { return Provider.AppSettings["DLPSDaysAheadToCalculate"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DLPSNumberOfDaysToCalculate' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DLPSNumberOfDaysToCalculate'</value>
        public static int DLPSNumberOfDaysToCalculate
        {   
			get { return GetIntegerValue("DLPSNumberOfDaysToCalculate", 1); }
			set { SetIntegerValue("DLPSNumberOfDaysToCalculate", value); }
		}

        public static bool DLPSNumberOfDaysToCalculate_KeyExists
        {   get { return Provider.AppSettings["DLPSNumberOfDaysToCalculate"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DLPSFailedCalculationRetries' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DLPSFailedCalculationRetries'</value>
        public static int DLPSFailedCalculationRetries
        {   
			// Fallback of 0, so failed calculations are not retried unless the key is set.
			get { return GetIntegerValue("DLPSFailedCalculationRetries", 0); }
			set { SetIntegerValue("DLPSFailedCalculationRetries", value); }
		}

        public static bool DLPSFailedCalculationRetries_KeyExists
        {   get { return Provider.AppSettings["DLPSFailedCalculationRetries"] != null; }}

        /// <summary>
        /// Represents the configuration key 'KFCUKInvoiceReconImportTaxCodes' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'KFCUKInvoiceReconImportTaxCodes'</value>
        public static string KFCUKInvoiceReconImportTaxCodes
        {   get { return GetStringValue("KFCUKInvoiceReconImportTaxCodes", "Z=0% VAT;S=UK VAT;E=0% VAT"  ); }
            set { SetStringValue("KFCUKInvoiceReconImportTaxCodes", value ); } }

        public static bool KFCUKInvoiceReconImportTaxCodes_KeyExists
        {   get { return Provider.AppSettings["KFCUKInvoiceReconImportTaxCodes"] != null; }}

        /// <summary>
        /// Represents the configuration key 'PartnerCertificateLocation' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'PartnerCertificateLocation'</value>
        public static string PartnerCertificateLocation
        {   get { return GetStringValue("PartnerCertificateLocation"  ); }
            set { SetStringValue("PartnerCertificateLocation", value ); } }

        public static bool PartnerCertificateLocation_KeyExists
        {   get { return Provider.AppSettings["PartnerCertificateLocation"] != null; }}

        /// <summary>
        /// Represents the configuration key 'PartnerLogonMaximumAgeOfRequest' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'PartnerLogonMaximumAgeOfRequest'</value>
        public static int PartnerLogonMaximumAgeOfRequest
        {   
			// The only integer setting here read without a fallback argument, so a missing key
			// yields whatever the base reader returns for that case.
			get { return GetIntegerValue("PartnerLogonMaximumAgeOfRequest"); }
			set { SetIntegerValue("PartnerLogonMaximumAgeOfRequest", value); }
		}

        public static bool PartnerLogonMaximumAgeOfRequest_KeyExists
        {   get { return Provider.AppSettings["PartnerLogonMaximumAgeOfRequest"] != null; }}

        /// <summary>
        /// Represents the configuration key 'LimitReportDataHandlerToIPAddressesCSV' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'LimitReportDataHandlerToIPAddressesCSV'</value>
        public static string LimitReportDataHandlerToIPAddressesCSV
        {   get { return GetStringValue("LimitReportDataHandlerToIPAddressesCSV", ""  ); }
            set { SetStringValue("LimitReportDataHandlerToIPAddressesCSV", value ); } }

        public static bool LimitReportDataHandlerToIPAddressesCSV_KeyExists
        {   get { return Provider.AppSettings["LimitReportDataHandlerToIPAddressesCSV"] != null; }}

        /// <summary>
        /// Represents the configuration key 'EnableReportDataHandlerSecurity' with type 'Boolean'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'EnableReportDataHandlerSecurity'</value>
        public static bool EnableReportDataHandlerSecurity
        {   
			// Defaults to true, so the data handler security check is on unless the key is present
			// and false.
			get { return GetBooleanValue("EnableReportDataHandlerSecurity", true); }
			set { SetBooleanValue("EnableReportDataHandlerSecurity", value); }
		}

        public static bool EnableReportDataHandlerSecurity_KeyExists
        {   get { return Provider.AppSettings["EnableReportDataHandlerSecurity"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DATransactionStartingID' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DATransactionStartingID'</value>
        public static int DATransactionStartingID
        {   
			// Fallback start value of 990000 for the generated transaction IDs.
			get { return GetIntegerValue("DATransactionStartingID", 990000); }
			set { SetIntegerValue("DATransactionStartingID", value); }
		}

        public static bool DATransactionStartingID_KeyExists
        {   get { return Provider.AppSettings["DATransactionStartingID"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DAClerkID' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DAClerkID'</value>
        public static int DAClerkID
        {   
			// The clerk ID, clerk name and register number fallbacks (999999, "DA", 99) belong
			// together; change them as a set.
			get { return GetIntegerValue("DAClerkID", 999999); }
			set { SetIntegerValue("DAClerkID", value); }
		}

        public static bool DAClerkID_KeyExists
        {   get { return Provider.AppSettings["DAClerkID"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DAClerkName' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DAClerkName'</value>
        public static string DAClerkName
        {   get { return GetStringValue("DAClerkName", "DA"  ); }
            set { SetStringValue("DAClerkName", value ); } }

        public static bool DAClerkName_KeyExists
        {   get { return Provider.AppSettings["DAClerkName"] != null; }}

        /// <summary>
        /// Represents the configuration key 'DARegisterNumber' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'DARegisterNumber'</value>
        public static int DARegisterNumber
        {   
			get { return GetIntegerValue("DARegisterNumber", 99); }
			set { SetIntegerValue("DARegisterNumber", value); }
		}

        public static bool DARegisterNumber_KeyExists
        {   get { return Provider.AppSettings["DARegisterNumber"] != null; }}

        /// <summary>
        /// Represents the configuration key 'ForecastCacheKeepLiveMinutes' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'ForecastCacheKeepLiveMinutes'</value>
        public static int ForecastCacheKeepLiveMinutes
        {   
			// Minutes, as the name states; the fallback 480 is 8 hours.
			get { return GetIntegerValue("ForecastCacheKeepLiveMinutes", 480); }
			set { SetIntegerValue("ForecastCacheKeepLiveMinutes", value); }
		}

        public static bool ForecastCacheKeepLiveMinutes_KeyExists
        {   get { return Provider.AppSettings["ForecastCacheKeepLiveMinutes"] != null; }}

        /// <summary>
        /// Represents the configuration key 'HotSchedulesMaxWebServiceMessageSize' with type 'Integer'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'HotSchedulesMaxWebServiceMessageSize'</value>
        public static int HotSchedulesMaxWebServiceMessageSize
        {   
			// The fallback 1048576 bytes is 1 MiB (1024 × 1024).
			get { return GetIntegerValue("HotSchedulesMaxWebServiceMessageSize", 1048576); }
			set { SetIntegerValue("HotSchedulesMaxWebServiceMessageSize", value); }
		}

        public static bool HotSchedulesMaxWebServiceMessageSize_KeyExists
        {   get { return Provider.AppSettings["HotSchedulesMaxWebServiceMessageSize"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TTLScriptRunnerRDSConnectionString' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TTLScriptRunnerRDSConnectionString'</value>
        public static string TTLScriptRunnerRDSConnectionString
        {   get { return GetStringValue("TTLScriptRunnerRDSConnectionString", ""  ); }
            set { SetStringValue("TTLScriptRunnerRDSConnectionString", value ); } }

        public static bool TTLScriptRunnerRDSConnectionString_KeyExists
        {   get { return Provider.AppSettings["TTLScriptRunnerRDSConnectionString"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TTLScriptRunnerEndOfDayLocation' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TTLScriptRunnerEndOfDayLocation'</value>
        public static string TTLScriptRunnerEndOfDayLocation
        {   get { return GetStringValue("TTLScriptRunnerEndOfDayLocation", ""  ); }
            set { SetStringValue("TTLScriptRunnerEndOfDayLocation", value ); } }

        public static bool TTLScriptRunnerEndOfDayLocation_KeyExists
        {   get { return Provider.AppSettings["TTLScriptRunnerEndOfDayLocation"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TTLScriptRunnerPosEndOfDayLocation' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TTLScriptRunnerPosEndOfDayLocation'</value>
        public static string TTLScriptRunnerPosEndOfDayLocation
        {   get { return GetStringValue("TTLScriptRunnerPosEndOfDayLocation", ""  ); }
            set { SetStringValue("TTLScriptRunnerPosEndOfDayLocation", value ); } }

        public static bool TTLScriptRunnerPosEndOfDayLocation_KeyExists
        {   get { return Provider.AppSettings["TTLScriptRunnerPosEndOfDayLocation"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TTLScriptRunnerJobLogTable' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TTLScriptRunnerJobLogTable'</value>
        public static string TTLScriptRunnerJobLogTable
        {   get { return GetStringValue("TTLScriptRunnerJobLogTable", ""  ); }
            set { SetStringValue("TTLScriptRunnerJobLogTable", value ); } }

        public static bool TTLScriptRunnerJobLogTable_KeyExists
        {   get { return Provider.AppSettings["TTLScriptRunnerJobLogTable"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TTLScriptRunnerSqlLogTable' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TTLScriptRunnerSqlLogTable'</value>
        public static string TTLScriptRunnerSqlLogTable
        {   get { return GetStringValue("TTLScriptRunnerSqlLogTable", ""  ); }
            set { SetStringValue("TTLScriptRunnerSqlLogTable", value ); } }

        public static bool TTLScriptRunnerSqlLogTable_KeyExists
        {   get { return Provider.AppSettings["TTLScriptRunnerSqlLogTable"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TTLScriptRunnerStoreProcessedTable' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TTLScriptRunnerStoreProcessedTable'</value>
        public static string TTLScriptRunnerStoreProcessedTable
        {   get { return GetStringValue("TTLScriptRunnerStoreProcessedTable", ""  ); }
            set { SetStringValue("TTLScriptRunnerStoreProcessedTable", value ); } }

        public static bool TTLScriptRunnerStoreProcessedTable_KeyExists
        {   get { return Provider.AppSettings["TTLScriptRunnerStoreProcessedTable"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TTLScriptRunnerStorePosProcessedTable' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TTLScriptRunnerStorePosProcessedTable'</value>
        public static string TTLScriptRunnerStorePosProcessedTable
        {   get { return GetStringValue("TTLScriptRunnerStorePosProcessedTable", ""  ); }
            set { SetStringValue("TTLScriptRunnerStorePosProcessedTable", value ); } }

        public static bool TTLScriptRunnerStorePosProcessedTable_KeyExists
        {   get { return Provider.AppSettings["TTLScriptRunnerStorePosProcessedTable"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TTLScriptRunnerMinutesGraceForIncremental' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TTLScriptRunnerMinutesGraceForIncremental'</value>
        public static string TTLScriptRunnerMinutesGraceForIncremental
        {   get { return GetStringValue("TTLScriptRunnerMinutesGraceForIncremental", ""  ); }
            set { SetStringValue("TTLScriptRunnerMinutesGraceForIncremental", value ); } }

        public static bool TTLScriptRunnerMinutesGraceForIncremental_KeyExists
        {   get { return Provider.AppSettings["TTLScriptRunnerMinutesGraceForIncremental"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TTLScriptRunnerProcessStartDate' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TTLScriptRunnerProcessStartDate'</value>
        public static string TTLScriptRunnerProcessStartDate
        {   get { return GetStringValue("TTLScriptRunnerProcessStartDate", ""  ); }
            set { SetStringValue("TTLScriptRunnerProcessStartDate", value ); } }

        public static bool TTLScriptRunnerProcessStartDate_KeyExists
        {   get { return Provider.AppSettings["TTLScriptRunnerProcessStartDate"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TTLScriptRunnerProcessEndDate' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TTLScriptRunnerProcessEndDate'</value>
        public static string TTLScriptRunnerProcessEndDate
        {   get { return GetStringValue("TTLScriptRunnerProcessEndDate", ""  ); }
            set { SetStringValue("TTLScriptRunnerProcessEndDate", value ); } }

        public static bool TTLScriptRunnerProcessEndDate_KeyExists
        {   get { return Provider.AppSettings["TTLScriptRunnerProcessEndDate"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TTLScriptRunnerRebuildTables' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TTLScriptRunnerRebuildTables'</value>
        public static string TTLScriptRunnerRebuildTables
        {   get { return GetStringValue("TTLScriptRunnerRebuildTables", ""  ); }
            set { SetStringValue("TTLScriptRunnerRebuildTables", value ); } }

        public static bool TTLScriptRunnerRebuildTables_KeyExists
        {   get { return Provider.AppSettings["TTLScriptRunnerRebuildTables"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TTLScriptRunnerRebuildLocation' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TTLScriptRunnerRebuildLocation'</value>
        public static string TTLScriptRunnerRebuildLocation
        {   get { return GetStringValue("TTLScriptRunnerRebuildLocation", ""  ); }
            set { SetStringValue("TTLScriptRunnerRebuildLocation", value ); } }

        public static bool TTLScriptRunnerRebuildLocation_KeyExists
        {   get { return Provider.AppSettings["TTLScriptRunnerRebuildLocation"] != null; }}

        /// <summary>
        /// Represents the configuration key 'TTLScriptRunnerDBSchema' with type 'String'
        /// </summary>
        /// <value>Configuration key name when set in App.config is 'TTLScriptRunnerDBSchema'</value>
        public static string TTLScriptRunnerDBSchema
        {   get { return GetStringValue("TTLScriptRunnerDBSchema", ""  ); }
            set { SetStringValue("TTLScriptRunnerDBSchema", value ); } }

        public static bool TTLScriptRunnerDBSchema_KeyExists
        {   get { return Provider.AppSettings["TTLScriptRunnerDBSchema"] != null; }}

    }
}
