/*
 * Defines positions for ticket-type fields and a handler that returns true for any data and
 * record.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Retalix.BusinessObjects
{
	public class TicketType
	{
        private enum TicketTypeIndex
        {
            /// <summary>
            /// Values run on from 4, so the last name, TotalTransactionAmountByStdRetailPrice, is
            /// 12.
            /// </summary>
            TicketTypeCode = 4,
            TicketTypeName,
            TicketSubTypeCode,
            TicketSubTypeName,
            TotalTransactionCount,
            TotalTransactionExTaxAmount,
            TotalTransactionTaxAmount,
            TotalTransactionTotalAmount,
            TotalTransactionAmountByStdRetailPrice
        }

        public static bool RecordHandler(RetalixData data, RetalixRecordInfo record)
        {
            return true;
        }

		public TicketType(){}
    }
}
