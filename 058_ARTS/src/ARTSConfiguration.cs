/*
 * Exposes the ARTS import settings as static properties. Each one reads and writes a named
 * application setting through the inherited Get/Set helpers, passing a default value to the
 * getter. A matching _KeyExists property checks Provider.AppSettings directly for the key.
 * ArtsPosImport reads these settings for the export folder, file mask, batch size, pauses,
 * retention periods and service-type mapping.
 */
using Brinofen.Configuration;

public sealed class ARTSConfiguration : MxAppSettingsBase
{
    public static string ARTSXMLFilePath
    {
        // The importer joins the Archive and Error subfolders onto this path with Path.Combine, so
        // both live under the export folder.
        get { return GetStringValue("ARTSXMLFilePath", @"D:\ARTS\Exports\"); }
        set { SetStringValue("ARTSXMLFilePath", value); }
    }

    public static bool ARTSXMLFilePath_KeyExists
    {
         // Lets a caller tell whether the key is really configured, since the getter also hands
         // back a default.
         get { return Provider.AppSettings["ARTSXMLFilePath"] != null; }
    }
    
    public static string ARTSServiceTypeMappings
    {
        // This is one string of semicolon-separated Name=Label pairs, and the importer passes it
        // unchanged to every ARTSTransactionRecords.
        get { return GetStringValue("ARTSServiceTypeMappings", "TakeOut=CARRY OUT;PickUp=PICK UP;Delivery=DELIVERY;EatIn=EAT IN;DriveThru=DRIVE THRU;Catering=CATERING;FullService=FULL SERVE;AltTaxJurisdiction=Alt Tax Jurisdiction"); }
        set { SetStringValue("ARTSServiceTypeMappings", value); }
    }

    public static bool ARTSServiceTypeMappings_KeyExists
    {
         get { return Provider.AppSettings["ARTSServiceTypeMappings"] != null; }
    }
    
    public static int ARTSArchiveDaysBeforeObsolete
    {
        // Age threshold in days that ArtsPosImport passes to DeleteArchivedXmlFiles for the
        // Archive subfolder; the Error subfolder uses its own setting below.
        get { return GetIntegerValue("ARTSArchiveDaysBeforeObsolete", 60); }
        set { SetIntegerValue("ARTSArchiveDaysBeforeObsolete", value); }
    }

    public static bool ARTSArchiveDaysBeforeObsolete_KeyExists
    {
         get { return Provider.AppSettings["ARTSArchiveDaysBeforeObsolete"] != null; }
    }
    
    public static int ARTSErrorDaysBeforeObsolete
    {
        get { return GetIntegerValue("ARTSErrorDaysBeforeObsolete", 60); }
        set { SetIntegerValue("ARTSErrorDaysBeforeObsolete", value); }
    }

    public static bool ARTSErrorDaysBeforeObsolete_KeyExists
    {
         get { return Provider.AppSettings["ARTSErrorDaysBeforeObsolete"] != null; }
    }
    
    public static int ARTSNumberOfFilePerProcess
    {
        // Caps how many files one run handles. With 45 matching files and the default of 20, a run
        // takes the first 20, reports the batch as incomplete and skips the archive cleanup.
        get { return GetIntegerValue("ARTSNumberOfFilePerProcess", 20); }
        set { SetIntegerValue("ARTSNumberOfFilePerProcess", value); }
    }

    public static bool ARTSNumberOfFilePerProcess_KeyExists
    {
         get { return Provider.AppSettings["ARTSNumberOfFilePerProcess"] != null; }
    }
    
    public static int ARTSFileProcessDelay
    {
        // Milliseconds passed to Thread.Sleep after each file, whether it succeeded or failed.
        get { return GetIntegerValue("ARTSFileProcessDelay", 100); }
        set { SetIntegerValue("ARTSFileProcessDelay", value); }
    }

    public static bool ARTSFileProcessDelay_KeyExists
    {
         get { return Provider.AppSettings["ARTSFileProcessDelay"] != null; }
    }
    
    public static int ARTSTransactionProcessDelay
    {
        // Milliseconds slept after each transaction in a file, including failed ones.
        get { return GetIntegerValue("ARTSTransactionProcessDelay", 20); }
        set { SetIntegerValue("ARTSTransactionProcessDelay", value); }
    }

    public static bool ARTSTransactionProcessDelay_KeyExists
    {
         get { return Provider.AppSettings["ARTSTransactionProcessDelay"] != null; }
    }
    
    public static int ARTSDBProcessDelay
    {
        // Milliseconds slept after each non-empty record list is committed.
        get { return GetIntegerValue("ARTSDBProcessDelay", 100); }
        set { SetIntegerValue("ARTSDBProcessDelay", value); }
    }

    public static bool ARTSDBProcessDelay_KeyExists
    {
         get { return Provider.AppSettings["ARTSDBProcessDelay"] != null; }
    }
    
    public static string ARTSTLDExportXMLFileMask
    {
        // Search pattern used to pick export files out of ARTSXMLFilePath.
        get { return GetStringValue("ARTSTLDExportXMLFileMask", "ARTS_O*.xml"); }
        set { SetStringValue("ARTSTLDExportXMLFileMask", value); }
    }

    public static bool ARTSTLDExportXMLFileMask_KeyExists
    {
         get { return Provider.AppSettings["ARTSTLDExportXMLFileMask"] != null; }
    }
    
    public static bool ARTSCompressArchiveTLD
    {
        // Applies only to files archived after a successful import; files sent to the Error folder
        // are archived without this flag.
        get { return GetBooleanValue("ARTSCompressArchiveTLD", true); }
        set { SetBooleanValue("ARTSCompressArchiveTLD", value); }
    }

    public static bool ARTSCompressArchiveTLD_KeyExists
    {
         get { return Provider.AppSettings["ARTSCompressArchiveTLD"] != null; }
    }
}
