/*
 * Declares the POS state and service type enums and the INewReport contract, which exposes a
 * report's identity and file details for parsing and adding.
 */
using System;

namespace Brinofen.NewPOS.ReportClasses
{
    enum POSState
    {
        NotInitialised,
        POSOpen,
        CashierLoggedIn,
        CashierLoggedOut,
        /// <summary>
        /// Set explicitly to 10, so it does not follow on from CashierLoggedOut's value of 3.
        /// </summary>
        POSClosed = 10
    }

    enum ServiceType
    {
        TakeOut,
        PickUp,
        Delivery,
        EatIn,
        DriveThru,
        Product,
        NonProduct
    }

    interface INewReport : IDisposable
    {
        NewPOSReport ReportType { get; }
        DateTime ReportDate { get; }
        int RegisterId { get; }
        string Filename { get; }
        string FileHash { get; }
        int ReportItemCount { get; }

        bool ParseReport();
        bool AddReport();
        bool AddSummaryReport();
    }
}
