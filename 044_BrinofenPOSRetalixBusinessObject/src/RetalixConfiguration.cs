using Brinofen.Configuration;

/// <summary>
/// Every setting is static and read through GetStringValue on each access, so a changed config
/// value is used on the next file without restarting; the default applies only when the key is
/// absent.
/// </summary>
public sealed class RetalixConfiguration : MxAppSettingsBase
{
  #region Properties

  /// <summary>
  /// The directory where Retalix files are written to. Default location is: C:\Program Files\ObleTia\Data\
  /// </summary>
  public static string RetalixFilePath
  {
    get
    {
      // ProcessDataFile builds the Archive and Errors folders by combining onto this path, so it
      // must be a writable folder and not a file path.
      return GetStringValue("RetalixFilePath", @"C:\Program Files\ObleTia\Data\");
    }
    set
    {
      SetStringValue("RetalixFilePath", value);
    }
  }

  /// <summary>
  /// Returns true if there the RetalixFilePath value is set in the config file, false if not.
  /// </summary>
  public static bool RetalixFilePath_KeyExists
  {
    get
    {
      // Reading AppSettings directly shows whether the key is present, which the getter above
      // cannot tell because it falls back to the default.
      return Provider.AppSettings["RetalixFilePath"] != null;
    }
  }

  /// <summary>
  /// The file mask for the Retalix files. Default: *.dat
  /// </summary>
  public static string RetalixFileMask
  {
    get
    {
      // Passed with the path to the file listing; it chooses which files are read, split and then
      // moved, so a mask that also matches other files will archive them too.
      return GetStringValue("RetalixFileMask", "*.dat");
    }
    set
    {
      SetStringValue("RetalixFileMask", value);
    }
  }

  /// <summary>
  /// Returns true if there the RetalixFileMask value is set in the config file, false if not.
  /// </summary>
  public static bool RetalixFileMask_KeyExists
  {
    get
    {
      return Provider.AppSettings["RetalixFileMask"] != null;
    }
  }

  /// <summary>
  /// Separates data between lines. Default ";"
  /// </summary>
  public static string RetalixLineSeperator
  {
    get
    {
      // Each character of this value is used on its own as a separator, so ";|" would split on
      // either character, never on the pair.
      return GetStringValue("RetalixLineSeperator", ";");
    }
    set
    {
      SetStringValue("RetalixLineSeperator", value);
    }
  }

  /// <summary>
  /// Returns true if there the RetalixLineSeperator value is set in the config file, false if not.
  /// </summary>
  public static bool RetalixLineSeperator_KeyExists
  {
    get
    {
      return Provider.AppSettings["RetalixLineSeperator"] != null;
    }
  }

  /// <summary>
  /// Separates data fields on a line. Default ","
  /// </summary>
  public static string RetalixFieldSeperator
  {
    get
    {
      // Same rule as the line separator: every character splits. A field holding this character
      // shifts all later fields, so a comma inside a name breaks the record.
      return GetStringValue("RetalixFieldSeperator", ",");
    }
    set
    {
      SetStringValue("RetalixFieldSeperator", value);
    }
  }

  /// <summary>
  /// Returns true if there the RetalixFieldSeperator value is set in the config file, false if not.
  /// </summary>
  public static bool RetalixFieldSeperator_KeyExists
  {
    get
    {
      return Provider.AppSettings["RetalixFieldSeperator"] != null;
    }
  }

  /// <summary>
  /// The DateTime format to convert string to DateTime. Default: MM/dd/yyyy HH:mm
  /// </summary>
  public static string RetalixDateTimeFormat
  {
    get
    {
      // Parsing with a fixed format is exact, so the file must match it character for character;
      // "1/5/2024 9:30" fails against this default.
      return GetStringValue("RetalixDateTimeFormat", @"MM/dd/yyyy HH:mm");
    }
    set
    {
      SetStringValue("RetalixDateTimeFormat", value);
    }
  }

  /// <summary>
  /// Returns true if there the RetalixDateTimeFormat value is set in the config file, false if not.
  /// </summary>
  public static bool RetalixDateTimeFormat_KeyExists
  {
    get
    {
      return Provider.AppSettings["RetalixDateTimeFormat"] != null;
    }
  }

  /// <summary>
  /// The DateTime format of the date portion to convert a string to DateTime. Default: MM/dd/yyyy
  /// </summary>
  public static string RetalixDateFormat
  {
    get
    {
      return GetStringValue("RetalixDateFormat", @"MM/dd/yyyy");
    }
    set
    {
      SetStringValue("RetalixDateFormat", value);
    }
  }

  /// <summary>
  /// Returns true if there the RetalixDateFormat value is set in the config file, false if not.
  /// </summary>
  public static bool RetalixDateFormat_KeyExists
  {
    get
    {
      return Provider.AppSettings["RetalixDateFormat"] != null;
    }
  }

  /// <summary>
  /// The DateTime format of the time portion to convert a string to DateTime. Default: HH:mm
  /// </summary>
  public static string RetalixTimeFormat
  {
    get
    {
      return GetStringValue("RetalixTimeFormat", @"HH:mm");
    }
    set
    {
      SetStringValue("RetalixTimeFormat", value);
    }
  }

  /// <summary>
  /// Returns true if there the RetalixTimeFormat value is set in the config file, false if not.
  /// </summary>
  public static bool RetalixTimeFormat_KeyExists
  {
    get
    {
      return Provider.AppSettings["RetalixTimeFormat"] != null;
    }
  }

  #endregion
}
