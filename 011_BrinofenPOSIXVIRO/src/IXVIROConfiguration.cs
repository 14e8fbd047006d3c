/*
 * Exposes the IXVIRO importer's app settings as static typed properties. Each property reads
 * through a base helper with a fallback default and writes back through the matching setter. Every
 * setting has a companion _KeyExists flag that checks the key directly, because a getter returns
 * the default both when the key is absent and when it holds that same value. The defaults are:
 * gateway and name correction off, poll interval 5, 5000 files per pass, a fixed source directory,
 * a built-in service type mapping, and PaidTime for the poll date.
 */
using Brinofen.POS.Common;
using RENVATEC.Utilities;
using Brinofen.Configuration;

/// <summary>
/// This class inherits from MxAppSettingsBase and stores key/value pairs 
/// related to the IXVIRO. 
/// </summary>
public sealed class IXVIROConfiguration : MxAppSettingsBase
{
    public static bool IXVIROGatewayEnabled
    {
        get { return GetBooleanValue("IXVIROGatewayEnabled", false); }
        set { SetBooleanValue("IXVIROGatewayEnabled", value); }
    }

    public static bool IXVIROGatewayEnabled_KeyExists
    {
        get
        {
            // True whenever the key is present, whatever value it holds.
            return Provider.AppSettings["IXVIROGatewayEnabled"] != null;
        }
    }

    public static bool IXVIROAutoCashierNameCorrectionEnabled
    {
        get { return GetBooleanValue("IXVIROAutoCashierNameCorrectionEnabled", false); }
        set { SetBooleanValue("IXVIROAutoCashierNameCorrectionEnabled", value); }
    }

    public static bool IXVIROAutoCashierNameCorrectionEnabled_KeyExists
    {
        get
        {
            return Provider.AppSettings["IXVIROAutoCashierNameCorrectionEnabled"] != null;
        }
    }

    public static int IXVIROPollInterval
    {
        get { return GetIntegerValue("IXVIROPollInterval", 5); }
        set { SetIntegerValue("IXVIROPollInterval", value); }
    }

    public static bool IXVIROPollInterval_KeyExists
    {
        get
        {
            return Provider.AppSettings["IXVIROPollInterval"] != null;
        }
    }

    public static int IXVIRONumberOfFilePerProcess
    {
        // The importer reads this as the number of files it takes in each processing pass.
        get { return GetIntegerValue("IXVIRONumberOfFilePerProcess", 5000); }
        set { SetIntegerValue("IXVIRONumberOfFilePerProcess", value); }
    }

    public static bool IXVIRONumberOfFilePerProcess_KeyExists
    {
        get
        {
            return Provider.AppSettings["IXVIRONumberOfFilePerProcess"] != null;
        }
    }

    public static string IXVIROSourceDirectory
    {
        // The importer reads this as the folder it scans for *.xml files; the default path ends
        // with a backslash.
        get { return GetStringValue("IXVIROSourceDirectory", @"C:\Program Files\ObleTia\Data\IXVIRO\"); }
        set { SetStringValue("IXVIROSourceDirectory", value); }
    }

    public static bool IXVIROSourceDirectory_KeyExists
    {
        get
        {
            return Provider.AppSettings["IXVIROSourceDirectory"] != null;
        }
    }

    /// <summary>
    /// Entries are separated by ';', a service type is separated from its labels by '=', and labels
    /// are separated by ','.
    /// </summary>
    public static string IXVIROServiceTypeMappings
    {
        // With the default, CarryOut covers the labels CARRY, TAKE AWAY and TAKE OUT, and EatIn
        // covers EAT IN and TABLE. The string ends with a trailing ';'.
        get { return GetStringValue("IXVIROServiceTypeMappings", "CarryOut=CARRY,TAKE AWAY,TAKE OUT;Delivery=DELIVERY;PickUp=PICK UP;EatIn=EAT IN,TABLE;DriveThru=DRIVE THRU,DRIVE THROUGH;"); }
        set { SetStringValue("IXVIROServiceTypeMappings", value); }
    }

    public static bool IXVIROServiceTypeMappings_KeyExists
    {
        get
        {
            return Provider.AppSettings["IXVIROServiceTypeMappings"] != null;
        }
    }

    public static string IXVIROServiceTypeTimeForPollDate
    {
        // The default is the text PaidTime.
        get { return GetStringValue("IXVIROServiceTypeTimeForPollDate", "PaidTime"); }
        set { SetStringValue("IXVIROServiceTypeTimeForPollDate", value); }
    }

    public static bool IXVIROServiceTypeTimeForPollDate_KeyExists
    {
        get
        {
            return Provider.AppSettings["IXVIROServiceTypeTimeForPollDate"] != null;
        }
    }
}
