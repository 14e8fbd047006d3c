using System;
using Brinofen.NewPOS.Configuration;
using Brinofen.NewPOS.Utilities;

namespace Brinofen.NewPOS.ReportClasses
{
    /// <summary>
    /// Shared helpers for report creation, transaction ids and amount conversion, driven by static
    /// settings.
    /// </summary>
    class NewReports
    {
        //user adjustable internal calculation values
        private static int _hideDecimals;
        private static int _decimals;
        /// <summary>
        /// Stays 0 until UpdateSettings has run, making the divisor 1.
        /// </summary>
        private static int _decimalPlaces; //combined internal calculation value based on _hideDecimals and _decimals

        //changing registry settings that govern new reading behaviors
        internal static void UpdateSettings()
        {
            // Only the exact value 1 hides decimals; any other value uses the Decimals setting,
            // which defaults to 2.
            PosDBSettings.GetSetting(PosDBSettings.Setting.HideDecimals, out _hideDecimals, 0);
            PosDBSettings.GetSetting(PosDBSettings.Setting.Decimals, out _decimals, 2);

            //the combined decimal conversion value
            if (_hideDecimals == 1)
                _decimalPlaces = 0;
            else
                _decimalPlaces = _decimals;
        }

        //divisor that turns POS amounts into decimal values
        public static decimal DecimalConversion { get { return (decimal)Math.Pow(10, _decimalPlaces); } }

        /// <summary>
        /// Central routine to make all NewPOS report classes
        ///   The classes eventually return TRUE even if there is nothing to process.
        ///   The caller is responsible for deciding if no operation applied will be a problem
        /// </summary>
        internal static INewReport CreateReport(NewPOSReport reportType, string reportFileName)
        {
            // Unknown types produce null, so callers must check for it.
            INewReport newReport = null;

            switch (reportType)
            {
                case NewPOSReport.WWS_InternationalCash:
                    newReport = new InternationalCash(reportFileName);
                    break;

                //Must update the EnumDefines to include this report as well
                case NewPOSReport.WWS_InternationalCashout:
                    newReport = new InternationalCashout(reportFileName);
                    break;

                case NewPOSReport.WWS_InternationalProductMix:
                    newReport = new InternationalProductMix(reportFileName);
                    break;

                case NewPOSReport.WWS_HourlySales:
                    newReport = new HourlySales(reportFileName);
                    break;

                case NewPOSReport.WWS_AddOnSales:
                    newReport = new AddOnSales(reportFileName);
                    break;

                case NewPOSReport.WWS_NewHourlySales:
                    newReport = new NewHourlySales(reportFileName);
                    break;

                default:
                    LogEvent.LogWarning("Unhandled report type:[{0}] could not create NewPOS report.", reportType.ToString());
                    break;
            }

            return newReport;
        }

        //Transaction Ids within NewPOS are the service type value followed by the report type value padded to 4 digits
        internal static long CreateTransactionId(NewPOSReport reportType, ServiceType serviceType)
        {
            // Example: service type 2 with report type 15 gives "2" + "0015" = 20015; a report
            // value over four digits is not padded and lengthens the id.
            return long.Parse(string.Format("{0}{1}", ((int)serviceType), (((int)reportType).ToString()).PadLeft(4, '0')));
        }

        //all reports need to following set of operations on POS to NewPOS data conversions
        internal static decimal ConvertAmount(int amount, int quantity)
        {
            // With 2 places the divisor is 100, so amount 1250 with quantity 3 gives 12.50 * 3 =
            // 37.50.
            return ((decimal)amount / DecimalConversion) * quantity;
        }

        internal static decimal ConvertTax(int grossAmount, int netAmount, int quantity)
        {
            // Tax is gross minus net before scaling, so gross 1100 and net 1000 at 2 places with
            // quantity 2 gives 1.00 * 2 = 2.00.
            return (((decimal)grossAmount - (decimal)netAmount) / DecimalConversion) * quantity;
        }
    }
}
