namespace Brinofen.POS.NewPOSSummary.BusinessObjects
{
    using System;
    using Brinofen.BusinessObjects.LiveLink;

    /// <summary>
    /// One NewPOS summary report file (HourlySalesReport, CashReport) that writes its summary rows.
    /// </summary>
    public interface INewReport
    {
        int EntityId { get; set; }

        int RegisterId { get; }

        /// <summary>
        /// Writes the report's rows; getServiceType maps a service name to its type.
        /// </summary>
        int AddSummaryReport(Func<string, SalesServiceType> getServiceType);
    }

    /// <summary>
    /// The requestDataType values of the report files.
    /// </summary>
    public enum NewPOSReport
    {
        HOURLYSALES,
        CASH
    }
}
