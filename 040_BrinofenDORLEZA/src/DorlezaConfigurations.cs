using Brinofen.Configuration;
using System.Linq;

/// <summary>
/// Each setting has a default that is returned when its key is missing from the configuration. The
/// matching _KeyExists property tells a missing key apart from one that is set to the default
/// value.
/// </summary>
public sealed class DorlezaConfigurations : MxAppSettingsBase
{
    #region DorlezaUpdatePOSStatusInterval

    public static int DorlezaUpdatePOSStatusInterval
    {
        // Falls back to 15 when the key is absent.
        get { return GetIntegerValue("DorlezaUpdatePOSStatusInterval", 15); }
        set { SetIntegerValue("DorlezaUpdatePOSStatusInterval", value); }
    }
    public static bool DorlezaUpdatePOSStatusInterval_KeyExists {
        get { return Provider.AppSettings["DorlezaUpdatePOSStatusInterval"] != null; }
    }

    #endregion

    #region DorlezaComprisCurDayFile

    public static string DorlezaComprisCurDayFile
    {
        // Falls back to the fixed backroom path when the key is absent, so a machine without that
        // file needs this key set.
        get { return GetStringValue("DorlezaComprisCurDayFile", @"C:\BACKROOM\CONSOL\CurDay.INF"); }
        set { SetStringValue("DorlezaComprisCurDayFile", value); }
    }
    public static bool DorlezaComprisCurDayFile_KeyExists {
        get { return Provider.AppSettings["DorlezaComprisCurDayFile"] != null; }
    }

    #endregion

    #region DorlezaSendDayOpenThroughLiveLink

    /// <summary>
    /// Use LiveLink to send DAY OPEN.
    /// </summary>
    public static bool DorlezaSendDayOpenThroughLiveLink
    {
        // Off by default, so day open is not sent through LiveLink unless the key is set.
        get { return GetBooleanValue("DorlezaSendDayOpenThroughLiveLink", false); }
        set { SetBooleanValue("DorlezaSendDayOpenThroughLiveLink", value); }
    }
    public static bool DorlezaSendDayOpenThroughLiveLink_KeyExists {
        get { return Provider.AppSettings["DorlezaSendDayOpenThroughLiveLink"] != null; }
    }

    #endregion

    #region DorlezaSendDayCloseThroughLiveLink

    /// <summary>
    /// Use LiveLink to send DAY CLOSE.
    /// </summary>
    public static bool DorlezaSendDayCloseThroughLiveLink
    {
        // On by default, unlike day open.
        get { return GetBooleanValue("DorlezaSendDayCloseThroughLiveLink", true); }
        set { SetBooleanValue("DorlezaSendDayCloseThroughLiveLink", value); }
    }
    public static bool DorlezaSendDayCloseThroughLiveLink_KeyExists {
        get { return Provider.AppSettings["DorlezaSendDayCloseThroughLiveLink"] != null; }
    }

    #endregion
    
    #region DorlezaRunFinalEODWithSendPOSDayClose

    /// <summary>
    /// If TRUE, runs and sends the final EOD records to LiveLink, then does a DAY CLOSE prompt on the P20.
    /// If FALSE, runs and sends the final EOD records to LiveLink, then waits for a DAY CLOSE from the P20.
    /// </summary>
    public static bool DorlezaRunFinalEODWithSendPOSDayClose
    {
        // Defaults to true, so the day-close prompt runs after the final EOD records unless the
        // key turns it off.
        get { return GetBooleanValue("DorlezaRunFinalEODWithSendPOSDayClose", true); }
        set { SetBooleanValue("DorlezaRunFinalEODWithSendPOSDayClose", value); }
    }
    public static bool DorlezaRunFinalEODWithSendPOSDayClose_KeyExists {
        get { return Provider.AppSettings["DorlezaRunFinalEODWithSendPOSDayClose"] != null; }
    }

    #endregion
    
    #region DorlezaCheckPOSStatusForSendPOSCommand

    /// <summary>
    /// If TRUE, only send a SendPOSCommand request from LiveLink to DORLEZA to POS if the POS status is ready.
    /// (e.g., POS is inactive, offline or already has a pending SendPOSCommand request)
    /// </summary>
    public static bool DorlezaCheckPOSStatusForSendPOSCommand
    {
        // Defaults to true, so commands are held back for a POS that is not ready unless the key
        // turns the check off.
        get { return GetBooleanValue("DorlezaCheckPOSStatusForSendPOSCommand", true); }
        set { SetBooleanValue("DorlezaCheckPOSStatusForSendPOSCommand", value); }
    }
    public static bool DorlezaCheckPOSStatusForSendPOSCommand_KeyExists {
        get { return Provider.AppSettings["DorlezaCheckPOSStatusForSendPOSCommand"] != null; }
    }

    #endregion
}
