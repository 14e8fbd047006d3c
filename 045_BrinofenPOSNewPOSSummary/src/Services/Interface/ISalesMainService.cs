using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.POS.NewPOSSummary.Services.Interface
{
    public interface ISalesMainService
    {
        bool Insert(List<Sales> sales);

        /// <summary>
        /// Writes the reversal of the stored version and the new version together.
        /// </summary>
        bool Insert(List<Sales> reversedSales, List<Sales> newSales);
    }
}
