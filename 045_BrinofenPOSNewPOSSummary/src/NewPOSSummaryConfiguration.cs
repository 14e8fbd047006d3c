using Brinofen.Configuration;


namespace Brinofen.POS.NewPOSSummary {
    /// <summary>
    /// Each setting is read through the base helpers with a default, and each _KeyExists flag shows
    /// whether the key is actually present, because the getter alone cannot tell an explicit value
    /// from the default.
    /// </summary>
    public sealed class NewPOSSummaryConfiguration : MxAppSettingsBase {

        /// <summary>
        /// If false, file processing will be skipped
        /// </summary>
        public static bool NewPOSSummaryGatewayEnabled {

            get {
                // Defaults to false, so the gateway stays off until the key is set to true.
                return GetBooleanValue("NewPOSSummaryGatewayEnabled", false);
            }
            set {
                SetBooleanValue("NewPOSSummaryGatewayEnabled", value);
            }
        }

        public static bool NewPOSSummaryGatewayEnabled_KeyExists {

            get {
                return Provider.AppSettings["NewPOSSummaryGatewayEnabled"] != null;
            }
        }


        /// <summary>
        /// Determines how often the gateway will check for work.
        /// </summary>
        public static int NewPOSSummaryPollInterval {

            get {
                return GetIntegerValue("NewPOSSummaryPollInterval", 5);
            }
            set {
                SetIntegerValue("NewPOSSummaryPollInterval", value);
            }
        }

        public static bool NewPOSSummaryPollInterval_KeyExists {

            get {
                return Provider.AppSettings["NewPOSSummaryPollInterval"] != null;
            }
        }


        /// <summary>
        /// Determines the date (in string form yyyy-MM-dd) before which transactions won't be processed.
        /// Default: 2000-01-01
        /// </summary>
        public static string NewPOSSummaryDoNotProcessBefore {

            get {
                // Kept as text in yyyy-MM-dd form and not parsed here, so a badly formed value
                // only shows up where it is consumed.
                return GetStringValue("NewPOSSummaryDoNotProcessBefore", "2000-01-01");
            }
            set {
                SetStringValue("NewPOSSummaryDoNotProcessBefore", value);
            }
        }

        public static bool NewPOSSummaryDoNotProcessBefore_KeyExists {

            get {
                return Provider.AppSettings["NewPOSSummaryDoNotProcessBefore"] != null;
            }
        }


        /// <summary>
        /// The mappings of service types
        /// </summary>
        public static string NewPOSSummaryServiceTypeMappings {

            get {
                // Default format is Name=Value pairs separated by ';'. For example, "CarryOut=TAKE
                // AWAY" maps CarryOut to "TAKE AWAY", and a value may contain spaces.
                return GetStringValue("NewPOSSummaryServiceTypeMappings", "CarryOut=TAKE AWAY;Delivery=HOME SERVICE;EatIn=EAT_IN;DriveThru=TAKE_OUT");
            }
            set {
                SetStringValue("NewPOSSummaryServiceTypeMappings", value);
            }
        }

        public static bool NewPOSSummaryServiceTypeMappings_KeyExists {

            get {
                return Provider.AppSettings["NewPOSSummaryServiceTypeMappings"] != null;
            }
        }


		/// <summary>
        /// Determines the XML file folder path
        /// Default: C:\Program Files\ObleTia\XML\
        /// </summary>
        public static string NewPOSSummaryXMLFilePath {
			get {
                // The default path ends with a backslash; a configured value should keep the same
                // form.
                return GetStringValue("NewPOSSummaryXMLFilePath", @"C:\Program Files\ObleTia\XML\");
			}
			set {
                SetStringValue("NewPOSSummaryXMLFilePath", value);
			}
        }

        public static bool NewPOSSummaryXMLFilePath_KeyExists {
			get {
                return Provider.AppSettings["NewPOSSummaryXMLFilePath"] != null;
			}
        }


		/// <summary>
        /// Determines the number of days after which the archived file will be deleted
        /// </summary>
        public static int NewPOSSummaryArchiveDaysBeforeObsolete {

            get {
                return GetIntegerValue("NewPOSSummaryArchiveDaysBeforeObsolete", 60);
            }
            set {
                SetIntegerValue("NewPOSSummaryArchiveDaysBeforeObsolete", value);
            }
        }

        public static bool NewPOSSummaryArchiveDaysBeforeObsolete_KeyExists {

            get {
                return Provider.AppSettings["NewPOSSummaryArchiveDaysBeforeObsolete"] != null;
            }
        }


        /// <summary>
        /// Determines how long to keep the error files. File after after these many days are deleted.
        /// Default: 60
        /// </summary>
        public static int NewPOSSummaryErrorDaysBeforeObsolete {
			get {
                // Error files older than this many days are deleted; default 60.
                return GetIntegerValue("NewPOSSummaryErrorDaysBeforeObsolete", 60);
			}
			set {
                SetIntegerValue("NewPOSSummaryErrorDaysBeforeObsolete", value);
			}
        }

        public static bool NewPOSSummaryErrorDaysBeforeObsolete_KeyExists {
			get {
                return Provider.AppSettings["NewPOSSummaryErrorDaysBeforeObsolete"] != null;
			}
        }


        /// <summary>
        /// All the input files to be processed
        /// </summary>
        public static string NewPOSSummaryXMLFileMask {

            get {
                // Selects which files in the folder count as input; the default takes every .xml
                // file.
                return GetStringValue("NewPOSSummaryXMLFileMask", "*.xml");
            }
            set {
                SetStringValue("NewPOSSummaryXMLFileMask", value);
            }
        }

        public static bool NewPOSSummaryXMLFileMask_KeyExists {

            get {
                return Provider.AppSettings["NewPOSSummaryXMLFileMask"] != null;
            }
        }


		/// <summary>
        /// Determines how many files per process maximum can be processed in one session
        /// </summary>
        public static int NewPOSSummaryNumberOfFilePerProcess {
			get {
                // Default 20: at most this many files are taken in one session.
                return GetIntegerValue("NewPOSSummaryNumberOfFilePerProcess", 20);
			}
			set {
                SetIntegerValue("NewPOSSummaryNumberOfFilePerProcess", value);
			}
        }

        public static bool NewPOSSummaryNumberOfFilePerProcess_KeyExists {
			get {
                return Provider.AppSettings["NewPOSSummaryNumberOfFilePerProcess"] != null;
			}
        }


        /// <summary>
        /// Determines whether the archive is compressed or not (Default: true)
        /// </summary>
        public static bool NewPOSSummaryCompressArchive {
			get {
                // Defaults to true, so archives are compressed unless the key says otherwise.
                return GetBooleanValue("NewPOSSummaryCompressArchive", true);
			}
			set {
                SetBooleanValue("NewPOSSummaryCompressArchive", value);
			}
        }

        public static bool NewPOSSummaryCompressArchive_KeyExists {
			get {
                return Provider.AppSettings["NewPOSSummaryCompressArchive"] != null;
			}
        }


		/// <summary>
        /// Determines how long the processing between files will be delayed in milliseconds
        /// </summary>
        public static int NewPOSSummaryTransactionProcessDelay {
			get {
                // Pause between files in milliseconds; default 20.
                return GetIntegerValue("NewPOSSummaryTransactionProcessDelay", 20);
			}
			set {
                SetIntegerValue("NewPOSSummaryTransactionProcessDelay", value);
			}
        }

        public static bool NewPOSSummaryTransactionProcessDelay_KeyExists {
			get {
                return Provider.AppSettings["NewPOSSummaryTransactionProcessDelay"] != null;
			}
        }

    }
}
