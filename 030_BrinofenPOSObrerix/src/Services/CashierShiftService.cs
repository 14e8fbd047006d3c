/*
 * Passes business-day cashier shift lookups straight to a CashierShiftRepository that it creates
 * itself; ObrerixPos filters the result by CashierClose sync state.
 */
using System;
using Brinofen.POS.Obrerix.BusinessObjects;
using Brinofen.POS.Obrerix.Data;

namespace Brinofen.POS.Obrerix.Services
{
    public class CashierShiftService
    {
        private readonly CashierShiftRepository _cashierShiftRepository = new CashierShiftRepository();

        public CashierShiftList GetCashierShiftByBusinessDay(DateTime businessDay)
        {
            return _cashierShiftRepository.GetCashierShiftByBusinessDay(businessDay);
        }
    }
}
