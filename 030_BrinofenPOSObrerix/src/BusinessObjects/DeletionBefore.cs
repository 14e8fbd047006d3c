/*
 * Builds a cashier summary record from a CashierDeletion's amount, count and cashier, tagged
 * "DeletionBefore" with id code 5; deletionInfo must be non-null because its members are read.
 */
using System;
using Brinofen.POS.Obrerix.BusinessObjects;


namespace Brinofen.POS.Obrerix.BusinessObjects
{
    public class DeletionBefore : CashierSummaryInfoBase
    {
        public DeletionBefore(DateTime businessDay, DateTime pollDate, CashierDeletion deletionInfo)
            : base(businessDay, pollDate, deletionInfo.Amount, deletionInfo.Count ,deletionInfo.CashierId,deletionInfo.CashierName)
        {
            
            
            this.RecordSubType = "DeletionBefore";
            IdGenerationCode = 5;
        }

        

    }
}
