/*
 * Exposes the HomeService settings as static typed properties over MxAppSettingsBase. Each
 * property reads its key with a default when the key is unset and writes back through the matching
 * setter. Every setting has a companion _KeyExists flag that reports whether the key is present in
 * Provider.AppSettings at all. The typed getter alone can't tell a missing key from one explicitly
 * set to the default.
 */
using Brinofen.Configuration;

public sealed class HomeServiceConfiguration : MxAppSettingsBase
{
    // Home Service Configuration
    // These configuration items are unique for the HomeService component

    public static bool HomeServiceEnabled
    {
        get
        {
            return GetBooleanValue("HomeServiceEnabled", false);
        }
        set
        {
            SetBooleanValue("HomeServiceEnabled", value);
        }
    }
    /// <summary>
    /// True only when the key is present, whatever its value. For example, with no
    /// HomeServiceEnabled entry the getter returns false and this is false too, while an explicit
    /// false entry makes this true.
    /// </summary>
    public static bool HomeServiceEnabled_KeyExists
    {
        get
        {
            return Provider.AppSettings["HomeServiceEnabled"] != null;
        }
    }

    public static bool HomeServiceGatewayEnabled
    {
        get
        {
            return GetBooleanValue("HomeServiceGatewayEnabled", false);
        }
        set
        {
            SetBooleanValue("HomeServiceGatewayEnabled", value);
        }
    }
    public static bool HomeServiceGatewayEnabled_KeyExists
    {
        get
        {
            return Provider.AppSettings["HomeServiceGatewayEnabled"] != null;
        }
    }

    /// <summary>
    /// Read by HomeService.PollInterval and copied once into each HomeServiceImportConfiguration
    /// when it is constructed.
    /// </summary>
    public static int HomeServicePollInterval
    {
        get
        {
            return GetIntegerValue("HomeServicePollInterval", 5);
        }
        set
        {
            SetIntegerValue("HomeServicePollInterval", value);
        }
    }
    public static bool HomeServicePollInterval_KeyExists
    {
        get
        {
            return Provider.AppSettings["HomeServicePollInterval"] != null;
        }
    }

    /// <summary>
    /// Look-back in days for every poll after the first; with the default of 2, each poll starts
    /// from midnight two days before today.
    /// </summary>
    public static int HomeServiceDaysToRecover
    {
        get
        {
            return GetIntegerValue("HomeServiceDaysToRecover", 2);
        }
        set
        {
            SetIntegerValue("HomeServiceDaysToRecover", value);
        }
    }
    public static bool HomeServiceDaysToRecover_KeyExists
    {
        get
        {
            return Provider.AppSettings["HomeServiceDaysToRecover"] != null;
        }
    }

    /// <summary>
    /// Used instead of HomeServiceDaysToRecover only on the first poll after a HomeService instance
    /// is constructed.
    /// </summary>
    public static int HomeServiceDaysToRecoverOnStartup
    {
        get
        {
            return GetIntegerValue("HomeServiceDaysToRecoverOnStartup", 7);
        }
        set
        {
            SetIntegerValue("HomeServiceDaysToRecoverOnStartup", value);
        }
    }
    public static bool HomeServiceDaysToRecoverOnStartup_KeyExists
    {
        get
        {
            return Provider.AppSettings["HomeServiceDaysToRecoverOnStartup"] != null;
        }
    }

    public static int HomeServiceAutoRecoverHour
    {
        get
        {
            return GetIntegerValue("HomeServiceAutoRecoverHour", 3);
        }
        set
        {
            SetIntegerValue("HomeServiceAutoRecoverHour", value);
        }
    }
    public static bool HomeServiceAutoRecoverHour_KeyExists
    {
        get
        {
            return Provider.AppSettings["HomeServiceAutoRecoverHour"] != null;
        }
    }

    /// <summary>
    /// Kept as a string and parsed with DateTime.TryParse in HomeService.GetStartDate. The start
    /// date is never earlier than this value, and a value that doesn't parse removes the limit.
    /// </summary>
    public static string HomeServiceDoNotProcessBefore
    {
        get
        {
            return GetStringValue("HomeServiceDoNotProcessBefore", "2000-01-01");
        }
        set
        {
            SetStringValue("HomeServiceDoNotProcessBefore", value);
        }
    }
    public static bool HomeServiceDoNotProcessBefore_KeyExists
    {
        get
        {
            return Provider.AppSettings["HomeServiceDoNotProcessBefore"] != null;
        }
    }

    /// <summary>
    /// Passed unchanged to every SalesItemBuilder that HomeService creates.
    /// </summary>
    public static double HomeServiceTaxRatePerCent
    {
        get
        {
            return GetDoubleValue("HomeServiceTaxRatePerCent", 7);
        }
        set
        {
            SetDoubleValue("HomeServiceTaxRatePerCent", value);
        }
    }
    public static bool HomeServiceTaxRatePerCent_KeyExists
    {
        get
        {
            return Provider.AppSettings["HomeServiceTaxRatePerCent"] != null;
        }
    }
}
