/*
 * Builds a cashier summary record from a CashierDeletion's amount, count, cashier id and name,
 * tagged "DeletionAfter" with id code 6; deletionInfo must be non-null.
 */
using System;
using Brinofen.POS.Obrerix.BusinessObjects;


namespace Brinofen.POS.Obrerix.BusinessObjects
{
    public class DeletionAfter : CashierSummaryInfoBase
    {
        public DeletionAfter(DateTime businessDay, DateTime pollDate,CashierDeletion deletionInfo )
            : base(businessDay, pollDate, deletionInfo.Amount, deletionInfo.Count, deletionInfo.CashierId, deletionInfo.CashierName)
        {
            RecordSubType = "DeletionAfter";
            IdGenerationCode = 6;
        }


    }
}
