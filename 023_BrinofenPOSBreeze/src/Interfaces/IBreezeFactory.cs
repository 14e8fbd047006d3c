/*
 * Single access point that hands out one repository per record kind, so callers obtain each
 * repository through its interface from this factory.
 */
namespace Brinofen.POS.Breeze.Interfaces
{
    public interface IBreezeFactory
    {
        IInvoicesRepository GetInvoicesRepository();
        ICashDropsRepository GetCashDropsRepository();
        ITendersRepository GetTendersRepository();
        ISalesMainRepository GetSalesMainRepository();
        /// <summary>
        /// The transaction repository creates the schema and inserts records, while most of the
        /// other repositories here only read lists.
        /// </summary>
        IMxDEMTransactionRepository GetMxDEMTransactionRepository();
        IMeterReadingsRepository GetMeterReadingsRepository();
        ITankDipsRepository GetTankDipsRepository();
        IFuelDeliveryRepository GetFuelDeliveryRepository();
        IPayInRepository GetPayInRepository();
        IPayOutRepository GetPayOutRepository();
        IPaymentsRepository GetPaymentsRepository();
        /// <summary>
        /// Account payments are fetched by a full transaction key, unlike the repositories queried
        /// only by date and record type.
        /// </summary>
        IAcctPaymentRepository GetAcctPaymentRepository();
        IEndDayRepository GetEndDayRepository();
        IEndShiftRepository GetEndShiftRepository();
        IStartShiftRepository GetStartShiftRepository();
        INoSaleRepository GetNoSaleRepository();
        IOpEnteredTotalsRepository GetOpEnteredTotalsRepository();
        IPumpTestRepository GetPumpTestRepository();
        IVoidsRepository GetVoidsRepository();
    }
}
