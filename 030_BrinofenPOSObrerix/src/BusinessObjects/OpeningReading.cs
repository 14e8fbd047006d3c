/*
 * Builds a summary record from a poll amount with zero count, tagged "OpeningReading", whose
 * transaction id begins with the digit 2.
 */
using System;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
    public class OpeningReading : SummaryInfoRecordBase
    {
        public OpeningReading(DateTime businessDay, DateTime pollDate, decimal pollAmount)
            : base(businessDay, pollDate, pollAmount, 0)
        {

            this.RecordSubType = "OpeningReading";
            IdGenerationCode = 2;
        }



    }
}
