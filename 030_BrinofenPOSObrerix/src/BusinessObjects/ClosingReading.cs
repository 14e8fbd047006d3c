/*
 * Builds a summary record from a poll amount with zero count, tagged "ClosingReading", whose
 * transaction id starts with the digit 3.
 */
using System;
using Brinofen.POS.Obrerix.BusinessObjects;


namespace Brinofen.POS.Obrerix.BusinessObjects
{
    public class ClosingReading : SummaryInfoRecordBase
    {
        public ClosingReading(DateTime businessDay, DateTime pollDate, decimal pollAmount)
            : base(businessDay, pollDate, pollAmount, 0)
        {

            this.RecordSubType = "ClosingReading";
            IdGenerationCode = 3;
        }



    }
}
