/*
 * Turns a menu item detail line into one Sales row with status "I", using the line's product
 * number, name and line number together with the check's entity, register, clerk, check number and
 * business day. A missing register or clerk id becomes 0, and a missing parent line number becomes
 * long.MinValue. Tax comes from the difference between the detail's two totals, and the poll date
 * is written as year-month-day with 24-hour time. The creation stamp is the local time when the
 * method runs.
 */
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;

// ReSharper disable once CheckNamespace
namespace Brinofen.POS.Obrerix.BusinessObjects {
    public class MenuItem : DetailInfo {
        public MenuItem(Detail info) : base(info) {
            this.Type = DetailTypeEnum.MenuItem;
        }

        public override List<Sales> ToSalesMain(Check checkInfo) {
            var result = new List<Sales> {
                new Sales( _salesId: long.MinValue,
                    _transactionStatus: "I",
                    _transactionSequence: this.CheckSequence,
                    _transactionSubType: string.Empty,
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
                    _menuItemTaxable: this.ApplyTax,
                    _transactionTax: this.DetailTax,
                    _modeOfTransaction: string.Empty,
                    _dateTimeCreated: System.DateTime.Now,
                    _workstationId: string.Empty,
                    _checkNumber: checkInfo.chk_num,
                    _serviceRoundSequence: 0,
                    _salesSource: string.Empty,
                    _parentItemSequence: this.ParentItemSequence ?? long.MinValue,
                    _businessDay: checkInfo.BusinessDay)
            };

            return result;
        }
    }
}
