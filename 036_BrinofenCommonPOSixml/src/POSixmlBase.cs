/*
 * Reads a POS sales export XML file into the Sales model and turns its checks and end-of-day
 * control blocks into lists of SalesMain records, which a subclass submits. ProcessExport walks
 * stores, business days, transactions and checks in that order. For each store it sets StoreData
 * and StoreNumber before calling GetEntityID, and the record builders then rely on StoreData
 * lookups and on EntityID. ProcessCheck builds a header plus detail records from GetMainItems,
 * GetNonSales, GetTaxes and GetPayment, multiplying amounts and counts by the check's OrderSign,
 * and submits them as one list. Subclasses supply Submit, GetEntityID and LogError. The
 * constructor fixes the file name and the two pay types that are split out as non-sales items.
 */
using RENVATEC.Utilities;
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;

namespace Brinofen.Common.POSixml
{
    /// <summary>
    /// Sales and StoreData are instance properties that ProcessExport rewrites as it runs. The
    /// private builders therefore work only inside that loop, where StoreData is the store being
    /// processed.
    /// </summary>
    public abstract class POSixmlBase
    {
        #region public methods

        /// <summary>
        /// Outcome reported through ProcessExport's ref parameter. A caller can read it even when
        /// ProcessExport throws, because status is set before each throw.
        /// </summary>
        public enum StatusType
        {
            /// <summary>
            /// Stays in place only if every store got an entity ID and every check was built and
            /// submitted.
            /// </summary>
            Success,
            /// <summary>
            /// Set for a store without an entity ID or a check whose building threw. When
            /// ProcessExport ends with this status, it always throws an exception.
            /// </summary>
            Failure,
            /// <summary>
            /// Set when Submit returns false for a check. ProcessExport then returns at once,
            /// without throwing and without writing that day's end-of-day records.
            /// </summary>
            QueueError, 
        }

