using System;
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.POS.NewPOSTLD.Services.Interface
{
    /// <summary>
    /// The tbSalesMain writes the TLD converters make (Services.SalesMainService implements it).
    /// </summary>
    public interface ISalesMainService
    {
        bool Insert(List<Sales> sales);

        bool CheckTransactionExists(int entityID, DateTime businessDay, int registerID, long transactionID, int transactionVersion);
    }
}
