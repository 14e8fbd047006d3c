/*
 * Turns a payment detail line into one Sales row with status "F" and "Payment" as both subtype and
 * workstation. The mode of transaction is taken from Remarks1. Unlike a menu item, the row is
 * always marked untaxed with zero tax whatever the detail's totals are, and the parent sequence is
 * always long.MinValue. The check supplies the entity, register, clerk, check number and business
 * day, with a missing register or clerk id becoming 0.
 */
using System;
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;

// ReSharper disable once CheckNamespace
namespace Brinofen.POS.Obrerix.BusinessObjects {
    public class Tender : DetailInfo {
        public Tender(Detail info) : base(info) {
            this.Type = DetailTypeEnum.Tender;
        }

        public override List<Sales> ToSalesMain(Check checkInfo) {
            var result = new List<Sales> {
                new Sales( _salesId: Int64.MinValue,
                    _transactionStatus: "F",
                    _transactionSequence: this.CheckSequence,
                    _transactionSubType: "Payment",
                    _entityID: checkInfo.EntityId,
                    _registerID: checkInfo.RegisterId ?? 0,
                    _transactionDate: this.PollDate.ToString("yyyy-MM-dd HH:mm:ss"),
                    _transactionQuantity: this.Count,
                    _transactionAmount: this.Amount,
                    _clerkID: checkInfo.ClerkId ?? 0,
                    _clerkName: checkInfo.ClerkName,
                    _clerkEmployeeNumber: string.Empty,
                    _guestCount: 0,
                    _menuItemNumber: this.Number, // "Product number field from Obrerix
                    _menuItemName: this.Name, //Product Name field from Obrerix
                    _menuItemSequence: this.DetailSequence, // Line number field from Obrerix
                    _menuItemModifierFlag: 0,
                    _menuItemTaxable: 0,
                    _transactionTax: decimal.Zero,
                    _modeOfTransaction: this.Remarks1,
                    _dateTimeCreated: System.DateTime.Now,
                    _workstationId: "Payment",
                    _checkNumber: checkInfo.chk_num,
                    _serviceRoundSequence: 0,
                    _salesSource: string.Empty,
                    _parentItemSequence: Int64.MinValue,
                    _businessDay: checkInfo.BusinessDay)
            };

            return result;
        }
    }
}
