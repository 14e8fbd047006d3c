/*
 * Tender codes with explicit gaps and a short underlying type; only Check and Credit are implicit,
 * at 2 and 3 after Cash at 1.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// Enumeration for tender types
    /// </summary>
    internal enum TenderType : short
    {
        [EnumClassName("Cash")]
        Cash = 1,
        
        [EnumClassName("Check")]
        Check,
        
        [EnumClassName("Credit")]
        Credit,

        [EnumClassName("Gift Certificate")]
        GiftCertificate = 5,

        [EnumClassName("Stored Value Card")]
        StoredValueCard = 10, 

        [EnumClassName("Accounts Receivable")]
        AccountsReceivable = 17,

        /// <summary>
        /// ServerOfflineCredit is 50, far past AccountsReceivable at 17.
        /// </summary>
        [EnumClassName("Server Offline Credit")]
        ServerOfflineCredit = 50, 
    }
}
