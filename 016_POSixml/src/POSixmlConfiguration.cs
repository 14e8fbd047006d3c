/*
 * Exposes the POSixml application settings as static typed properties. Each getter reads its key
 * through the MxAppSettingsBase helpers, passing a default value. Each setter writes the value
 * back under the same key. Each _KeyExists property tells whether the key is actually present in
 * Provider.AppSettings, so callers can tell a stored value from the default. The import loop and
 * POSixmlPOS read these values on every call, so changes take effect on the next file or batch.
 */
using Brinofen.Configuration;

public sealed class POSixmlConfiguration : MxAppSettingsBase
{
    #region POSixml properties

    /// <summary>
    /// Root folder scanned for export files. The import combines the "Archive" and "Error"
    /// subfolders beneath it.
    /// </summary>
    public static string POSixmlFilePath
    {
        get { return GetStringValue("POSixmlFilePath", @"C:\POSIXML\Exports\"); }
        set { SetStringValue("POSixmlFilePath", value); }
    }
    public static bool POSixmlFilePath_KeyExists
    {
        get { return Provider.AppSettings["POSixmlFilePath"] != null; }
    }

    /// <summary>
    /// Day count passed with the Archive folder to DeleteArchivedXmlFiles after a complete batch.
    /// </summary>
    public static int POSixmlArchiveDaysBeforeObsolete
    {
        get { return GetIntegerValue("POSixmlArchiveDaysBeforeObsolete", 60); }
        set { SetIntegerValue("POSixmlArchiveDaysBeforeObsolete", value); }
    }
    public static bool POSixmlArchiveDaysBeforeObsolete_KeyExists
    {
        get { return Provider.AppSettings["POSixmlArchiveDaysBeforeObsolete"] != null; }
    }

    /// <summary>
    /// Day count passed with the Error folder to DeleteArchivedXmlFiles after a complete batch.
    /// </summary>
    public static int POSixmlErrorDaysBeforeObsolete
    {
        get { return GetIntegerValue("POSixmlErrorDaysBeforeObsolete", 60); }
        set { SetIntegerValue("POSixmlErrorDaysBeforeObsolete", value); }
    }
    public static bool POSixmlErrorDaysBeforeObsolete_KeyExists
    {
        get { return Provider.AppSettings["POSixmlErrorDaysBeforeObsolete"] != null; }
    }

    /// <summary>
    /// Maximum files handled per ProcessExportXmlFiles call. A value of 0 or less processes no
    /// files and always skips cleanup.
    /// </summary>
    public static int POSixmlNumberOfFilePerProcess
    {
        get { return GetIntegerValue("POSixmlNumberOfFilePerProcess", 20); }
        set { SetIntegerValue("POSixmlNumberOfFilePerProcess", value); }
    }
    public static bool POSixmlNumberOfFilePerProcess_KeyExists
    {
        get { return Provider.AppSettings["POSixmlNumberOfFilePerProcess"] != null; }
    }

    /// <summary>
    /// Sleep in milliseconds after each file, whether it succeeded or failed.
    /// </summary>
    public static int POSixmlFileProcessDelay
    {
        get { return GetIntegerValue("POSixmlFileProcessDelay", 100); }
        set { SetIntegerValue("POSixmlFileProcessDelay", value); }
    }
    public static bool POSixmlFileProcessDelay_KeyExists
    {
        get { return Provider.AppSettings["POSixmlFileProcessDelay"] != null; }
    }

    public static int POSixmlTransactionProcessDelay
    {
        get { return GetIntegerValue("POSixmlTransactionProcessDelay", 20); }
        set { SetIntegerValue("POSixmlTransactionProcessDelay", value); }
    }
    public static bool POSixmlTransactionProcessDelay_KeyExists
    {
        get { return Provider.AppSettings["POSixmlTransactionProcessDelay"] != null; }
    }

    /// <summary>
    /// Sleep in milliseconds after each committed Submit.
    /// </summary>
    public static int POSixmlDBProcessDelay
    {
        get { return GetIntegerValue("POSixmlDBProcessDelay", 100); }
        set { SetIntegerValue("POSixmlDBProcessDelay", value); }
    }
    public static bool POSixmlDBProcessDelay_KeyExists
    {
        get { return Provider.AppSettings["POSixmlDBProcessDelay"] != null; }
    }

    /// <summary>
    /// Search mask passed with the root folder to GetXmlFileList.
    /// </summary>
    public static string POSixmlTLDExportXMLFileMask
    {
        get { return GetStringValue("POSixmlTLDExportXMLFileMask", "*.xml"); }
        set { SetStringValue("POSixmlTLDExportXMLFileMask", value); }
    }
    public static bool POSixmlTLDExportXMLFileMask_KeyExists
    {
        get { return Provider.AppSettings["POSixmlTLDExportXMLFileMask"] != null; }
    }

    /// <summary>
    /// Applied only when archiving successfully processed files. Error copies are archived without
    /// this flag.
    /// </summary>
    public static bool POSixmlCompressArchiveTLD
    {
        get { return GetBooleanValue("POSixmlCompressArchiveTLD", true); }
        set { SetBooleanValue("POSixmlCompressArchiveTLD", value); }
    }
    public static bool POSixmlCompressArchiveTLD_KeyExists
    {
        get { return Provider.AppSettings["POSixmlCompressArchiveTLD"] != null; }
    }

    /// <summary>
    /// Pay type passed to the POSixmlBase constructor for every file, 14 by default.
    /// </summary>
    public static short POSixmlGiftCardSalePayType
    {
        get { return GetShortValue("POSixmlGiftCardSalePayType", 14); }
        set { SetShortValue("POSixmlGiftCardSalePayType", value); }
    }
    public static bool POSixmlGiftCardSalePayType_KeyExists
    {
        get { return Provider.AppSettings["POSixmlGiftCardSalePayType"] != null; }
    }

    /// <summary>
    /// Pay type passed to the POSixmlBase constructor for every file, 4 by default.
    /// </summary>
    public static short POSixmlDeliveryChargePayType
    {
        get { return GetShortValue("POSixmlDeliveryChargePayType", 4); }
        set { SetShortValue("POSixmlDeliveryChargePayType", value); }
    }
    public static bool POSixmlDeliveryChargePayType_KeyExists
    {
        get { return Provider.AppSettings["POSixmlDeliveryChargePayType"] != null; }
    }

    public static int POSixmlFailureRetention
    {
        get { return GetIntegerValue("POSixmlFailureRetention", 5); }
        set { SetIntegerValue("POSixmlFailureRetention", value); }
    }
    public static bool POSixmlFailureRetention_KeyExists
    {
        get { return Provider.AppSettings["POSixmlFailureRetention"] != null; }
    }
    #endregion
}
