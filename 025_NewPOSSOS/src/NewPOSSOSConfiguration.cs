/*
 * Exposes the NewPOSSOS import settings as static properties over the application settings store.
 * Each getter reads its key through a typed base helper and falls back to a fixed default when the
 * key is absent, and each setter writes through the matching helper. Each _KeyExists property
 * reports whether the raw key is present at all, which tells an explicit value apart from a
 * default. NewPOSSOS and NewPOSSOSImportConfiguration read these values to drive polling, file
 * selection, archive compression and duplicate-event handling.
 */
using Brinofen.Configuration;

#region Application Settings

/// <summary>
/// Sealed and holding only static members, it is used without instances; values pass through the
/// MxAppSettingsBase helpers and its Provider.
/// </summary>
public sealed class NewPOSSOSConfiguration : MxAppSettingsBase
{
    #region Properties

    /// <summary>
    /// Defaults to false. Both NewPOSSOS and the import configuration read this same key, so the
    /// two agree on the gateway switch.
    /// </summary>
    public static bool NewPOSSOSGatewayEnabled
    {
        get { return GetBooleanValue("NewPOSSOSGatewayEnabled", false); }
        set { SetBooleanValue("NewPOSSOSGatewayEnabled", value); }
    }

    public static bool NewPOSSOSGatewayEnabled_KeyExists
    {
        get { return Provider.AppSettings["NewPOSSOSGatewayEnabled"] != null; }
    }

    /// <summary>
    /// Defaults to 5 and is passed unchanged as the poll interval of both the importer and its
    /// import configuration.
    /// </summary>
    public static int NewPOSSOSPollInterval
    {
        get { return GetIntegerValue("NewPOSSOSPollInterval", 5); }
        set { SetIntegerValue("NewPOSSOSPollInterval", value); }
    }

    public static bool NewPOSSOSPollInterval_KeyExists
    {
        get { return Provider.AppSettings["NewPOSSOSPollInterval"] != null; }
    }

    /// <summary>
    /// Kept as a string rather than a DateTime, so any reader has to parse the value itself.
    /// </summary>
    public static string NewPOSSOSDoNotProcessBefore
    {
        get { return GetStringValue("NewPOSSOSDoNotProcessBefore", "2000-01-01"); }
        set { SetStringValue("NewPOSSOSDoNotProcessBefore", value); }
    }

    public static bool NewPOSSOSDoNotProcessBefore_KeyExists
    {
        get { return Provider.AppSettings["NewPOSSOSDoNotProcessBefore"] != null; }
    }

