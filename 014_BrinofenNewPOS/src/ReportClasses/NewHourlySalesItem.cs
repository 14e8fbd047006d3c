/*
 * Turns one hourly period row of the report into summary and service records. The constructor
 * copies each hsa_ element of the XML node into a field and pads the period start to four
 * characters; the report class combines that start with the business date to build the poll date.
 * AddSummaryItem then checks uniqueness, writes one summary row and passes each timing or count
 * measure to AddServiceRow, which skips zeros and sets _itemData whenever it writes. _itemData is
 * never cleared, so it stays set for every later call on the same instance.
 */
using System;
using System.Xml;
using RENVATEC.Utilities;
using Brinofen.NewPOS.Utilities;

namespace Brinofen.NewPOS.ReportClasses
{
    class NewHourlySalesItem
    {
#pragma warning disable 649
        /// <summary>
        /// Hour and minute of the period as HHmm text once padded; the report class appends it to
        /// the business date and parses the result with "yyyyMMddHHmm".
        /// </summary>
        private string _periodStartTime;
        /// <summary>
        /// The three sales fields are read from the node but are only used by HasSales;
        /// AddSummaryItem does not write them.
        /// </summary>
        private int _productSales;
        private int _dt_productSales;
        private int _nonProductSales;
        private int _dtLineTime;
        private int _dtOrderTime;
        private int _dtParkTime;
        private int _dtWindow1Time;
        private int _dtWindow2Time;
        private int _dtParkedCarsQty;
        private int _dtTotalTime;
        private int _dtTransactionCountAll;
        private int _transacCountAll;
        private int _orderTakingTime;
        private int _otcTime;
        private int _cashierTime;
        private int _storeTime;
        private int _parkedQty;
        private int _totalTime;
#pragma warning restore 649


        /* set once any service row with data has been stored */
        private bool _itemData;

        public string PeriodStartTime { get { return _periodStartTime; } }
        /// <summary>
        /// Only the product, drive-thru product and non-product sales count here; a period with
        /// transactions or times but no sales still gives false.
        /// </summary>
        public bool HasSales { get { return (_productSales != 0 || _nonProductSales != 0 || _dt_productSales != 0); } }


        public NewHourlySalesItem(XmlNode newHourlySalesNode)
        {
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_PeriodStartTime", ref _periodStartTime);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_ProductSales", ref _productSales);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_TransacCountAll", ref _transacCountAll);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_DT_ProductSales", ref _dt_productSales);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_DT_TransactionCountAll", ref _dtTransactionCountAll);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_NonProductSales", ref _nonProductSales);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_DTLineTime", ref _dtLineTime);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_DTOrderTime", ref _dtOrderTime);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_DTParkTime", ref _dtParkTime);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_DTWindow_1Time", ref _dtWindow1Time);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_DTWindow_2Time", ref _dtWindow2Time);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_DTParkedCarsQty", ref _dtParkedCarsQty);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_DTTotalTime", ref _dtTotalTime);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_OrderTakingTime", ref _orderTakingTime);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_OTCTime", ref _otcTime);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_CashierTime", ref _cashierTime);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_StoreTime", ref _storeTime);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_ParkedQty", ref _parkedQty);
            XmlAccess.GetNodeValue(newHourlySalesNode, "hsa_TotalTime", ref _totalTime);

            // Restores leading zeros so the later "yyyyMMddHHmm" parse gets exactly four time
            // digits, e.g. "930" becomes "0930" and parses as 09:30; "930" alone would leave the
            // combined string one digit short and the parse would fail.
            _periodStartTime = _periodStartTime.PadLeft(4, '0');
        }


        //This routine to the best of it's ability to turn the POS data into something that can be formatted as NewPOS data
        public bool AddSummaryItem(SummaryType type, DateTime reportTime, int registerId, DateTime pollDate, NewPOSReport reportType, DateTime businessDay)
        {
            //See if this item has already been processed for uniqueness
            if (!NewPOS.CheckUniqueSummary(type, registerId, pollDate, reportTime, reportType))
                return true;

            //work through what needs to be stored in the database
            //Add the GrossSale item to the summary record
            NewPOS.AddSummaryDB(SummaryRecordType.Summary, type.ToString(), reportTime, registerId, 0, pollDate, decimal.Zero, decimal.Zero, decimal.Zero, 0, string.Empty, reportType, businessDay);

            //Add transaction counts
            AddServiceRow(ServiceRecordType.TransactionCount, _transacCountAll, registerId, pollDate, reportTime, reportType, businessDay);
            // Each measure below becomes its own Service row under its ServiceRecordType, sharing
            // the register, poll date, report time and business day of the summary row above.
            AddServiceRow(ServiceRecordType.DTTransactionCount, _dtTransactionCountAll, registerId, pollDate, reportTime, reportType, businessDay);

            //The basic services
            AddServiceRow(ServiceRecordType.DTLineTime, _dtLineTime, registerId, pollDate, reportTime, reportType, businessDay);
            // The order of these calls has no effect on the result, since each row is independent
            // and only sets _itemData.
            AddServiceRow(ServiceRecordType.DTOrderTime, _dtOrderTime, registerId, pollDate, reportTime, reportType, businessDay);
            AddServiceRow(ServiceRecordType.DTParkTime, _dtParkTime, registerId, pollDate, reportTime, reportType, businessDay);
            AddServiceRow(ServiceRecordType.DTWindow1Time, _dtWindow1Time, registerId, pollDate, reportTime, reportType, businessDay);
            AddServiceRow(ServiceRecordType.DTWindow2Time, _dtWindow2Time, registerId, pollDate, reportTime, reportType, businessDay);
            AddServiceRow(ServiceRecordType.DTParkedCarsQty, _dtParkedCarsQty, registerId, pollDate, reportTime, reportType, businessDay);
            AddServiceRow(ServiceRecordType.DTTotalTime, _dtTotalTime, registerId, pollDate, reportTime, reportType, businessDay);
            AddServiceRow(ServiceRecordType.OrderTakingTime, _orderTakingTime, registerId, pollDate, reportTime, reportType, businessDay);
            AddServiceRow(ServiceRecordType.OTCTime, _otcTime, registerId, pollDate, reportTime, reportType, businessDay);
            AddServiceRow(ServiceRecordType.CashierTime, _cashierTime, registerId, pollDate, reportTime, reportType, businessDay);
            AddServiceRow(ServiceRecordType.StoreTime, _storeTime, registerId, pollDate, reportTime, reportType, businessDay);
            AddServiceRow(ServiceRecordType.ParkedQty, _parkedQty, registerId, pollDate, reportTime, reportType, businessDay);
            AddServiceRow(ServiceRecordType.TotalTime, _totalTime, registerId, pollDate, reportTime, reportType, businessDay);

            // False means every measure was zero, although the summary row was still written; an
            // item already stored returns true earlier without writing anything.
            return _itemData;
        }

        //separate out to avoid repeatedly checking for only if there is data present
        private void AddServiceRow(string recordSubType, int value, int registerId, DateTime pollDate, DateTime reportTime, NewPOSReport reportType, DateTime businessDay)
        {
            // A zero value writes no row, so a zero or absent element leaves no trace in the
            // service table and does not set _itemData.
            if (value == 0) return;

            // The measure goes in as the third decimal amount with the first two amounts zero, and
            // it is stored as given, without the DecimalConversion scaling used for money amounts.
            NewPOS.AddSummaryDB(SummaryRecordType.Service, recordSubType, reportTime, registerId, 0, pollDate, decimal.Zero, decimal.Zero, value, 0, string.Empty, reportType, businessDay);
            _itemData = true;
        }

    }
}
