using Brinofen.Configuration;

namespace Brinofen.POS.Breeze
{
    /// <summary>
    /// The Breeze settings of the program's .config file: the DEM database the repositories read
    /// and the DEM loader that fills it. A missing key gives the default shown.
    /// </summary>
    public sealed class BreezeConfiguration : MxAppSettingsBase
    {
        /// <summary>
        /// The SQL Server database the DEM loader fills (VW_SalesTransactions, Tenders, CashDrop ...)
        /// and that holds tbMxDEMTransaction.
        /// </summary>
        public static string BreezeConnectionString
        {
            get { return GetStringValue("BreezeConnectionString", string.Empty); }
            set { SetStringValue("BreezeConnectionString", value); }
        }

        public static bool BreezeDEMLoaderEnabled
        {
            get { return GetBooleanValue("BreezeDEMLoaderEnabled", false); }
            set { SetBooleanValue("BreezeDEMLoaderEnabled", value); }
        }

        public static string BreezeDEMLoaderExecutable
        {
            get { return GetStringValue("BreezeDEMLoaderExecutable", "DEMLoader.exe"); }
            set { SetStringValue("BreezeDEMLoaderExecutable", value); }
        }

        public static string BreezeDEMLoaderArguments
        {
            get { return GetStringValue("BreezeDEMLoaderArguments", string.Empty); }
            set { SetStringValue("BreezeDEMLoaderArguments", value); }
        }

        /// <summary>
        /// Seconds to wait for the started loader to exit.
        /// </summary>
        public static int BreezeDEMLoaderExecutionTimeout
        {
            get { return GetIntegerValue("BreezeDEMLoaderExecutionTimeout", 300); }
            set { SetIntegerValue("BreezeDEMLoaderExecutionTimeout", value); }
        }

        /// <summary>
        /// Seconds to wait for each running loader process of the same name.
        /// </summary>
        public static int BreezeDEMLoaderWaitTimeout
        {
            get { return GetIntegerValue("BreezeDEMLoaderWaitTimeout", 300); }
            set { SetIntegerValue("BreezeDEMLoaderWaitTimeout", value); }
        }

        /// <summary>
        /// The product code of the sale lines that carry the cash rounding.
        /// </summary>
        public static string BreezeRoundingProductCode
        {
            get { return GetStringValue("BreezeRoundingProductCode", "ROUNDING"); }
            set { SetStringValue("BreezeRoundingProductCode", value); }
        }
    }
}
