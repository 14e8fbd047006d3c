/*
 * Turns a discount detail line into one sales row of type "F", tied to the check that line belongs
 * to.
 */
using System;
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;
using RENVATEC.Utilities;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
    public class Discount : DetailInfo
    {
        public Discount(Detail info) :
            base(info)
        {
            Type = DetailTypeEnum.Discount;
        }
        
        
        /// <summary>
        /// Entity, register and clerk come from the check, with 0 for a missing register or clerk
        /// id and long.MinValue for a missing parent item sequence. Count is fixed at 1 whatever
        /// the detail holds, while amount, tax flag and tax come from the detail itself.
        /// </summary>
        public override List<Sales> ToSalesMain(Check checkInfo)
        {
            return new List<Sales>
                  { new Sales(long.MinValue, 
                        "F", 
                        CheckSequence,
                                            "Discount", 
                        checkInfo.EntityId, 
                        checkInfo.RegisterId ?? 0,
                      PollDate.ToString("yyyy-MM-dd HH:mm:ss"),
                        1, 
                      Amount, 
                      checkInfo.ClerkId ?? 0,
                      checkInfo.ClerkName,
                      string.Empty,
                      0,
                      Number,
                      Name,
                      DetailSequence ,    
                      0, 
                      ApplyTax,
                      DetailTax,
                      string.Empty, 
                      DateTime.Now, 
                      "Discount", 
                      checkInfo.chk_num,0,string.Empty, ParentItemSequence ?? long.MinValue, checkInfo.BusinessDay, null)
                  };
        }
    }
}