        /// <summary>
        /// Results leave only through status and exceptions: Failure always ends in a thrown
        /// Exception, while QueueError returns quietly. Status starts at Success and is never set
        /// back to it, so one failed store or check fails the whole run.
        /// </summary>
        public void ProcessExport(ref StatusType status)
        {
            status = StatusType.Success;

            try
            {
                // A missing file or malformed XML is caught just below and turned into Failure
                // plus an exception.
                using (StreamReader reader = new StreamReader(FileName))
                {
                    var modelReader = new XmlSerializer(typeof(Sales));
                    Sales = (Sales)modelReader.Deserialize(reader);
                    reader.Close();
                }
            }
            catch (Exception ex)
            {
                status = StatusType.Failure;
                // Formatting ex into the message embeds its full ToString, including the inner
                // stack trace, in the message text.
                throw new Exception(string.Format("Fail to process transaction export xml file [{0}]. Exception: {1}", FileName, ex));
            }

            // With no parsed document nothing runs, and status stays Success.
            if (Sales != null)
            {
                foreach (SalesStoreData storeData in Sales.Items)
                {
                    StoreData = storeData;
                    // BrandUnit wins when it is present and STORE is the fallback; for example, an
                    // empty BrandUnit with STORE "12" gives "12". Both values are set before
                    // GetEntityID runs, so a subclass can read them there.
                    StoreNumber = string.IsNullOrEmpty(storeData.BrandUnit) ? storeData.STORE : storeData.BrandUnit;

                    // A false result skips every day and check of this store while other stores
                    // still run. The Failure then surfaces as an exception after the loop.
                    if (!GetEntityID())
                    {
                        status = StatusType.Failure;
                        continue;
                    }

                    try
                    {
                        // A store with no Date entries produces no records at all.
                        if (storeData.Date == null)
                        {
                            continue;
                        }

                        foreach (SalesStoreDataDate businessDay in storeData.Date)
                        {
                            // Only the calendar date of Proc_Date is kept, and it becomes
                            // BusinessDay on every record of the day. Text that cannot be parsed
                            // throws, and the catch below aborts the whole run.
                            var bDay = DateTimeOffset.Parse(businessDay.Proc_Date).Date;

                            // Days without a Control block are skipped entirely, including their
                            // transactions.
                            if (businessDay.Control != null)
                            {
                                // Only the first Control entry is read. A CheckCount of 0 skips
                                // the checks, but the end-of-day step below still runs; a
                                // non-numeric count throws.
                                if (int.Parse(businessDay.Control[0].CheckCount) > 0)
                                {
                                    foreach (SalesStoreDataDateTransact transaction in businessDay.Transact)
                                    {
                                        if (transaction.Check != null)
                                        {
                                            foreach (SalesStoreDataDateTransactCheck check in transaction.Check)
                                            {
                                                // A Failure from an earlier check or store is kept
                                                // when a later check succeeds.
                                                var checkStatus = ProcessCheck(check, bDay, (int)transaction.TRANS_NO);
                                                // Any non-Success result replaces the current
                                                // status. Failure is turned into an exception later,
                                                // while QueueError stops processing on the next
                                                // line.
                                                if (checkStatus != StatusType.Success)
                                                {
                                                    status = checkStatus;
                                                }

                                                // Returning here leaves the remaining checks, days
                                                // and stores unprocessed and skips the final Failure
                                                // throw, so the run ends without an exception.
                                                if (status == StatusType.QueueError)
                                                {
                                                    return;
                                                }
                                            }
                                        }
                                    }
                                }

                                // Called once per day that has a Control block, after that day's
                                // checks. CreateEOD itself decides from the EOD flag whether to
                                // write anything.
                                CreateEOD(bDay, businessDay.Control[0]);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // A parse or builder exception anywhere in this store aborts the whole
                        // run, not just the store.
                        status = StatusType.Failure;
                        throw new Exception(string.Format("Fail to process transaction export xml file [{0}]. Exception: {1}", FileName, ex));
                    }
                }
            }

            if (status == StatusType.Failure)
            {
                // ErrorMsg is appended to the message. Errors from individual checks go to
                // LogError, not into this message.
                throw new Exception(string.Format("Fail to process transaction export xml file [{0}]. {1}", FileName, ErrorMsg));
            }
        }

        #endregion

        #region private methods

        /// <summary>
        /// Builds every record of one check into a single list and submits that list once. A check
        /// that throws while being built is not submitted from here. Exceptions are logged and
        /// returned as Failure, and a false Submit is returned as QueueError.
        /// </summary>
        private StatusType ProcessCheck(SalesStoreDataDateTransactCheck check, DateTime businessDay,
            int transactionNumber)
        {
            var status = StatusType.Success;

            var sales = new SalesMainList();

            try
            {
                // START_TIME is read as HHMM: 1430 adds 14 hours and 30 minutes to the business
                // day. This value is only the fallback used when no timestamp below parses.
                DateTime checkTime = businessDay.AddHours((int)check.START_TIME / 100);
                checkTime = checkTime.AddMinutes((int)check.START_TIME % 100);

                // MinValue means no timestamp was found. A failed TryParse leaves
                // default(DateTimeOffset), which equals MinValue, so the check below covers both
                // cases.
                var transactionTime = DateTimeOffset.MinValue;
                // The first payment's TimePaidDate is preferred. StartTimeDate is tried when
                // TimePaidDate cannot be parsed, or when there is no payment timestamp at all.
                if (check.Payment != null && check.Payment.Length > 0
                    && !string.IsNullOrEmpty(check.Payment[0].TimePaidDate))
                {
                    if (!DateTimeOffset.TryParse(check.Payment[0].TimePaidDate, out transactionTime))
                    {
                        // invalid format TimePaidDate, then try par StartTimeDate
                        DateTimeOffset.TryParse(check.StartTimeDate, out transactionTime);
                    }
                }
                else if (!string.IsNullOrEmpty(check.StartTimeDate))
                {
                    DateTimeOffset.TryParse(check.StartTimeDate, out transactionTime);
                }

                if (transactionTime != DateTimeOffset.MinValue)
                {
                    // Taking DateTime drops the offset, so the clock time is kept as written in
                    // the export rather than converted.
                    checkTime = transactionTime.DateTime;
                }

                var costCenter = StoreData.GetCostCenterType(check.COSTCENTER, check.COSTCENTER_CODE, check.COSTCENTER_NAME);

                // The transaction ID packs the transaction number and check number into one value:
                // transaction 12 with check 345 gives 1200345. Check numbers of 100000 or more
                // would overlap the next transaction.
                var salesHeader = new SalesMain(0, 
                    EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Header), 
                    (long)transactionNumber * 100000 + (int)check.CHECK_NO, 
                    EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.Sales), 
                    EntityID, 
                    (int)check.SERVER_NO, 
                    checkTime.ToString(@"yyyy-MM-dd HH:mm:ss"),
                    1, 
                    (decimal)check.AMOUNT, 
                    (int)check.ClerkID,
                    StoreData.GetUser(check.ClerkID, check.ClerkFirstName, check.ClerkLastName).FullName,
                    string.Empty,
                    0, 
                    0, 
                    costCenter.NAME,
                    0,
                    (int)costCenter.INDEX, 
                    check.Taxes == null ? 0 : 1, 
                    (decimal)check.TAX_TOTAL, 
                    decimal.Zero, string.Empty, DateTime.Now, 
                    costCenter.CODE,
                    (long)transactionNumber * 100000 + (int)check.CHECK_NO, 
                    0, null, 0, businessDay, 0, 0);
                // The header goes in through AddSalesRecord and the detail records through Add.
                // Each detail record below is created from salesHeader and sets only the
                // properties listed in its initializer.
                sales.AddSalesRecord(salesHeader);

                // A training check yields only the header and one Training record. No shift, item,
                // tax, payment or tip records are sent for it.
                if (check.IsTraining)
                {
                    sales.Add(new SalesMain(salesHeader)
                        {
                            RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                            RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Training)
                        });
                }
                else
                {
                    // The shift number goes into PLUCodeID, PollCount and PollAmount alike. A
                    // shift of 0 writes no shift record.
                    if (check.SHIFT != 0)
                    {
                        sales.Add(new SalesMain(salesHeader)
                        {
                            RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control),
                            RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.OperatorShift),
                            PLUCode = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.OperatorShift),
                            PLUCodeID = check.SHIFT, PollCount = check.SHIFT, PollAmount = check.SHIFT, ApplyTax = 0,
                            ItemTax = decimal.Zero, Flag = 0
                        });
                    }

