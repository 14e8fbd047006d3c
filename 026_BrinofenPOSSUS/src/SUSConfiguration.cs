/*
 * Exposes the SUS POS import settings as static properties. Each getter calls GetStringValue with
 * its key and a default string, and each setter calls SetStringValue. Each _KeyExists companion
 * reads the provider's AppSettings for the raw key, so callers can tell whether it was actually
 * set. Every value, numeric ones included, is a string that callers convert themselves.
 */
using Brinofen.Configuration;

public sealed class SUSConfiguration : MxAppSettingsBase
{
    /// <summary>
    /// Transaction files and payment files default to the same folder, so unless these paths are
    /// configured only the masks, *.416 and *.dat, keep the two sets apart.
    /// </summary>
    public static string SUSFilePath { get { return GetStringValue("SUSFilePath", "C:\\Program Files\\ObleTia\\Data\\"); } set { SetStringValue("SUSFilePath", value); } }
    public static bool SUSFilePath_KeyExists { get { return MxAppSettingsBase.Provider.AppSettings["SUSFilePath"] != null; } }

    public static string SUSPaymentFilePath { get { return GetStringValue("SUSPaymentFilePath", "C:\\Program Files\\ObleTia\\Data\\"); } set { SetStringValue("SUSPaymentFilePath", value); } }
    public static bool SUSPaymentFilePath_KeyExists { get { return MxAppSettingsBase.Provider.AppSettings["SUSPaymentFilePath"] != null; } }

    public static string SUSFileMask { get { return GetStringValue("SUSFileMask", "*.416"); } set { SetStringValue("SUSFileMask", value); } }
    public static bool SUSFileMask_KeyExists { get { return MxAppSettingsBase.Provider.AppSettings["SUSFileMask"] != null; } }

    public static string SUSPaymentFileMask { get { return GetStringValue("SUSPaymentFileMask", "*.dat"); } set { SetStringValue("SUSPaymentFileMask", value); } }
    public static bool SUSPaymentFileMask_KeyExists { get { return MxAppSettingsBase.Provider.AppSettings["SUSPaymentFileMask"] != null; } }

    public static string SUSLineSeperator { get { return GetStringValue("SUSLineSeperator", ""); } set { SetStringValue("SUSLineSeperator", value); } }
    public static bool SUSLineSeperator_KeyExists { get { return MxAppSettingsBase.Provider.AppSettings["SUSLineSeperator"] != null; } }

    /// <summary>
    /// SUSPOS splits lines on a literal '|' and does not read this setting.
    /// </summary>
    public static string SUSFieldSeperator { get { return GetStringValue("SUSFieldSeperator", "|"); } set { SetStringValue("SUSFieldSeperator", value); } }
    public static bool SUSFieldSeperator_KeyExists { get { return MxAppSettingsBase.Provider.AppSettings["SUSFieldSeperator"] != null; } }

    /// <summary>
    /// MMM gives an abbreviated month name, so text written or parsed with these formats depends on
    /// the culture used.
    /// </summary>
    public static string SUSDateTimeFormat { get { return GetStringValue("SUSDateTimeFormat", "yyyy-MMM-dd HH:mm:ss"); } set { SetStringValue("SUSDateTimeFormat", value); } }
    public static bool SUSDateTimeFormat_KeyExists { get { return MxAppSettingsBase.Provider.AppSettings["SUSDateTimeFormat"] != null; } }

    public static string SUSDateFormat { get { return GetStringValue("SUSDateFormat", "yyyy-MMM-dd"); } set { SetStringValue("SUSDateFormat", value); } }
    public static bool SUSDateFormat_KeyExists { get { return MxAppSettingsBase.Provider.AppSettings["SUSDateFormat"] != null; } }

    public static string SUSTimeFormat { get { return GetStringValue("SUSTimeFormat", "HH:mm:ss"); } set { SetStringValue("SUSTimeFormat", value); } }
    public static bool SUSTimeFormat_KeyExists { get { return MxAppSettingsBase.Provider.AppSettings["SUSTimeFormat"] != null; } }

    /// <summary>
    /// Kept as a string; SUSPOS turns it into a day count with Convert.ToInt32, so a non-numeric
    /// value throws there, and the archive purge is skipped and logged.
    /// </summary>
    public static string SUSDaysBeforeObsolete { get { return GetStringValue("SUSDaysBeforeObsolete", "14"); } set { SetStringValue("SUSDaysBeforeObsolete", value); } }
    public static bool SUSDaysBeforeObsolete_KeyExists { get { return MxAppSettingsBase.Provider.AppSettings["SUSDaysBeforeObsolete"] != null; } }
}
