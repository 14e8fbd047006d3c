/*
 * Wraps a header row and an amount so it can produce a single tax row on demand. Each call to
 * ToSalesMain builds a new F/Tax row that takes its transaction, entity, register, clerk, dates
 * and version from the header. The amount is used as given, with a count of 1, so a caller that
 * wants a reversal must pass a negative amount.
 */
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common.Base;
using Brinofen.POS.IXVIRO.BusinessObjects.Interface;
using System.Collections.Generic;

namespace Brinofen.POS.IXVIRO.BusinessObjects
{
    /// <summary>
    /// Business object representing IXVIRO Tax, only used when refunding
    /// </summary>
    public class Tax : ISalesMainConvertible
    {
        private decimal _taxAmount;
        private Sales _header;

        public Tax(Sales header, decimal taxAmount)
        {
            _header = header;
            _taxAmount = taxAmount;
        }

        public List<Sales> ToSalesMain()
        {
            return new List<Sales>
            {
                new Sales
                {
                    // The row is built here and nothing is stored, so every call returns a new
                    // object and later changes to the header show up in the next call.
                    RecordType = "F",
                    RecordSubType = "Tax",
                    SubTypeDescription = "Tax",
                    TransactionID = _header.TransactionID,
                    POSTransactionID = _header.POSTransactionID,
                    EntityID = _header.EntityID,
                    RegisterID = _header.RegisterID,
                    PollDate = _header.PollDate,
                    PollCount = 1,
                    PollAmount = _taxAmount,
                    ClerkID = _header.ClerkID,
                    ClerkName = _header.ClerkName,
                    PLUCode = "Tax",
                    ApplyTax = 0,
                    BusinessDay = _header.BusinessDay,
                    TransactionVersion = _header.TransactionVersion
                }
            };
        }
        
        public bool CheckExistTransactionBeforeInsert {
            get
            {
                return true;
            }
        }
    }
}