                    // REFUND and OVERRING are tested independently, so a check with both flags
                    // gets two Refunds records.
                    if (check.REFUND)
                    {
                        sales.Add(new SalesMain(salesHeader)
                        {
                            RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                            RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Refunds),
                            PLUCode = "REFUND"
                        });
                    }

                    if (check.OVERRING)
                    {
                        sales.Add(new SalesMain(salesHeader)
                        {
                            RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                            RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Refunds),
                            PLUCode = "OVERRING"
                        });
                    }

                    // The party size becomes the count of a Covers record whose amount is zero.
                    if (check.NO_IN_PRTY > 0)
                    {
                        sales.Add(new SalesMain(salesHeader)
                        {
                            RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                            RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Covers),
                            PollCount = check.NO_IN_PRTY, PollAmount = decimal.Zero, ApplyTax = 0, ItemTax = decimal.Zero, Flag = 0
                        });
                    }

                    // Records are appended in this order: items, non-sales pay items, taxes, then
                    // payments. Each builder returns an empty list for null input.
                    sales.AddRange(GetMainItems(check.Mainitem, salesHeader, check.OrderSign));
                    sales.AddRange(GetNonSales(check.Payment, salesHeader, check.OrderSign));
                    sales.AddRange(GetTaxes(check.Taxes, salesHeader, check.OrderSign));
                    sales.AddRange(GetPayment(check.Payment, salesHeader, check.OrderSign));

                    // The gratuity lookup by number, code and name supplies the NAME used as
                    // PLUCode. The amount is signed; for example, GRATUITY 2.5 with OrderSign -1
                    // gives -2.5.
                    if (check.GRATUITY != 0.0)
                    {
                        sales.Add(new SalesMain(salesHeader)
                        {
                            RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                            RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Tips),
                            PLUCode = StoreData.GetGratuity(check.GRAT_NO, check.GRATUITY_CODE, check.GRATUITY_NAME).NAME,
                            PLUCodeID = check.GRAT_NO,
                            PollCount = check.OrderSign, 
                            PollAmount = (decimal)check.GRATUITY * check.OrderSign, 
                            ApplyTax = 0, 
                            ItemTax = decimal.Zero, 
                            Flag = 0
                        });
                    }
                }

                // Submit sees the whole list for this check. A false result becomes QueueError,
                // which makes ProcessExport stop.
                status = Submit(sales) ? status : StatusType.QueueError;
            }
            catch (Exception ex)
            {
                // The run continues after this: the check is not submitted and Failure is returned
                // to the caller.
                LogError(string.Format("Process check error : {0}", ex));
                status = StatusType.Failure;
            }

            return status;
        }

        /// <summary>
        /// Turns each main item into an Item or ItemVoid record, followed by its option and
        /// discount records. Amounts and counts are multiplied by orderSign, but ItemTax is not.
        /// </summary>
        private SalesMainList GetMainItems(SalesStoreDataDateTransactCheckMainitem[] mainItem, 
            SalesMain salesMainHeader, short orderSign)
        {
            var sales = new SalesMainList();

            if (mainItem != null)
            {
                foreach (var itemMenu in mainItem)
                {
                    var item = new SalesMain(salesMainHeader);

                    // DELETION 0 means a sold item priced at REALPRICE. Any other value gives a
                    // voided item priced at FULLPRICE, with its subtype taken from the deletion
                    // lookup's PluCode.
                    if (itemMenu.DELETION == 0)
                    {
                        item.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Item);
                        item.RecordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.Item);
                        item.PLUCodeID = (long)itemMenu.INV_NUMBER;
                        item.PLUCode = itemMenu.INV_NUMBER.ToString();
                        item.PollAmount = (decimal)itemMenu.REALPRICE * orderSign;
                    }
                    else
                    {
                        item.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ItemVoid);
                        item.RecordSubType = StoreData.GetDeletionType(
                            itemMenu.DELETION, itemMenu.DELETION_CODE, itemMenu.DELETION_NAME).PluCode;
                        item.PLUCodeID = (long)itemMenu.INV_NUMBER;
                        item.PLUCode = itemMenu.INV_NUMBER.ToString();
                        item.PollAmount = (decimal)itemMenu.FULLPRICE * orderSign; 
                    }

                    // For example, MULTIPLIER 2 with orderSign -1 gives PollCount -2.
                    item.PollCount = itemMenu.MULTIPLIER * orderSign;
                    item.ApplyTax = itemMenu.TAXCODE;
                    // The sum of the four tax slots, left unsigned.
                    item.ItemTax =
                        (decimal)(itemMenu.TAX_1 + itemMenu.TAX_2 + itemMenu.TAX_3 +
                                  itemMenu.TAX_4);
                    item.ItemNumber = itemMenu.SEQ_MAIN;

                    // This reduces to !CELL_DISC && (!COMP || COUPON). Items with a cell discount,
                    // and comped items that are not coupons, are left out together with their
                    // options and item discounts.
                    if (!itemMenu.COMP && !itemMenu.CELL_DISC ||
                        itemMenu.COMP && itemMenu.COUPON && !itemMenu.CELL_DISC)
                    {
                        sales.Add(item);

                        // add options
                        if (itemMenu.Options != null && itemMenu.DELETION == 0)
                        {
                            // Runs only for items that are not deleted. Each option becomes a
                            // zero-amount modifier linked to its item by ParentItemNumber =
                            // SEQ_MAIN, with ItemNumber 0.
                            foreach (var menuOptions in itemMenu.Options)
                            {
                                sales.Add(new SalesMain(salesMainHeader)
                                {
                                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ItemModifier),
                                    RecordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.Item),
                                    PLUCodeID = (long)menuOptions.INV_NUMBER,
                                    PLUCode = menuOptions.INV_NUMBER.ToString(),
                                    PollAmount = decimal.Zero,
                                    PollCount = menuOptions.MULTIPLIER * orderSign,
                                    ApplyTax = 0,
                                    ItemTax = decimal.Zero,
                                    ParentItemNumber = itemMenu.SEQ_MAIN,
                                    ItemNumber = 0
                                });
                            }
                        }

                        // add item discount
                        if (itemMenu.Itemdisc != null && itemMenu.DELETION == 0)
                        {
                            // Item discounts are created from the item record, not from the
                            // header, and point back to it through ParentItemNumber. The discount
                            // lookup gets only DISC_NUM, with an empty code and name.
                            foreach (var discount in itemMenu.Itemdisc)
                            {
                                sales.Add(new SalesMain(item)
                                {
                                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                                    RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Discount),
                                    SubTypeDescription = StoreData.GetDiscountType(discount.DISC_NUM, string.Empty, string.Empty).CODE,
                                    PLUCode = StoreData.GetDiscountType(discount.DISC_NUM, string.Empty, string.Empty).PluCode,
                                    PLUCodeID = discount.DISC_NUM, 
                                    PollCount = orderSign, 
                                    PollAmount = (decimal)discount.AMOUNT * orderSign,
                                    ApplyTax = 0,
                                    ItemTax = decimal.Zero,
                                    Flag = 0,
                                    ItemNumber = 0,
                                    ParentItemNumber = itemMenu.SEQ_MAIN
                                });
                            }
                        }
                    }

                    // Runs even when the item record itself was left out above, but never for
                    // deleted items, comped items or DISC_NBR 0. The three branches are tried in
                    // order, so at most one discount is added.
                    if (itemMenu.DELETION == 0 && itemMenu.DISC_NBR != 0 && !itemMenu.COMP)
                    {
                        // The amount is -FULLPRICE times the sign, so FULLPRICE 4 with sign 1
                        // gives -4. ItemNumber is the item's own SEQ_MAIN with parent 0, because a
                        // cell-discount item record is never added above.
                        if (itemMenu.CELL_DISC)
                        {
                            sales.Add(new SalesMain(item)
                            {
                                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                                RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Discount),
                                SubTypeDescription =
                                    StoreData.GetDiscountType(itemMenu.DISC_NBR, itemMenu.DISC_CODE,
                                        itemMenu.DISC_NAME).CODE,
                                PLUCode =
                                    StoreData.GetDiscountType(itemMenu.DISC_NBR, itemMenu.DISC_CODE,
                                        itemMenu.DISC_NAME).PluCode,
                                PLUCodeID = itemMenu.DISC_NBR, PollCount = orderSign,
                                PollAmount = (decimal)-itemMenu.FULLPRICE * orderSign, ApplyTax = 0,
                                ItemTax = decimal.Zero, Flag = 0, ItemNumber = itemMenu.SEQ_MAIN,
                                ParentItemNumber = 0
                            });
                        }
                        else if (itemMenu.CHK_DISC != 0)
                        {
                            // With CHK_DISC set, a DISC_AMT of zero falls back to REALPRICE.
                            // ItemNumber is SEQ_MAIN*100, so item 3 gets discount number 300 with
                            // parent 3.
                            sales.Add(new SalesMain(item)
                            {
                                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                                RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Discount),
                                SubTypeDescription =
                                    StoreData.GetDiscountType(itemMenu.DISC_NBR, itemMenu.DISC_CODE,
                                        itemMenu.DISC_NAME).CODE,
                                PLUCode =
                                    StoreData.GetDiscountType(itemMenu.DISC_NBR, itemMenu.DISC_CODE,
                                        itemMenu.DISC_NAME).PluCode,
                                PLUCodeID = itemMenu.DISC_NBR, PollCount = orderSign,
                                PollAmount = (decimal)(itemMenu.DISC_AMT == 0 ? itemMenu.REALPRICE : itemMenu.DISC_AMT) * orderSign,
                                ApplyTax = 0,
                                ItemTax = decimal.Zero,
                                Flag = 0,
                                ItemNumber = itemMenu.SEQ_MAIN*100,
                                ParentItemNumber = itemMenu.SEQ_MAIN
                            });
                        }
                        else if (itemMenu.DISC_AMT != 0)
                        {
                            // This branch is reached only when DISC_AMT is nonzero, so the amount
                            // is DISC_AMT times orderSign. Numbering follows the branch above.
                            sales.Add(new SalesMain(item)
                            {
                                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                                RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Discount),
                                SubTypeDescription =
                                    StoreData.GetDiscountType(itemMenu.DISC_NBR, itemMenu.DISC_CODE,
                                        itemMenu.DISC_NAME).CODE,
                                PLUCode =
                                    StoreData.GetDiscountType(itemMenu.DISC_NBR, itemMenu.DISC_CODE,
                                        itemMenu.DISC_NAME).PluCode,
                                PLUCodeID = itemMenu.DISC_NBR, PollCount = orderSign,
                                PollAmount = (decimal)(itemMenu.DISC_AMT == 0 ? itemMenu.REALPRICE : itemMenu.DISC_AMT) * orderSign, ApplyTax = 0,
                                ItemTax = decimal.Zero, Flag = 0, ItemNumber = itemMenu.SEQ_MAIN * 100, ParentItemNumber = itemMenu.SEQ_MAIN
                            });
                        }
                    }
                }
            }

            return sales;
        }

        /// <summary>
        /// Writes one Tax record per tax entry. TAX_NO is shifted by one for both the lookup and
        /// PLUCodeID, so TAX_NO 0 becomes 1. The tax code goes to SubTypeDescription and the tax
        /// name to PLUCode.
        /// </summary>
        private SalesMainList GetTaxes(SalesStoreDataDateTransactCheckTaxes[] taxes, SalesMain salesMainHeader,
            short orderSign)
        {
            var sales = new SalesMainList();

            if (taxes != null)
            {
                foreach (var tax in taxes)
                {
                    sales.Add(new SalesMain(salesMainHeader)
                    {
                        RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                        RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Tax),
                        SubTypeDescription =
                            StoreData.GetTaxType((short)(tax.TAX_NO + 1), tax.TAX_CODE, tax.TAX_NAME).CODE,
                        PLUCode = StoreData.GetTaxType((short)(tax.TAX_NO + 1), tax.TAX_CODE, tax.TAX_NAME).NAME,
                        PLUCodeID = tax.TAX_NO + 1,
                        PollCount = orderSign, 
                        PollAmount = (decimal)tax.TOTAL_TAX * (decimal)orderSign, 
                        ApplyTax = 0, 
                        ItemTax = decimal.Zero, 
                        Flag = 0
                    });
                }
            }

            return sales;
        }

        /// <summary>
        /// Writes tender records only for pay types up to 20 that are neither the delivery-charge
        /// type nor the gift-card type. Pay types above 20 produce nothing here, and the two
        /// excluded types are handled by GetNonSales.
        /// </summary>
        private SalesMainList GetPayment(SalesStoreDataDateTransactCheckPayment[] payments,
            SalesMain salesMainHeader, short orderSign)
        {
            var sales = new SalesMainList();

            if (payments != null)
            {
                foreach (var payment in payments)
                {
                    if (payment.Payitem != null)
                    {
                        foreach (var item in payment.Payitem)
                        {
                            if (item.PAY_TYPE <= 20 && item.PAY_TYPE != DeliveryChargeType && item.PAY_TYPE != GiftCardSaleType)
                            {
                                sales.Add(new SalesMain(salesMainHeader)
                                {
                                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                                    RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Payment),
                                    SubTypeDescription = StoreData.GetPayType(item.PAY_TYPE, item.PAY_TYPE_CODE, item.PAY_TYPE_NAME).CODE,
                                    PLUCode = StoreData.GetPayType(item.PAY_TYPE, item.PAY_TYPE_CODE, item.PAY_TYPE_NAME).PluCode,
                                    PLUCodeID = item.PAY_TYPE, 
                                    PollCount = orderSign,
                                    PollAmount = (decimal)item.AMOUNT * orderSign,
                                    ApplyTax = 0,
                                    ItemTax = decimal.Zero,
                                    Flag = 0
                                });

                                // Cash paid out becomes an extra Payment record, looked up as pay
                                // type 1 (Cash), with a negated amount: CASH_PDOUT 5 with sign 1
                                // gives -5.
                                if (item.CASH_PDOUT != 0)
                                {
                                    sales.Add(new SalesMain(salesMainHeader)
                                    {
                                        RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                                        RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Payment),
                                        SubTypeDescription = StoreData.GetPayType(1, PayType.Cash.ToString(), PayType.Cash.ToString()).CODE,
                                        PLUCode = "Cash Paid Out",
                                        PLUCodeID = 1, 
                                        PollCount = orderSign,
                                        PollAmount = (decimal)-item.CASH_PDOUT * orderSign, 
                                        ApplyTax = 0,
                                        ItemTax = decimal.Zero, 
                                        Flag = 0
                                    });
                                }

                                // A tip on the tender becomes a Tips record labeled with the pay
                                // type's NAME rather than its PluCode.
                                if (item.TIP != 0)
                                {
                                    sales.Add(new SalesMain(salesMainHeader)
                                    {
                                        RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial),
                                        RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Tips),
                                        SubTypeDescription = StoreData.GetPayType(item.PAY_TYPE, item.PAY_TYPE_CODE, item.PAY_TYPE_NAME).CODE, 
                                        PLUCode = StoreData.GetPayType(item.PAY_TYPE, item.PAY_TYPE_CODE, item.PAY_TYPE_NAME).NAME,
                                        PLUCodeID = item.PAY_TYPE, 
                                        PollCount = orderSign, 
                                        PollAmount = (decimal)item.TIP * orderSign, 
                                        ApplyTax = 0,
                                        ItemTax = decimal.Zero, Flag = 0
                                    });
                                }
                            }
                        }
                    }
                }
            }

            return sales;
        }

        /// <summary>
        /// Picks out pay items whose PAY_TYPE equals either of the two configured types, with no
        /// upper limit on the number, and reports them as NonSalesItem records rather than
        /// payments.
        /// </summary>
        private SalesMainList GetNonSales(SalesStoreDataDateTransactCheckPayment[] payments,
            SalesMain salesMainHeader, short orderSign)
        {
            var sales = new SalesMainList();

            if (payments != null)
            {
                foreach (var payment in payments)
                {
                    if (payment.Payitem != null)
                    {
                        foreach (var item in payment.Payitem)
                        {
                            if (item.PAY_TYPE == DeliveryChargeType || item.PAY_TYPE == GiftCardSaleType)
                            {
                                // The amount is negated, so AMOUNT 10 with sign 1 gives -10.
                                sales.Add(new SalesMain(salesMainHeader)
                                {
                                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Item),
                                    RecordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.NonSalesItem),
                                    PLUCode = StoreData.GetPayType(item.PAY_TYPE, item.PAY_TYPE_CODE, item.PAY_TYPE_NAME).NAME,
                                    PLUCodeID = item.PAY_TYPE,
                                    PollCount = orderSign, 
                                    PollAmount = (decimal)-item.AMOUNT * orderSign, 
                                    ApplyTax = 0,
                                    ItemTax = decimal.Zero, 
                                    Flag = 0
                                });
                            }
                        }
                    }
                }
            }

            return sales;
        }

        /// <summary>
        /// Writes a day-close header, a DayClose control record and a ChecksumSummary validation
        /// record, but only for days whose control block has EOD true. bool.Parse accepts only true
        /// or false text, in any case, and throws otherwise, which aborts the run in ProcessExport.
        /// </summary>
        private void CreateEOD(DateTime businessDay, SalesStoreDataDateControl control)
        {
            if (control == null || control.EOD == null || !bool.Parse(control.EOD))
            {
                return;
            }

            // The ticks of EOD_DateTime serve as both TransactionID and POSTransactionID. This
            // numbering differs from the transaction*100000+check IDs used for checks.
            var transactionId = DateTime.Parse(control.EOD_DateTime).Ticks;
            var eodDateTime = DateTime.Parse(control.EOD_DateTime).ToString("yyyy-MM-dd HH:mm:ss");

            var sales = new SalesMainList();

            // Built from scratch rather than from a check header, with only the listed properties
            // set; BusinessDay comes from the day's Proc_Date.
            var sales1 = new SalesMain
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Header),
                TransactionID = transactionId,
                RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.DayClose),
                EntityID = EntityID,
                PollDate = eodDateTime,
                DateAdded = DateTime.Now,
                SubTypeDescription = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.DayClose),
                POSTransactionID = transactionId,
                SyncToken = null,
                ClerkName = string.Empty,
                CustomerID = string.Empty,
                PLUCode = string.Empty,
                PriceLevel = string.Empty,
                BusinessDay = businessDay
            };
            sales.AddSalesRecord(sales1);
            sales.Add(new SalesMain(sales1)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control),
                RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.DayClose)
            });

            decimal checkSum;
            double checkCount;
            // AllDayCheckCount or CheckSum text that cannot be parsed becomes 0 instead of
            // throwing.
            sales.Add(new SalesMain(sales1)
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.VALIDATION),
                RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.ChecksumSummary),
                PLUCodeID = 0,
                PLUCode = "GrossSalesWithTaxTotal",
                PollCount = double.TryParse(control.AllDayCheckCount, out checkCount) ? checkCount : 0,
                PollAmount = decimal.TryParse(control.CheckSum, out checkSum) ? checkSum : 0
            });

            // The return value is ignored, so a failed submit here neither sets QueueError nor
            // stops the run.
            Submit(sales);
        }

        #endregion

        /// <summary>
        /// Receives one list per check or per end-of-day. A false return for a check's list stops
        /// ProcessExport with QueueError.
        /// </summary>
        protected abstract bool Submit(SalesMainList salesMainList);
        /// <summary>
        /// Called once per store, after StoreData and StoreNumber are set. After a true result,
        /// EntityID is read for that store's records.
        /// </summary>
        protected abstract bool GetEntityID();
        /// <summary>
        /// Receives the exception text of each check whose building or submitting threw.
        /// </summary>
        protected abstract void LogError(string logMmessage);

        #region protected properties

        /// <summary>
        /// The path opened by ProcessExport and quoted in each exception message.
        /// </summary>
        protected string FileName { get; set; }

        /// <summary>
        /// BrandUnit, or STORE when BrandUnit is empty, of the current store. This class itself
        /// never reads it.
        /// </summary>
        protected string StoreNumber { get; set; }

        /// <summary>
        /// Written into the header of every check and end-of-day record of the current store.
        /// </summary>
        protected int EntityID { get; set; }

        /// <summary>
        /// Appended to the exception thrown when a run ends in Failure.
        /// </summary>
        protected string ErrorMsg { get; set; }

        /// <summary>
        /// The parsed document, replaced on each ProcessExport call.
        /// </summary>
        private Sales Sales { get; set; }

        /// <summary>
        /// The current store. It is the source of the cost center, user, discount, tax, pay type,
        /// deletion and gratuity lookups used by the builders.
        /// </summary>
        private SalesStoreData StoreData { get; set; }

        /// <summary>
        /// A pay type number sent to GetNonSales and kept out of GetPayment.
        /// </summary>
        private short DeliveryChargeType { get; set; }

        /// <summary>
        /// A second pay type number handled the same way as DeliveryChargeType.
        /// </summary>
        private short GiftCardSaleType { get; set; }

        #endregion

        #region constructor

        /// <summary>
        /// Only stores the file name and the two pay type numbers; no file access happens until
        /// ProcessExport is called.
        /// </summary>
        protected POSixmlBase(string fileName, short deliveryChargeType, short giftCardSaleType)
        {
            FileName = fileName;
            DeliveryChargeType = deliveryChargeType;
            GiftCardSaleType = giftCardSaleType;
        }

        #endregion
    }
}
