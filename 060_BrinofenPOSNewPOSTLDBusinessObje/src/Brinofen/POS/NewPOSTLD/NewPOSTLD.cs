/*
 * Imports point-of-sale transaction logs one file at a time: each file is read into the TLD
 * classes, checked against a cut-off business day, then walked node by node and event by event.
 * Each event becomes a list of Sales rows from the matching Tld* converter, and that list is
 * inserted at once, while day-close rows wait in the shared DayCloseHandler until the whole file
 * is done. A node's clerk is carried from its log-in and log-out events to the events after them.
 * A file that throws goes to an Error folder, any other to Archive.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Xml.Serialization;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common;
using Brinofen.POS.NewPOSTLD.BusinessObjects;
using Brinofen.POS.NewPOSTLD.BusinessObjects.Custom;
using Brinofen.POS.NewPOSTLD.Services.Interface;
using Brinofen.Services.LiveLink;
using RENVATEC.Utilities;

namespace Brinofen.POS.NewPOSTLD
{
    /// <summary>
    /// The NewPOS TLD import: reads each transaction-log file in NewPOSTLDXMLFilePath, hands every event of every
    /// node (register) to its Tld* converter, writes the rows and archives the file.
    /// </summary>
    public class NewPOSTLD
    {
        private readonly ISalesMainService _salesMainService = new Services.SalesMainService();
        /// <summary>
        /// Shared across files; ProcessFile re-initialises it with each file's entity and business
        /// day before any day-close rows are saved into it.
        /// </summary>
        private readonly DayCloseHandler _dayCloseHandler = new DayCloseHandler();

        /// <summary>
        /// Ids of register, cashier, drawer and custom events: the generation type, the register (3 digits) and the
        /// event time without its century, e.g. type 3, register 2, 20240305081500 give 3002240305081500.
        /// </summary>
        public static long GenerateTransactionId(int type, int registerId, string pollDate)
        {
            // Built as text, then parsed: type 3 gives 03, register 2 gives 002 and characters 2
            // to 13 of 20240305081500 give 240305081500, so the leading zero drops and
            // 3002240305081500 results. pollDate needs at least 14 characters or Substring throws,
            // and a register above 999 keeps only its last three digits.
            return long.Parse(type.ToString("00") + (registerId % 1000).ToString("000") + pollDate.Substring(2, 12));
        }

        /// <summary>
        /// Processes at most NewPOSTLDNumberOfFilePerProcess files; old archives are purged once the backlog is done.
        /// </summary>
        public void ProcessExportXmlFiles(int entityId)
        {
            DayCloseHandler.ProcessPendingDayClose(entityId);

            string folder = NewPOSTLDConfiguration.NewPOSTLDXMLFilePath;
            // A null list counts as empty, so no file is read and the purge below still runs.
            FileInfo[] files = XMLFilesService.GetXmlFileList(folder, NewPOSTLDConfiguration.NewPOSTLDXMLFileMask) ?? new FileInfo[0];
            // Caps the run, e.g. 25 files with a limit of 10 takes the first 10 as listed and
            // leaves 15 for later runs.
            int count = Math.Min(files.Length, NewPOSTLDConfiguration.NewPOSTLDNumberOfFilePerProcess);

            for (int k = 0; k < count; k++)
            {
                bool success = true;
                // An exception from reading, parsing or inserting fails only this file; rows of
                // its earlier events have already been passed to Insert.
                try
                {
                    ProcessFile(entityId, files[k].FullName);
                }
                catch (Exception ex)
                {
                    POSHelper.OnError(entityId, "TLD File Process Error", string.Format("File: {0}. Exception: {1}", files[k].Name, ex), "Exception occurred processing TLD file {0}. Exception: {1}", files[k].Name, ex);
                    success = false;
                }

                if (success)
                    XMLFilesService.ArchiveXmlFile(files[k], Path.Combine(folder, "Archive"), NewPOSTLDConfiguration.NewPOSTLDCompressArchive);
                else
                    XMLFilesService.ArchiveXmlFile(files[k], Path.Combine(folder, "Error"));
            }

            // Purges old archives only when this run took every listed file, so with 25 files and
            // a limit of 10 no purge happens until the backlog falls to 10 or fewer.
            if (count == files.Length)
            {
                XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(folder, "Archive"), NewPOSTLDConfiguration.NewPOSTLDArchiveDaysBeforeObsolete);
                XMLFilesService.DeleteArchivedXmlFiles(Path.Combine(folder, "Error"), NewPOSTLDConfiguration.NewPOSTLDErrorDaysBeforeObsolete);
            }
        }

        private void ProcessFile(int entityId, string fileName)
        {
            TLD tld = ReadTld(entityId, fileName);
            // The business date must be exactly yyyyMMdd, e.g. 20240305; other text throws and the
            // file goes to Error.
            DateTime businessDay = DateTime.ParseExact(tld.businessDate, "yyyyMMdd", CultureInfo.InvariantCulture);
            // A file before the cut-off inserts nothing yet returns normally, so it is archived as
            // a success; the cut-off setting is parsed with the invariant culture for every file.
            if (businessDay < DateTime.Parse(NewPOSTLDConfiguration.NewPOSTLDDoNotProcessBefore, CultureInfo.InvariantCulture))
            {
                MxLogger.LogInformation(MxLogger.LogCategory.NewPOSTLD, "TLD file {0} of business day {1:yyyy-MM-dd} is before NewPOSTLDDoNotProcessBefore.", fileName, businessDay);
                return;
            }

            TLDNode[] nodes = tld.Node ?? new TLDNode[0];
            _dayCloseHandler.Initalize(entityId, businessDay);
            // Set before any event is converted, and counts only registers outside the ignored
            // range, e.g. three nodes with one ignored give 2.
            _dayCloseHandler.RegisterCount = nodes.Count(n => !IgnoresDayOpenAndClose(RegisterId(n.id)));

            foreach (TLDNode node in nodes)
            {
                int registerId = RegisterId(node.id);
                // Reset per node and updated by reference from its log-in and log-out events, so a
                // sale before any log-in carries clerk 0 and an empty name.
                int clerkId = 0;
                string clerkName = string.Empty;
                foreach (Event ev in node.Event ?? new Event[0])
                {
                    List<Sales> sales = ToSalesMain(entityId, businessDay, tld.businessDate, node, registerId, ev, ref clerkId, ref clerkName);
                    if (sales.Count > 0)
                    {
                        _salesMainService.Insert(sales);
                        Thread.Sleep(NewPOSTLDConfiguration.NewPOSTLDTransactionProcessDelay);
                    }
                }
            }

            // Runs once per file, after every node, when all DayClose events have been saved and
            // the register count is known.
            _dayCloseHandler.ProcessSingleDayClose();
        }

        private static TLD ReadTld(int entityId, string fileName)
        {
            if (NewPOSTLDConfiguration.NewPOSTLDUseXPath)
            {
                var reader = new XPathTldReader();
                reader.Error += message => MxLogger.LogError(MxLogger.LogCategory.NewPOSTLD, message);
                return NewPOSTLDConfiguration.NewPOSTLDShrinkAndRead ? reader.ShrinkAndRead(entityId, fileName) : reader.Read(entityId, fileName);
            }

            // The "#END#" marker the POS appends is no XML.
            using (var text = new StringReader(File.ReadAllText(fileName).Replace("#END#", "")))
                return (TLD)new XmlSerializer(typeof(TLD)).Deserialize(text);
        }

        /// <summary>
        /// The rows of one event; the clerk of the register follows its log-in and log-out events.
        /// </summary>
        private List<Sales> ToSalesMain(int entityId, DateTime businessDay, string businessDate, TLDNode node, int registerId, Event ev, ref int clerkId, ref string clerkName)
        {
            string pollDate = ev.Time;
            object item = ev.Item;

            // Each branch tests the concrete type of Event.Item and returns at once; an item of
            // any other type reaches the empty list at the end.
            if (item is EventTRX_OperLogin)
            {
                var login = (EventTRX_OperLogin)item;
                // A CrewID that is not an integer sets clerkId to 0, as TryParse does on failure;
                // the name is still taken.
                int.TryParse(login.CrewID, out clerkId);
                clerkName = login.CrewName;
                return new TldCashier(registerId, pollDate, clerkId, clerkName, TldEvent.CashierOpen).ToSalesMain(entityId, businessDay);
            }
            if (item is EventTRX_OperLogout)
            {
                var logout = (EventTRX_OperLogout)item;
                int.TryParse(logout.CrewID, out clerkId);
                clerkName = logout.CrewName;
                return new TldCashier(registerId, pollDate, clerkId, clerkName, TldEvent.CashierClose).ToSalesMain(entityId, businessDay);
            }
            if (item is EventTRX_Sale)
            {
                var sale = (EventTRX_Sale)item;
                // Paid gives OrderType.Sale and any other status VoidedOrder. POD.ToString()
                // yields the member name, e.g. FrontCounter, not the file text Front Counter.
                return ToSalesMain(entityId, businessDay, businessDate, registerId, clerkId, clerkName, pollDate, sale.Order,
                    sale.status == EventTRX_SaleStatus.Paid ? OrderType.Sale : OrderType.VoidedOrder, sale.POD.ToString());
            }
            if (item is EventTRX_Overring)
            {
                var overring = (EventTRX_Overring)item;
                return ToSalesMain(entityId, businessDay, businessDate, registerId, clerkId, clerkName, pollDate, overring.Order, OrderType.Overring, overring.POD.ToString());
            }
            if (item is EventTRX_Refund)
            {
                var refund = (EventTRX_Refund)item;
                return ToSalesMain(entityId, businessDay, businessDate, registerId, clerkId, clerkName, pollDate, refund.Order, OrderType.Refund, refund.POD.ToString());
            }
            if (item is EventTRX_Waste)
            {
                var waste = (EventTRX_Waste)item;
                // Waste orders skip FillAbsentLists and reach TldWasteItem as read.
                return new TldWasteItem(entityId, businessDay, registerId, clerkId, clerkName, ServiceType(waste.Order.saleType), pollDate).ToSalesMain(waste.Order, waste.POD.ToString());
            }
            if (item is EventTRX_RegTransfer)
                return new TldDrawer(registerId, pollDate, (EventTRX_RegTransfer)item, clerkId, clerkName).ToSalesMain(entityId, businessDay);
            if (item is EventTRX_SetSMState)
            {
                var state = (EventTRX_SetSMState)item;
                return new TldSmState(registerId, pollDate, state, state.POSState, clerkId, clerkName).ToSalesMain(entityId, businessDay);
            }
            if (item is EventEv_Custom)
            {
                var custom = new TldCustomEvent(registerId, pollDate, (EventEv_Custom)item, clerkId, clerkName);
                return custom.AllowInsert ? custom.ToSalesMain(entityId, businessDay) : new List<Sales>();
            }
            if (item is EventTRX_InitGTotal)
                return new TldRegister(registerId, pollDate, node.id, TldEvent.OpeningForeverRead, ((EventTRX_InitGTotal)item).amount).ToSalesMain(entityId, businessDay);
            if (item is EventTRX_UpdateCustomCounter)
            {
                var counter = (EventTRX_UpdateCustomCounter)item;
                return new TldRegister(registerId, pollDate, counter.counterName, TldEvent.UpdateCustomCounter, counter.counterValue).ToSalesMain(entityId, businessDay);
            }
            // Registers in the ignored range fall through to the empty list, so their day open and
            // close give no rows.
            if (item is EventTRX_DayOpen && !IgnoresDayOpenAndClose(registerId))
                return new TldRegister(registerId, pollDate, node.id, TldEvent.DayOpen, 0).ToSalesMain(entityId, businessDay);
            if (item is EventTRX_DayClose && !IgnoresDayOpenAndClose(registerId))
            {
                // Both rows go to the handler instead of being returned, so this event inserts
                // nothing now; ProcessSingleDayClose at the end of ProcessFile takes them up.
                _dayCloseHandler.SaveDayClose(new TldRegister(registerId, pollDate, node.id, TldEvent.DayClose, 0).ToSalesMain(entityId, businessDay),
                                              new TldRegister(registerId, pollDate, node.id, TldEvent.RegisterDayClose, 0).ToSalesMain(entityId, businessDay));
            }
            return new List<Sales>();
        }

        private List<Sales> ToSalesMain(int entityId, DateTime businessDay, string businessDate, int registerId, int clerkId, string clerkName, string pollDate, Order order, OrderType orderType, string pod)
        {
            FillAbsentLists(order);
            // Compared ordinally against the yyyyMMdd business date: startSaleDate 20240304120000
            // sorts before 20240305, so the order counts as from the previous day, while
            // 20240305120000 sorts after since it only extends the same prefix. An empty or absent
            // start date counts as the same day.
            bool isPreviousDayTransaction = !string.IsNullOrEmpty(order.startSaleDate) && string.CompareOrdinal(order.startSaleDate, businessDate) < 0;
            string[] customInfos = NewPOSTLDConfiguration.NewPOSTLDCustomInfoList.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries);

            return new TldOrder(entityId, businessDay, registerId, clerkId, clerkName, ServiceType(order.saleType), NonProductMappings(), pollDate, customInfos, isPreviousDayTransaction)
                .ToSalesMain(order, orderType, pod);
        }

        /// <summary>
        /// The converters take every list of an order as present, as XPathTldReader gives them; XmlSerializer leaves
        /// the absent ones null.
        /// </summary>
        private static void FillAbsentLists(Order order)
        {
            // Nested items are filled depth first by the Item[] overload, whose result also
            // replaces a null item list.
            order.Item = FillAbsentLists(order.Item);
            order.Promotions = order.Promotions ?? new PromotionsPromotion[0];
            order.Offers = order.Offers ?? new OrderOffers[0];
            order.CustomInfos = order.CustomInfos ?? new OrderCustomInfo[0];
            order.Tenders = order.Tenders ?? new Tender[0];
            order.POSTimings = order.POSTimings ?? new POSTimings[0];
            order.EventsDetail = order.EventsDetail ?? new SaleEvent[0];
            order.Reduction = order.Reduction ?? new OrderReduction[0];
            order.TaxChain = order.TaxChain ?? new TaxChain[0];
            order.Coupons = order.Coupons ?? new OrderCoupon[0];
            order.BirDiscounts = order.BirDiscounts ?? new BIRDiscount[0];
        }

        private static Item[] FillAbsentLists(Item[] items)
        {
            foreach (Item item in items ?? new Item[0])
            {
                item.Item1 = FillAbsentLists(item.Item1);
                item.Promo = item.Promo ?? new ItemPromo[0];
                item.PromotionApplied = item.PromotionApplied ?? new ItemPromotionApplied[0];
                item.Offers = item.Offers ?? new ItemOffers[0];
                item.TaxChain = item.TaxChain ?? new TaxChain[0];
                // A missing discounts element becomes an empty ItemDiscounts whose discount is
                // still null.
                item.discounts = item.discounts ?? new ItemDiscounts();
            }
            return items ?? new Item[0];
        }

        /// <summary>
        /// NewPOSTLDServiceTypeMappings holds ServiceType=saleType pairs, e.g. CarryOut=TakeOut.
        /// </summary>
        private static SalesServiceType ServiceType(string saleType)
        {
            // Pairs are tried in order and the first whose right side equals saleType, ignoring
            // case and spaces around the configured text, wins; e.g. CarryOut=TakeOut with
            // saleType takeout gives CarryOut. A null saleType never matches and gives
            // Unspecified.
            foreach (string pair in NewPOSTLDConfiguration.NewPOSTLDServiceTypeMappings.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string[] parts = pair.Split('=');
                SalesServiceType serviceType;
                if (parts.Length == 2 && string.Equals(parts[1].Trim(), saleType, StringComparison.OrdinalIgnoreCase) && Enum.TryParse(parts[0].Trim(), true, out serviceType))
                    return serviceType;
            }
            return SalesServiceType.Unspecified;
        }

        /// <summary>
        /// NewPOSNonProductMappings holds code:unit amount pairs, e.g. 50265:400,50266:400.
        /// </summary>
        private static Dictionary<string, string> NonProductMappings()
        {
            // Pairs split on commas or semicolons and then on a colon; those without exactly one
            // colon are dropped. A code listed twice makes ToDictionary throw, which fails the
            // file being processed.
            return NewPOSTLDConfiguration.NewPOSNonProductMappings.Split(new[] { ',', ';' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(pair => pair.Split(':'))
                .Where(parts => parts.Length == 2)
                .ToDictionary(parts => parts[0].Trim(), parts => parts[1].Trim());
        }

        /// <summary>
        /// Registers numbered from NewPOSTLDAPODMinRegisterNoToIgnoreDayOpenAndClose to ...Max write no day open or close.
        /// </summary>
        private static bool IgnoresDayOpenAndClose(int registerId)
        {
            // Both bounds are inclusive: Min 20 and Max 29 cover registers 20 to 29, and a Min
            // above Max covers none.
            return registerId >= NewPOSTLDConfiguration.NewPOSTLDAPODMinRegisterNoToIgnoreDayOpenAndClose
                && registerId <= NewPOSTLDConfiguration.NewPOSTLDAPODMaxRegisterNoToIgnoreDayOpenAndClose;
        }

        /// <summary>
        /// The register number in a node id such as POS0002.
        /// </summary>
        private static int RegisterId(string nodeId)
        {
            int registerId;
            // Joins every digit in the id wherever it stands: POS0002 gives 2 and R1S2 gives 12; a
            // null id, one without digits or digits beyond int range give 0.
            int.TryParse(new string((nodeId ?? string.Empty).Where(char.IsDigit).ToArray()), out registerId);
            return registerId;
        }
    }
}
