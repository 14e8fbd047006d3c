/*
 * Exposes the Obrerix settings as static typed properties over the inherited value getters and
 * setters, each getter passing its key together with a default value. Every setting has a matching
 * _KeyExists property that reads Provider.AppSettings directly, so it tells whether the key is
 * really present even when the typed getter returns its default. ObrerixPos and ReportService read
 * these properties each time they run, while ObrerixImportConfiguration copies the gateway flag
 * and poll interval into its own fields when it is constructed.
 */
using Brinofen.Configuration;

namespace Brinofen.POS.Obrerix {

public sealed class ObrerixConfiguration : MxAppSettingsBase
{
    public static bool ObrerixGatewayEnabled
    {
        // ObrerixImportConfiguration copies this value once in its constructor, while
        // ObrerixPos.GatewayEnabled reads it again on every access.
        get { return GetBooleanValue("ObrerixGatewayEnabled", false); }
        set { SetBooleanValue("ObrerixGatewayEnabled", value); }
    }

    public static bool ObrerixGatewayEnabled_KeyExists
    {
        get { return Provider.AppSettings["ObrerixGatewayEnabled"] != null; }
    }

    public static int ObrerixPollInterval
    {
        get { return GetIntegerValue("ObrerixPollInterval", 5); }
        set { SetIntegerValue("ObrerixPollInterval", value); }
    }

    public static bool ObrerixPollInterval_KeyExists
    {
        get { return Provider.AppSettings["ObrerixPollInterval"] != null; }
    }

    public static int ObrerixDaysBeforeObsolete
    {
        // ObrerixPos.PurgeOldData reads this for the purge window and passes it to
        // SyncService.DeleteMxTransactionObsoleteData together with
        // LiveLinkConfiguration.MaximumDeleteRowCount.
        get { return GetIntegerValue("ObrerixDaysBeforeObsolete", 60); }
        set { SetIntegerValue("ObrerixDaysBeforeObsolete", value); }
    }

    public static bool ObrerixDaysBeforeObsolete_KeyExists
    {
        get { return Provider.AppSettings["ObrerixDaysBeforeObsolete"] != null; }
    }

    public static string ObrerixConnectionString
    {
        get { return GetStringValue("ObrerixConnectionString", "server=(local);Integrated Security=SSPI;Database=POS"); }
        set { SetStringValue("ObrerixConnectionString", value); }
    }

    public static bool ObrerixConnectionString_KeyExists
    {
        get { return Provider.AppSettings["ObrerixConnectionString"] != null; }
    }


    public static int ObrerixPreviousDaysToCheckOnLivelinkStart
    {
        // Used as the look-back on the first ProcessData pass of an ObrerixPos instance; the walk
        // runs from today minus this many days through today, so 14 covers 15 business days.
        get { return GetIntegerValue("ObrerixPreviousDaysToCheckOnLivelinkStart", 14); }
        set { SetIntegerValue("ObrerixPreviousDaysToCheckOnLivelinkStart", value); }
    }

    public static bool ObrerixPreviousDaysToCheckOnLivelinkStart_KeyExists
    {
        get { return Provider.AppSettings["ObrerixPreviousDaysToCheckOnLivelinkStart"] != null; }
    }

    public static int ObrerixPreviousDaysToCheckEveryProcess
    {
        // Used as the look-back on later passes that find no day-close record for yesterday or
        // today; the default 2 covers today and the two days before it.
        get { return GetIntegerValue("ObrerixPreviousDaysToCheckEveryProcess", 2); }
        set { SetIntegerValue("ObrerixPreviousDaysToCheckEveryProcess", value); }
    }

    public static bool ObrerixPreviousDaysToCheckEveryProcess_KeyExists
    {
        get { return Provider.AppSettings["ObrerixPreviousDaysToCheckEveryProcess"] != null; }
    }

    public static int ObrerixPreviousDaysToCheckOnBusinessDayChanged
    {
        // Used as the look-back on later passes that do find a day-close record between yesterday
        // and today.
        get { return GetIntegerValue("ObrerixPreviousDaysToCheckOnBusinessDayChanged", 7); }
        set { SetIntegerValue("ObrerixPreviousDaysToCheckOnBusinessDayChanged", value); }
    }

    public static bool ObrerixPreviousDaysToCheckOnBusinessDayChanged_KeyExists
    {
        get { return Provider.AppSettings["ObrerixPreviousDaysToCheckOnBusinessDayChanged"] != null; }
    }

    public static string ObrerixDoNotProcessBefore
    {
        // ObrerixPos.ProcessData parses this string with DateTime.TryParse and raises any earlier
        // start date of its walk to the parsed date.
        get { return GetStringValue("ObrerixDoNotProcessBefore", "2000-01-01"); }
        set { SetStringValue("ObrerixDoNotProcessBefore", value); }
    }

