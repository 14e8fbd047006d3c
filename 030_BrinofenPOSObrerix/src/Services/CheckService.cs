/*
 * Assembles POS checks for ICheckService callers from the check repository, the detail repository
 * and the static TransactionRepository. GetCheckByCheckSeq loads one check, its menu items,
 * discounts, surcharges and tenders, and derives tax, rounding and service charge from its sales
 * transaction. It then works out a refund type and hands everything to the check's AddDetails
 * before returning the check.
 */
using System;
using Brinofen.POS.Obrerix.BusinessObjects;
using Brinofen.POS.Obrerix.Data;
using Brinofen.POS.Obrerix.Data.Interface;
using Brinofen.POS.Obrerix.Services.Interface;
using RENVATEC.Utilities;

namespace Brinofen.POS.Obrerix.Services
{
    public class CheckService : ICheckService
    {
        private readonly ICheckRepository _checkRepository;
        private readonly IDetailRepository _detailRepository;

        public CheckService(ICheckRepository checkRepository, IDetailRepository detailRepository)
        {
            _checkRepository = checkRepository;
            _detailRepository = detailRepository;
        }

        public DetailList GetCheckDetails(int chk_seq)
        {
            return _detailRepository.GetCheckDetails(chk_seq);
        }

        public CheckList GetClosedChecksByDay(DateTime tradingDay)
        {
            return _checkRepository.GetClosedChecksByDay(tradingDay);
        }

        public Check GetCheckByCheckSeq(int chk_seq)
        {
            CheckList clist = _checkRepository.GetCheck(chk_seq);

            // Any count other than exactly one, whether none or duplicates, is logged and yields
            // null.
            if (clist.Count == 1)
            {
                var check = clist[0];

                var menuItems = _detailRepository.GetCheckMenuItems(chk_seq);
                var discounts = _detailRepository.GetCheckDiscounts(chk_seq);
                var surcharges = _detailRepository.GetCheckSurcharges(chk_seq);
                var tenders = _detailRepository.GetCheckTenders(chk_seq);

                var transactions = TransactionRepository.GetSalesTransaction(chk_seq);

                Tax tax = null;
                Rounding rounding = null;
                ServiceCharge serviceCharge = null;

                // Tax, rounding and service charge are built only when there is exactly one
                // transaction. With zero or several, they stay null and AddDetails receives nulls;
                // a cancelled check is not logged.
                if (transactions.Count == 1)
                {
                    tax = new Tax(transactions[0], check);
                    rounding = new Rounding(transactions[0], check);
                    serviceCharge = new ServiceCharge(transactions[0], check);
                }
                else
                {
                    //Something went wrong
                    if (!check.chk_cancelled)
                        MxLogger.LogError(MxLogger.LogCategory.POS, "CheckService.GetCheckByCheckSeq error : cannot get tax");
                }

                // determine whether overring
                PosConst.RefundType refundType = PosConst.RefundType.Unknown;
                // The refund type stays Unknown for non-refunds and for refunds that are neither
                // overring nor carry the refund status flag. Overring is tested first, so an
                // overring refund never becomes Void.
                if (check.IsRefund)
                {
                    if (check.IsOverringCheck)
                    {
                        refundType = PosConst.RefundType.Overring;
                    }
                    else
                    {

                        if (IsRefundCheck(check.chk_seq))
                        {
                            refundType = PosConst.RefundType.Void;
                        }
                    }
                }

                check.AddDetails(menuItems, tenders, surcharges, discounts, tax, refundType, rounding, serviceCharge);

                return check;
            }
            else
            {
                MxLogger.LogError(MxLogger.LogCategory.POS, "CheckService.GetCheckByCheckSeq error : Find check by chk_seq result is empty or more than 1");
            }

            return null;
        }

        /// <summary>
        /// Returns the repository's answer for whether this check carries the given status flag.
        /// </summary>
        private bool IsOverringCheck(int chk_seq)
        {
            return _checkRepository.CheckStatus(chk_seq, 28 /*CHECKF_OVERRING*/);
        }

        private bool IsRefundCheck(int chk_seq)
        {
            return _checkRepository.CheckStatus(chk_seq, 11 /*CHECKF_REFUND*/);
        }
    }
}
