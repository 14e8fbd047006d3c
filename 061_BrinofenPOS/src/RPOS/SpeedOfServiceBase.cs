/*
 * Turns one record, supplied by a subclass through the abstract properties, into a SalesList and
 * submits it through RPOSHelper.Submit. The list holds a header row plus one detail row per
 * recorded timestamp. ProcessSOS first asks SalesMainService whether the transaction exists for
 * this entity, business day, register and POSTransactionID, and returns early when it does. The
 * entity id comes from a static field shared by all instances, falling back to StoreInfoService
 * when that field is 0.
 */
using System;
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Services.LiveLink;
using RENVATEC.Utilities;

namespace Brinofen.POS.RPOS
{
    public abstract class SpeedOfServiceBase
    {
        #region EntityId configuration
        /// <summary>
        /// Static, so setting EntityId on any instance changes it for every instance. A value of 0
        /// means unset: the getter then calls StoreInfoService.GetEntityId on each read and does
        /// not store the result.
        /// </summary>
        private static int _entityId;

        public int EntityId
        {
            get
            {
                if (_entityId != 0)
                    return _entityId;
                else
                    return StoreInfoService.GetEntityId();
            }
            set { _entityId = value; }
        }
        #endregion

        #region Abstract Properties
        protected abstract DateTime BusinessDay { get; }
        protected abstract int RegisterNumber { get; }
        protected abstract long POSTransactionID { get; }
        protected abstract int ClerkID { get; }
        protected abstract DateTime? StartTimeSegmentTime { get; }
        protected abstract DateTime? StartTime { get; }
        protected abstract DateTime? StoreTime { get; }
        protected abstract DateTime? RecallTime { get; }
        protected abstract DateTime? BumpTime { get; }
        protected abstract DateTime? PayTime { get; }
        protected abstract DateTime TransactionTime { get; }
        protected abstract SalesServiceType ServiceFlag { get; }
        protected abstract string CashierName { get; }
        #endregion

        #region Public Method
        public void ProcessSOS()
        {
            // The existence check runs before any rows are built. When it returns true, nothing is
            // submitted.
            if (SalesMainService.CheckTransactionExists(EntityId, BusinessDay, RegisterNumber, POSTransactionID, -1)) return;

            RPOSHelper.Submit(GetSalesList());
        }

        #endregion

        #region Private Methods  

        private SalesList GetSalesList()
        {
            // The header is added first with AddSalesRecord and the details follow, so the header
            // leads the list that Submit receives.
            SalesList salesList = new SalesList();
            Sales salesHeader = GetSOSHeader();
            salesList.AddSalesRecord(salesHeader);

            salesList.AddRange(GetSOSDetail(salesHeader));
            return salesList;
        }

        /// <summary>
        /// Fields with no source value are set to zero or empty. ServiceFlag's enum name goes into
        /// PLUCode, and TransactionTime goes into PollDate as yyyy-MM-dd HH:mm:ss. ParentId starts
        /// at 0; Submit calls UpdateParentId after the insert.
        /// </summary>
        private Sales GetSOSHeader()
        {
            Sales header = new Sales();
            header.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Header);
            header.TransactionID = POSTransactionID;
            header.RecordSubType = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.SpeedOfService);
            header.EntityID = EntityId;
            header.RegisterID = RegisterNumber;
            header.PollDate = TransactionTime.ToString("yyyy-MM-dd HH:mm:ss");
            header.PollCount = 0;
            header.PollAmount = 0;
            header.ClerkID = ClerkID;
            header.ClerkName = CashierName;
            header.CustomerID = string.Empty;
            header.Synced = 0;
            header.PLUCodeID = 0;
            header.PLUCode = this.ServiceFlag.ToString();
            header.SequenceNo = 0;
            header.Flag = 0;
            header.ApplyTax = 0;
            header.ItemTax = 0;
            header.PriceLevel = string.Empty;
            // Uses the local clock at the time the row is built, not a value from the source
            // record.
            header.DateAdded = DateTime.Now;
            header.SubTypeDescription = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.SpeedOfService);
            header.POSTransactionID = POSTransactionID;
            header.TransactionVersion = -1;
            header.SyncToken = null;
            header.ParentId = 0;
            header.BusinessDay = BusinessDay;

            return header;
        }

        /// <summary>
        /// Each timestamp that has a value adds one detail built from the header via new
        /// Sales(header). The detail overrides the record type, sub type, description and PLUCode,
        /// and sets PollCount to 1. Null timestamps are skipped. Example: if only StartTime and
        /// PayTime are set, there are two details, FirstItem then AmountTender, in this fixed
        /// order.
        /// </summary>
        private SalesList GetSOSDetail(Sales header)
        {
            SalesList detailList = new SalesList();

            if (this.StartTime.HasValue)
            {
                detailList.Add(new Sales(header)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.DetailItem),
                    SubTypeDescription = "StartTime",
                    RecordSubType = "FirstItem",
                    PLUCode = this.StartTime.Value.ToString("yyyy-MM-dd HH:mm:ss"),
                    PollCount = 1
                });
            }

            if (this.StoreTime.HasValue)
            {
                detailList.Add(new Sales(header)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.DetailItem),
                    SubTypeDescription = "StoreTime",
                    RecordSubType = "StoredOrder",
                    PLUCode = this.StoreTime.Value.ToString("yyyy-MM-dd HH:mm:ss"),
                    PollCount = 1
                });
            }

            if (this.RecallTime.HasValue)
            {
                detailList.Add(new Sales(header)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.DetailItem),
                    SubTypeDescription = "RecallTime",
                    RecordSubType = "RecalledOrder",
                    PLUCode = this.RecallTime.Value.ToString("yyyy-MM-dd HH:mm:ss"),
                    PollCount = 1
                });
            }

            if (this.BumpTime.HasValue)
            {
                detailList.Add(new Sales(header)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.DetailItem),
                    SubTypeDescription = "BumpTime",
                    RecordSubType = "AssemblyBump",
                    PLUCode = this.BumpTime.Value.ToString("yyyy-MM-dd HH:mm:ss"),
                    PollCount = 1
                });
            }

            if (this.PayTime.HasValue)
            {
                detailList.Add(new Sales(header)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.DetailItem),
                    SubTypeDescription = "PayTime",
                    RecordSubType = "AmountTender",
                    PLUCode = this.PayTime.Value.ToString("yyyy-MM-dd HH:mm:ss"),
                    PollCount = 1
                });
            }

            return detailList;
        }
        #endregion
    }
}
