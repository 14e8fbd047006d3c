/*
 * Reads POS configuration values through NewPOS.RequestINI and caches them as strings in a static
 * dictionary keyed by Setting, whose attribute supplies the INI section and variable. LoadSettings
 * must run first, because it creates the dictionary that UpdateSettings, LoadSetting and every
 * GetSetting overload use. The GetSetting overloads turn the cached text into a bool, int or
 * string, and fall back to the caller's default when the value is absent or can't be parsed.
 */
using System;
using System.Collections.Generic;
using Brinofen.NewPOS.Utilities;

namespace Brinofen.NewPOS.Configuration
{
    class PosDBSettings
    {
        public enum Setting
        {
            /// <summary>
            /// UpdateSettings does not request this setting, so GetSetting returns its default
            /// until LoadSetting is called for it directly.
            /// </summary>
            [EnumPosDBSetting("ScriptValues", "CashReportGrossAndNettValues")]
            CashReportGrossAndNettValues,
            [EnumPosDBSetting("POSOptions", "NetSalesCashReportStyle")]
            NetSalesCashReportStyle,
            [EnumPosDBSetting("POSOptions", "MenuPriceBasis")]
            MenuPriceBasis,
            [EnumPosDBSetting("KVSInternational", "Decimals")]
            Decimals,
            [EnumPosDBSetting("KVSInternational", "HideDecimals")]
            HideDecimals,
        }

        /// <summary>
        /// Null until LoadSettings runs; after that it holds only settings whose request came back
        /// as RETRIEVED_CONFIGURATION.
        /// </summary>
        private static Dictionary<Setting, String> _settings;

        public static bool LoadSettings()
        {
            _settings = new Dictionary<Setting, string>();

            return UpdateSettings();
        }

        public static bool UpdateSettings()
        {
            bool returnValue = true;
            
            // The non-short-circuit &= makes every setting load even after one fails, while any
            // single failure still makes the method return false.
            returnValue &= LoadSetting(Setting.NetSalesCashReportStyle);
            returnValue &= LoadSetting(Setting.MenuPriceBasis);
            returnValue &= LoadSetting(Setting.Decimals);
            returnValue &= LoadSetting(Setting.HideDecimals);

            return returnValue;
        }

        public static bool LoadSetting(Setting posSetting)
        {
            EnumPosDBSetting attribute = EnumPosDBSetting.GetAttribute<Setting>(posSetting);

            if (attribute == null)
            {
                LogEvent.LogError("Error: There are no valid attributes associated with the POS setting:[{0}]", posSetting.ToString());
                return false;
            }

            string value = null;
            int responseCode;
            if (!NewPOS.RequestINI(attribute.Section, attribute.Variable, out value, out responseCode))
            {
                LogEvent.LogError("Error: Failed to get the POS setting:[{0}]", posSetting.ToString());
                return false;
            }

            // A NOT_SET reply leaves any earlier cached value in place and still counts as
            // success.
            if (responseCode == (int)INIResponseCode.RETRIEVED_CONFIGURATION)
            {
                if (_settings.ContainsKey(posSetting))
                {
                    _settings[posSetting] = value;
                }
                else
                {
                    _settings.Add(posSetting, value);
                }
            }

            return true;
        }

        public static bool GetSetting(Setting posSetting, out bool value, bool defaultValue)
        {
            if (!_settings.ContainsKey(posSetting))
            {
                value = defaultValue;
                return false;
            }

            // Boolean.TryParse accepts only true or false text, ignoring case and surrounding
            // spaces, so a stored 1 or Y falls back to the default.
            if (!Boolean.TryParse(_settings[posSetting], out value))
            {
                LogEvent.LogWarning("Warning: Value for setting:[{0}] is not a valid boolean, applying default ({1})", posSetting.ToString(), defaultValue);

                value = defaultValue;
                return false;
            }

            return true;
        }

        public static bool GetSetting(Setting posSetting, out int value, int defaultValue)
        {
            if (!_settings.ContainsKey(posSetting))
            {
                value = defaultValue;
                return false;
            }

            if (!Int32.TryParse(_settings[posSetting], out value))
            {
                LogEvent.LogWarning("Warning: Value for setting:[{0}] is not a valid Integer, applying default ({1})", posSetting.ToString(), defaultValue);

                value = defaultValue;
                return false;
            }

            return true;
        }

        public static bool GetSetting(Setting posSetting, out string value, string defaultValue)
        {
            if (!_settings.ContainsKey(posSetting))
            {
                value = defaultValue;
                return false;
            }

            // No parsing is done here, so the cached text is returned exactly as it was stored.
            value = _settings[posSetting];

            return true;
        }

        /// <summary>
        /// Style 0 counts as net sales only when menuPriceBasis is exactly N, and the comparison is
        /// case-sensitive, so n gives false. Style 1 always counts, and any other style, such as 2,
        /// does not.
        /// </summary>
        internal static bool CheckNetSales(int netSalesCashReportStyle, string menuPriceBasis)
        {
            bool netSalesCheck = false;

            switch (netSalesCashReportStyle)
            {
                case 0:
                    netSalesCheck = (menuPriceBasis == "N");
                    break;
                case 1:
                    netSalesCheck = true;
                    break;
                default:
                    netSalesCheck = false;
                    break;
            }

            return netSalesCheck;
        }
    }
}
