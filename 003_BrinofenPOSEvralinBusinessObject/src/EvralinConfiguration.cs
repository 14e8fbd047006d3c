/*
 * Exposes the Evralin import settings as static properties over MxAppSettingsBase. Each getter
 * reads a named key with a built-in default, and each setter writes the same key.
 */
using Brinofen.Configuration;

/// <summary>
/// Settings of the Evralin import: the folder of the Evralin XML exports and the codes its break
/// clock records are written with.
/// </summary>
public sealed class EvralinConfiguration : MxAppSettingsBase
{
    /// <summary>
    /// The default ends with a backslash, and EvralinPOS joins this path with Path.Combine, which
    /// accepts it with or without one.
    /// </summary>
    public static string EvralinXmlFilePath
    {
        get { return GetStringValue("EvralinXmlFilePath", @"C:\Program Files\ObleTia\Evralin\"); }
        set { SetStringValue("EvralinXmlFilePath", value); }
    }

    public static string EvralinXmlFileMask
    {
        get { return GetStringValue("EvralinXmlFileMask", "*.xml"); }
        set { SetStringValue("EvralinXmlFileMask", value); }
    }

    /// <summary>
    /// EvralinPOS counts failed files against this limit too, and with 0 or less it still takes one
    /// file per poll.
    /// </summary>
    public static int EvralinNumberOfFilesToProcess
    {
        get { return GetIntegerValue("EvralinNumberOfFilesToProcess", 5); }
        set { SetIntegerValue("EvralinNumberOfFilesToProcess", value); }
    }

    /// <summary>
    /// Age in days passed to DeleteArchivedXmlFiles for both the Archive and Errors subfolders.
    /// </summary>
    public static int DaysBeforeObsolete
    {
        get { return GetIntegerValue("DaysBeforeObsolete", 14); }
        set { SetIntegerValue("DaysBeforeObsolete", value); }
    }

    public static string EvralinBreakInDescription
    {
        get { return GetStringValue("EvralinBreakInDescription", "StartBreak"); }
        set { SetStringValue("EvralinBreakInDescription", value); }
    }

    public static string EvralinBreakInRecordSubType
    {
        get { return GetStringValue("EvralinBreakInRecordSubType", "B"); }
        set { SetStringValue("EvralinBreakInRecordSubType", value); }
    }

    public static string EvralinBreakOutDescription
    {
        get { return GetStringValue("EvralinBreakOutDescription", "EndBreak"); }
        set { SetStringValue("EvralinBreakOutDescription", value); }
    }

    public static string EvralinBreakOutRecordSubType
    {
        get { return GetStringValue("EvralinBreakOutRecordSubType", "K"); }
        set { SetStringValue("EvralinBreakOutRecordSubType", value); }
    }
}
