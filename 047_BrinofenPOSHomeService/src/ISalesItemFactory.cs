/*
 * Contract for turning the current row of a SqlDataReader into a SalesItemRecord.
 */
namespace Brinofen.POS.HomeService
{
    #region Nuget Packages (project)
    using System.Data.SqlClient;

    using Brinofen.POS.Common.Base.BusinessObjects;
    #endregion

    public interface ISalesItemFactory
    {
        SalesItemRecord CreateSalesRow(SqlDataReader reader);
    }

}
