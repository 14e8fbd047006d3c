namespace Brinofen.POS.RPOS.SumToThirdParty
{
    using System;
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Xml.Schema;
    using System.Xml.Serialization;
    using System.Collections.Generic;
    using Brinofen.BusinessObjects.LiveLink;
    using Brinofen.Services.LiveLink;
    using RENVATEC.Utilities;


    /// <remarks/>
    [GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [SerializableAttribute()]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    [XmlTypeAttribute(AnonymousType=true)]
    public class RadiantDocumentOperStatsByEmployeeShift
    {
        private string businessDateField;
        private string operatorIdField;
        private string operatorLastNameField;
        private string operatorFirstNameField;
        private string socialSecurityNumberField;
        private string shiftIdField;
        private string drawerIdField;
        private string shiftOpenTimeField;
        private string shiftCloseTimeField;
        private string shiftStatusField;
        private string grossTransQtyField;
        private string refundTransQtyField;
        private string noSalesQtyField;
        private string itemGrossSoldAmtField;
        private string refundItemAmtField;
        private string systemNetSoldAmtField;
        private string taxableTransQtyField;
        private string grossTaxAmtField;
        private string refundTaxAmtField;
        private string netTaxExemptTransQtyField;
        private string netTaxExemptSoldAmtField;
        private string nonTaxableSalesAmtField;
        private string grossCouponQtyField;
        private string grossCouponAmtField;
        private string refundCouponQtyField;
        private string refundCouponAmtField;
        private string grossDiscountQtyField;
        private string grossDiscountAmtField;
        private string refundDiscountQtyField;
        private string refundDiscountAmtField;
        private string grossAutodetectDiscountQtyField;
        private string grossAutodetectDiscountAmtField;
        private string refundAutodetectQtyField;
        private string refundAutodetectAmtField;
        private string tipsDeclaredAmtField;
        private string cashBackQtyField;
        private string cashBackAmtField;
        private string mOPOverShortAmtField;
        private string itemCancelQtyField;
        private string itemCancelAmtField;
        private string transCancelQtyField;
        private string transCancelAmtField;
        private string itemCancelBeforeTotalQtyField;
        private string itemCancelBeforeTotalAmtField;
        private string itemCancelAfterTotalQtyField;
        private string itemCancelAfterTotalAmtField;
        private string itemCancelAfterTenderQtyField;
        private string itemCancelAfterTenderAmtField;
        private string lastItemCancelQtyField;
        private string lastItemCancelAmtField;
        private string drawerLoanQtyField;
        private string drawerLoanAmtField;
        private string drawerPickupQtyField;
        private string drawerPickupAmtField;
        private string payinQtyField;
        private string payinAmtField;
        private string payoutQtyField;
        private string payoutAmtField;
        private string giftCardCashOutQtyField;
        private string giftCardCashOutAmtField;
        private string closeBalanceAmtField;
        private string openBalanceAmtField;
        private string localAcctPaymentQtyField;
        private string localAcctPaymentAmtField;
        private string drawerFinalPickupAmtField;

        private static int _entityId;
        public int EntityId
        {
            get { return _entityId == 0 ? StoreInfoService.GetEntityId() : _entityId; }
            set { _entityId = value; }
        }

        private static decimal TotalAmtGiftCardReloads { get; set; }
        private static decimal TotalAmtGiftCardActivities { get; set; }
        private static decimal TotalAmtPremiums { get; set; }

        private static double TotalQtyGiftCardReloads { get; set; }
        private static double TotalQtyGiftCardActivities { get; set; }
        private static double TotalQtyPremiums { get; set; }

        private enum CashierStatusType : short
        {
            [EnumClassName("Open")]
            Open = 1,
            [EnumClassName("Signed In")]
            SignedIn,
            [EnumClassName("Signed Out")]
            SignedOut,
            [EnumClassName("Closed")]
            Closed,
            [EnumClassName("Settled")]
            Settled
        }

        public bool Closed
        {
            get
            {
                return RPOSConfiguration.RPOSCashierCloseOnSettled
                           ? ShiftStatus == EnumUtils<CashierStatusType>.GetClassName(CashierStatusType.Settled)
                           : ShiftStatus == EnumUtils<CashierStatusType>.GetClassName(CashierStatusType.Closed) ||
                             ShiftStatus == EnumUtils<CashierStatusType>.GetClassName(CashierStatusType.Settled);
            }
        }

        public string FullName
        {
            get { return OperatorFirstName + " " + OperatorLastName; }
        }

        private void Reset()
        {
            TotalAmtGiftCardReloads = 0;
            TotalAmtGiftCardActivities = 0;
            TotalAmtPremiums = 0;

            TotalQtyGiftCardReloads = 0;
            TotalQtyGiftCardActivities = 0;
            TotalQtyPremiums = 0;
        }

        public void ProcessOperatorStatus(RadiantDocumentDiscountByEmployeeShift[] discounts, RadiantDocumentCouponByEmployeeShift[] coupons,
            RadiantDocumentTaxByEmployeeShift[] taxes, RadiantDocumentMoniesByMopEmployeeShift[] payments,
            RadiantDocumentDrawerEventByMopEmployeeShift[] drawerEvents, RadiantDocumentSalesByItemTran[] salesByItemTrans)
        {
            if (Convert.ToInt32(ShiftId) != 0)
            {
                var transactionSlist = new SalesList();

                var header = GetCashierOpenTransactionHeaderRecord();
                if (!Brinofen.Services.LiveLink.SalesMainService.CheckExists(header.BusinessDay, header.RecordType, header.RecordSubType, header.RegisterID, header.ClerkID, header.PLUCodeID, header.PLUCode))
                {
                    transactionSlist.AddSalesRecord(header);
                    transactionSlist.Add(GetOperatorShiftRecord(Convert.ToInt32(ShiftId), header));
                    transactionSlist.Add(GetCashierOpenRecord(header));

                    RPOSHelper.Submit(transactionSlist);
                }
            }

            if (Convert.ToInt32(ShiftId) != 0 && Closed)
            {

                Reset();

                var slist = new SalesList();

                var header = GetCashierCloseTransactionHeaderRecord();
                var headerSales = GetOperatorShiftRecord(Convert.ToInt32(ShiftId), header);


                if (!Brinofen.Services.LiveLink.SalesMainService.CheckExists(header.BusinessDay, header.RecordType, header.RecordSubType, header.RegisterID, header.ClerkID, header.PLUCodeID, header.PLUCode))
                {
                    slist.AddSalesRecord(header);
                    slist.Add(headerSales);
                    slist.AddRange(GetOperStatsByEmployeeShiftRecords(header));
                    slist.AddRange(GetSalesByItemTranRecords(OperatorId, ShiftId, salesByItemTrans, header));
                    var totalCashCount = 0.00M;
                    slist.AddRange(GetCouponByEmployeeShiftRecords(OperatorId, ShiftId, coupons, header));
                    slist.AddRange(GetDiscountByEmployeeShiftRecords(OperatorId, ShiftId, discounts, header));
                    slist.AddRange(GetTaxByEmployeeShiftRecords(OperatorId, ShiftId, taxes, header));
                    slist.AddRange(GetMoniesByMopEmployeeShiftRecords(OperatorId, ShiftId, payments, header));
                    slist.AddRange(GetDrawerEventByMopEmployeeShiftRecords(OperatorId, ShiftId, drawerEvents, header, ref totalCashCount));
                    slist.Add(GetCashierCloseRecord(header, totalCashCount));
                    slist.AddRange(GetShiftValidationRecord(header));
                    RPOSHelper.Submit(slist);
                }
            }
        }

        private SalesList GetSalesByItemTranRecords(string operatorId, string shiftId,
            RadiantDocumentSalesByItemTran[] salesByItemTrans, Sales headerRecord)
        {
            Sales giftCertificatesRecord = null;
            Sales giftCardReloadsRecord = null;
            Sales giftCardActivitiesActivities = null; 
            var slist = new SalesList();

            if (salesByItemTrans != null)
            {
                for (var i = 0; i < salesByItemTrans.Length; i++)
                {
                    var item = salesByItemTrans[i];
                    if (item.OperatorId != operatorId || item.ShiftId != shiftId)
                        continue;

                    if (item.SalesItemType == "Gift Certificate")
                    {
                        if (item.TransactionType == "Regular Sale" || item.TransactionType == "Refund Previous Tran")
                        {
                            UpdateGiftCertificateRecords(item, headerRecord, ref giftCertificatesRecord);
                            continue;
                        }
                    }

                    if (item.SalesItemType == "SVC Reload")
                    {
                        if (item.TransactionType == "Regular Sale" || item.TransactionType == "Refund Previous Tran")
                        {
                            UpdateGiftCardReloadsRecords(item, headerRecord, ref giftCardReloadsRecord);
                            continue;
                        }
                    }

                    if (item.SalesItemType == "Stored Value Card")
                    {
                        if (item.TransactionType == "Regular Sale" || item.TransactionType == "Refund Previous Tran")
                        {
                            UpdateGiftCardActivitiesRecords(item, headerRecord, ref giftCardActivitiesActivities);
                            continue;
                        }
                    }
                }

                slist.AddNoneZero(giftCertificatesRecord);
                slist.AddNoneZero(giftCardReloadsRecord);
                slist.AddNoneZero(giftCardActivitiesActivities);
            }

            return slist;
        }

        public static void UpdateGiftCertificateRecords(RadiantDocumentSalesByItemTran salesByItem, Sales headerRecord, ref Sales giftCertificatesRecord)
        {

            var qty = Convert.ToDouble(salesByItem.ItemGrossSoldQty) - Convert.ToDouble(salesByItem.RefundItemQty);
            var amt = Convert.ToDecimal(salesByItem.ItemGrossSoldAmt) - Convert.ToDecimal(salesByItem.RefundItemAmt);

            if (giftCertificatesRecord == null)
            {
                giftCertificatesRecord = new Sales(headerRecord)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                    RecordSubType = "OPShift_GiftCertificates",
                    PLUCodeID = 0,
                    PLUCode = "OPShift_GiftCertificates",
                    PollCount = 0,
                    PollAmount = 0M
                };
            }

            giftCertificatesRecord.PollCount += qty;
            giftCertificatesRecord.PollAmount += amt;

            TotalQtyPremiums += qty;
            TotalAmtPremiums += amt;
        }

        public static void UpdateGiftCardReloadsRecords(RadiantDocumentSalesByItemTran salesByItem, Sales headerRecord, ref Sales giftCardReloadsRecord)
        {

            var qty = Convert.ToDouble(salesByItem.ItemGrossSoldQty) - Convert.ToDouble(salesByItem.RefundItemQty);
            var amt = Convert.ToDecimal(salesByItem.ItemGrossSoldAmt) - Convert.ToDecimal(salesByItem.RefundItemAmt);

            if (giftCardReloadsRecord == null)
            {
                giftCardReloadsRecord = new Sales(headerRecord)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                    RecordSubType = "OPShift_GiftCardReloads",
                    PLUCodeID = 0,
                    PLUCode = "OPShift_GiftCardReloads",
                    PollCount = 0,
                    PollAmount = 0M
                };
            }

            giftCardReloadsRecord.PollCount += qty;
            giftCardReloadsRecord.PollAmount += amt;

            TotalQtyGiftCardReloads += qty;
            TotalAmtGiftCardReloads += amt;
        }

        public static void UpdateGiftCardActivitiesRecords(RadiantDocumentSalesByItemTran salesByItem, Sales headerRecord, ref Sales giftCardActivitiesActivities)
        {

            var qty = Convert.ToDouble(salesByItem.ItemGrossSoldQty) - Convert.ToDouble(salesByItem.RefundItemQty);
            var amt = Convert.ToDecimal(salesByItem.ItemGrossSoldAmt) - Convert.ToDecimal(salesByItem.RefundItemAmt);

            if (giftCardActivitiesActivities == null)
            {
                giftCardActivitiesActivities = new Sales(headerRecord)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                    RecordSubType = "OPShift_GiftCardActivities",
                    PLUCodeID = 0,
                    PLUCode = "OPShift_GiftCardActivities",
                    PollCount = 0,
                    PollAmount = 0M
                };
            }

            giftCardActivitiesActivities.PollCount += qty;
            giftCardActivitiesActivities.PollAmount += amt;

            TotalQtyGiftCardActivities += qty;
            TotalAmtGiftCardActivities += amt;
        }

        private Sales GetCashierOpenTransactionHeaderRecord()
        {
            var transactionId = RadiantServices.GetTransactionIDForShift(true, Convert.ToInt32(OperatorId), Convert.ToInt32(ShiftId));

            return new Sales
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.HeaderRecord),
                TransactionID = transactionId,
                RecordSubType = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.Header),
                EntityID = EntityId,
                RegisterID = Convert.ToInt32(ShiftId),
                PollDate = Convert.ToDateTime(ShiftOpenTime).ToString("yyyy-MM-dd HH:mm:ss"),
                PollCount = 0,
                PollAmount = 0M,
                ClerkID = Convert.ToInt32(OperatorId),
                ClerkName = FullName,
                CustomerID = string.Empty,
                Synced = (int)Sales.Syncs.NotSynced,
                PLUCodeID = 0,
                PLUCode = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierOpened),
                SequenceNo = 0,
                Flag = 0,
                ApplyTax = 0,
                ItemTax = 0M,
                PriceLevel = string.Empty,
                DateAdded = DateTime.Now,
                SubTypeDescription = ShiftStatus,
                POSTransactionID = transactionId,
                TransactionVersion = 0,
                SyncToken = null,
                ParentId = 0,
                BusinessDay = Convert.ToDateTime(BusinessDate)
            };
        }

        private Sales GetCashierCloseTransactionHeaderRecord()
        {

            var transactionId = RadiantServices.GetTransactionIDForShift(false, Convert.ToInt32(OperatorId), Convert.ToInt32(ShiftId));

            return new Sales
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.HeaderRecord),
                TransactionID = transactionId,
                RecordSubType = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.Header),
                EntityID = EntityId,
                RegisterID = Convert.ToInt32(ShiftId),
                PollDate = Convert.ToDateTime(ShiftCloseTime).ToString("yyyy-MM-dd HH:mm:ss"),
                PollCount = 0,
                PollAmount = 0M,
                ClerkID = Convert.ToInt32(OperatorId),
                ClerkName = FullName,
                CustomerID = string.Empty,
                Synced = (int)Sales.Syncs.NotSynced,
                PLUCodeID = 0,
                PLUCode = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierClosed),
                SequenceNo = 0,
                Flag = 0,
                ApplyTax = 0,
                ItemTax = 0M,
                PriceLevel = string.Empty,
                DateAdded = DateTime.Now,
                SubTypeDescription = ShiftStatus,
                POSTransactionID = transactionId,
                TransactionVersion = 0,
                SyncToken = null,
                ParentId = 0,
                BusinessDay = Convert.ToDateTime(BusinessDate)
            };
        }

        private Sales GetOperatorShiftRecord(int shiftId, Sales headerRecord)
        {
            return new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.NonAdd),
                RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.ShiftStarted),
                PLUCodeID = shiftId,
                PLUCode = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.ShiftStarted),
                PollCount = shiftId,
                PollAmount = shiftId
            };
        }

        private Sales GetCashierOpenRecord(Sales headerRecord)
        {
            return new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.NonAdd),
                RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierOpened),
                PLUCodeID = 0,
                PLUCode = "OPShift_CashierOpened",
                PollCount = 0,
                PollAmount = 0M
            };
        }

        private Sales GetCashierCloseRecord(Sales headerRecord, decimal totalCashCount)
        {
            return new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.NonAdd),
                RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierClosed),
                PLUCodeID = 0,
                PLUCode = "OPShift_CashierSettled",
                PollCount = 0,
                PollAmount = totalCashCount
            };
        }

        private SalesList GetShiftValidationRecord(Sales headerRecord)
        {
            var count = Convert.ToDouble(TaxableTransQty) + Convert.ToDouble(NetTaxExemptTransQty) - Convert.ToDouble(RefundTransQty);
            var list = new SalesList
            {
                new Sales(headerRecord)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Validation),
                    RecordSubType = EnumUtils<ValidationRecordSubType>.GetClassName(ValidationRecordSubType.ControlBalance),
                    PLUCodeID = 0,
                    PLUCode = "GrossSalesTotal",
                    PollCount = Convert.ToDouble(GrossTransQty),
                    PollAmount = Convert.ToDecimal(SystemNetSoldAmt) + Convert.ToDecimal(GrossTaxAmt) - Convert.ToDecimal(RefundTaxAmt)
                },
                new Sales(headerRecord)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Validation),
                    RecordSubType = EnumUtils<ValidationRecordSubType>.GetClassName(ValidationRecordSubType.ControlBalance),
                    PLUCodeID = 0,
                    PLUCode = "NetSalesTotal",
                    PollCount = count,
                    PollAmount = Convert.ToDecimal(SystemNetSoldAmt)
                },
                new Sales(headerRecord)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Validation),
                    RecordSubType = EnumUtils<ValidationRecordSubType>.GetClassName(ValidationRecordSubType.ControlBalance),
                    PLUCodeID = 0,
                    PLUCode = "TaxTotal",
                    PollCount = Convert.ToDouble(TaxableTransQty) - Convert.ToDouble(RefundTransQty),
                    PollAmount = Convert.ToDecimal(GrossTaxAmt) - Convert.ToDecimal(RefundTaxAmt)
                }
            };

            return list;
        }

        private SalesList GetOperStatsByEmployeeShiftRecords(Sales headerRecord)
        {
            var slist = new SalesList();

            #region Combined

            slist.AddNoneZero(new Sales(headerRecord)
                                  {
                                      RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                                      RecordSubType = "OPShift_LocalAcctPayment",
                                      PLUCodeID = 0,
                                      PLUCode = "OPShift_LocalAcctPayment",
                                      PollCount = Convert.ToDouble(LocalAcctPaymentQty),
                                      PollAmount = Convert.ToDecimal(LocalAcctPaymentAmt)
                                  });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_CashBack",
                PLUCodeID = 0,
                PLUCode = "OPShift_CashBack",
                PollCount = Convert.ToDouble(CashBackQty),
                PollAmount = Convert.ToDecimal(CashBackAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_MOPOverShort",
                PLUCodeID = 0,
                PLUCode = "OPShift_MOPOverShort",
                PollCount = 0,
                PollAmount = Convert.ToDecimal(MOPOverShortAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_Discount",
                PLUCodeID = 0,
                PLUCode = "OPShift_Discount",
                PollCount = Convert.ToDouble(GrossDiscountQty) - Convert.ToDouble(RefundDiscountQty),
                PollAmount = Convert.ToDecimal(GrossDiscountAmt) - Convert.ToDecimal(RefundDiscountAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_AutodetectDiscount",
                PLUCodeID = 0,
                PLUCode = "OPShift_AutodetectDiscount",
                PollCount = Convert.ToDouble(GrossAutodetectDiscountQty) - Convert.ToDouble(RefundAutodetectQty),
                PollAmount = Convert.ToDecimal(GrossAutodetectDiscountAmt) - Convert.ToDecimal(RefundAutodetectAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_Coupon",
                PLUCodeID = 0,
                PLUCode = "OPShift_Coupon",
                PollCount = Convert.ToDouble(GrossCouponQty) - Convert.ToDouble(RefundCouponQty),
                PollAmount = Convert.ToDecimal(GrossCouponAmt) - Convert.ToDecimal(RefundCouponAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_Refunds",
                PLUCodeID = 0,
                PLUCode = "OPShift_Refunds",
                PollCount = Convert.ToDouble(RefundTransQty),
                PollAmount = Convert.ToDecimal(RefundItemAmt) + Convert.ToDecimal(RefundTaxAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_GrossTax",
                PLUCodeID = 0,
                PLUCode = "OPShift_GrossTax",
                PollCount = Convert.ToDouble(TaxableTransQty),
                PollAmount = Convert.ToDecimal(GrossTaxAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_NetTax",
                PLUCodeID = 0,
                PLUCode = "OPShift_NetTax",
                PollCount = Convert.ToDouble(TaxableTransQty) - Convert.ToDouble(RefundTransQty),
                PollAmount = Convert.ToDecimal(GrossTaxAmt) - Convert.ToDecimal(RefundTaxAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_SalesTax",
                PLUCodeID = 0,
                PLUCode = "OPShift_SalesTax",
                PollCount = Convert.ToDouble(TaxableTransQty) - Convert.ToDouble(RefundTransQty),
                PollAmount = Convert.ToDecimal(GrossTaxAmt) - Convert.ToDecimal(RefundTaxAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_NetTaxExempt",
                PLUCodeID = 0,
                PLUCode = "OPShift_NetTaxExempt",
                PollCount = Convert.ToDouble(NetTaxExemptTransQty),
                PollAmount = Convert.ToDecimal(NetTaxExemptSoldAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_RefundTax",
                PLUCodeID = 0,
                PLUCode = "OPShift_RefundTax",
                PollCount = Convert.ToDouble(RefundTransQty),
                PollAmount = Convert.ToDecimal(RefundTaxAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_NonTaxableSales",
                PLUCodeID = 0,
                PLUCode = "OPShift_NonTaxableSales",
                PollCount = 0,
                PollAmount = Convert.ToDecimal(NonTaxableSalesAmt)
            });

            var count = Convert.ToDouble(TaxableTransQty) + Convert.ToDouble(NetTaxExemptTransQty) - Convert.ToDouble(RefundTransQty);

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_GrossSales",
                PLUCodeID = 0,
                PLUCode = "OPShift_GrossSales",
                PollCount = Convert.ToDouble(GrossTransQty),
                PollAmount = Convert.ToDecimal(ItemGrossSoldAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_GrossSalesIncludeTax",
                PLUCodeID = 0,
                PLUCode = "OPShift_GrossSalesIncludeTax",
                PollCount = Convert.ToDouble(GrossTransQty),
                PollAmount = Convert.ToDecimal(ItemGrossSoldAmt) + Convert.ToDecimal(GrossTaxAmt)
            });

            var charge = 0.00M;
            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_GrossSalesTaxServiceCharge",
                PLUCodeID = 0,
                PLUCode = "OPShift_GrossSalesTaxServiceCharge",
                PollCount = Convert.ToDouble(GrossTransQty),
                PollAmount = Convert.ToDecimal(ItemGrossSoldAmt) + Convert.ToDecimal(GrossTaxAmt) + charge
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_NetSales",
                PLUCodeID = 0,
                PLUCode = "OPShift_NetSales",
                PollCount = count,
                PollAmount = Convert.ToDecimal(SystemNetSoldAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_NetSalesWithTax",
                PLUCodeID = 0,
                PLUCode = "OPShift_NetSalesWithTax",
                PollCount = count,
                PollAmount = Convert.ToDecimal(SystemNetSoldAmt) + Convert.ToDecimal(GrossTaxAmt) - Convert.ToDecimal(RefundTaxAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_TransactionCount",
                PLUCodeID = 0,
                PLUCode = "OPShift_TransactionCount",
                PollCount = count,
                PollAmount = 0
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_NoSales",
                PLUCodeID = 0,
                PLUCode = "OPShift_NoSales",
                PollCount = Convert.ToDouble(NoSalesQty),
                PollAmount = 0
            });

            #endregion

            #region Not Combined

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_OpenBalance",
                PLUCodeID = 0,
                PLUCode = "OPShift_OpenBalance",
                PollCount = 0,
                PollAmount = Convert.ToDecimal(OpenBalanceAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_CloseBalance",
                PLUCodeID = 0,
                PLUCode = "OPShift_CloseBalance",
                PollCount = 0,
                PollAmount = Convert.ToDecimal(CloseBalanceAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_Payout",
                PLUCodeID = 0,
                PLUCode = "OPShift_Payout",
                PollCount = Convert.ToDouble(PayoutQty),
                PollAmount = Convert.ToDecimal(PayoutAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_Payin",
                PLUCodeID = 0,
                PLUCode = "OPShift_Payin",
                PollCount = Convert.ToDouble(PayinQty),
                PollAmount = Convert.ToDecimal(PayinAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_DrawerLoan",
                PLUCodeID = 0,
                PLUCode = "OPShift_DrawerLoan",
                PollCount = Convert.ToDouble(DrawerLoanQty),
                PollAmount = Convert.ToDecimal(DrawerLoanAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_DrawerPickup",
                PLUCodeID = 0,
                PLUCode = "OPShift_DrawerPickup",
                PollCount = Convert.ToDouble(DrawerPickupQty),
                PollAmount = Convert.ToDecimal(DrawerPickupAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_DrawerFinalPickup",
                PLUCodeID = 0,
                PLUCode = "OPShift_DrawerFinalPickup",
                PollCount = 1,
                PollAmount = Convert.ToDecimal(DrawerFinalPickupAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_ItemCancel",
                PLUCodeID = 0,
                PLUCode = "OPShift_ItemCancel",
                PollCount = Convert.ToDouble(ItemCancelQty),
                PollAmount = Convert.ToDecimal(ItemCancelAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_ItemCancelAfterTender",
                PLUCodeID = 0,
                PLUCode = "OPShift_ItemCancelAfterTender",
                PollCount = Convert.ToDouble(ItemCancelAfterTenderQty),
                PollAmount = Convert.ToDecimal(ItemCancelAfterTenderAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_ItemCancelAfterTotal",
                PLUCodeID = 0,
                PLUCode = "OPShift_ItemCancelAfterTotal",
                PollCount = Convert.ToDouble(ItemCancelAfterTotalQty),
                PollAmount = Convert.ToDecimal(ItemCancelAfterTotalAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_ItemCancelBeforeTotal",
                PLUCodeID = 0,
                PLUCode = "OPShift_ItemCancelBeforeTotal",
                PollCount = Convert.ToDouble(ItemCancelBeforeTotalQty),
                PollAmount = Convert.ToDecimal(ItemCancelBeforeTotalAmt)
            });

            slist.AddNoneZero(new Sales(headerRecord)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ControlRecord),
                RecordSubType = "OPShift_TransCancel",
                PLUCodeID = 0,
                PLUCode = "OPShift_TransCancel",
                PollCount = Convert.ToDouble(TransCancelQty),
                PollAmount = Convert.ToDecimal(TransCancelAmt)
            });
            #endregion

            return slist;
        }

        private SalesList GetDrawerEventByMopEmployeeShiftRecords(string operatorId, string shiftId, RadiantDocumentDrawerEventByMopEmployeeShift[] drawerEvents, Sales headerRecord, ref decimal totalCashCount)
        {
            var slist = new SalesList();
            var total = 0.00M;
            if (drawerEvents != null)
            {
                for (int i = 0; i < drawerEvents.Length; i++)
                {
                    RadiantDocumentDrawerEventByMopEmployeeShift item = drawerEvents[i];
                    if (item.OperatorId != operatorId || item.ShiftId != shiftId)
                        continue;
                    slist.AddNoneZero(item.GetDrawerEventByMopEmployeeShiftRecords(headerRecord, ref total));
                }
            }
            totalCashCount = total;
            return slist;
        }

        private SalesList GetMoniesByMopEmployeeShiftRecords(string operatorId, string shiftId, RadiantDocumentMoniesByMopEmployeeShift[] records, Sales headerRecord)
        {
            var slist = new SalesList();
            if (records != null)
            {
                foreach (var record in records)
                {
                    if (record.OperatorId != operatorId || record.ShiftId != shiftId)
                        continue;
                    slist.AddRange(record.GetMoniesByMopEmployeeShiftRecords(headerRecord));
                }
            }
            return slist;
        }

        private SalesList GetDiscountByEmployeeShiftRecords(string operatorId, string shiftId, RadiantDocumentDiscountByEmployeeShift[] records, Sales headerRecord)
        {
            var slist = new SalesList();
            if (records != null)
            {
                foreach (var record in records)
                {
                    if (record.OperatorId != operatorId || record.ShiftId != shiftId)
                        continue;
                    slist.AddNoneZero(record.GetDiscountByEmployeeShiftRecords(headerRecord));
                }
            }
            return slist;
        }

        private SalesList GetCouponByEmployeeShiftRecords(string operatorId, string shiftId, RadiantDocumentCouponByEmployeeShift[] records, Sales headerRecord)
        {
            var slist = new SalesList();
            if (records != null)
            {
                foreach (var record in records)
                {
                    if (record.OperatorId != operatorId || record.ShiftId != shiftId)
                        continue;
                    slist.AddNoneZero(record.GetCouponByEmployeeShiftRecords(headerRecord));
                }
            }
            return slist;
        }

        private SalesList GetTaxByEmployeeShiftRecords(string operatorId, string shiftId, RadiantDocumentTaxByEmployeeShift[] records, Sales headerRecord)
        {
            var slist = new SalesList();
            if (records != null)
            {
                foreach (var record in records)
                {
                    if (record.OperatorId != operatorId || record.ShiftId != shiftId)
                        continue;
                    slist.AddNoneZero(record.GetTaxByEmployeeShiftRecords(headerRecord));
                }
            }
            return slist;
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string BusinessDate
        {
            get { return this.businessDateField; }
            set { this.businessDateField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string OperatorId
        {
            get { return this.operatorIdField; }
            set { this.operatorIdField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string OperatorLastName
        {
            get { return this.operatorLastNameField; }
            set { this.operatorLastNameField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string OperatorFirstName
        {
            get { return this.operatorFirstNameField; }
            set { this.operatorFirstNameField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string SocialSecurityNumber
        {
            get { return this.socialSecurityNumberField; }
            set { this.socialSecurityNumberField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string ShiftId
        {
            get { return this.shiftIdField; }
            set { this.shiftIdField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string DrawerId
        {
            get { return this.drawerIdField; }
            set { this.drawerIdField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string ShiftOpenTime
        {
            get { return this.shiftOpenTimeField; }
            set { this.shiftOpenTimeField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string ShiftCloseTime
        {
            get { return this.shiftCloseTimeField; }
            set { this.shiftCloseTimeField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string ShiftStatus
        {
            get { return this.shiftStatusField; }
            set { this.shiftStatusField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string GrossTransQty
        {
            get { return this.grossTransQtyField; }
            set { this.grossTransQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string RefundTransQty
        {
            get { return this.refundTransQtyField; }
            set { this.refundTransQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string NoSalesQty
        {
            get { return this.noSalesQtyField; }
            set { this.noSalesQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string ItemGrossSoldAmt
        {
            get { return this.itemGrossSoldAmtField; }
            set { this.itemGrossSoldAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string RefundItemAmt
        {
            get { return this.refundItemAmtField; }
            set { this.refundItemAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string SystemNetSoldAmt
        {
            get { return this.systemNetSoldAmtField; }
            set { this.systemNetSoldAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string TaxableTransQty
        {
            get { return this.taxableTransQtyField; }
            set { this.taxableTransQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string GrossTaxAmt
        {
            get { return this.grossTaxAmtField; }
            set { this.grossTaxAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string RefundTaxAmt
        {
            get { return this.refundTaxAmtField; }
            set { this.refundTaxAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string NetTaxExemptTransQty
        {
            get { return this.netTaxExemptTransQtyField; }
            set { this.netTaxExemptTransQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string NetTaxExemptSoldAmt
        {
            get { return this.netTaxExemptSoldAmtField; }
            set { this.netTaxExemptSoldAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string NonTaxableSalesAmt
        {
            get { return this.nonTaxableSalesAmtField; }
            set { this.nonTaxableSalesAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string GrossCouponQty
        {
            get { return this.grossCouponQtyField; }
            set { this.grossCouponQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string GrossCouponAmt
        {
            get { return this.grossCouponAmtField; }
            set { this.grossCouponAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string RefundCouponQty
        {
            get { return this.refundCouponQtyField; }
            set { this.refundCouponQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string RefundCouponAmt
        {
            get { return this.refundCouponAmtField; }
            set { this.refundCouponAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string GrossDiscountQty
        {
            get { return this.grossDiscountQtyField; }
            set { this.grossDiscountQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string GrossDiscountAmt
        {
            get { return this.grossDiscountAmtField; }
            set { this.grossDiscountAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string RefundDiscountQty
        {
            get { return this.refundDiscountQtyField; }
            set { this.refundDiscountQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string RefundDiscountAmt
        {
            get { return this.refundDiscountAmtField; }
            set { this.refundDiscountAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string GrossAutodetectDiscountQty
        {
            get { return this.grossAutodetectDiscountQtyField; }
            set { this.grossAutodetectDiscountQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string GrossAutodetectDiscountAmt
        {
            get { return this.grossAutodetectDiscountAmtField; }
            set { this.grossAutodetectDiscountAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string RefundAutodetectQty
        {
            get { return this.refundAutodetectQtyField; }
            set { this.refundAutodetectQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string RefundAutodetectAmt
        {
            get { return this.refundAutodetectAmtField; }
            set { this.refundAutodetectAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string TipsDeclaredAmt
        {
            get { return this.tipsDeclaredAmtField; }
            set { this.tipsDeclaredAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string CashBackQty
        {
            get { return this.cashBackQtyField; }
            set { this.cashBackQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string CashBackAmt
        {
            get { return this.cashBackAmtField; }
            set { this.cashBackAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string MOPOverShortAmt
        {
            get { return this.mOPOverShortAmtField; }
            set { this.mOPOverShortAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string ItemCancelQty
        {
            get { return this.itemCancelQtyField; }
            set { this.itemCancelQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string ItemCancelAmt
        {
            get { return this.itemCancelAmtField; }
            set { this.itemCancelAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string TransCancelQty
        {
            get { return this.transCancelQtyField; }
            set { this.transCancelQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string TransCancelAmt
        {
            get { return this.transCancelAmtField; }
            set { this.transCancelAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string ItemCancelBeforeTotalQty
        {
            get { return this.itemCancelBeforeTotalQtyField; }
            set { this.itemCancelBeforeTotalQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string ItemCancelBeforeTotalAmt
        {
            get { return this.itemCancelBeforeTotalAmtField; }
            set { this.itemCancelBeforeTotalAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string ItemCancelAfterTotalQty
        {
            get { return this.itemCancelAfterTotalQtyField; }
            set { this.itemCancelAfterTotalQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string ItemCancelAfterTotalAmt
        {
            get { return this.itemCancelAfterTotalAmtField; }
            set { this.itemCancelAfterTotalAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string ItemCancelAfterTenderQty
        {
            get { return this.itemCancelAfterTenderQtyField; }
            set { this.itemCancelAfterTenderQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string ItemCancelAfterTenderAmt
        {
            get { return this.itemCancelAfterTenderAmtField; }
            set { this.itemCancelAfterTenderAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string LastItemCancelQty
        {
            get { return this.lastItemCancelQtyField; }
            set { this.lastItemCancelQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string LastItemCancelAmt
        {
            get { return this.lastItemCancelAmtField; }
            set { this.lastItemCancelAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string DrawerLoanQty
        {
            get { return this.drawerLoanQtyField; }
            set { this.drawerLoanQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string DrawerLoanAmt
        {
            get { return this.drawerLoanAmtField; }
            set { this.drawerLoanAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string DrawerPickupQty
        {
            get { return this.drawerPickupQtyField; }
            set { this.drawerPickupQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string DrawerPickupAmt
        {
            get { return this.drawerPickupAmtField; }
            set { this.drawerPickupAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string PayinQty
        {
            get { return this.payinQtyField; }
            set { this.payinQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string PayinAmt
        {
            get { return this.payinAmtField; }
            set { this.payinAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string PayoutQty
        {
            get { return this.payoutQtyField; }
            set { this.payoutQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string PayoutAmt
        {
            get { return this.payoutAmtField; }
            set { this.payoutAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string GiftCardCashOutQty
        {
            get { return this.giftCardCashOutQtyField; }
            set { this.giftCardCashOutQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string GiftCardCashOutAmt
        {
            get { return this.giftCardCashOutAmtField; }
            set { this.giftCardCashOutAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string CloseBalanceAmt
        {
            get { return this.closeBalanceAmtField; }
            set { this.closeBalanceAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string OpenBalanceAmt
        {
            get { return this.openBalanceAmtField; }
            set { this.openBalanceAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string LocalAcctPaymentQty
        {
            get { return this.localAcctPaymentQtyField; }
            set { this.localAcctPaymentQtyField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string LocalAcctPaymentAmt
        {
            get { return this.localAcctPaymentAmtField; }
            set { this.localAcctPaymentAmtField = value; }
        }

        /// <remarks/>
        [XmlElementAttribute(Form=XmlSchemaForm.Unqualified)]
        public string DrawerFinalPickupAmt
        {
            get { return this.drawerFinalPickupAmtField; }
            set { this.drawerFinalPickupAmtField = value; }
        }
    }
}