    public static bool ObrerixDoNotProcessBefore_KeyExists
    {
        get { return Provider.AppSettings["ObrerixDoNotProcessBefore"] != null; }
    }

    /// <summary>
    /// Semicolon-separated pairs of till service type and sales service type, read once in the
    /// ObrerixPos constructor, so a change needs a new instance.
    /// </summary>
    public static string ObrerixServiceTypeMappings
    {
        get { return GetStringValue("ObrerixServiceTypeMappings", "CarryOut=TAKE AWAY;Delivery=HOME SERVICE;EatIn=EAT IN;DriveThru=Drive Thru;Custom1=SOFT SERVE"); }
        set { SetStringValue("ObrerixServiceTypeMappings", value); }
    }

    public static bool ObrerixServiceTypeMappings_KeyExists
    {
        get { return Provider.AppSettings["ObrerixServiceTypeMappings"] != null; }
    }

    public static int ObrerixDayCloseStartProcessingSequence
    {
        get { return GetIntegerValue("ObrerixDayCloseStartProcessingSequence", 28); }
        set { SetIntegerValue("ObrerixDayCloseStartProcessingSequence", value); }
    }

    public static bool ObrerixDayCloseStartProcessingSequence_KeyExists
    {
        get { return Provider.AppSettings["ObrerixDayCloseStartProcessingSequence"] != null; }
    }

    public static string ObrerixServiceTypeExclusions
    {
        // Comma-separated, unlike the semicolon-separated mappings. ProcessChecks uppercases both
        // this string and each check's ServiceType, so matching ignores case, but entries are not
        // trimmed, so a space after a comma becomes part of the next entry. Each entry is compared
        // with the till ServiceType, before that type is mapped.
        get { return GetStringValue("ObrerixServiceTypeExclusions", "HOME SERVICE"); }
        set { SetStringValue("ObrerixServiceTypeExclusions", value); }
    }

    public static bool ObrerixServiceTypeExclusions_KeyExists
    {
        get { return Provider.AppSettings["ObrerixServiceTypeExclusions"] != null; }
    }

    public static bool ObrerixRefundPositivePollCount
    {
        get { return GetBooleanValue("ObrerixRefundPositivePollCount", false); }
        set { SetBooleanValue("ObrerixRefundPositivePollCount", value); }
    }

    public static bool ObrerixRefundPositivePollCount_KeyExists
    {
        get { return Provider.AppSettings["ObrerixRefundPositivePollCount"] != null; }
    }

    public static bool ObrerixAddSurchargeAsSalesItem
    {
        get { return GetBooleanValue("ObrerixAddSurchargeAsSalesItem", true); }
        set { SetBooleanValue("ObrerixAddSurchargeAsSalesItem", value); }
    }

    public static bool ObrerixAddSurchargeAsSalesItem_KeyExists
    {
        get { return Provider.AppSettings["ObrerixAddSurchargeAsSalesItem"] != null; }
    }

    public static bool ObrerixOnlyReverseTransactionWhenCheckIsOverring
    {
        get { return GetBooleanValue("ObrerixOnlyReverseTransactionWhenCheckIsOverring", true); }
        set { SetBooleanValue("ObrerixOnlyReverseTransactionWhenCheckIsOverring", value); }
    }

    public static bool ObrerixOnlyReverseTransactionWhenCheckIsOverring_KeyExists
    {
        get { return Provider.AppSettings["ObrerixOnlyReverseTransactionWhenCheckIsOverring"] != null; }
    }

    public static bool ObrerixDeletionUseManagerVoid
    {
        // When true, ReportService adds each cashier's manager void count and amount into the
        // ordinary deletion figures, before lines with a zero count and a zero amount are dropped.
        get { return GetBooleanValue("ObrerixDeletionUseManagerVoid", false); }
        set { SetBooleanValue("ObrerixDeletionUseManagerVoid", value); }
    }

    public static bool ObrerixDeletionUseManagerVoid_KeyExists
    {
        get { return Provider.AppSettings["ObrerixDeletionUseManagerVoid"] != null; }
    }

    public static bool ObrerixDayCloseUseSystemBusinessDay
    {
        // When true, ProcessData ignores day-close records and imports only deletion lines, and
        // only for days before the system's current business day. When false, each day-close
        // record found for a day also yields the day close and the opening and closing readings.
        get { return GetBooleanValue("ObrerixDayCloseUseSystemBusinessDay", false); }
        set { SetBooleanValue("ObrerixDayCloseUseSystemBusinessDay", value); }
    }

    public static bool ObrerixDayCloseUseSystemBusinessDay_KeyExists
    {
        get { return Provider.AppSettings["ObrerixDayCloseUseSystemBusinessDay"] != null; }
    }
}
}
