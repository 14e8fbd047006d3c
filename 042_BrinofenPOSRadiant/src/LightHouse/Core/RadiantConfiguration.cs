using System.Linq;
using System.Xml.Serialization;
using Brinofen.Configuration;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// Every setting is a static property over one app-settings key, read through the base class's
    /// typed getters with a fallback default. A getter returns the same value whether the key is
    /// absent or holds that default. Only the matching _KeyExists property tells the two cases
    /// apart.
    /// </summary>
    public sealed class RadiantConfiguration : MxAppSettingsBase
    {
        /// <summary>
        /// The path where the TLD Export XML files are located that this service will "import"
        /// </summary>
        public static string RadiantXMLFilePath
        {
            // The key name is written out separately in the getter, the setter and the _KeyExists
            // property. All three literals must stay identical, or the getter, the setter and the
            // existence check will refer to different entries. This holds for every setting in
            // this class.
            get { return GetStringValue("RadiantXMLFilePath", @"C:\Program Files\Radiant\Lighthouse\Data\Exports\QUAREBEXTran\"); }
            set { SetStringValue("RadiantXMLFilePath", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantXMLFilePath key exists in the App.Config file
        /// </summary>
        public static bool RadiantXMLFilePath_KeyExists
        {
            // Only null counts as absent here, so any non-null value, even an empty one, reports
            // true. Every other _KeyExists property below follows the same rule for its own key.
            get { return Provider.AppSettings["RadiantXMLFilePath"] != null; }
        }
        
        /// <summary>
        /// The path where the TLD PUNCH Export XML files are located that this service will "import"
        /// </summary>
        public static string RadiantPunchXMLFilePath
        {
            get { return GetStringValue("RadiantPunchXMLFilePath", @"C:\Program Files\Radiant\Lighthouse\Data\Exports\QUAREBEXPunch\"); }
            set { SetStringValue("RadiantPunchXMLFilePath", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantPunchXMLFilePath key exists in the App.Config file
        /// </summary>
        public static bool RadiantPunchXMLFilePath_KeyExists
        {
            get { return Provider.AppSettings["RadiantPunchXMLFilePath"] != null; }
        }

        /// <summary>
        /// Service type mappings between Simphony and Radiants data.
        /// (Simphony -> Radiant)
        /// </summary>
        public static string RadiantServiceTypeMappings
        {
            // The value is a list of Name=Value pairs separated by ';'. The left side is the
            // Simphony name and the right side the Radiant name. For example, "TakeOut=CARRY OUT"
            // pairs TakeOut with CARRY OUT. The default holds eight pairs, and several right-hand
            // values contain spaces. A configured value replaces the whole string, so any pair
            // left out of it is no longer present.
            get { return GetStringValue("RadiantServiceTypeMappings", "TakeOut=CARRY OUT;PickUp=PICK UP;Delivery=DELIVERY;EatIn=EAT IN;DriveThru=DRIVE THRU;Catering=CATERING;FullService=FULL SERVE;AltTaxJurisdiction=Alt Tax Jurisdiction"); }
            set { SetStringValue("RadiantServiceTypeMappings", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantServiceTypeMappings key exists in the App.Config file
        /// </summary>
        public static bool RadiantServiceTypeMappings_KeyExists
        {
            get { return Provider.AppSettings["RadiantServiceTypeMappings"] != null; }
        }

        /// <summary>
        /// The number of days in the Simphony database that transactions will be kept before being deleted
        /// </summary>
        public static int RadiantArchiveDaysBeforeObsolete
        {
            // Defaults to 60 days. This class applies no range check, so zero or a negative value
            // is returned as configured.
            get { return GetIntegerValue("RadiantArchiveDaysBeforeObsolete", 60); }
            set { SetIntegerValue("RadiantArchiveDaysBeforeObsolete", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantArchiveDaysBeforeObsolete key exists in the App.Config file.
        /// </summary>
        public static bool RadiantArchiveDaysBeforeObsolete_KeyExists
        {
            get { return Provider.AppSettings["RadiantArchiveDaysBeforeObsolete"] != null; }
        }

        /// <summary>
        /// The number of days in the Simphony database that error transactions will be kept before being deleted
        /// </summary>
        public static int RadiantErrorDaysBeforeObsolete
        {
            // Error retention has its own key and also defaults to 60 days. Changing
            // RadiantArchiveDaysBeforeObsolete has no effect on this value.
            get { return GetIntegerValue("RadiantErrorDaysBeforeObsolete", 60); }
            set { SetIntegerValue("RadiantErrorDaysBeforeObsolete", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantErrorDaysBeforeObsolete key exists in the App.Config file.
        /// </summary>
        public static bool RadiantErrorDaysBeforeObsolete_KeyExists
        {
            get { return Provider.AppSettings["RadiantErrorDaysBeforeObsolete"] != null; }
        }

        /// <summary>
        /// The number of files to process in one pass of the Radiant Export processing
        /// </summary>
        public static int RadiantNumberOfFilePerProcess
        {
            // Defaults to 20 files per pass. This class enforces no range, so zero or a negative
            // value passes through unchanged.
            get { return GetIntegerValue("RadiantNumberOfFilePerProcess", 20); }
            set { SetIntegerValue("RadiantNumberOfFilePerProcess", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantNumberOfFilePerProcess key exists in the App.Config file.
        /// </summary>
        public static bool RadiantNumberOfFilePerProcess_KeyExists
        {
            get { return Provider.AppSettings["RadiantNumberOfFilePerProcess"] != null; }
        }

        /// <summary>
        /// Returns TRUE/FALSE if the original source data should be sent with Simphony transactions for debugging purposes.
        /// At customer sites, this will land in the Excel spreadsheet when Brinofen POS transactiosn are viewed at the POS.
        /// </summary>
        public static bool SendOriginalSourceData
        {
            get { return GetBooleanValue("SendOriginalSourceData", false); }
            set { SetBooleanValue("SendOriginalSourceData", value); }
        }

        /// <summary>
        /// Returns TRUE if the SendOriginalSourceData key exists in the App.Config file.
        /// </summary>
        public static bool SendOriginalSourceData_KeyExists
        {
            get { return Provider.AppSettings["SendOriginalSourceData"] != null; }
        }

        /// <summary>
        /// Number of days of history to process
        /// </summary>
        public static int RadiantHistoricalDaysToProcess
        {
            // Defaults to 100, which is larger than the 60-day retention defaults above. The
            // values are configured independently, and this class does not relate them.
            get { return GetIntegerValue("RadiantHistoricalDaysToProcess", 100); }
            set { SetIntegerValue("RadiantHistoricalDaysToProcess", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantHistoricalDaysToProcess key exists in the App.Config file.
        /// </summary>
        public static bool RadiantHistoricalDaysToProcess_KeyExists
        {
            get { return Provider.AppSettings["RadiantHistoricalDaysToProcess"] != null; }
        }

        /// <summary>
        /// Delay used when processing files
        /// </summary>
        public static int RadiantFileProcessDelay
        {
            // The default is 100, and no unit is applied or checked here. The three delay settings
            // are separate keys with different defaults: 100 here, 20 for transactions and 100 for
            // database work.
            get { return GetIntegerValue("RadiantFileProcessDelay", 100); }
            set { SetIntegerValue("RadiantFileProcessDelay", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantFileProcessDelay key exists in the App.Config file.
        /// </summary>
        public static bool RadiantFileProcessDelay_KeyExists
        {
            get { return Provider.AppSettings["RadiantFileProcessDelay"] != null; }
        }

        /// <summary>
        /// Delay used when processing transactions
        /// </summary>
        public static int RadiantTransactionProcessDelay
        {
            // Defaults to 20, unlike the file and database delays, which default to 100.
            get { return GetIntegerValue("RadiantTransactionProcessDelay", 20); }
            set { SetIntegerValue("RadiantTransactionProcessDelay", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantTransactionProcessDelay key exists in the App.Config file.
        /// </summary>
        public static bool RadiantTransactionProcessDelay_KeyExists
        {
            get { return Provider.AppSettings["RadiantTransactionProcessDelay"] != null; }
        }

        /// <summary>
        /// Delay used when processing database work
        /// </summary>
        public static int RadiantDBProcessDelay
        {
            get { return GetIntegerValue("RadiantDBProcessDelay", 100); }
            set { SetIntegerValue("RadiantDBProcessDelay", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantDBProcessDelay key exists in the App.Config file.
        /// </summary>
        public static bool RadiantDBProcessDelay_KeyExists
        {
            get { return Provider.AppSettings["RadiantDBProcessDelay"] != null; }
        }

        /// <summary>
        /// Option to process LiteSum exports
        /// </summary>
        public static bool RadiantProcessLiteSum
        {
            get { return GetBooleanValue("RadiantProcessLiteSum", true); }
            set { SetBooleanValue("RadiantProcessLiteSum", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantProcessLiteSum key exists in the App.Config file.
        /// </summary>
        public static bool RadiantProcessLiteSum_KeyExists
        {
            get { return Provider.AppSettings["RadiantProcessLiteSum"] != null; }
        }

        /// <summary>
        /// Option to process SOS exports
        /// </summary>
        public static bool RadiantProcessSOS
        {
            get { return GetBooleanValue("RadiantProcessSOS", true); }
            set { SetBooleanValue("RadiantProcessSOS", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantProcessSOS key exists in the App.Config file.
        /// </summary>
        public static bool RadiantProcessSOS_KeyExists
        {
            get { return Provider.AppSettings["RadiantProcessSOS"] != null; }
        }

        /// <summary>
        /// The path where the LiteSum Export XML files are located that this service will "import"
        /// </summary>
        public static string RadiantLiteSumXMLFilePath
        {
            get { return GetStringValue("RadiantLiteSumXMLFilePath", @"C:\Program Files\Radiant\Lighthouse\Data\Exports\QUAREBEXSum\"); }
            set { SetStringValue("RadiantLiteSumXMLFilePath", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantLiteSumXMLFilePath key exists in the App.Config file
        /// </summary>
        public static bool RadiantLiteSumXMLFilePath_KeyExists
        {
            get { return Provider.AppSettings["RadiantLiteSumXMLFilePath"] != null; }
        }

        /// <summary>
        /// The path where the SOS Export XML files are located that this service will "import"
        /// </summary>
        public static string RadiantSOSXMLFilePath
        {
            get { return GetStringValue("RadiantSOSXMLFilePath", @"C:\Program Files\Radiant\Lighthouse\Data\Exports\CFASOS\"); }
            set { SetStringValue("RadiantSOSXMLFilePath", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantSOSXMLFilePath key exists in the App.Config file
        /// </summary>
        public static bool RadiantSOSXMLFilePath_KeyExists
        {
            get { return Provider.AppSettings["RadiantSOSXMLFilePath"] != null; }
        }

        /// <summary>
        /// Options to generate cashier close from Radiant LiteSum instead of Radiant TLD 
        /// </summary>
        public static bool RadiantCashierCloseFormLiteSum
        {
            // This flag and RadiantCashierCloseFormTLD are read from separate keys and are
            // independent. Nothing here keeps them mutually exclusive, so both can be true or both
            // false at once. With the defaults (true here, false there), cashier close comes from
            // LiteSum.
            get { return GetBooleanValue("RadiantCashierCloseFormLiteSum", true); }
            set { SetBooleanValue("RadiantCashierCloseFormLiteSum", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantCashierCloseFormLiteSum key exists in the App.Config file.
        /// </summary>
        public static bool RadiantCashierCloseFormLiteSum_KeyExists
        {
            get { return Provider.AppSettings["RadiantCashierCloseFormLiteSum"] != null; }
        }


        /// <summary>
        /// Options to generate cashier close from Radiant TLD instead of Radiant LiteSum 
        /// </summary>
        public static bool RadiantCashierCloseFormTLD
        {
            // This is the counterpart of RadiantCashierCloseFormLiteSum and defaults to false, the
            // opposite of that flag. Changing one key never changes the other, so a switch to TLD
            // needs both keys set.
            get { return GetBooleanValue("RadiantCashierCloseFormTLD", false); }
            set { SetBooleanValue("RadiantCashierCloseFormTLD", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantCashierCloseFormTLD key exists in the App.Config file.
        /// </summary>
        public static bool RadiantCashierCloseFormTLD_KeyExists
        {
            get { return Provider.AppSettings["RadiantCashierCloseFormTLD"] != null; }
        }


        /// <summary>
        /// Options to nag out the cashier close event after we have tld
        /// </summary>
        public static bool RadiantLiteSumCashierCloseAfterTLD
        {
            // This defaults to false and is read independently of the two cashier-close source
            // flags above. It takes no value from them.
            get { return GetBooleanValue("RadiantLiteSumCashierCloseAfterTLD", false); }
            set { SetBooleanValue("RadiantLiteSumCashierCloseAfterTLD", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantLiteSumCashierCloseAfterTLD key exists in the App.Config file.
        /// </summary>
        public static bool RadiantLiteSumCashierCloseAfterTLD_KeyExists
        {
            get { return Provider.AppSettings["RadiantLiteSumCashierCloseAfterTLD"] != null; }
        }


        /// <summary>
        /// Option to auto generate SOD on receive TLD
        /// </summary>
        public static bool RadiantAutoGenerateSODFromTLD
        {
            // Both this flag and RadiantAutoGenerateSODEODFromLiteSum default to true. Nothing
            // here makes the two sources exclusive, so with the defaults both are enabled.
            get { return GetBooleanValue("RadiantAutoGenerateSODFromTLD", true); }
            set { SetBooleanValue("RadiantAutoGenerateSODFromTLD", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantAutoGenerateSODFromTLD key exists in the App.Config file.
        /// </summary>
        public static bool RadiantAutoGenerateSODFromTLD_KeyExists
        {
            get { return Provider.AppSettings["RadiantAutoGenerateSODFromTLD"] != null; }
        }


        /// <summary>
        /// Option to auto generate SOD and EOD on receive LiteSum
        /// </summary>
        public static bool RadiantAutoGenerateSODEODFromLiteSum
        {
            // This defaults to true together with RadiantAutoGenerateSODFromTLD and
            // RadiantGenerateEODFromTLDCheckSum. With the defaults, SOD and EOD generation are
            // enabled from both sources.
            get { return GetBooleanValue("RadiantAutoGenerateSODEODFromLiteSum", true); }
            set { SetBooleanValue("RadiantAutoGenerateSODEODFromLiteSum", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantAutoGenerateSODEODFromLiteSum key exists in the App.Config file.
        /// </summary>
        public static bool RadiantAutoGenerateSODEODFromLiteSum_KeyExists
        {
            get { return Provider.AppSettings["RadiantAutoGenerateSODEODFromLiteSum"] != null; }
        }
       
        /// <summary>
        /// Option to generate EOD from TLD or Check Sum
        /// </summary>
        public static bool RadiantGenerateEODFromTLDCheckSum
        {
            // Defaults to true and is read independently of RadiantAutoGenerateSODEODFromLiteSum,
            // which is also true by default.
            get { return GetBooleanValue("RadiantGenerateEODFromTLDCheckSum", true); }
            set { SetBooleanValue("RadiantGenerateEODFromTLDCheckSum", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantGenerateEODFromTLDCheckSum key exists in the App.Config file.
        /// </summary>
        public static bool RadiantGenerateEODFromTLDCheckSum_KeyExists
        {
            get { return Provider.AppSettings["RadiantGenerateEODFromTLDCheckSum"] != null; }
        }

        /// <summary>
        /// Option to process gift card sales only transactions as non-sales transactions
        /// </summary>
        public static bool RadiantGiftCardSalesAsNonSales
        {
            // Defaults to false. It is a separate key from
            // RadiantTLDTransactionCountIncludesGiftCardOnlyTransactions, and setting one never
            // sets the other.
            get { return GetBooleanValue("RadiantGiftCardSalesAsNonSales", false); }
            set { SetBooleanValue("RadiantGiftCardSalesAsNonSales", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantGiftCardSalesAsNonSales key exists in the App.Config file.
        /// </summary>
        public static bool RadiantGiftCardSalesAsNonSales_KeyExists
        {
            get { return Provider.AppSettings["RadiantGiftCardSalesAsNonSales"] != null; }
        }

        /// <summary>
        /// Number of Checksum files to process per pass
        /// </summary>
        public static int RadiantNumberOfCheckSumFilePerProcess
        {
            // The Checksum, LiteSum and SOS batch sizes each have their own key and all default to
            // 20. Changing RadiantNumberOfFilePerProcess does not change any of them.
            get { return GetIntegerValue("RadiantNumberOfCheckSumFilePerProcess", 20); }
            set { SetIntegerValue("RadiantNumberOfCheckSumFilePerProcess", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantNumberOfCheckSumFilePerProcess key exists in the App.Config file.
        /// </summary>
        public static bool RadiantNumberOfCheckSumFilePerProcess_KeyExists
        {
            get { return Provider.AppSettings["RadiantNumberOfCheckSumFilePerProcess"] != null; }
        }

        /// <summary>
        /// Number of LiteSum files to process per pass
        /// </summary>
        public static int RadiantNumberOfLiteSumFilePerProcess
        {
            get { return GetIntegerValue("RadiantNumberOfLiteSumFilePerProcess", 20); }
            set { SetIntegerValue("RadiantNumberOfLiteSumFilePerProcess", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantNumberOfLiteSumFilePerProcess key exists in the App.Config file.
        /// </summary>
        public static bool RadiantNumberOfLiteSumFilePerProcess_KeyExists
        {
            get { return Provider.AppSettings["RadiantNumberOfLiteSumFilePerProcess"] != null; }
        }

        /// <summary>
        /// Number of SOS files to process per pass
        /// </summary>
        public static int RadiantNumberOfSOSFilePerProcess
        {
            get { return GetIntegerValue("RadiantNumberOfSOSFilePerProcess", 20); }
            set { SetIntegerValue("RadiantNumberOfSOSFilePerProcess", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantNumberOfSOSFilePerProcess key exists in the App.Config file.
        /// </summary>
        public static bool RadiantNumberOfSOSFilePerProcess_KeyExists
        {
            get { return Provider.AppSettings["RadiantNumberOfSOSFilePerProcess"] != null; }
        }

        /// <summary>
        /// TLD Export file mask
        /// </summary>
        public static string RadiantTLDExportXMLFileMask
        {
            // "*" matches any run of characters. This mask therefore takes any name that starts
            // with "TranExport_2" and ends in ".xml".
            get { return GetStringValue("RadiantTLDExportXMLFileMask", "TranExport_2*.xml"); }
            set { SetStringValue("RadiantTLDExportXMLFileMask", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantTLDExportXMLFileMask key exists in the App.Config file
        /// </summary>
        public static bool RadiantTLDExportXMLFileMask_KeyExists
        {
            get { return Provider.AppSettings["RadiantTLDExportXMLFileMask"] != null; }
        }
        
        /// <summary>
        /// TLD Export resend file mask
        /// </summary>
        public static string RadiantTLDExportResendXMLFileMask
        {
            // The default resend mask does not overlap the regular TLD mask "TranExport_2*.xml". A
            // resend name has "C" after "TranExport_" where the regular mask needs "2", so no file
            // matches both with the defaults. An edit to either mask should keep them apart, or
            // one file could be picked up by both.
            get { return GetStringValue("RadiantTLDExportResendXMLFileMask", "TranExport_Closed_2*.xml"); }
            set { SetStringValue("RadiantTLDExportResendXMLFileMask", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantTLDExportResendXMLFileMask key exists in the App.Config file
        /// </summary>
        public static bool RadiantTLDExportResendXMLFileMask_KeyExists
        {
            get { return Provider.AppSettings["RadiantTLDExportResendXMLFileMask"] != null; }
        }

        /// <summary>
        /// CheckSum Export file mask
        /// </summary>
        public static string RadiantChecksumExportXMLFileMask
        {
            get { return GetStringValue("RadiantChecksumExportXMLFileMask", "ExportChecksum_2*.xml"); }
            set { SetStringValue("RadiantChecksumExportXMLFileMask", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantChecksumExportXMLFileMask key exists in the App.Config file
        /// </summary>
        public static bool RadiantChecksumExportXMLFileMask_KeyExists
        {
            get { return Provider.AppSettings["RadiantChecksumExportXMLFileMask"] != null; }
        }
        
        /// <summary>
        /// Check Sum Export resend file mask
        /// </summary>
        public static string RadiantChecksumExportResendXMLFileMask
        {
            // The same separation holds here. "ExportChecksum_RESEND_2*.xml" has "R" after
            // "ExportChecksum_", which the regular mask "ExportChecksum_2*.xml" rejects. Keep the
            // two masks from overlapping when either is configured.
            get { return GetStringValue("RadiantChecksumExportResendXMLFileMask", "ExportChecksum_RESEND_2*.xml"); }
            set { SetStringValue("RadiantChecksumExportResendXMLFileMask", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantChecksumExportResendXMLFileMask key exists in the App.Config file
        /// </summary>
        public static bool RadiantChecksumExportResendXMLFileMask_KeyExists
        {
            get { return Provider.AppSettings["RadiantChecksumExportResendXMLFileMask"] != null; }
        }

        /// <summary>
        /// Lite Sum Open Export file mask
        /// </summary>
        public static string RadiantLiteSumExportOpenXMLFileMask
        {
            // The Open and Closed LiteSum masks differ only in the fixed word after
            // "LiteSumToThirdParty_". That word alone keeps the two sets of files apart.
            get { return GetStringValue("RadiantLiteSumExportOpenXMLFileMask", "LiteSumToThirdParty_Open_*.XML"); }
            set { SetStringValue("RadiantLiteSumExportOpenXMLFileMask", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantLiteSumExportOpenXMLFileMask key exists in the App.Config file
        /// </summary>
        public static bool RadiantLiteSumExportOpenXMLFileMask_KeyExists
        {
            get { return Provider.AppSettings["RadiantLiteSumExportOpenXMLFileMask"] != null; }
        }

        /// <summary>
        /// Lite Sum Closed Export file mask
        /// </summary>
        public static string RadiantLiteSumExportClosedXMLFileMask
        {
            // This mask must stay distinct from the Open mask above, or the same file would match
            // both.
            get { return GetStringValue("RadiantLiteSumExportClosedXMLFileMask", "LiteSumToThirdParty_Closed_*.XML"); }
            set { SetStringValue("RadiantLiteSumExportClosedXMLFileMask", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantLiteSumExportClosedXMLFileMask key exists in the App.Config file
        /// </summary>
        public static bool RadiantLiteSumExportClosedXMLFileMask_KeyExists
        {
            get { return Provider.AppSettings["RadiantLiteSumExportClosedXMLFileMask"] != null; }
        }

        /// <summary>
        /// SOS Export file mask
        /// </summary>
        public static string RadiantSOSExportXMLFileMask
        {
            get { return GetStringValue("RadiantSOSExportXMLFileMask", "SOSToThirdParty_*.XML"); }
            set { SetStringValue("RadiantSOSExportXMLFileMask", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantSOSExportXMLFileMask key exists in the App.Config file
        /// </summary>
        public static bool RadiantSOSExportXMLFileMask_KeyExists
        {
            get { return Provider.AppSettings["RadiantSOSExportXMLFileMask"] != null; }
        }
        

        /// <summary>
        /// Option to include gift card only transactions in the TLD transaction count
        /// </summary>
        public static bool RadiantTLDTransactionCountIncludesGiftCardOnlyTransactions
        {
            // Defaults to false and is independent of RadiantGiftCardSalesAsNonSales.
            get { return GetBooleanValue("RadiantTLDTransactionCountIncludesGiftCardOnlyTransactions", false); }
            set { SetBooleanValue("RadiantTLDTransactionCountIncludesGiftCardOnlyTransactions", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantTLDTransactionCountIncludesGiftCardOnlyTransactions key exists in the App.Config file.
        /// </summary>
        public static bool RadiantTLDTransactionCountIncludesGiftCardOnlyTransactions_KeyExists
        {
            get { return Provider.AppSettings["RadiantTLDTransactionCountIncludesGiftCardOnlyTransactions"] != null; }
        }

        /// <summary>
        /// Compress (Zip or GZip) files from Litesums before archiving/moving into the archive directory.
        /// </summary>
        public static bool RadiantCompressArchiveLiteSum
        {
            // The LiteSum, SOS and TLD compression flags are separate keys. Each defaults to true
            // and each must be turned off on its own.
            get { return GetBooleanValue("RadiantCompressArchiveLiteSum", true); }
            set { SetBooleanValue("RadiantCompressArchiveLiteSum", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantCompressArchiveLiteSum key exists in the App.Config file.
        /// </summary>
        public static bool RadiantCompressArchiveLiteSum_KeyExists
        {
            get { return Provider.AppSettings["RadiantCompressArchiveLiteSum"] != null; }
        }

        /// <summary>
        /// Compress (Zip or GZip) files from SOS before archiving/moving into the archive directory.
        /// </summary>
        public static bool RadiantCompressArchiveSOS
        {
            get { return GetBooleanValue("RadiantCompressArchiveSOS", true); }
            set { SetBooleanValue("RadiantCompressArchiveSOS", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantCompressArchiveSOS key exists in the App.Config file.
        /// </summary>
        public static bool RadiantCompressArchiveSOS_KeyExists
        {
            get { return Provider.AppSettings["RadiantCompressArchiveSOS"] != null; }
        }


        /// <summary>
        /// Compress (Zip or GZip) files from TLD before archiving/moving into the archive directory.
        /// </summary>
        public static bool RadiantCompressArchiveTLD
        {
            get { return GetBooleanValue("RadiantCompressArchiveTLD", true); }
            set { SetBooleanValue("RadiantCompressArchiveTLD", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantCompressArchiveTLD key exists in the App.Config file.
        /// </summary>
        public static bool RadiantCompressArchiveTLD_KeyExists
        {
            get { return Provider.AppSettings["RadiantCompressArchiveTLD"] != null; }
        }


        /// <summary>
        /// Validate TLD structure. Log as error if the structure is not valid.
        /// </summary>
        public static bool RadiantValidateTLD
        {
            get { return GetBooleanValue("RadiantValidateTLD", true); }
            set { SetBooleanValue("RadiantValidateTLD", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantValidateTLD key exists in the App.Config file.
        /// </summary>
        public static bool RadiantValidateTLD_KeyExists
        {
            get { return Provider.AppSettings["RadiantValidateTLD"] != null; }
        }

        /// <summary>
        /// Process Condiment as menu item modifier
        /// </summary>
        public static bool RadiantTLDProcessCondimentAsItemModifier
        {
            // Defaults to false, so condiments are not treated as item modifiers unless the key is
            // set.
            get { return GetBooleanValue("RadiantTLDProcessCondimentAsItemModifier", false); }
            set { SetBooleanValue("RadiantTLDProcessCondimentAsItemModifier", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantTLDProcessCondimentAsItemModifier key exists in the App.Config file.
        /// </summary>
        public static bool RadiantTLDProcessCondimentAsItemModifier_KeyExists
        {
            get { return Provider.AppSettings["RadiantTLDProcessCondimentAsItemModifier"] != null; }
        }

        /// <summary>
        /// Adjust transaction business where the transaction occurs after the last cashier event but before the start of business day.
        /// </summary>
        public static bool RadiantAdjustTransactionTimeForBusinessDay
        {
            get { return GetBooleanValue("RadiantAdjustTransactionTimeForBusinessDay", true); }
            set { SetBooleanValue("RadiantAdjustTransactionTimeForBusinessDay", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantAdjustTransactionTimeForBusinessDay key exists in the App.Config file.
        /// </summary>
        public static bool RadiantAdjustTransactionTimeForBusinessDay_KeyExists
        {
            get { return Provider.AppSettings["RadiantAdjustTransactionTimeForBusinessDay"] != null; }
        }

        /// <summary>
        /// The name of the payment tender when a card is declined offline and the credit account can't make the payment.
        /// </summary>
        public static string RadiantOfflineCreditDeclinedName
        {
            get { return GetStringValue("RadiantOfflineCreditDeclinedName", "Offline Credit Declined"); }
            set { SetStringValue("RadiantOfflineCreditDeclinedName", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantOfflineCreditDeclinedName exists in the App.Config file.
        /// </summary>
        public static bool RadiantOfflineCreditDeclinedName_KeyExists
        {
            get { return Provider.AppSettings["RadiantOfflineCreditDeclinedName"] != null; }
        }

        /// <summary>
        /// Boolean option stored under the key of the same name, falling back to true when the key
        /// is absent.
        /// </summary>
        public static bool RadiantTLDReexportOnChecksumMismatch
        {
            get { return GetBooleanValue("RadiantTLDReexportOnChecksumMismatch", true); }
            set { SetBooleanValue("RadiantTLDReexportOnChecksumMismatch", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantTLDReexportOnChecksumMismatch key exists in the App.Config file.
        /// </summary>
        public static bool RadiantTLDReexportOnChecksumMismatch_KeyExists
        {
            get { return Provider.AppSettings["RadiantTLDReexportOnChecksumMismatch"] != null; }
        }

        /// <summary>
        /// The command to call to ReExport TLD file/files via external process RPOSLink.exe.
        /// </summary>
        public static string RadiantTLDReexportCommand
        {
            // The "{0}" in the default marks where an argument goes in the command text. A
            // configured command should keep that placeholder in the right position.
            get { return GetStringValue("RadiantTLDReexportCommand", @"RPOSLink.exe perform_export TranXMLToThirdParty {0}"); }
            set { SetStringValue("RadiantTLDReexportCommand", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantTLDReexportCommand key exists in the App.Config file.
        /// </summary>
        public static bool RadiantTLDReexportCommand_KeyExists
        {
            get { return Provider.AppSettings["RadiantTLDReexportCommand"] != null; }
        }

        /// <summary>
        /// Option to process Fault Tolerant shifts
        /// </summary>
        public static bool RadiantProcessFaultTolerantShifts
        {
            get { return GetBooleanValue("RadiantProcessFaultTolerantShifts", true); }
            set { SetBooleanValue("RadiantProcessFaultTolerantShifts", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantProcessFaultTolerantShifts key exists in the App.Config file.
        /// </summary>
        public static bool RadiantProcessFaultTolerantShifts_KeyExists
        {
            get { return Provider.AppSettings["RadiantProcessFaultTolerantShifts"] != null; }
        }

        /// <summary>
        /// Skip a TLD item if it doesn't have an ItemExternalCode
        /// </summary>
        public static bool RadiantSkipItemWithNoExternalID
        {
            // Defaults to true. This flag and RadiantPluCodePrefixForItemWithNoExternalID are
            // separate keys, and this class does not tie one to the other.
            get { return GetBooleanValue("RadiantSkipItemWithNoExternalID", true); }
            set { SetBooleanValue("RadiantSkipItemWithNoExternalID", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantSkipItemWithNoExternalID key exists in the App.Config file.
        /// </summary>
        public static bool RadiantSkipItemWithNoExternalID_KeyExists
        {
            get { return Provider.AppSettings["RadiantSkipItemWithNoExternalID"] != null; }
        }

        /// <summary>
        /// PLU code prefix for an item with no external ID
        /// </summary>
        public static string RadiantPluCodePrefixForItemWithNoExternalID
        {
            // The default prefix is "C-". A configured value replaces it as a whole.
            get { return GetStringValue("RadiantPluCodePrefixForItemWithNoExternalID", "C-"); }
            set { SetStringValue("RadiantPluCodePrefixForItemWithNoExternalID", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantPluCodePrefixForItemWithNoExternalID key exists in the App.Config file.
        /// </summary>
        public static bool RadiantPluCodePrefixForItemWithNoExternalID_KeyExists
        {
            get { return Provider.AppSettings["RadiantPluCodePrefixForItemWithNoExternalID"] != null; }
        }

        /// <summary>
        /// Enable the file watcher to constantly look for new files
        /// </summary>
        public static bool RadiantEnableFileWatcher
        {
            get { return GetBooleanValue("RadiantEnableFileWatcher", true); }
            set { SetBooleanValue("RadiantEnableFileWatcher", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantEnableFileWatcher key exists in the App.Config file.
        /// </summary>
        public static bool RadiantEnableFileWatcher_KeyExists
        {
            get { return Provider.AppSettings["RadiantEnableFileWatcher"] != null; }
        }

        /// <summary>
        /// Limit of files handled by the file watcher
        /// </summary>
        public static int RadiantFileWatcherFileLimit
        {
            // Defaults to 20, the same as RadiantNumberOfFilePerProcess, but it is a separate key.
            // Changing either one leaves the other as it was.
            get { return GetIntegerValue("RadiantFileWatcherFileLimit", 20); }
            set { SetIntegerValue("RadiantFileWatcherFileLimit", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantFileWatcherFileLimit key exists in the App.Config file.
        /// </summary>
        public static bool RadiantFileWatcherFileLimit_KeyExists
        {
            get { return Provider.AppSettings["RadiantFileWatcherFileLimit"] != null; }
        }

        /// <summary>
        /// Menu Item Definition export XML file path
        /// </summary>
        public static string RadiantDefOrderXMLFilePath
        {
            get { return GetStringValue("RadiantDefOrderXMLFilePath", @"C:\Program Files\Radiant\Lighthouse\Data\Exports\QUAREBEXDefOrder\"); }
            set { SetStringValue("RadiantDefOrderXMLFilePath", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantDefOrderXMLFilePath key exists in the App.Config file
        /// </summary>
        public static bool RadiantDefOrderXMLFilePath_KeyExists
        {
            get { return Provider.AppSettings["RadiantDefOrderXMLFilePath"] != null; }
        }

        /// <summary>
        /// Menu Item Definition export file mask
        /// </summary>
        public static string RadiantDefOrderExportXMLFileMask
        {
            // "*" matches any run of characters between "DefOrderExport_" and ".xml".
            get { return GetStringValue("RadiantDefOrderExportXMLFileMask", "DefOrderExport_*.xml"); }
            set { SetStringValue("RadiantDefOrderExportXMLFileMask", value); }
        }

        /// <summary>
        /// Returns TRUE if the RadiantDefOrderExportXMLFileMask key exists in the App.Config file
        /// </summary>
        public static bool RadiantDefOrderExportXMLFileMask_KeyExists
        {
            get { return Provider.AppSettings["RadiantDefOrderExportXMLFileMask"] != null; }
        }
    }
}
