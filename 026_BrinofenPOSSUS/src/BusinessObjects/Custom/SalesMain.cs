/*
 * Static helpers shared by the record builders: tax sums over raw columns, date and time
 * formatting, converting hundredths to currency, and a pass that drops transactions whose header
 * count doesn't match their item records. Raw amounts arrive as integer text in hundredths, so
 * ConvertCurrencyFormat divides by 100, e.g. 1250 becomes 12.50.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;

namespace Brinofen.POS.SUS.BusinessObjects.Custom
{
    public class SalesMain
    {
        /// <summary>
        /// Calculates the total tax amount
        /// </summary>
        public static int GetHeaderTaxAmount(string column30, string column33, string column34, string column35, string column31, string column32)
        {

            if (column30 == "-1")
            {
                column30 = "0";
            }

            if (column31 == "-1")
            {
                column31 = "0";
            }
            if (column32 == "-1")
            {
                column32 = "0";
            }
            if (column33 == "-1")
            {
                column33 = "0";
            }
            if (column34 == "-1")
            {
                column34 = "0";
            }
            if (column35 == "-1")
            {
                column35 = "0";
            }
            return Convert.ToInt32(column30) + Convert.ToInt32(column31) + Convert.ToInt32(column32) + Convert.ToInt32(column33) + Convert.ToInt32(column34) + Convert.ToInt32(column35);
        }

        /// <summary>
        /// Calculation for Missing Tax records
        /// </summary>
        /// <returns>returns tax amount used for missing tax types of records.</returns>
        public static int GetHeaderTaxAmount(string column50, string column51, string column54)
        {

            if (column50 == "-1")
            {
                column50 = "0";
            }

            if (column51 == "-1")
            {
                column51 = "0";
            }
            if (column54 == "-1")
            {
                column54 = "0";
            }
            return Convert.ToInt32(column50) - (Convert.ToInt32(column51) + Convert.ToInt32(column54));
        }

        /// <summary>
        /// True when the values differ by less than 0.0001; used to compare a header's PollCount
        /// with a count of items.
        /// </summary>
        public static bool Equals4DigitPrecision(double left, double right)
        {
            const double precision = 0.0001;
            return (Math.Abs(left - right) < precision);
        }

        /// <summary>
        /// The date is yyMMdd and the time HHmmss, and the century comes from the current year's
        /// first two digits. So "240315" with "134502" gives 2024-Mar-15 13:45:02, with the month
        /// abbreviated in the current culture.
        /// </summary>
        public static string BuildDateTime(string date, string time)
        {
            var currentYear = Convert.ToString(DateTime.Now.Year).Substring(0, 2);
            var dateTime = new DateTime(
                (Convert.ToInt32(currentYear + date.Trim().Substring(0, 2))),
                (Convert.ToInt32(date.Substring(2, 2))),
                (Convert.ToInt32(date.Substring(4, 2))),
                (Convert.ToInt32(time.Trim().Substring(0, 2))),
                (Convert.ToInt32(time.Substring(2, 2))),
                (Convert.ToInt32(time.Substring(4, 2))));

            return dateTime.ToString("yyyy-MMM-dd HH:mm:ss");
        }

        /// <summary>
        /// Keeps only the date part of the header's date string and appends the payment's HHmmss
        /// time as HH:mm:ss, e.g. "2024-Mar-15 13:45:02" with "091500" gives "2024-Mar-15
        /// 09:15:00".
        /// </summary>
        public static string GetPaymentDateTime(string headerDateTime, string paymentTime)
        {
            string date;            
            date = Convert.ToDateTime(headerDateTime).Date.ToString("yyyy-MMM-dd", CultureInfo.InvariantCulture);
            return date + " " +
                paymentTime.Trim().Substring(0, 2) + ":" +
                paymentTime.Substring(2, 2) + ":" +
                paymentTime.Substring(4, 2);
        }

        public static decimal ConvertCurrencyFormat(decimal amount)
        {
            return amount == Decimal.Zero ? Decimal.Zero : amount / 100;
        }

        public static SalesMainList RemoveInCompleteTransactions(SalesMainList salesList)
        {
            // ToList takes a snapshot of the headers so that records can be removed from salesList
            // inside the loop.
            foreach ( var currenctRecords in salesList.Where(a=>a.RecordType=="H").ToList()) 
            {
                // Counts only "I" records. A mismatch removes every record sharing the header's
                // TransactionId, including the header itself and its F, S and IV records.
                if(!Equals4DigitPrecision(currenctRecords.PollCount,Convert.ToDouble( salesList.Count(a=>a.RecordType=="I" && a.TransactionId==currenctRecords.TransactionId))))
                {
                    foreach (var removalRecord in salesList.Where(a=>a.TransactionId==currenctRecords.TransactionId).ToList())
                    {
                        salesList.Remove(removalRecord);
                    }
                }
            }
            return salesList;
        }
    }
}
