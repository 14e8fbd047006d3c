/*
 * Exposes the Alert Systems traffic import settings as static properties that read from and write
 * to app settings through the base class helpers. Each getter passes a fallback: a folder path,
 * the "*.csv" mask, 60 days for each retention limit and 5 files per run. Each _KeyExists property
 * checks whether the key is actually present in Provider.AppSettings, which the getters cannot
 * show because they supply a fallback.
 */
using Brinofen.Configuration;
using Brinofen.POS.Common;
using System;
using System.Configuration;
using System.Runtime.CompilerServices;

/// <summary>
/// Configuration values for Alert Systems traffic data file processing
/// </summary>
public sealed class AlertSystemsConfiguration : MxAppSettingsBase
{

    public static string AlertSystemsTrafficDataFilePath
    {
        get { return GetStringValue("AlertSystemsTrafficDataFilePath", @"D:\Temp\Alert Systems\") ; }
        set { SetStringValue("AlertSystemsTrafficDataFilePath", value); }
    }

    /// <summary>
    /// True only when the key is present in the app settings, so callers can tell an explicit value
    /// from the fallback.
    /// </summary>
    public static bool AlertSystemsTrafficDataFilePath_KeyExists
    {
        get { return Provider.AppSettings["AlertSystemsTrafficDataFilePath"] != null; }
    }

    public static string AlertSystemsTrafficDataFileMask
    {
        get { return GetStringValue("AlertSystemsTrafficDataFileMask", "*.csv"); }
        set { SetStringValue("AlertSystemsTrafficDataFileMask", value); }
    }

    public static bool AlertSystemsTrafficDataFileMask_KeyExists
    {
        get { return Provider.AppSettings["AlertSystemsTrafficDataFileMask"] != null; }
    }

    /// <summary>
    /// Age limit passed by ClearObsoleteDataFiles when pruning the Archive subfolder.
    /// </summary>
    public static Int32 AlertSystemsArchiveDaysBeforeObsolete
    {
        get { return GetIntegerValue("AlertSystemsArchiveDaysBeforeObsolete", 60); }
        set { SetIntegerValue("AlertSystemsArchiveDaysBeforeObsolete", value); }
    }

    public static bool AlertSystemsArchiveDaysBeforeObsolete_KeyExists
    {
        get { return Provider.AppSettings["AlertSystemsArchiveDaysBeforeObsolete"] != null; }
    }

    /// <summary>
    /// Age limit for the Errors subfolder, kept separate so failed files can be held for a
    /// different time than archived ones.
    /// </summary>
    public static Int32 AlertSystemsErrorDaysBeforeObsolete
    {
        get { return GetIntegerValue("AlertSystemsErrorDaysBeforeObsolete", 60); }
        set { SetIntegerValue("AlertSystemsErrorDaysBeforeObsolete", value); }
    }

    public static bool AlertSystemsErrorDaysBeforeObsolete_KeyExists
    {
        get { return Provider.AppSettings["AlertSystemsErrorDaysBeforeObsolete"] != null; }
    }

    /// <summary>
    /// Passed to Take in ProcessTrafficDataFiles, so zero or a negative value means no file is
    /// processed.
    /// </summary>
    public static Int32 AlertSystemsMaxFilesPerProcess
    {
        get { return GetIntegerValue("AlertSystemsMaxFilesPerProcess", 5); }
        set { SetIntegerValue("AlertSystemsMaxFilesPerProcess", value); }
    }

    public static bool AlertSystemsMaxFilesPerProcess_KeyExists
    {
        get { return Provider.AppSettings["AlertSystemsMaxFilesPerProcess"] != null; }
    }


}
