using Brinofen.Configuration;

/// <summary>
/// Handles access to the APPLICATION and USER configuration settings stored in the app.config file
/// </summary>
public sealed class NAXMLConfiguration : MxAppSettingsBase
{
    #region NAXMLFilePath

    /// <summary>
    /// Gets or sets the NaxmlFilePath value.
    /// </summary>
    public static string NAXMLFilePath
    {
        get
        {
            // Falls back to this folder when the key is absent; the trailing backslash keeps later
            // path joins inside the folder.
            return GetStringValue("NAXMLFilePath", @"C:\NAXMLExportFiles\");
        }

        set
        {
            SetStringValue("NAXMLFilePath", value);
        }
    }

    /// <summary>
    /// Determines whether the NaxmlFilePath exists
    /// </summary>
    public static bool NAXMLFilePath_KeyExists
    {
        get
        {
            // True only when the key is written in the app settings, so a caller can tell a
            // configured value from the built-in default.
            return Provider.AppSettings["NAXMLFilePath"] != null;
        }
    }
    #endregion

    #region NAXMLMovementFilePath

    /// <summary>
    /// Gets or sets the NAXMLMovementFilePath value.
    /// </summary>
    public static string NAXMLMovementFilePath
    {
        get
        {
            // This folder is the one NAXMLMovement scans; its Archive and Error subfolders are
            // derived from it.
            return GetStringValue("NAXMLMovementFilePath", @"C:\PDIExportFiles\");
        }

        set
        {
            SetStringValue("NAXMLMovementFilePath", value);
        }
    }

    /// <summary>
    /// Determines whether the NAXMLMovementFilePath exists
    /// </summary>
    public static bool NAXMLMovementFilePath_KeyExists
    {
        get
        {
            return Provider.AppSettings["NAXMLMovementFilePath"] != null;
        }
    }
    #endregion

    #region NAXMLDaysBeforeObsolete

    /// <summary>
    /// Gets or sets the NAXMLDaysBeforeObsolete value.
    /// </summary>
    public static int NAXMLDaysBeforeObsolete
    {
        get
        {
            // A value of 0 turns off purging of the Archive and Error folders entirely; any other
            // value is passed on as the age limit in days.
            return GetIntegerValue("NAXMLDaysBeforeObsolete", 30);
        }

        set
        {
            SetIntegerValue("NAXMLDaysBeforeObsolete", value);
        }
    }

    /// <summary>
    /// Determines whether the NAXMLDaysBeforeObsolete exists
    /// </summary>
    public static bool NAXMLDaysBeforeObsolete_KeyExists
    {
        get
        {
            return Provider.AppSettings["NAXMLDaysBeforeObsolete"] != null;
        }
    }
    #endregion

    #region NAXMLPumpTestTenderCode
    /// <summary>Configuration setting for default PumpTestTenderCode</summary>
    public static string NAXMLPumpTestTenderCode
    {
        get
        {
            // Defaults to an empty string rather than null, so callers can compare it without a
            // null check.
            return GetStringValue("NAXMLPumpTestTenderCode", "");
        }

        set
        {
            SetStringValue("NAXMLPumpTestTenderCode", value);
        }
    }

    /// <summary>
    /// Determines whether the NAXMLPumpTestTenderCode key exists in the AppSetting
    /// </summary>
    public static bool NAXMLPumpTestTenderCode_KeyExists
    {
        get
        {
            return Provider.AppSettings["NAXMLPumpTestTenderCode"] != null;
        }
    }
    #endregion

    //Radiant
    #region NAXMLRadiantCheckTaxItemizerMask
    /// <summary>Configuration setting for Radiant to choose whether CheckTaxItemizerMask or ItemTaxItemizerMask should be used</summary>
    public static bool NAXMLRadiantCheckTaxItemizerMask
    {
        get
        {
            // When the key is absent the check-level mask is chosen.
            return GetBooleanValue("NAXMLRadiantCheckTaxItemizerMask", true);
        }

        set
        {
            SetBooleanValue("NAXMLRadiantCheckTaxItemizerMask", value);
        }
    }

    /// <summary>
    /// Determines whether the NAXMLRadiantCheckTaxItemizerMask key exists in the AppSetting
    /// </summary>
    public static bool NAXMLRadiantCheckTaxItemizerMask_KeyExists
    {
        get
        {
            return Provider.AppSettings["NAXMLRadiantCheckTaxItemizerMask"] != null;
        }
    }
    #endregion
    #region NAXMLRadiantNonTaxaxbleItemFlag
    /// <summary>Configuration setting for Radiant to identify non-taxable item</summary>
    public static string NAXMLRadiantNonTaxaxbleItemFlag
    {
        get
        {
            // The flag is kept as a string and compared as text, so "0" and " 0" are different
            // values.
            return GetStringValue("NAXMLRadiantNonTaxaxbleItemFlag", "0");
        }

        set
        {
            SetStringValue("NAXMLRadiantNonTaxaxbleItemFlag", value);
        }
    }

    /// <summary>
    /// Determines whether the NAXMLRadiantNonTaxaxbleItemFlag key exists in the AppSetting
    /// </summary>
    public static bool NAXMLRadiantNonTaxaxbleItemFlag_KeyExists
    {
        get
        {
            return Provider.AppSettings["NAXMLRadiantNonTaxaxbleItemFlag"] != null;
        }
    }

    /// <summary>Configuration setting for Radiant to identify taxable item</summary>
    public static string NAXMLRadiantTaxaxbleItemFlag
    {
        get
        {
            // Keep this default distinct from the non-taxable flag, or items could not be told
            // apart by it.
            return GetStringValue("NAXMLRadiantTaxaxbleItemFlag", "2");
        }

        set
        {
            SetStringValue("NAXMLRadiantTaxaxbleItemFlag", value);
        }
    }

    /// <summary>
    /// Determines whether the NAXMLRadiantTaxaxbleItemFlag key exists in the AppSetting
    /// </summary>
    public static bool NAXMLRadiantTaxaxbleItemFlag_KeyExists
    {
        get
        {
            return Provider.AppSettings["NAXMLRadiantTaxaxbleItemFlag"] != null;
        }
    }
    #endregion
}
