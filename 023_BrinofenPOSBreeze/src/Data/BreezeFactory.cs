/*
 * Maps each repository interface of the Breeze data layer to its concrete class in the shared
 * IocContainer, then hands those repositories back through one getter per interface. The factory
 * also registers itself as IBreezeFactory, which is how the services reach any repository. Every
 * getter goes through IocContainer.Resolve instead of constructing a class, so the registrations
 * decide which concrete class comes back, not this class. None of the getters can return a
 * repository until RegisterRepositories has made its registrations.
 */
using Brinofen.Common;
using Brinofen.POS.Breeze.Interfaces;

namespace Brinofen.POS.Breeze.Data
{
    public class BreezeFactory : IBreezeFactory
    {
        /// <summary>
        /// Registers the factory and the repositories of this assembly; the program calls it once
        /// before the first BreezePOS is created.
        /// </summary>
        public static void RegisterRepositories()
        {
            // Registering the factory itself lets IocHelper in the services layer find it through
            // IBreezeFactory.
            IocContainer.Register<IBreezeFactory, BreezeFactory>();
            // Nineteen repository mappings follow, one for each getter below. A new repository
            // needs a line here as well as a getter, since the getter only resolves what was
            // registered.
            IocContainer.Register<IInvoicesRepository, InvoicesRepository>();
            IocContainer.Register<ICashDropsRepository, CashDropsRepository>();
            IocContainer.Register<ITendersRepository, TendersRepository>();
            IocContainer.Register<ISalesMainRepository, SalesMainRepository>();
            IocContainer.Register<IMxDEMTransactionRepository, MxDEMTransactionRepository>();
            IocContainer.Register<IMeterReadingsRepository, MeterReadingsRepository>();
            IocContainer.Register<ITankDipsRepository, TankDipsRepository>();
            IocContainer.Register<IFuelDeliveryRepository, FuelDeliveryRepository>();
            IocContainer.Register<IPayInRepository, PayInRepository>();
            IocContainer.Register<IPayOutRepository, PayOutRepository>();
            IocContainer.Register<IPaymentsRepository, PaymentsRepository>();
            IocContainer.Register<IAcctPaymentRepository, AcctPaymentRepository>();
            IocContainer.Register<IEndDayRepository, EndDayRepository>();
            IocContainer.Register<IEndShiftRepository, EndShiftRepository>();
            IocContainer.Register<IStartShiftRepository, StartShiftRepository>();
            IocContainer.Register<INoSaleRepository, NoSaleRepository>();
            IocContainer.Register<IOpEnteredTotalsRepository, OpEnteredTotalsRepository>();
            IocContainer.Register<IVoidsRepository, VoidsRepository>();
            IocContainer.Register<IPumpTestRepository, PumpTestRepository>();
        }

        /// <summary>
        /// Each getter only resolves its interface from the container. Whether it hands back a
        /// fresh object or a shared one is up to IocContainer.
        /// </summary>
        public IInvoicesRepository GetInvoicesRepository()
        {
            return IocContainer.Resolve<IInvoicesRepository>();
        }

        /// <summary>
        /// Resolves to CashDropsRepository. Its two queries split the day's drops on Type 2 and
        /// skip those already marked in tbMxDEMTransaction for the given record type.
        /// </summary>
        public ICashDropsRepository GetCashDropsRepository()
        {
            return IocContainer.Resolve<ICashDropsRepository>();
        }

        public ITendersRepository GetTendersRepository()
        {
            return IocContainer.Resolve<ITendersRepository>();
        }

        public ISalesMainRepository GetSalesMainRepository()
        {
            return IocContainer.Resolve<ISalesMainRepository>();
        }

        /// <summary>
        /// MxDEMTransactionService reaches schema creation and record inserts through this
        /// repository.
        /// </summary>
        public IMxDEMTransactionRepository GetMxDEMTransactionRepository()
        {
            return IocContainer.Resolve<IMxDEMTransactionRepository>();
        }

        public IMeterReadingsRepository GetMeterReadingsRepository()
        {
            return IocContainer.Resolve<IMeterReadingsRepository>();
        }

        public ITankDipsRepository GetTankDipsRepository()
        {
            return IocContainer.Resolve<ITankDipsRepository>();
        }

        public IFuelDeliveryRepository GetFuelDeliveryRepository()
        {
            return IocContainer.Resolve<IFuelDeliveryRepository>();
        }

        public IPayInRepository GetPayInRepository()
        {
            return IocContainer.Resolve<IPayInRepository>();
        }

        public IPayOutRepository GetPayOutRepository()
        {
            return IocContainer.Resolve<IPayOutRepository>();
        }

        public IPaymentsRepository GetPaymentsRepository()
        {
            return IocContainer.Resolve<IPaymentsRepository>();
        }

        /// <summary>
        /// Backs AcctPaymentService. The resolved AcctPaymentRepository runs its docket query on a
        /// connection of its own.
        /// </summary>
        public IAcctPaymentRepository GetAcctPaymentRepository()
        {
            return IocContainer.Resolve<IAcctPaymentRepository>();
        }

        public IEndDayRepository GetEndDayRepository()
        {
            return IocContainer.Resolve<IEndDayRepository>();
        }

        public IEndShiftRepository GetEndShiftRepository()
        {
            return IocContainer.Resolve<IEndShiftRepository>();
        }

        public IStartShiftRepository GetStartShiftRepository()
        {
            return IocContainer.Resolve<IStartShiftRepository>();
        }

        public INoSaleRepository GetNoSaleRepository()
        {
            return IocContainer.Resolve<INoSaleRepository>();
        }

        public IOpEnteredTotalsRepository GetOpEnteredTotalsRepository()
        {
            return IocContainer.Resolve<IOpEnteredTotalsRepository>();
        }

        public IVoidsRepository GetVoidsRepository()
        {
            return IocContainer.Resolve<IVoidsRepository>();
        }

        /// <summary>
        /// Last of the getters; PumpTestRepository filters the day's pump tests against
        /// tbMxDEMTransaction in the same way.
        /// </summary>
        public IPumpTestRepository GetPumpTestRepository()
        {
            return IocContainer.Resolve<IPumpTestRepository>();
        }
    }
}
