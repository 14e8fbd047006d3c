/*
 * Exposes the RPOS settings as static properties over the application settings store inherited
 * from MxAppSettingsBase. The class has no fields of its own. Every value property except
 * RPOSLocalUserPassword has three parts: a getter that calls GetStringValue, GetBooleanValue or
 * GetIntegerValue with its key and a fallback value, a setter that writes through the matching Set
 * method, and a _KeyExists companion that reads Provider.AppSettings directly. Other classes in
 * the document read several of these values: RPOSHelper reads the service-type mappings and the
 * database delay, and SOSToThirdPartyXML reads the SOS switch.
 */
using Brinofen.Configuration;

namespace Brinofen.POS.RPOS
{
    /// <summary>
    /// Holds only static members, so callers use it through the type name, e.g.
    /// RPOSConfiguration.RPOSProcessSOS.
    /// </summary>
    public sealed class RPOSConfiguration : MxAppSettingsBase
    {
        /// <summary>
        /// Folder that holds the export files. The fallback is an absolute path ending in a
        /// backslash, so an override should keep the same trailing-separator form to stay
        /// consistent with it.
        /// </summary>
        public static string RPOSFilePath
        {
            get { return GetStringValue("RPOSFilePath", @"C:\Program Files\Radiant\Lighthouse\Data\Exports\"); }
            set { SetStringValue("RPOSFilePath", value); }
        }

        /// <summary>
        /// Looks up the raw key instead of going through the getter. A caller can then tell an
        /// absent key apart from one whose stored value happens to equal the fallback. Each
        /// _KeyExists property below follows this same pattern for its own key.
        /// </summary>
        public static bool RPOSFilePath_KeyExists
        {
            get { return (Provider.AppSettings["RPOSFilePath"] != null); }
        }

        /// <summary>
        /// Boolean switch whose fallback is true when read through GetBooleanValue.
        /// </summary>
        public static bool RPOSProcessFilesInSubfolder
        {
            get { return GetBooleanValue("RPOSProcessFilesInSubfolder", true); }
            set { SetBooleanValue("RPOSProcessFilesInSubfolder", value); }
        }

        public static bool RPOSProcessFilesInSubfolder_KeyExists
        {
            get { return (Provider.AppSettings["RPOSProcessFilesInSubfolder"] != null); }
        }

        /// <summary>
        /// Boolean switch; its fallback is true.
        /// </summary>
        public static bool RPOSDecompressSourceFile
        {
            get { return GetBooleanValue("RPOSDecompressSourceFile", true); }
            set { SetBooleanValue("RPOSDecompressSourceFile", value); }
        }

        public static bool RPOSDecompressSourceFile_KeyExists
        {
            get { return (Provider.AppSettings["RPOSDecompressSourceFile"] != null); }
        }

        /// <summary>
        /// Integer count with a fallback of 100.
        /// </summary>
        public static int RPOSHistoricalDaysToProcess
        {
            get { return GetIntegerValue("RPOSHistoricalDaysToProcess", 100); }
            set { SetIntegerValue("RPOSHistoricalDaysToProcess", value); }
        }

        public static bool RPOSHistoricalDaysToProcess_KeyExists
        {
            get { return (Provider.AppSettings["RPOSHistoricalDaysToProcess"] != null); }
        }

        /// <summary>
        /// Integer delay with a fallback of 100. It is one of three delay settings here, alongside
        /// RPOSTransactionProcessDelay (fallback 20) and RPOSDBProcessDelay (fallback 100).
        /// </summary>
        public static int RPOSFileProcessDelay
        {
            get { return GetIntegerValue("RPOSFileProcessDelay", 100); }
            set { SetIntegerValue("RPOSFileProcessDelay", value); }
        }

        public static bool RPOSFileProcessDelay_KeyExists
        {
            get { return (Provider.AppSettings["RPOSFileProcessDelay"] != null); }
        }

        public static int RPOSTransactionProcessDelay
        {
            get { return GetIntegerValue("RPOSTransactionProcessDelay", 20); }
            set { SetIntegerValue("RPOSTransactionProcessDelay", value); }
        }

        public static bool RPOSTransactionProcessDelay_KeyExists
        {
            get { return (Provider.AppSettings["RPOSTransactionProcessDelay"] != null); }
        }

        /// <summary>
        /// RPOSHelper.Submit passes this value to Thread.Sleep after each committed batch, so it is
        /// in milliseconds. A value of 0 only yields the thread. -1 blocks forever, and any other
        /// negative value makes Thread.Sleep throw.
        /// </summary>
        public static int RPOSDBProcessDelay
        {
            get { return GetIntegerValue("RPOSDBProcessDelay", 100); }
            set { SetIntegerValue("RPOSDBProcessDelay", value); }
        }

        public static bool RPOSDBProcessDelay_KeyExists
        {
            get { return (Provider.AppSettings["RPOSDBProcessDelay"] != null); }
        }

        /// <summary>
        /// Integer count with a fallback of 60, the same fallback as RPOSErrorDaysBeforeObsolete.
        /// </summary>
        public static int RPOSArchiveDaysBeforeObsolete
        {
            get { return GetIntegerValue("RPOSArchiveDaysBeforeObsolete", 60); }
            set { SetIntegerValue("RPOSArchiveDaysBeforeObsolete", value); }
        }

        public static bool RPOSArchiveDaysBeforeObsolete_KeyExists
        {
            get { return (Provider.AppSettings["RPOSArchiveDaysBeforeObsolete"] != null); }
        }

        public static int RPOSErrorDaysBeforeObsolete
        {
            get { return GetIntegerValue("RPOSErrorDaysBeforeObsolete", 60); }
            set { SetIntegerValue("RPOSErrorDaysBeforeObsolete", value); }
        }

        public static bool RPOSErrorDaysBeforeObsolete_KeyExists
        {
            get { return (Provider.AppSettings["RPOSErrorDaysBeforeObsolete"] != null); }
        }

        /// <summary>
        /// File-name wildcard pattern with the fallback TranToEI*.xml. The masks below use the same
        /// prefix, star, .xml shape for their own export kinds.
        /// </summary>
        public static string RPOSTranToEIFileMask
        {
            get { return GetStringValue("RPOSTranToEIFileMask", "TranToEI*.xml"); }
            set { SetStringValue("RPOSTranToEIFileMask", value); }
        }

        public static bool RPOSTranToEIFileMask_KeyExists
        {
            get { return (Provider.AppSettings["RPOSTranToEIFileMask"] != null); }
        }

        public static string RPOSSumToEIFileMask
        {
            get { return GetStringValue("RPOSSumToEIFileMask", "SumToEI*.xml"); }
            set { SetStringValue("RPOSSumToEIFileMask", value); }
        }

        public static bool RPOSSumToEIFileMask_KeyExists
        {
            get { return (Provider.AppSettings["RPOSSumToEIFileMask"] != null); }
        }

        public static string RPOSEODToEIFileMask
        {
            get { return GetStringValue("RPOSEODToEIFileMask", "EODToEI*.xml"); }
            set { SetStringValue("RPOSEODToEIFileMask", value); }
        }

        public static bool RPOSEODToEIFileMask_KeyExists
        {
            get { return (Provider.AppSettings["RPOSEODToEIFileMask"] != null); }
        }

        public static string RPOSSumToThirdPartyFileMask
        {
            get { return GetStringValue("RPOSSumToThirdPartyFileMask", "SumToThirdParty*.xml"); }
            set { SetStringValue("RPOSSumToThirdPartyFileMask", value); }
        }

        public static bool RPOSSumToThirdPartyFileMask_KeyExists
        {
            get { return (Provider.AppSettings["RPOSSumToThirdPartyFileMask"] != null); }
        }

        public static string RPOSSOSToEIFileMask
        {
            get { return GetStringValue("RPOSSOSToEIFileMask", "SOSToEI*.xml"); }
            set { SetStringValue("RPOSSOSToEIFileMask", value); }
        }

        public static bool RPOSSOSToEIFileMask_KeyExists
        {
            get { return (Provider.AppSettings["RPOSSOSToEIFileMask"] != null); }
        }

        public static string RPOSSOSToThirdPartyFileMask
        {
            get { return GetStringValue("RPOSSOSToThirdPartyFileMask", "SOSToThirdParty*.xml"); }
            set { SetStringValue("RPOSSOSToThirdPartyFileMask", value); }
        }

        public static bool RPOSSOSToThirdPartyFileMask_KeyExists
        {
            get { return (Provider.AppSettings["RPOSSOSToThirdPartyFileMask"] != null); }
        }

        public static string RPOSReceiptToThirdPartyFileMask
        {
            get { return GetStringValue("RPOSReceiptToThirdPartyFileMask", "ReceiptToThirdParty*.xml"); }
            set { SetStringValue("RPOSReceiptToThirdPartyFileMask", value); }
        }

        public static bool RPOSReceiptToThirdPartyFileMask_KeyExists
        {
            get { return (Provider.AppSettings["RPOSReceiptToThirdPartyFileMask"] != null); }
        }

        /// <summary>
        /// Gates SOSToThirdPartyXML.ProcessSOS. When this is false, that method processes no
        /// SpeedOfService entries and still returns true.
        /// </summary>
        public static bool RPOSProcessSOS
        {
            get { return GetBooleanValue("RPOSProcessSOS", true); }
            set { SetBooleanValue("RPOSProcessSOS", value); }
        }

        public static bool RPOSProcessSOS_KeyExists
        {
            get { return (Provider.AppSettings["RPOSProcessSOS"] != null); }
        }

        /// <summary>
        /// Integer count with a fallback of 20.
        /// </summary>
        public static int RPOSNumberOfFilePerProcess
        {
            get { return GetIntegerValue("RPOSNumberOfFilePerProcess", 20); }
            set { SetIntegerValue("RPOSNumberOfFilePerProcess", value); }
        }

        public static bool RPOSNumberOfFilePerProcess_KeyExists
        {
            get { return (Provider.AppSettings["RPOSNumberOfFilePerProcess"] != null); }
        }

        /// <summary>
        /// Boolean switch; its fallback is true.
        /// </summary>
        public static bool RPOSCompressArchiveFile
        {
            get { return GetBooleanValue("RPOSCompressArchiveFile", true); }
            set { SetBooleanValue("RPOSCompressArchiveFile", value); }
        }

        public static bool RPOSCompressArchiveFile_KeyExists
        {
            get { return (Provider.AppSettings["RPOSCompressArchiveFile"] != null); }
        }

        /// <summary>
        /// Semicolon-separated Name=Number pairs. RPOSHelper.GetServiceFlag compares the number
        /// side with a destination ID and parses the name side as a SalesServiceType, ignoring
        /// case, so each name must be a member of that enum. With the fallback, a destination ID of
        /// 2 yields Delivery, and an ID with no pair yields AllNotUsed.
        /// </summary>
        public static string RPOSServiceTypeMappings
        {
            get { return GetStringValue("RPOSServiceTypeMappings", "CarryOut=0;PickUp=1;Delivery=2;EatIn=3;DriveThru=4;Catering=5;OnlinePickup=6;OnlineDelivery=7;FullService=12;AllNotUsed=9"); }
            set { SetStringValue("RPOSServiceTypeMappings", value); }
        }

        public static bool RPOSServiceTypeMappings_KeyExists
        {
            get { return (Provider.AppSettings["RPOSServiceTypeMappings"] != null); }
        }

        /// <summary>
        /// Uses the same Name=value;Name=value shape as the service-type mappings. The fallback has
        /// a single pair whose name contains a space, so a reader that splits on ';' and then '='
        /// keeps the space inside the name.
        /// </summary>
        public static string RPOSTaxMappings
        {
            get { return GetStringValue("RPOSTaxMappings", "Sales Tax=1000419"); }
            set { SetStringValue("RPOSTaxMappings", value); }
        }

        public static bool RPOSTaxMappings_KeyExists
        {
            get { return (Provider.AppSettings["RPOSTaxMappings"] != null); }
        }

        /// <summary>
        /// Uses the same pair shape; the fallback maps six tender names to the numbers 1 through 6.
        /// </summary>
        public static string RPOSTenderMappings
        {
            get { return GetStringValue("RPOSTenderMappings", "Cash=1;Visa=2;Master=3;GiftCard=4;AMEX=5;Check=6"); }
            set { SetStringValue("RPOSTenderMappings", value); }
        }

        public static bool RPOSTenderMappings_KeyExists
        {
            get { return (Provider.AppSettings["RPOSTenderMappings"] != null); }
        }

        /// <summary>
        /// Uses the same pair shape; the fallback has a single pair.
        /// </summary>
        public static string RPOSPromoMappings
        {
            get { return GetStringValue("RPOSPromoMappings", "Employee Discount=1"); }
            set { SetStringValue("RPOSPromoMappings", value); }
        }

        public static bool RPOSPromoMappings_KeyExists
        {
            get { return (Provider.AppSettings["RPOSPromoMappings"] != null); }
        }

        /// <summary>
        /// Integer with a fallback of 0. Every other integer setting in this class falls back to a
        /// positive number.
        /// </summary>
        public static int RPOSRefundTransactionCount
        {
            get { return GetIntegerValue("RPOSRefundTransactionCount", 0); }
            set { SetIntegerValue("RPOSRefundTransactionCount", value); }
        }

        public static bool RPOSRefundTransactionCount_KeyExists
        {
            get { return (Provider.AppSettings["RPOSRefundTransactionCount"] != null); }
        }

        /// <summary>
        /// The two punch switches have different fallbacks: this one is true, and the
        /// SumToThirdParty one below is false.
        /// </summary>
        public static bool RPOSProcessPunchFromTranToEI
        {
            get { return GetBooleanValue("RPOSProcessPunchFromTranToEI", true); }
            set { SetBooleanValue("RPOSProcessPunchFromTranToEI", value); }
        }

        public static bool RPOSProcessPunchFromTranToEI_KeyExists
        {
            get { return (Provider.AppSettings["RPOSProcessPunchFromTranToEI"] != null); }
        }

        public static bool RPOSProcessPunchFromSumToThirdParty
        {
            get { return GetBooleanValue("RPOSProcessPunchFromSumToThirdParty", false); }
            set { SetBooleanValue("RPOSProcessPunchFromSumToThirdParty", value); }
        }

        public static bool RPOSProcessPunchFromSumToThirdParty_KeyExists
        {
            get { return (Provider.AppSettings["RPOSProcessPunchFromSumToThirdParty"] != null); }
        }

        /// <summary>
        /// Boolean switch with a fallback of true. Its password counterpart is
        /// RPOSLocalUserPassword below.
        /// </summary>
        public static bool RPOSAddOperatorToLocalUser
        {
            get { return GetBooleanValue("RPOSAddOperatorToLocalUser", true); }
            set { SetBooleanValue("RPOSAddOperatorToLocalUser", value); }
        }

        public static bool RPOSAddOperatorToLocalUser_KeyExists
        {
            get { return (Provider.AppSettings["RPOSAddOperatorToLocalUser"] != null); }
        }

        /// <summary>
        /// Read-only: it has no setter and no _KeyExists companion, so this class cannot change it.
        /// </summary>
        public static string RPOSLocalUserPassword
        {
            // The password given to operators added as local users.
            get { return GetStringValue("RPOSLocalUserPassword", "Password"); }
        }

        /// <summary>
        /// The two cashier-close switches have different fallbacks: this one is true, and
        /// RPOSCashierCloseOnSettled is false.
        /// </summary>
        public static bool RPOSCashierCloseFromSumToThirdParty
        {
            get { return GetBooleanValue("RPOSCashierCloseFromSumToThirdParty", true); }
            set { SetBooleanValue("RPOSCashierCloseFromSumToThirdParty", value); }
        }

        public static bool RPOSCashierCloseFromSumToThirdParty_KeyExists
        {
            get { return (Provider.AppSettings["RPOSCashierCloseFromSumToThirdParty"] != null); }
        }

        public static bool RPOSCashierCloseOnSettled
        {
            get { return GetBooleanValue("RPOSCashierCloseOnSettled", false); }
            set { SetBooleanValue("RPOSCashierCloseOnSettled", value); }
        }

        public static bool RPOSCashierCloseOnSettled_KeyExists
        {
            get { return (Provider.AppSettings["RPOSCashierCloseOnSettled"] != null); }
        }
    }
}
