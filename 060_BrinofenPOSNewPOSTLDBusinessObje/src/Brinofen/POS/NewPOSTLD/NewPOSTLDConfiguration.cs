/*
 * Exposes a set of NewPOS and NewPOSTLD settings as static typed properties over the app-settings
 * store reached through MxAppSettingsBase. Each setting is a pair of members. The first is a
 * read-write property that calls the base class's boolean, integer or string Get/Set helper with a
 * fixed key, and on reads also passes a fallback value. The second is a read-only _KeyExists
 * property that looks up the same key directly in MxAppSettingsBase.Provider.AppSettings and
 * compares the entry with null. No fields or cached values live here, so every read and write goes
 * through the base class each time, and all callers in the process share whatever that provider
 * holds.
 */
using Brinofen.Configuration;

namespace Brinofen.POS.NewPOSTLD
{
    /// <summary>
    /// Sealed and built only from static properties, so callers reach every setting through the
    /// class name and never need an instance.
    /// </summary>
    public sealed class NewPOSTLDConfiguration : MxAppSettingsBase
    {
        /// <summary>
        /// In every pair, the key text matches the property name exactly. The same literal appears
        /// three times: in the getter, in the setter and in the _KeyExists lookup. Renaming a
        /// setting means changing all three together, or the typed property and the existence check
        /// will look at different entries.
        /// </summary>
        public static bool NewPOSTLDGatewayEnabled
		{
			get { return GetBooleanValue("NewPOSTLDGatewayEnabled", false); }
			// The setter hands the value to the helper for the same type the getter uses, under
			// the same key, so a later read goes back through that one entry.
			set { SetBooleanValue("NewPOSTLDGatewayEnabled", value); }
		}
		/// <summary>
		/// Bypasses the typed helper and reads Provider.AppSettings directly. It is true only when
		/// an entry under the key is non-null, which lets a caller learn whether the key is
		/// present. A false result from the getter does not show that by itself.
		/// </summary>
		public static bool NewPOSTLDGatewayEnabled_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDGatewayEnabled"] != null);
			}
		}

		/// <summary>
		/// An integer with a fallback of 5. No unit is applied or checked here, so the meaning of
		/// the number is set wherever it is read.
		/// </summary>
		public static int NewPOSTLDPollInterval
		{
			get { return GetIntegerValue("NewPOSTLDPollInterval", 5); }
			set { SetIntegerValue("NewPOSTLDPollInterval", value); }
		}
		public static bool NewPOSTLDPollInterval_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDPollInterval"] != null);
			}
		}

		/// <summary>
		/// Kept as a string rather than a date, with a year-month-day formatted fallback. This
		/// property does no parsing of its own, so a badly formed value surfaces only where a
		/// caller converts it.
		/// </summary>
		public static string NewPOSTLDDoNotProcessBefore
		{
			get { return GetStringValue("NewPOSTLDDoNotProcessBefore", "2000-01-01"); }
			set { SetStringValue("NewPOSTLDDoNotProcessBefore", value); }
		}
		public static bool NewPOSTLDDoNotProcessBefore_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDDoNotProcessBefore"] != null);
			}
		}

		/// <summary>
		/// The fallback is written as semicolon-separated Name=Name pairs, three of them, for
		/// example CarryOut=TakeOut. This class stores and returns the text without splitting it,
		/// so a configured value should keep that shape for any reader that expects it.
		/// </summary>
		public static string NewPOSTLDServiceTypeMappings
		{
			get { return GetStringValue("NewPOSTLDServiceTypeMappings", "CarryOut=TakeOut;EatIn=EatIn;Delivery=Other"); }
			set { SetStringValue("NewPOSTLDServiceTypeMappings", value); }
		}
		public static bool NewPOSTLDServiceTypeMappings_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDServiceTypeMappings"] != null);
			}
		}

		/// <summary>
		/// The fallback is an absolute Windows folder path ending in a backslash. Nothing here
		/// checks that a configured folder exists or that the trailing separator is kept. If file
		/// names are joined straight onto it, keep that separator.
		/// </summary>
		public static string NewPOSTLDXMLFilePath
		{
			get { return GetStringValue("NewPOSTLDXMLFilePath", @"C:\Program Files\ObleTia\XML\"); }
			set { SetStringValue("NewPOSTLDXMLFilePath", value); }
		}
		public static bool NewPOSTLDXMLFilePath_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDXMLFilePath"] != null);
			}
		}

		/// <summary>
		/// The archive and error ages both fall back to 60 but use separate keys. Changing one
		/// leaves the other at its own configured or fallback value.
		/// </summary>
		public static int NewPOSTLDArchiveDaysBeforeObsolete
		{
			get { return GetIntegerValue("NewPOSTLDArchiveDaysBeforeObsolete", 60); }
			set { SetIntegerValue("NewPOSTLDArchiveDaysBeforeObsolete", value); }
		}
		public static bool NewPOSTLDArchiveDaysBeforeObsolete_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDArchiveDaysBeforeObsolete"] != null);
			}
		}

		public static int NewPOSTLDErrorDaysBeforeObsolete
		{
			get { return GetIntegerValue("NewPOSTLDErrorDaysBeforeObsolete", 60); }
			set { SetIntegerValue("NewPOSTLDErrorDaysBeforeObsolete", value); }
		}
		public static bool NewPOSTLDErrorDaysBeforeObsolete_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDErrorDaysBeforeObsolete"] != null);
			}
		}

		/// <summary>
		/// The fallback is a wildcard search mask. It is plain text here and acts as a filter only
		/// where a caller applies it to a directory listing.
		/// </summary>
		public static string NewPOSTLDXMLFileMask
		{
			get { return GetStringValue("NewPOSTLDXMLFileMask", "*.xml"); }
			set { SetStringValue("NewPOSTLDXMLFileMask", value); }
		}
		public static bool NewPOSTLDXMLFileMask_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDXMLFileMask"] != null);
			}
		}

		/// <summary>
		/// A count with a fallback of 20. Only the key and the fallback go to the integer helper,
		/// so zero or negative values are not rejected in this class.
		/// </summary>
		public static int NewPOSTLDNumberOfFilePerProcess
		{
			get { return GetIntegerValue("NewPOSTLDNumberOfFilePerProcess", 20); }
			set { SetIntegerValue("NewPOSTLDNumberOfFilePerProcess", value); }
		}
		public static bool NewPOSTLDNumberOfFilePerProcess_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDNumberOfFilePerProcess"] != null);
			}
		}

		/// <summary>
		/// One of five boolean settings whose fallback is true. The other four are
		/// NewPOSAddRegisterNumberWithClerkName, NewPOSTLDGetDiscountAsPromoFromPromoApplied,
		/// NewPOSTLDGetCouponsData and NewPOSTLDGetPromoQtyFromPromo. Every other boolean here
		/// falls back to false.
		/// </summary>
		public static bool NewPOSTLDCompressArchive
		{
			get { return GetBooleanValue("NewPOSTLDCompressArchive", true); }
			set { SetBooleanValue("NewPOSTLDCompressArchive", value); }
		}
		public static bool NewPOSTLDCompressArchive_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDCompressArchive"] != null);
			}
		}

		/// <summary>
		/// The fallback of 20 equals the per-pass file count above, but the two are separate keys
		/// and nothing links them.
		/// </summary>
		public static int NewPOSTLDTransactionProcessDelay
		{
			get { return GetIntegerValue("NewPOSTLDTransactionProcessDelay", 20); }
			set { SetIntegerValue("NewPOSTLDTransactionProcessDelay", value); }
		}
		public static bool NewPOSTLDTransactionProcessDelay_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDTransactionProcessDelay"] != null);
			}
		}

		/// <summary>
		/// This key and NewPOSAddRegisterNumberWithClerkName lack the TLD segment that their
		/// neighbours carry. A search of configuration entries for the NewPOSTLD prefix will not
		/// find them.
		/// </summary>
		public static string NewPOSNonProductMappings
		{
			get { return GetStringValue("NewPOSNonProductMappings", ""); }
			set { SetStringValue("NewPOSNonProductMappings", value); }
		}
		public static bool NewPOSNonProductMappings_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSNonProductMappings"] != null);
			}
		}

        /// <summary>
        /// Falls back to true, so the setting is on unless the key is configured otherwise.
        /// </summary>
        public static bool NewPOSAddRegisterNumberWithClerkName
        {
            get { return GetBooleanValue("NewPOSAddRegisterNumberWithClerkName", true); }
            set { SetBooleanValue("NewPOSAddRegisterNumberWithClerkName", value); }
        }
        public static bool NewPOSAddRegisterNumberWithClerkName_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSAddRegisterNumberWithClerkName"] != null);
            }
        }

		/// <summary>
		/// The fallback of 5 matches the poll interval's, but the keys are independent.
		/// </summary>
		public static int NewPOSTLDAddMinutesToMissingCashierClose
		{
			get { return GetIntegerValue("NewPOSTLDAddMinutesToMissingCashierClose", 5); }
			set { SetIntegerValue("NewPOSTLDAddMinutesToMissingCashierClose", value); }
		}
		public static bool NewPOSTLDAddMinutesToMissingCashierClose_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDAddMinutesToMissingCashierClose"] != null);
			}
		}

		/// <summary>
		/// This minimum and the maximum that follows fall back to 24 and 1000. Each is read and
		/// written on its own, and this class never compares them, so keeping the minimum at or
		/// below the maximum is left to whoever sets them.
		/// </summary>
		public static int NewPOSTLDAPODMinRegisterNoToIgnoreDayOpenAndClose
		{
			get { return GetIntegerValue("NewPOSTLDAPODMinRegisterNoToIgnoreDayOpenAndClose", 24); }
			set { SetIntegerValue("NewPOSTLDAPODMinRegisterNoToIgnoreDayOpenAndClose", value); }
		}
		public static bool NewPOSTLDAPODMinRegisterNoToIgnoreDayOpenAndClose_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDAPODMinRegisterNoToIgnoreDayOpenAndClose"] != null);
			}
		}

		public static int NewPOSTLDAPODMaxRegisterNoToIgnoreDayOpenAndClose
		{
			get { return GetIntegerValue("NewPOSTLDAPODMaxRegisterNoToIgnoreDayOpenAndClose", 1000); }
			set { SetIntegerValue("NewPOSTLDAPODMaxRegisterNoToIgnoreDayOpenAndClose", value); }
		}
		public static bool NewPOSTLDAPODMaxRegisterNoToIgnoreDayOpenAndClose_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDAPODMaxRegisterNoToIgnoreDayOpenAndClose"] != null);
			}
		}

		/// <summary>
		/// Falls back to false. It sits next to NewPOSTLDShrinkAndRead and
		/// NewPOSTLDEventXPathsToShrink, but this class does not tie the three together.
		/// </summary>
		public static bool NewPOSTLDUseXPath
		{
			get { return GetBooleanValue("NewPOSTLDUseXPath", false); }
			set { SetBooleanValue("NewPOSTLDUseXPath", value); }
		}
		public static bool NewPOSTLDUseXPath_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDUseXPath"] != null);
			}
		}

		/// <summary>
		/// Falls back to 0 seconds. Any caller that adds it to a time gets the same time back until
		/// a value is configured.
		/// </summary>
		public static int NewPOSTLDNumSecondsToAddToStartingFloat
		{
            get { return GetIntegerValue("NewPOSTLDNumSecondsToAddToStartingFloat", 0); }
			set { SetIntegerValue("NewPOSTLDNumSecondsToAddToStartingFloat", value); }
		}
		public static bool NewPOSTLDNumSecondsToAddToStartingFloat_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDNumSecondsToAddToStartingFloat"] != null);
			}
		}


		/// <summary>
		/// This default promo name and the discount name below are plain text fallbacks. The flags
		/// NewPOSTLDUseDefaultPromoName and NewPOSTLDUseDefaultDiscountName, further down, both
		/// fall back to false and are separate keys.
		/// </summary>
		public static string NewPOSTLDDefaultItemPromoName
		{
			get { return GetStringValue("NewPOSTLDDefaultItemPromoName", "Regular Promo"); }
			set { SetStringValue("NewPOSTLDDefaultItemPromoName", value); }
		}
		public static bool NewPOSTLDDefaultItemPromoName_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDDefaultItemPromoName"] != null);
			}
		}

		public static string NewPOSTLDDefaultItemDiscountName
		{
			get { return GetStringValue("NewPOSTLDDefaultItemDiscountName", "Regular Discount"); }
			set { SetStringValue("NewPOSTLDDefaultItemDiscountName", value); }
		}
		public static bool NewPOSTLDDefaultItemDiscountName_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDDefaultItemDiscountName"] != null);
			}
		}

		/// <summary>
		/// Falls back to false. The wait of 10 below has its own key and is returned whether or not
		/// this flag is set.
		/// </summary>
		public static bool NewPOSTLDProcessSingleDayClose
		{
            get { return GetBooleanValue("NewPOSTLDProcessSingleDayClose", false); }
			set { SetBooleanValue("NewPOSTLDProcessSingleDayClose", value); }
		}
		public static bool NewPOSTLDProcessSingleDayClose_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDProcessSingleDayClose"] != null);
			}
		}

        public static int NewPOSTLDSingleDayCloseWaitMinutes
        {
            get { return GetIntegerValue("NewPOSTLDSingleDayCloseWaitMinutes", 10); }
            set { SetIntegerValue("NewPOSTLDSingleDayCloseWaitMinutes", value); }
        }
        public static bool NewPOSTLDSingleDayCloseWaitMinutes_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDSingleDayCloseWaitMinutes"] != null);
            }
        }

		/// <summary>
		/// Falls back to false and, like every boolean here, is read through GetBooleanValue with
		/// that fallback.
		/// </summary>
		public static bool NewPOSTLDValidateStoreNumber
		{
            get { return GetBooleanValue("NewPOSTLDValidateStoreNumber", false); }
			set { SetBooleanValue("NewPOSTLDValidateStoreNumber", value); }
		}
        public static bool NewPOSTLDValidateStoreNumber_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDValidateStoreNumber"] != null);
			}
		}

        /// <summary>
        /// This flag falls back to false, and the integer method setting below falls back to 0.
        /// This class gives no meaning to the method numbers, so the allowed values are defined
        /// where they are read.
        /// </summary>
        public static bool NewPOSTLDProrateTenderDiscount
        {
            get { return GetBooleanValue("NewPOSTLDProrateTenderDiscount", false); }
            set { SetBooleanValue("NewPOSTLDProrateTenderDiscount", value); }
        }
        public static bool NewPOSTLDProrateTenderDiscount_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDProrateTenderDiscount"] != null);
            }
        }

        public static int NewPOSTLDTenderDiscountProrateMethod
        {
            get { return GetIntegerValue("NewPOSTLDTenderDiscountProrateMethod", 0); }
            set { SetIntegerValue("NewPOSTLDTenderDiscountProrateMethod", value); }
        }
        public static bool NewPOSTLDTenderDiscountProrateMethod_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDTenderDiscountProrateMethod"] != null);
            }
        }
        
        /// <summary>
        /// This flag falls back to false, while its neighbour
        /// NewPOSTLDGetDiscountAsPromoFromPromoApplied falls back to true. With nothing configured,
        /// the two start out opposite.
        /// </summary>
        public static bool NewPOSTLDGetPromoFromPromoApplied
        {
            get { return GetBooleanValue("NewPOSTLDGetPromoFromPromoApplied", false); }
            set { SetBooleanValue("NewPOSTLDGetPromoFromPromoApplied", value); }
        }
        public static bool NewPOSTLDGetPromoFromPromoApplied_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDGetPromoFromPromoApplied"] != null);
            }
        }

        public static bool NewPOSTLDGetDiscountAsPromoFromPromoApplied
        {
            get { return GetBooleanValue("NewPOSTLDGetDiscountAsPromoFromPromoApplied", true); }
            set { SetBooleanValue("NewPOSTLDGetDiscountAsPromoFromPromoApplied", value); }
        }
        public static bool NewPOSTLDGetDiscountAsPromoFromPromoApplied_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDGetDiscountAsPromoFromPromoApplied"] != null);
            }
        }

        /// <summary>
        /// Falls back to false, as do the other process and log flags around it.
        /// </summary>
        public static bool NewPOSTLDProcessChangeKeptAsControlInfo
        {
            get { return GetBooleanValue("NewPOSTLDProcessChangeKeptAsControlInfo", false); }
            set { SetBooleanValue("NewPOSTLDProcessChangeKeptAsControlInfo", value); }
        }
        public static bool NewPOSTLDProcessChangeKeptAsControlInfo_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDProcessChangeKeptAsControlInfo"] != null);
            }
        }

        public static bool NewPOSTLDLogBIRInformation
        {
            get { return GetBooleanValue("NewPOSTLDLogBIRInformation", false); }
            set { SetBooleanValue("NewPOSTLDLogBIRInformation", value); }
        }
        public static bool NewPOSTLDLogBIRInformation_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDLogBIRInformation"] != null);
            }
        }

        /// <summary>
        /// A free-form string. Any list structure is up to its readers, since this class stores and
        /// returns the text only.
        /// </summary>
        public static string NewPOSTLDCustomInfoList
        {
            get { return GetStringValue("NewPOSTLDCustomInfoList", ""); }
            set { SetStringValue("NewPOSTLDCustomInfoList", value); }
        }
        public static bool NewPOSTLDCustomInfoList_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDCustomInfoList"] != null);
            }
        }

        public static bool NewPOSTLDProcessTaiwanGUI
        {
            get { return GetBooleanValue("NewPOSTLDProcessTaiwanGUI", false); }
            set { SetBooleanValue("NewPOSTLDProcessTaiwanGUI", value); }
        }
        public static bool NewPOSTLDProcessTaiwanGUI_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDProcessTaiwanGUI"] != null);
            }
        }

        /// <summary>
        /// The fallback is negative one, the only negative fallback among the integer settings in
        /// this class.
        /// </summary>
        public static int NewPOSTLDRefundPreviousDaySalesItemMultiplyer
        {
            get { return GetIntegerValue("NewPOSTLDRefundPreviousDaySalesItemMultiplyer", -1); }
            set { SetIntegerValue("NewPOSTLDRefundPreviousDaySalesItemMultiplyer", value); }
        }
        public static bool NewPOSTLDRefundPreviousDaySalesItemMultiplyer_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDRefundPreviousDaySalesItemMultiplyer"] != null);
            }
        }

        /// <summary>
        /// Falls back to false. Its key keeps the spelling of the property name, which must match
        /// exactly for the lookup to find a configured entry.
        /// </summary>
        public static bool NewPOSTLDProcessRefundsIncludeOverring
        {
            get { return GetBooleanValue("NewPOSTLDProcessRefundsIncludeOverring", false); }
            set { SetBooleanValue("NewPOSTLDProcessRefundsIncludeOverring", value); }
        }
        public static bool NewPOSTLDProcessRefundsIncludeOverring_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDProcessRefundsIncludeOverring"] != null);
            }
        }

        /// <summary>
        /// A string read with the same helper and key rules as the other mapping settings. Any
        /// separators inside it are interpreted outside this class.
        /// </summary>
        public static string NewPOSTLDPromoMapping
		{
            get { return GetStringValue("NewPOSTLDPromoMapping", ""); }
			set { SetStringValue("NewPOSTLDPromoMapping", value); }
		}
		public static bool NewPOSTLDPromoMapping_KeyExists
		{
			get {
				return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDPromoMapping"] != null);
			}
		}

        /// <summary>
        /// Falls back to false. It is read separately from NewPOSTLDGetPromoQtyFromPromo, which
        /// falls back to true.
        /// </summary>
        public static bool NewPOSTLDCheckPromoQtyToAddPromo
        {
            get { return GetBooleanValue("NewPOSTLDCheckPromoQtyToAddPromo", false); }
            set { SetBooleanValue("NewPOSTLDCheckPromoQtyToAddPromo", value); }
        }
        public static bool NewPOSTLDCheckPromoQtyToAddPromo_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDCheckPromoQtyToAddPromo"] != null);
            }
        }

        /// <summary>
        /// Falls back to false and uses its own key, with no link to the processing date setting
        /// above.
        /// </summary>
        public static bool NewPOSTLDSkipOldFileForSameBusinessDay
        {
            get { return GetBooleanValue("NewPOSTLDSkipOldFileForSameBusinessDay", false); }
            set { SetBooleanValue("NewPOSTLDSkipOldFileForSameBusinessDay", value); }
        }
        public static bool NewPOSTLDSkipOldFileForSameBusinessDay_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDSkipOldFileForSameBusinessDay"] != null);
            }
        }

        /// <summary>
        /// Falls back to false. It sits with NewPOSTLDEventXPathsToShrink below, which holds its
        /// text separately.
        /// </summary>
        public static bool NewPOSTLDShrinkAndRead
        {
            get { return GetBooleanValue("NewPOSTLDShrinkAndRead", false); }
            set { SetBooleanValue("NewPOSTLDShrinkAndRead", value); }
        }
        public static bool NewPOSTLDShrinkAndRead_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDShrinkAndRead"] != null);
            }
        }

        /// <summary>
        /// Stored as a single string. Whether it holds one expression or several is decided by its
        /// readers, not here.
        /// </summary>
        public static string NewPOSTLDEventXPathsToShrink
        {
            get { return GetStringValue("NewPOSTLDEventXPathsToShrink", ""); }
            set { SetStringValue("NewPOSTLDEventXPathsToShrink", value); }
        }
        public static bool NewPOSTLDEventXPathsToShrink_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDEventXPathsToShrink"] != null);
            }
        }

        /// <summary>
        /// This flag and the two that follow fall back to false, unlike NewPOSTLDGetCouponsData,
        /// which falls back to true.
        /// </summary>
        public static bool NewPOSTLDGetTenderCashlessData
        {
            get { return GetBooleanValue("NewPOSTLDGetTenderCashlessData", false); }
            set { SetBooleanValue("NewPOSTLDGetTenderCashlessData", value); }
        }
        public static bool NewPOSTLDGetTenderCashlessData_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDGetTenderCashlessData"] != null);
            }
        }

        public static bool NewPOSTLDGetCustomerData
        {
            get { return GetBooleanValue("NewPOSTLDGetCustomerData", false); }
            set { SetBooleanValue("NewPOSTLDGetCustomerData", value); }
        }
        public static bool NewPOSTLDGetCustomerData_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDGetCustomerData"] != null);
            }
        }

        public static bool NewPOSTLDGetPromotionsData
        {
            get { return GetBooleanValue("NewPOSTLDGetPromotionsData", false); }
            set { SetBooleanValue("NewPOSTLDGetPromotionsData", value); }
        }
        public static bool NewPOSTLDGetPromotionsData_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDGetPromotionsData"] != null);
            }
        }

        /// <summary>
        /// Falls back to true, so coupon data is requested by default while the customer and
        /// promotion flags above stay off.
        /// </summary>
        public static bool NewPOSTLDGetCouponsData
        {
            get { return GetBooleanValue("NewPOSTLDGetCouponsData", true); }
            set { SetBooleanValue("NewPOSTLDGetCouponsData", value); }
        }
        public static bool NewPOSTLDGetCouponsData_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDGetCouponsData"] != null);
            }
        }

        /// <summary>
        /// Falls back to false. This flag and the discount flag below are read independently of the
        /// name strings they sit beside.
        /// </summary>
        public static bool NewPOSTLDUseDefaultPromoName
        {
            get { return GetBooleanValue("NewPOSTLDUseDefaultPromoName", false); }
            set { SetBooleanValue("NewPOSTLDUseDefaultPromoName", value); }
        }
        public static bool NewPOSTLDUseDefaultPromoName_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDUseDefaultPromoName"] != null);
            }
        }

        public static bool NewPOSTLDUseDefaultDiscountName
        {
            get { return GetBooleanValue("NewPOSTLDUseDefaultDiscountName", false); }
            set { SetBooleanValue("NewPOSTLDUseDefaultDiscountName", value); }
        }
        public static bool NewPOSTLDUseDefaultDiscountName_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDUseDefaultDiscountName"] != null);
            }
        }

        /// <summary>
        /// This length falls back to 50, and the delimiter below falls back to a one-character
        /// string. Neither value is validated here against the other.
        /// </summary>
        public static int NewPOSTLDOtherInfoCharactersToSplit
        {
            get { return GetIntegerValue("NewPOSTLDOtherInfoCharactersToSplit", 50); }
            set { SetIntegerValue("NewPOSTLDOtherInfoCharactersToSplit", value); }
        }
        public static bool NewPOSTLDOtherInfoCharactersToSplit_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDOtherInfoCharactersToSplit"] != null);
            }
        }

        /// <summary>
        /// Held as a string rather than a char, so this class does not stop a multi-character or
        /// empty delimiter from being stored.
        /// </summary>
        public static string NewPOSTLDOtherInfoDelimiterCharacter
        {
            get { return GetStringValue("NewPOSTLDOtherInfoDelimiterCharacter", "@"); }
            set { SetStringValue("NewPOSTLDOtherInfoDelimiterCharacter", value); }
        }
        public static bool NewPOSTLDOtherInfoDelimiterCharacter_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDOtherInfoDelimiterCharacter"] != null);
            }
        }

        /// <summary>
        /// Falls back to false. Like the other flags, it is only a switch read through the base
        /// helper, and no behaviour lives here.
        /// </summary>
        public static bool NewPOSTLDFixBDPriceForItemWithPromoApplied
        {
            get { return GetBooleanValue("NewPOSTLDFixBDPriceForItemWithPromoApplied", false); }
            set { SetBooleanValue("NewPOSTLDFixBDPriceForItemWithPromoApplied", value); }
        }
        public static bool NewPOSTLDFixBDPriceForItemWithPromoApplied_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDFixBDPriceForItemWithPromoApplied"] != null);
            }
        }

        /// <summary>
        /// A free-form string whose structure, if any, is defined by its readers.
        /// </summary>
        public static string NewPOSTLDAddControlForSalesItem
        {
            get { return GetStringValue("NewPOSTLDAddControlForSalesItem", ""); }
            set { SetStringValue("NewPOSTLDAddControlForSalesItem", value); }
        }
        public static bool NewPOSTLDAddControlForSalesItem_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDAddControlForSalesItem"] != null);
            }
        }

        /// <summary>
        /// Falls back to true. It is independent of NewPOSTLDCheckPromoQtyToAddPromo, which falls
        /// back to false.
        /// </summary>
        public static bool NewPOSTLDGetPromoQtyFromPromo
        {
            get { return GetBooleanValue("NewPOSTLDGetPromoQtyFromPromo", true); }
            set { SetBooleanValue("NewPOSTLDGetPromoQtyFromPromo", value); }
        }
        public static bool NewPOSTLDGetPromoQtyFromPromo_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDGetPromoQtyFromPromo"] != null);
            }
        }

        /// <summary>
        /// The last string setting. Like every other one here, it is read and written under a key
        /// identical to the property name.
        /// </summary>
        public static string NewPOSTLDSalesItemsToConcatenateParentPLU
        {
            get { return GetStringValue("NewPOSTLDSalesItemsToConcatenateParentPLU", ""); }
            set { SetStringValue("NewPOSTLDSalesItemsToConcatenateParentPLU", value); }
        }
        public static bool NewPOSTLDSalesItemsToConcatenateParentPLU_KeyExists
        {
            get
            {
                return (MxAppSettingsBase.Provider.AppSettings["NewPOSTLDSalesItemsToConcatenateParentPLU"] != null);
            }
        }
    }
}
