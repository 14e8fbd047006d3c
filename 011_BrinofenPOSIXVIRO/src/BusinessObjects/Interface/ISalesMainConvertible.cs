using Brinofen.BusinessObjects.LiveLink;
using System.Collections.Generic;

namespace Brinofen.POS.IXVIRO.BusinessObjects.Interface
{
    /// <summary>
    /// Interface for classes that contain business logic to interpret IXVIRO data.
    /// </summary>
    public interface ISalesMainConvertible
    {
        /// <summary>
        /// Header row first, then its detail rows.
        /// </summary>
        List<Sales> ToSalesMain();
        /// <summary>
        /// Whether callers check for an existing transaction before inserting.
        /// </summary>
        bool CheckExistTransactionBeforeInsert { get; }
    }
}
