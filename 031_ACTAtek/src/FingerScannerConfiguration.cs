/*
 * Exposes the ACTAtek connector's settings as static properties over MxAppSettingsBase. Each
 * getter reads one app setting by key through the base-class helpers and falls back to the given
 * default, and each setter writes the value back under the same key. The paired _KeyExists
 * properties look the key up directly in Provider.AppSettings. This lets callers tell a value that
 * is actually configured apart from one that came only from the default.
 */
using System;
using Brinofen.Configuration;

/// <summary>
/// ACT! Atek FingerScanner Connector module configuration.
/// </summary>
public sealed class FingerScannerConfiguration : MxAppSettingsBase
{
    //ACTAtekFingerScannerEnabled
    public static Boolean ACTAtekFingerScannerEnabled
    {
        get => GetBooleanValue("ACTAtekFingerScannerEnabled", false);
        set => SetBooleanValue("ACTAtekFingerScannerEnabled", value);
    }
    /// <summary>
    /// Checks only that the key is present, not that its stored value parses as a Boolean.
    /// </summary>
    public static Boolean ACTAtekFingerScannerEnabled_KeyExists => Provider.AppSettings["ACTAtekFingerScannerEnabled"] != null;

    //ACTAtekFingerScannerGatewayEnabled
    public static bool ACTAtekFingerScannerGatewayEnabled
    {
        get => GetBooleanValue("ACTAtekFingerScannerGatewayEnabled", false);
        set => SetBooleanValue("ACTAtekFingerScannerGatewayEnabled", value);
    }
    public static bool ACTAtekFingerScannerGatewayEnabled_KeyExists => Provider.AppSettings["ACTAtekFingerScannerGatewayEnabled"] != null;

    //ACTAtekFingerScannerPollInterval
    public static int ACTAtekFingerScannerPollInterval
    {
        // Defaults to 5 when unset, and FingerScanner passes it through unchanged as its
        // PollInterval.
        get => GetIntegerValue("ACTAtekFingerScannerPollInterval", 5);
        set => SetIntegerValue("ACTAtekFingerScannerPollInterval", value);
    }
    public static bool ACTAtekFingerScannerPollInterval_KeyExists => Provider.AppSettings["ACTAtekFingerScannerPollInterval"] != null;

    //ACTAtekFingerScannerDaysToRecover
    public static int ACTAtekFingerScannerDaysToRecover
    {
        // Default look-back of 2 days, used by FingerScanner.GetStartDate on every run after the
        // first.
        get => GetIntegerValue("ACTAtekFingerScannerDaysToRecover", 2);
        set => SetIntegerValue("ACTAtekFingerScannerDaysToRecover", value);
    }
    public static bool ACTAtekFingerScannerDaysToRecover_KeyExists => Provider.AppSettings["ACTAtekFingerScannerDaysToRecover"] != null;

    //ACTAtekFingerScannerDaysToRecoverOnStartup
    public static int ACTAtekFingerScannerDaysToRecoverOnStartup
    {
        // Default of 7 days, used only for the first ProcessData call after a FingerScanner is
        // created.
        get => GetIntegerValue("ACTAtekFingerScannerDaysToRecoverOnStartup", 7);
        set => SetIntegerValue("ACTAtekFingerScannerDaysToRecoverOnStartup", value);
    }
    public static bool ACTAtekFingerScannerDaysToRecoverOnStartup_KeyExists => Provider.AppSettings["ACTAtekFingerScannerDaysToRecoverOnStartup"] != null;

    //ACTAtekFingerScannerAutoRecoverHour
    public static int ACTAtekFingerScannerAutoRecoverHour
    {
        get => GetIntegerValue("ACTAtekFingerScannerAutoRecoverHour", 3);
        set => SetIntegerValue("ACTAtekFingerScannerAutoRecoverHour", value);
    }
    public static bool ACTAtekFingerScannerAutoRecoverHour_KeyExists => Provider.AppSettings["ACTAtekFingerScannerAutoRecoverHour"] != null;

    //ACTAtekFingerScannerDoNotProcessBefore
    public static string ACTAtekFingerScannerDoNotProcessBefore
    {
        // Read as a string and parsed with DateTime.TryParse in FingerScanner. A value that does
        // not parse removes the lower bound on the start date.
        get => GetStringValue("ACTAtekFingerScannerDoNotProcessBefore", "2000-01-01");
        set => SetStringValue("ACTAtekFingerScannerDoNotProcessBefore", value);
    }
    public static bool ACTAtekFingerScannerDoNotProcessBefore_KeyExists => Provider.AppSettings["ACTAtekFingerScannerDoNotProcessBefore"] != null;


    //ACTAtekFingerScannerIPAddress
    public static string ACTAtekFingerScannerIPAddress
    {
        // Inserted as the host part of the device's RPC URL by ActAtekDataSource.
        get => GetStringValue("ACTAtekFingerScannerIPAddress", "");
        set => SetStringValue("ACTAtekFingerScannerIPAddress", value);
    }
    public static bool ACTAtekFingerScannerIPAddress_KeyExists => Provider.AppSettings["ACTAtekFingerScannerIPAddress"] != null;


    //ACTAtekFingerScannerUserName
    public static string ACTAtekFingerScannerUserName
    {
        // The user name, together with the password below, is passed to the device's login call to
        // open the session used for the log queries.
        get => GetStringValue("ACTAtekFingerScannerUserName", "");
        set => SetStringValue("ACTAtekFingerScannerUserName", value);
    }
    public static bool ACTAtekFingerScannerUserName_KeyExists => Provider.AppSettings["ACTAtekFingerScannerUserName"] != null;

    //ACTAtekFingerScannerPassword
    public static string ACTAtekFingerScannerPassword
    {
        get => GetStringValue("ACTAtekFingerScannerPassword", "");
        set => SetStringValue("ACTAtekFingerScannerPassword", value);
    }
    public static bool ACTAtekFingerScannerPassword_KeyExists => Provider.AppSettings["ACTAtekFingerScannerPassword"] != null;

}
