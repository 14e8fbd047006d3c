/*
 * Converts a voided menu item detail into a single "IV" sales row with negated count and amount,
 * so summing rows subtracts the voided quantity and value.
 */
using System;
using System.Collections.Generic;
using RENVATEC.Utilities;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
    public class MenuItemVoid: DetailInfo
    {
        #region constructor
        public MenuItemVoid(Detail voidItemInfo):
            base(voidItemInfo)
        {
            Type = DetailTypeEnum.MenuItemVoid;
        }
        #endregion

        #region MenuItemVoid specific properties

        public int VoidItemSeq
        {
            // The voided line's own detail sequence, which goes into the row's parent-item slot.
            get { return Info.dtl_seq; }
        }

        public int? VoidedParentSeq
        {
            get
            {
                // Always null, so the row gets int.MinValue in this slot.
                return null;
            }
        }

        #endregion

        #region Convert To Sales

        /// <summary>
        /// Compared with Discount, the slot for the line's own sequence holds Int32.MaxValue and
        /// both subtype fields are empty. Example: Count 2 and Amount 7.50 are written as -2 and
        /// -7.50.
        /// </summary>
        public override System.Collections.Generic.List<Brinofen.BusinessObjects.LiveLink.Sales> ToSalesMain(Check checkInfo)
        {
            return new List<Sales>
                  { new Sales(
                        long.MinValue, 
                        "IV", 
                        CheckSequence,
                      string.Empty, 
                        checkInfo.EntityId, 
                        checkInfo.RegisterId ?? 0,
                      PollDate.ToString("yyyy-MM-dd HH:mm:ss"),
                        -1 * Count,
                        -1 * Amount, 
                        checkInfo.ClerkId ?? 0,
                      checkInfo.ClerkName, 
                      string.Empty, 
                        0, 
                        Number, 
                      Name, 
                        Int32.MaxValue, 
                      VoidedParentSeq ?? int.MinValue,ApplyTax
                        ,DetailTax 
                      ,string.Empty, DateTime.Now, 
                      string.Empty, 
                      checkInfo.chk_num,0, string.Empty, VoidItemSeq, checkInfo.BusinessDay, null)
                  };

        }
        #endregion
    }
}