    /// <summary>
    /// Returned to the base class as XmlFilePath; the file mask below selects which files in that
    /// folder are picked up.
    /// </summary>
    public static string NewPOSSOSXMLFilePath
    {
        get { return GetStringValue("NewPOSSOSXMLFilePath", @"C:\Program Files\ObleTia\XML\"); }
        set { SetStringValue("NewPOSSOSXMLFilePath", value); }
    }

    public static bool NewPOSSOSXMLFilePath_KeyExists
    {
        get { return Provider.AppSettings["NewPOSSOSXMLFilePath"] != null; }
    }

    /// <summary>
    /// Archive retention and error retention below are separate keys, and each defaults to 60.
    /// </summary>
    public static int NewPOSSOSArchiveDaysBeforeObsolete
    {
        get { return GetIntegerValue("NewPOSSOSArchiveDaysBeforeObsolete", 60); }
        set { SetIntegerValue("NewPOSSOSArchiveDaysBeforeObsolete", value); }
    }

    public static bool NewPOSSOSArchiveDaysBeforeObsolete_KeyExists
    {
        get { return Provider.AppSettings["NewPOSSOSArchiveDaysBeforeObsolete"] != null; }
    }

    public static int NewPOSSOSErrorDaysBeforeObsolete
    {
        get { return GetIntegerValue("NewPOSSOSErrorDaysBeforeObsolete", 60); }
        set { SetIntegerValue("NewPOSSOSErrorDaysBeforeObsolete", value); }
    }

    public static bool NewPOSSOSErrorDaysBeforeObsolete_KeyExists
    {
        get { return Provider.AppSettings["NewPOSSOSErrorDaysBeforeObsolete"] != null; }
    }

    /// <summary>
    /// Defaults to *.xml and becomes XmlFileMask for the base class.
    /// </summary>
    public static string NewPOSSOSXMLFileMask
    {
        get { return GetStringValue("NewPOSSOSXMLFileMask", "*.xml"); }
        set { SetStringValue("NewPOSSOSXMLFileMask", value); }
    }

    public static bool NewPOSSOSXMLFileMask_KeyExists
    {
        get { return Provider.AppSettings["NewPOSSOSXMLFileMask"] != null; }
    }

    /// <summary>
    /// Defaults to 20 and is handed to the base class as XmlNoOfFilesPerProcess.
    /// </summary>
    public static int NewPOSSOSNumberOfFilePerProcess
    {
        get { return GetIntegerValue("NewPOSSOSNumberOfFilePerProcess", 20); }
        set { SetIntegerValue("NewPOSSOSNumberOfFilePerProcess", value); }
    }

    public static bool NewPOSSOSNumberOfFilePerProcess_KeyExists
    {
        get { return Provider.AppSettings["NewPOSSOSNumberOfFilePerProcess"] != null; }
    }

    /// <summary>
    /// Defaults to true, unlike the other switches here, which default to false.
    /// </summary>
    public static bool NewPOSSOSCompressArchive
    {
        get { return GetBooleanValue("NewPOSSOSCompressArchive", true); }
        set { SetBooleanValue("NewPOSSOSCompressArchive", value); }
    }

    public static bool NewPOSSOSCompressArchive_KeyExists
    {
        get { return Provider.AppSettings["NewPOSSOSCompressArchive"] != null; }
    }

    /// <summary>
    /// Defaults to 20. NewPOSSOS passes it on as MillisecondsDelayProcessBetweenFiles, so the value
    /// is read as milliseconds between files.
    /// </summary>
    public static int NewPOSSOSTransactionProcessDelay
    {
        get { return GetIntegerValue("NewPOSSOSTransactionProcessDelay", 20); }
        set { SetIntegerValue("NewPOSSOSTransactionProcessDelay", value); }
    }

    public static bool NewPOSSOSTransactionProcessDelay_KeyExists
    {
        get { return Provider.AppSettings["NewPOSSOSTransactionProcessDelay"] != null; }
    }

    public static bool NewPOSSOSUseDatedFolder
    {
        get { return GetBooleanValue("NewPOSSOSUseDatedFolder", false); }
        set { SetBooleanValue("NewPOSSOSUseDatedFolder", value); }
    }

    public static bool NewPOSSOSUseDatedFolder_KeyExists
    {
        get { return Provider.AppSettings["NewPOSSOSUseDatedFolder"] != null; }
    }
    
    /// <summary>
    /// Defaults to false. When true, AddSOSEvent drops any event whose type and seconds match a
    /// service row already collected for the same order.
    /// </summary>
    public static bool NewPOSSOSSkipDuplicateEvent
    {
        get { return GetBooleanValue("NewPOSSOSSkipDuplicateEvent", false); }
        set { SetBooleanValue("NewPOSSOSSkipDuplicateEvent", value); }
    }

    public static bool NewPOSSOSSkipDuplicateEvent_KeyExists
    {
        get { return Provider.AppSettings["NewPOSSOSSkipDuplicateEvent"] != null; }
    }
   
    /// <summary>
    /// Defaults to 1 and is passed to the base class as PreviousDaysToIncludeInProcess.
    /// </summary>
    public static int NewPOSSOSPreviousDaysToIncludeInProcess
    {
        get { return GetIntegerValue("NewPOSSOSPreviousDaysToIncludeInProcess", 1); }
        set { SetIntegerValue("NewPOSSOSPreviousDaysToIncludeInProcess", value); }
    }

    public static bool NewPOSSOSPreviousDaysToIncludeInProcess_KeyExists
    {
        get { return Provider.AppSettings["NewPOSSOSPreviousDaysToIncludeInProcess"] != null; }
    }
    #endregion
}
#endregion
