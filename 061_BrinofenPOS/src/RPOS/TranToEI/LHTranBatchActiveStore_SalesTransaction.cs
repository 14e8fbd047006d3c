namespace Brinofen.POS.RPOS.TranToEI {
    using Brinofen.BusinessObjects.LiveLink;
    using Brinofen.Services.LiveLink;
    using RENVATEC.Utilities;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Xml.Serialization;
    using Brinofen.POS.Common;
    using Brinofen.POS.Radiant;
    using RadiantTransactionType = Brinofen.POS.Radiant.TransactionType;
    using SalesRecordType = Brinofen.BusinessObjects.LiveLink.SalesRecordType;

    [Serializable()]
    [System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1")]
    [DebuggerStepThrough()]
    [DesignerCategory("code")]
    [XmlType(AnonymousType=true)]
    public class LHTranBatchActiveStore_SalesTransaction {

        private static int _entityId;

        private string transactionIDField;

        private string storeIDField;

        private string workstationIDField;

        private string transactionNumberField;

        private string businessDateField;

        private string transactionTypeField;

        private string tillIDField;

        private string startDateTimeField;

        private string endDateTimeField;

        private string cashierIDField;

        private string cancelFlagField;

        private string trainingModeFlagField;

        private string offlineFlagField;

        private string suspendFlagField;

        private string destinationIDField;

        private string shiftNumberField;

        private string reasonCodeIdField;

        private LHTranBatchActiveStore_SalesTransactionTotal[] totalField;

        private LHTranBatchActiveStore_SalesTransactionCustomerInfo[] customerInfoField;

        private LHTranBatchActiveStore_SalesTransactionTransactionDetail[] transactionDetailField;

        private LHTranBatchActiveStore_SalesTransactionPreviousTransactionInfo[] previousTransactionInfoField;

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransactionID {
            get {
                return this.transactionIDField;
            }
            set {
                this.transactionIDField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string StoreID {
            get {
                return this.storeIDField;
            }
            set {
                this.storeIDField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string WorkstationID {
            get {
                return this.workstationIDField;
            }
            set {
                this.workstationIDField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransactionNumber {
            get {
                return this.transactionNumberField;
            }
            set {
                this.transactionNumberField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BusinessDate {
            get {
                return this.businessDateField;
            }
            set {
                this.businessDateField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransactionType {
            get {
                return this.transactionTypeField;
            }
            set {
                this.transactionTypeField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TillID {
            get {
                return this.tillIDField;
            }
            set {
                this.tillIDField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string StartDateTime {
            get {
                return this.startDateTimeField;
            }
            set {
                this.startDateTimeField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EndDateTime {
            get {
                return this.endDateTimeField;
            }
            set {
                this.endDateTimeField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CashierID {
            get {
                return this.cashierIDField;
            }
            set {
                this.cashierIDField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CancelFlag {
            get {
                return this.cancelFlagField;
            }
            set {
                this.cancelFlagField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TrainingModeFlag {
            get {
                return this.trainingModeFlagField;
            }
            set {
                this.trainingModeFlagField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OfflineFlag {
            get {
                return this.offlineFlagField;
            }
            set {
                this.offlineFlagField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SuspendFlag {
            get {
                return this.suspendFlagField;
            }
            set {
                this.suspendFlagField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DestinationID {
            get {
                return this.destinationIDField;
            }
            set {
                this.destinationIDField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftNumber {
            get {
                return this.shiftNumberField;
            }
            set {
                this.shiftNumberField = value;
            }
        }

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ReasonCodeId {
            get {
                return this.reasonCodeIdField;
            }
            set {
                this.reasonCodeIdField = value;
            }
        }

        [XmlElement("Total", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public LHTranBatchActiveStore_SalesTransactionTotal[] Total {
            get {
                return this.totalField;
            }
            set {
                this.totalField = value;
            }
        }

        [XmlElement("CustomerInfo", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public LHTranBatchActiveStore_SalesTransactionCustomerInfo[] CustomerInfo {
            get {
                return this.customerInfoField;
            }
            set {
                this.customerInfoField = value;
            }
        }

        [XmlElement("TransactionDetail", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public LHTranBatchActiveStore_SalesTransactionTransactionDetail[] TransactionDetail {
            get {
                return this.transactionDetailField;
            }
            set {
                this.transactionDetailField = value;
            }
        }

        [XmlElement("PreviousTransactionInfo", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public LHTranBatchActiveStore_SalesTransactionPreviousTransactionInfo[] PreviousTransactionInfo {
            get {
                return this.previousTransactionInfoField;
            }
            set {
                this.previousTransactionInfoField = value;
            }
        }
        public int EntityId {
            set {
                LHTranBatchActiveStore_SalesTransaction._entityId = value;
            }
            get {
                return (LHTranBatchActiveStore_SalesTransaction._entityId == 0) ? StoreInfoService.GetEntityId() : LHTranBatchActiveStore_SalesTransaction._entityId;
            }
        }
        ///<summary>
        ///是否已過時
        ///</summary>
        public bool IsExpired {
            get {
                if (RPOSConfiguration.RPOSHistoricalDaysToProcess > 0 && !string.IsNullOrEmpty(this.EndDateTime)) {
                    return DateTime.Parse(this.EndDateTime).AddDays(RPOSConfiguration.RPOSHistoricalDaysToProcess) < DateTime.Now;
                }
                return false;
            }
        }
        ///<summary>
        ///交易時間是否打卡機時間
        ///</summary>
        public bool IsPunch {
            get {
                switch (this.TransType) {
                    case RadiantTransactionType.ClockIn:
                    case RadiantTransactionType.ClockOut:
                    case RadiantTransactionType.BreakStart:
                    case RadiantTransactionType.BreakEnd:
                    case RadiantTransactionType.MealStart:
                    case RadiantTransactionType.MealEnd:
                        return true;
                }
                return false;
            }
        }
        public bool IsDrawerEvent {
            get {
                switch (this.TransType) {
                    case RadiantTransactionType.PaidIn:
                    case RadiantTransactionType.PaidOut:
                    case RadiantTransactionType.PickUp:
                    case RadiantTransactionType.Loan:
                    case RadiantTransactionType.StartingDrawerCounts:
                    case RadiantTransactionType.ChangeSafeStartingCount:
                    case RadiantTransactionType.ChangeSafeEndingCount:
                    case RadiantTransactionType.AccountPaidIn:
                    case RadiantTransactionType.FinalPickup:
                    case RadiantTransactionType.SafeDeposit:
                    case RadiantTransactionType.PaidInRefund:
                        return true;
                    default:
                        return false;
                }
            }
        }
        ///<summary>
        ///交易開始時間
        ///</summary>
        public DateTime TransactionStartTime {
            get {
                return DateTime.Parse(this.StartDateTime);
            }
        }
        public DateTime TransactionEndTime {
            get {
                return DateTime.Parse(this.EndDateTime);
            }
        }
        public DateTime BusinessDay {
            get {
                return DateTime.Parse(this.BusinessDate);
            }
        }
        public int RegisterNumber {
            get {
                return int.Parse(this.WorkstationID);
            }
        }
        public long POSTransactionID {
            get {
                return long.Parse(this.TransactionID);
            }
        }
        public int ClerkID {
            get {
                return int.Parse(this.CashierID);
            }
        }
        ///<summary>
        ///是否是忽略信息操作過程中產生的交易
        ///</summary>
        public bool IsIgnoreTransaction {
            get {
                if (this.TransType == RadiantTransactionType.OperatorStatus) {
                    return true;
                }
                return false;
            }
        }
        ///<summary>
        ///Net Total
        ///</summary>
        private decimal TotalDebitAmount {
            get {
                decimal num = default(decimal);
                if (this.Total != null) {
                    LHTranBatchActiveStore_SalesTransactionTotal[] total = this.Total;
                    for (int i = 0; i < total.Length; i++) {
                        LHTranBatchActiveStore_SalesTransactionTotal totalItem = total[i];
                        if (string.Compare(totalItem.TotalType, "Debit", StringComparison.OrdinalIgnoreCase) == 0) {
                            num = Math.Round(decimal.Parse(totalItem.TotalAmount, System.Globalization.CultureInfo.InvariantCulture), 2);
                            break;
                        }
                    }
                }
                return num;
            }
        }
        ///<summary>
        ///Tax
        ///</summary>
        private decimal TotalTaxAmount {
            get {
                decimal num = default(decimal);
                if (this.Total != null) {
                    LHTranBatchActiveStore_SalesTransactionTotal[] total = this.Total;
                    for (int i = 0; i < total.Length; i++) {
                        LHTranBatchActiveStore_SalesTransactionTotal totalItem = total[i];
                        if (string.Compare(totalItem.TotalType, "Tax", StringComparison.OrdinalIgnoreCase) == 0) {
                            num = Math.Round(decimal.Parse(totalItem.TotalAmount, System.Globalization.CultureInfo.InvariantCulture), 2);
                            break;
                        }
                    }
                }
                return num;
            }
        }
        private decimal TotalCreditAmount {
            get {
                decimal num = default(decimal);
                if (this.Total != null) {
                    LHTranBatchActiveStore_SalesTransactionTotal[] total = this.Total;
                    for (int i = 0; i < total.Length; i++) {
                        LHTranBatchActiveStore_SalesTransactionTotal totalItem = total[i];
                        if (string.Compare(totalItem.TotalType, "Credit", StringComparison.OrdinalIgnoreCase) == 0) {
                            num = Math.Round(decimal.Parse(totalItem.TotalAmount, System.Globalization.CultureInfo.InvariantCulture), 2);
                            break;
                        }
                    }
                }
                return num;
            }
        }
        private decimal TotalDiscountAmount {
            get {
                decimal num = default(decimal);
                if (this.Total != null) {
                    LHTranBatchActiveStore_SalesTransactionTotal[] total = this.Total;
                    for (int i = 0; i < total.Length; i++) {
                        LHTranBatchActiveStore_SalesTransactionTotal totalItem = total[i];
                        if (string.Compare(totalItem.TotalType, "Discount", StringComparison.OrdinalIgnoreCase) == 0) {
                            num = Math.Round(decimal.Parse(totalItem.TotalAmount, System.Globalization.CultureInfo.InvariantCulture), 2);
                            break;
                        }
                    }
                }
                return num;
            }
        }
        ///<summary>
        /// Apply Tax or Not
        ///</summary>
        private int IsApplyTax {
            get {
                return (this.TotalTaxAmount == 0) ? 0 : 1;
            }
        }
        ///<summary>
        /// Service Type for this order
        ///</summary>
        private SalesServiceType ServiceFlag {
            get {
                return RPOSHelper.GetServiceFlag(this.DestinationID);
            }
        }
        private string CashierName {
            get {
                return RPOSHelper.GetUserName(this.CashierID);
            }
        }
        ///<summary>
        /// Transaction Type's factor: Minus or Positive
        ///</summary>
        private int OrderSign {
            get {
                switch (this.TransType) {
                    case RadiantTransactionType.PaidIn:
                    case RadiantTransactionType.PaidOut:
                    case RadiantTransactionType.PickUp:
                    case RadiantTransactionType.Loan:
                    case RadiantTransactionType.EndofShiftCounts:
                    case RadiantTransactionType.AccountPaidIn:
                    case RadiantTransactionType.FinalPickup:
                    case RadiantTransactionType.SafeDeposit: {
                            return 1;
                        }
                    case RadiantTransactionType.DeclaredTips: {
                            return 1;
                        }
                    case RadiantTransactionType.RegularSales:
                    case RadiantTransactionType.WasteSampling: {
                            return 1;
                        }
                    case RadiantTransactionType.Refund:
                    case RadiantTransactionType.RetrieveandRefund:
                    case RadiantTransactionType.RefundWasteSampling: {
                            return -1;
                        }
                    default: {
                            return 0;
                        }
                }
            }
        }
        ///<summary> Get transaction count.
        ///</summary>
        private int TransactionCount {
            get {
                if ((int.Parse(this.CancelFlag) == 0) && (int.Parse(this.TrainingModeFlag) == 0)) {
                    if (this.TransType == RadiantTransactionType.RegularSales) {
                        return 1;
                    }
                    if ((this.TransType == RadiantTransactionType.Refund) || (this.TransType == RadiantTransactionType.RetrieveandRefund)) {
                        return RPOSConfiguration.RPOSRefundTransactionCount;
                    }
                }
                return 0;
            }
        }
        private TransactionType TransType {
            get {
                try {
                    return (TransactionType)Enum.Parse(typeof(TransactionType), this.TransactionType);
                } catch (Exception) {
                    return RadiantTransactionType.Undefined;
                }
            }
        }
        public void ProcessTransaction() {
            if (this.IsIgnoreTransaction) {
                return;
            }
            if (this.IsExpired) {
                return;
            }
            if (this.IsPunch) {
                if (RPOSConfiguration.RPOSProcessPunchFromTranToEI) {
                    if (!RPOSConfiguration.RPOSProcessPunchFromSumToThirdParty) {
                        this.ProcessPunch();
                    }
                }
				return;
            }
            if (SalesMainService.CheckTransactionExists(this.EntityId, this.BusinessDay, this.RegisterNumber, this.POSTransactionID, 0)) {
                return;
            }
            SalesList requestPayload = new SalesList();
            Sales salesHeader = this.GetSalesHeader();
            requestPayload.AddSalesRecord(salesHeader);
            if (this.IsDrawerEvent) {
                requestPayload.AddRange(this.GetDrawerEventDetail(salesHeader, this.TransactionType));
                if (this.TransType == RadiantTransactionType.FinalPickup) {
                    if (!RPOSConfiguration.RPOSCashierCloseFromSumToThirdParty) {
                        requestPayload.Add(new Sales(salesHeader) {
                            RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlBreakdown),
                            RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierClose),
                            SubTypeDescription = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierClose),
                            PLUCode = string.Empty,
                            PLUCodeID = 0,
                            PollCount = 0,
                            PollAmount = new decimal(),
                            ApplyTax = 0,
                            ItemTax = new decimal(),
                            Flag = 0
                        });
                    }

                }
            } else {
                requestPayload.AddRange(this.GetTransactionDetail(salesHeader));
            }
            RPOSHelper.Submit(requestPayload);
        }
        private void ProcessPunch() {
            string punchSubType;
            string subTypeDesc;
            switch(this.TransType) {
                case RadiantTransactionType.ClockIn:
                    punchSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.ClockIn);
                    subTypeDesc = EnumUtils<TransactionType>.GetClassName(RadiantTransactionType.ClockIn);
                    break;
                case RadiantTransactionType.ClockOut:
                    punchSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.ClockOut);
                    subTypeDesc = EnumUtils<TransactionType>.GetClassName(RadiantTransactionType.ClockOut);
                    break;
                case RadiantTransactionType.BreakStart:
                    punchSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.BreakOut);
                    subTypeDesc = EnumUtils<TransactionType>.GetClassName(RadiantTransactionType.BreakStart);
                    break;
                case RadiantTransactionType.BreakEnd:
                    punchSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.BreakIn);
                    subTypeDesc = EnumUtils<TransactionType>.GetClassName(RadiantTransactionType.BreakEnd);
                    break;
                case RadiantTransactionType.MealStart:
                    punchSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.MealOut);
                    subTypeDesc = EnumUtils<TransactionType>.GetClassName(RadiantTransactionType.MealStart);
                    break;
                case RadiantTransactionType.MealEnd:
                    punchSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.MealIn);
                    subTypeDesc = EnumUtils<TransactionType>.GetClassName(RadiantTransactionType.MealEnd);
                    break;
                default:
                    punchSubType = "Undefined";
                    subTypeDesc = "Undefined Punch type " + this.TransactionType; 
                    break;
            } 
            if (!SalesMainService.CheckExists(this.EntityId, this.TransactionEndTime.ToString("yyyy-MM-dd HH:mm:ss"), this.POSTransactionID, EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.TimeAttendance), punchSubType)) {
                Sales punchRecord = new Sales() {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.TimeAttendance),
                    TransactionID = this.POSTransactionID,
                    RecordSubType = punchSubType,
                    EntityID = this.EntityId,
                    RegisterID = this.RegisterNumber,
                    PollDate = this.TransactionEndTime.ToString("yyyy-MM-dd HH:mm:ss"),
                    PollCount = 0,
                    PollAmount = new decimal(),
                    ClerkID = this.ClerkID,
                    ClerkName = this.CashierName,
                    CustomerID = string.Empty,
                    Synced = 0,
                    PLUCodeID = 0,
                    PLUCode = this.ShiftNumber,
                    SequenceNo = -1,
                    Flag = 0,
                    ApplyTax = 0,
                    ItemTax = new decimal(),
                    PriceLevel = string.Empty,
                    DateAdded = DateTime.Now,
                    SubTypeDescription = subTypeDesc,
                    POSTransactionID = this.POSTransactionID,
                    TransactionVersion = 0,
                    SyncToken = null,
                    ParentId = 0,
                    BusinessDay = this.BusinessDay
                };
                SalesList requestPayload = new SalesList();
                requestPayload.AddSalesRecord(punchRecord);
                RPOSHelper.Submit(requestPayload);
            }
        }
        private Sales GetSalesHeader() {
            return new Sales() {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.SalesHeader),
                TransactionID = this.POSTransactionID,
                RecordSubType = EnumUtils<TransactionType>.GetClassName(this.TransType),
                EntityID = this.EntityId,
                RegisterID = this.RegisterNumber,
                PollDate = this.TransactionEndTime.ToString("yyyy-MM-dd HH:mm:ss"),
                PollCount = (this.IsDrawerEvent ? 0 : this.TransactionCount),
                PollAmount = (this.IsDrawerEvent ? 0 : (this.TotalDebitAmount * OrderSign)),
                ClerkID = this.ClerkID,
                ClerkName = this.CashierName,
                CustomerID = ((this.CustomerInfo != null) ? this.CustomerInfo[0].CustomerAccountNumber : string.Empty),
                Synced = 0,
                PLUCodeID = 0,
                PLUCode = ((int.Parse(this.DestinationID) == 0 || this.IsDrawerEvent) ? string.Empty : this.ServiceFlag.ToString()),
                SequenceNo = 0,
                Flag = ((int.Parse(this.DestinationID) == 0 || this.IsDrawerEvent) ? 0 : (int)this.ServiceFlag),
                ApplyTax = this.IsApplyTax,
                ItemTax = (this.TotalTaxAmount * OrderSign),
                PriceLevel = string.Empty,
                DateAdded = DateTime.Now,
                SubTypeDescription = EnumUtils<TransactionType>.GetClassName(this.TransType),
                POSTransactionID = this.POSTransactionID,
                TransactionVersion = 0,
                SyncToken = null,
                ParentId = 0,
                BusinessDay = this.BusinessDay
            };
        }
        private SalesList GetTransactionDetail(Sales header) {
            SalesList result = new SalesList();
            result.Add(new Sales(header) {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlBreakdown),
                RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierShiftNumber),
                SubTypeDescription = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierShiftNumber),
                PLUCode = string.Empty,
                PLUCodeID = long.Parse(this.ShiftNumber),
                PollCount = long.Parse(this.ShiftNumber),
                PollAmount = decimal.Parse(this.ShiftNumber),
                Flag = 0,
                ApplyTax = 0,
                ItemTax = new decimal()
            });
            if (int.Parse(this.TrainingModeFlag) != 0) {
                result.Add(new Sales(header) {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                    RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TrainingModeSale),
                    SubTypeDescription = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TrainingModeSale),
                    PLUCode = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TrainingModeSale),
                    PollCount = 1,
                    PollAmount = this.TotalDebitAmount + this.TotalTaxAmount + this.TotalDiscountAmount
                });
                return result;
            }
            if (int.Parse(this.CancelFlag) != 0) {
                result.Add(new Sales(header) {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                    RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.BalanceCancelledDetail),
                    SubTypeDescription = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.BalanceCancelledDetail),
                    PLUCode = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.BalanceCancelledDetail),
                    PollCount = ((this.TotalDebitAmount == decimal.Zero) ? 0 : 1),
                    PollAmount = this.TotalDebitAmount + this.TotalTaxAmount + this.TotalDiscountAmount
                });
                return result;
            }
            if (this.TransType == RadiantTransactionType.NoSales) {
                result.Add(new Sales(header) {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlBreakdown),
                    RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.DrawerOpen),
                    SubTypeDescription = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.DrawerOpen),
                    PLUCode = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.DrawerOpen),
                    PollCount = 1,
                    PollAmount = new decimal(),
                    Flag = 0
                });
                return result;
            }
            if ((this.TransType == RadiantTransactionType.Refund) || (this.TransType == RadiantTransactionType.RetrieveandRefund)) {
                long transactionId = 0;
                if (this.PreviousTransactionInfo != null && this.PreviousTransactionInfo[0] != null) {
                    transactionId = long.Parse(this.PreviousTransactionInfo[0].OriginalTransactionID);
                }
                result.Add(new Sales(header) {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                    RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Refund),
                    SubTypeDescription = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Refund),
                    PLUCodeID = transactionId,
                    PLUCode = EnumUtils<TransactionType>.GetClassName(this.TransType)
                });
            }
            if (this.TransactionDetail != null) {
                LHTranBatchActiveStore_SalesTransactionTransactionDetail[] transactionDetail = this.TransactionDetail;
                for (int i = 0; i < transactionDetail.Length; i++) {
                    LHTranBatchActiveStore_SalesTransactionTransactionDetail detailItem = transactionDetail[i];
                    result.AddRange(detailItem.GetTransactionDetail(header, this.OrderSign));
                }
            }
            return result;
        }
        private SalesList GetDrawerEventDetail(Sales header, string transactionType) {
            SalesList result = new SalesList();
            result.Add(new Sales(header) {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlBreakdown),
                RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierShiftNumber),
                SubTypeDescription = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierShiftNumber),
                PLUCode = string.Empty,
                PLUCodeID = long.Parse(this.ShiftNumber),
                PollCount = long.Parse(this.ShiftNumber),
                PollAmount = decimal.Parse(this.ShiftNumber),
                Flag = 0,
                ApplyTax = 0,
                ItemTax = new decimal()
            });
            if (int.Parse(this.CancelFlag) == 0 && int.Parse(this.TrainingModeFlag) == 0 && this.TransactionDetail != null) {
                LHTranBatchActiveStore_SalesTransactionTransactionDetail[] transactionDetail = this.TransactionDetail;
                for (int i = 0; i < transactionDetail.Length; i++) {
                    LHTranBatchActiveStore_SalesTransactionTransactionDetail detailItem = transactionDetail[i];
                    result.AddRange(detailItem.GetDrawerEventDetail(header, transactionType));
                }
            }
            return result;
        }
    }
}
