/*
 * Converts a surcharge detail line into sales rows for its check. A "C" row with count and amount
 * but zero sequence and no tax is always added. When
 * ObrerixConfiguration.ObrerixAddSurchargeAsSalesItem is set, an "I" row with the detail sequence,
 * tax flag and tax is added before it. The list therefore holds one row with the setting off and
 * two with it on.
 */
using Brinofen.BusinessObjects.LiveLink;
using RENVATEC.Utilities;
using System;
using System.Collections.Generic;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
    public class Surcharge : DetailInfo
    {

        public Surcharge(Detail info) :
            base(info)
        {
            Type = DetailTypeEnum.Surcharge;
        }
        
        
        public override List<Sales> ToSalesMain(Check checkInfo)
        {
            List<Sales> salesMain = new List<Sales>();

            // Only this item row carries the detail sequence and the tax values; with the setting
            // off, the surcharge's tax appears on no row.
            if (ObrerixConfiguration.ObrerixAddSurchargeAsSalesItem)
            {
                salesMain.Add(new Sales(long.MinValue,
                    "I",
                    CheckSequence,
                    "Surcharge",
                    checkInfo.EntityId,
                     checkInfo.RegisterId ?? 0,
                    PollDate.ToString("yyyy-MM-dd HH:mm:ss"),
                    Count,
                    Amount,
                    checkInfo.ClerkId ?? 0,
                    checkInfo.ClerkName,
                  string.Empty,
                  0,
                  Number,
                  Name,
                  DetailSequence, 
                  0, 
                  ApplyTax,DetailTax,string.Empty, 
                  DateTime.Now, 
                  "Surcharge", 
                    checkInfo.chk_num, 
                    0, 
                    string.Empty, 
                    long.MinValue,
                    checkInfo.BusinessDay, null));
            }






            // Added regardless of the setting. A missing register or clerk id becomes 0, and the
            // row carries the detail's number and name.
            salesMain.Add(new Sales(long.MinValue,
                    "C",
                    CheckSequence,
                    "Surcharge",
                    checkInfo.EntityId,
                checkInfo.RegisterId ?? 0,
                    PollDate.ToString("yyyy-MM-dd HH:mm:ss"),
                    Count,
                    Amount,
                   checkInfo.ClerkId ?? 0,
                    checkInfo.ClerkName,
                   string.Empty,
                    0,
                    Number,
                    Name,
                    0,
                    0,
                    0,
                  decimal.Zero,
                string.Empty,
                    DateTime.Now,
                "Surcharge",
                    checkInfo.chk_num,
                    0,
                    string.Empty,
                    long.MinValue,
                    checkInfo.BusinessDay, null));



            return salesMain;
        }

        
    }
}
