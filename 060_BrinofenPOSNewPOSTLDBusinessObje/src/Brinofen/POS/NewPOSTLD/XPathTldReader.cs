/*
 * Parses a point-of-sale transaction log XML file into a TLD object graph. Read and ShrinkAndRead
 * both strip "#END#" markers from the text, locate the /TLD root, copy businessDate and storeId,
 * and pass the root to ReadNodes. From there, parsing walks down Node, then Event, then the typed
 * event payload, then Order and its child collections. ShrinkAndRead first deletes Event elements
 * that match configured XPath suffixes, so those events are never parsed. A payload that cannot be
 * built comes back as null, and its event is dropped; a node left with no events is dropped too.
 * Exceptions raised while parsing an event are reported through the Error event, tagged with the
 * entity id stored by the last Read or ShrinkAndRead call.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.XPath;
using Brinofen.POS.NewPOSTLD.BusinessObjects;

using RENVATEC.Utilities;
using Brinofen.POS.Common;

namespace Brinofen.POS.NewPOSTLD
{
    public class XPathTldReader
    {
        public delegate void OnError(string message);
        /// <summary>
        /// Raised once for each Event element whose parsing throws. With no handler attached, the
        /// exception is swallowed and that event is simply missing from the result.
        /// </summary>
        public event OnError Error;

        /// <summary>
        /// Set at the start of Read and ShrinkAndRead and used only in error messages. Because it
        /// is an instance field, it holds the id of the most recent call on this reader.
        /// </summary>
        private int _entityId;

        /// <summary>
        /// Loads the whole file into memory and removes every literal "#END#" before the XML parser
        /// sees the text. It then builds a read-only XPathDocument. A document whose root element
        /// is not TLD raises ApplicationException instead of returning an empty result.
        /// </summary>
        public TLD Read(int entityId, string xmlFileName)
        {
	        _entityId = entityId;
            TLD tld = new TLD();
            // ReadNodes runs inside this using block, so the full TLD graph is built before the
            // StringReader is disposed.
            using (var sr = new StringReader(File.ReadAllText(xmlFileName).Replace("#END#", "")))
            {
                var doc = new XPathDocument(sr);
                XPathNavigator nav = doc.CreateNavigator();

                // The navigator is repositioned onto the TLD element, so the lookups in ReadNodes
                // are relative to the root.
                nav = nav.SelectSingleNode("/TLD");
                if (nav == null)
                    throw new ApplicationException(string.Format("(EntityId {0}) TLD root xml element not found in {1}", entityId, xmlFileName));
                tld.businessDate = nav.GetAttr("businessDate");
                tld.storeId = nav.GetAttr("storeId");

                tld.Node = ReadNodes(nav);
            }

            return tld;
        }

        /// <summary>
        /// Produces the same kind of TLD as Read, but first prunes Event elements from an editable
        /// XmlDocument. This step is needed because XPathDocument cannot be modified. The pruned
        /// DOM is then re-read into an XPathDocument, so both copies of the file exist in memory
        /// during parsing.
        /// </summary>
        public TLD ShrinkAndRead(int entityId, string xmlFileName)
        {
	        _entityId = entityId;
            TLD tld = new TLD();

            // remove the configured events before parsing
            var eventXPaths = NewPOSTLDConfiguration.NewPOSTLDEventXPathsToShrink.Split(';');
            XmlDocument transactionsDoc = new XmlDocument();
            transactionsDoc.LoadXml(File.ReadAllText(xmlFileName).Replace("#END#", ""));
            foreach (var eventXPath in eventXPaths)
            {
                // Each configured entry is appended directly after "/TLD/Node/Event", so it must
                // be a predicate or path continuation, for example "[@Type='TRX_Waste']". An empty
                // entry is skipped, since the bare path would select every Event.
                if (string.IsNullOrWhiteSpace(eventXPath))
                    continue;
                // Whitespace around each entry is trimmed. For example, " [@Type='X'] " becomes
                // "/TLD/Node/Event[@Type='X']", which only matches Event elements that are direct
                // children of top-level Node elements.
                var eventXPathWithAbsoluteRef = "/TLD/Node/Event" + eventXPath.TrimEnd().TrimStart();
                // An invalid expression is logged inside RemoveNodes and does not stop the
                // remaining filters or the parse.
                this.RemoveNodes(transactionsDoc, eventXPathWithAbsoluteRef);
            }

            //Processing
            var doc = new XPathDocument(new XmlNodeReader(transactionsDoc));
            XPathNavigator nav = doc.CreateNavigator();

            nav = nav.SelectSingleNode("/TLD");
            if (nav == null)
                throw new ApplicationException(string.Format("(EntityId {0}) TLD root xml element not found in {1}", entityId, xmlFileName));
            tld.businessDate = nav.GetAttr("businessDate");
            tld.storeId = nav.GetAttr("storeId");

            tld.Node = ReadNodes(nav);
            transactionsDoc = null;

            return tld;
        }
        /// <summary>
        /// Deletes every node matched by the expression from its parent. The loop runs from the
        /// last match to the first, so removing one node cannot shift the positions of the matches
        /// not yet visited. No match gives a count of 0, and nothing happens. Any exception, such
        /// as a malformed XPath, is logged with the expression and then swallowed.
        /// </summary>
        private void RemoveNodes(XmlDocument transactionsDoc, string eventXPath)
        {
            try
            {
                var nodes = transactionsDoc.SelectNodes(eventXPath);
                for (var i = nodes.Count - 1; i >= 0; i--)
                {
                    var childNode = nodes.Item(i);
                    childNode.ParentNode.RemoveChild(childNode);
                }
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.ExceptionCategory, "Remove Nodes {0} with erorr : {1}", eventXPath, ex.Message);
            }
        }

        /// <summary>
        /// Iterates the direct Node children of TLD that have no namespace. Every node is fully
        /// parsed, but only nodes that keep at least one event are returned. The result can
        /// therefore be shorter than the XML, and it is empty rather than null when no node
        /// survives.
        /// </summary>
        private TLDNode[] ReadNodes(XPathNavigator root)
        {
            var it = root.SelectChildren("Node", "");

            var nodes = new List<TLDNode>();
            while (it.MoveNext())
            {
                var node = new TLDNode
                {
                    id = it.Current.GetAttr("id"),
                    nodeStatus = it.Current.GetAttr("nodeStatus"),
                    Event = ReadEvents(it.Current)
                };
                // A node whose events were all filtered out or failed is omitted entirely.
                if (node.Event.Length > 0)
                    nodes.Add(node);
            }
            return nodes.ToArray();
        }

        /// <summary>
        /// Reads each direct Event child of a node. Events are skipped when the Type attribute does
        /// not map to an EventType, or when ReadEventItem returns null. Each event has its own try
        /// block, so one malformed event does not abort the rest of the node or the file.
        /// </summary>
        private Event[] ReadEvents(XPathNavigator node)
        {
            var it = node.SelectChildren("Event", "");
            var events = new List<Event>();
            while (it.MoveNext())
            {
                try
                {
                    EventType type;
                    if (TryParseEnum(it.Current.GetAttr("Type"), out type))
                    {
                        var ev = new Event
                        {
                            Type = type,
                            Time = it.Current.GetAttr("Time"),
                            Item = ReadEventItem(it.Current, type)
                        };
                        if (ev.Item != null)
                            events.Add(ev);
                    }
                }
                catch (Exception ex)
                {
                    // The report includes the event's Type and Time, the owning node id, the
                    // entity id, the exception message and the stack trace.
                    if (Error != null)
                        Error(string.Format("Error parsing event {0}, time {1}, node {2}, entity {3}. Exception: {4} \n{5}",
                            it.Current.GetAttr("Type"), 
                            it.Current.GetAttr("Time"), 
                            node.GetAttr("id"), 
                            _entityId,
                            ex.Message,
                            ex.StackTrace));
                }
            }
            return events.ToArray();
        }

        /// <summary>
        /// Looks up the payload element by the enum member name. For example, EventType.TRX_Sale
        /// looks for a child &lt;TRX_Sale&gt;. When that child is missing, the result is null and
        /// the event is dropped. The cases that only break, and any EventType not listed, also
        /// return null, so those events never appear in the result even when present in the file.
        /// </summary>
        private object ReadEventItem(XPathNavigator ev, EventType type)
        {
            object ret = null;
            var nav = ev.SelectSingleNode(type.ToString());
            if (nav != null)
                switch (type)
                {
                    case EventType.Ev_Custom: ret = ReadEventItemCustom(nav); break;
                    case EventType.TRX_Cashout: break;
                    case EventType.TRX_Refund: ret = ReadEventItemRefund(nav); break;
                    case EventType.TRX_Overring: ret = ReadEventItemOverring(nav); break;
                    case EventType.TRX_Waste: ret = ReadEventItemWaste(nav); break;
                    case EventType.TRX_Sale: ret = ReadEventItemSale(nav); break;
                    case EventType.TRX_OperLogin: ret = ReadEventItemOperLogin(nav); break;
                    case EventType.TRX_OperLogout: ret = ReadEventItemOperLogout(nav); break;
                    case EventType.TRX_RegTransfer: ret = ReadEventItemRegTransfer(nav); break;
                    case EventType.TRX_InitGTotal: ret = ReadEventItemInitGTotal(nav); break;
                    case EventType.TRX_SetSMState: ret = ReadSmState(nav); break;
                    case EventType.TRX_UpdateCustomCounter: ret = ReadEventUpdateCustomCounter(nav); break;

                    // These three event types carry no parsed data. An empty payload object is
                    // still returned, so the event is kept with only its Type and Time, provided
                    // the matching child element exists.
                    case EventType.TRX_SetPOD: ret = new EventTRX_SetPOD(); break;
                    case EventType.TRX_DayOpen: ret = new EventTRX_DayOpen(); break;
                    case EventType.TRX_DayClose: ret = new EventTRX_DayClose(); break;
                    case EventType.TRX_GetAuthorization: break;
                    case EventType.TRX_SetWorkingMode: break;
                    case EventType.TRX_LogToggleRunnerBox: break;
                    case EventType.TRX_UnaDrawerOpening: break;
                }
            return ret;
        }

        /// <summary>
        /// Reads four attributes with no validation and returns a non-null object, so the event is
        /// always kept once its child element exists.
        /// </summary>
        private object ReadEventUpdateCustomCounter(XPathNavigator trx)
        {
			var cmd = new EventTRX_UpdateCustomCounter
			{
				counterName = trx.GetAttr("counterName"),
				counterValue = trx.GetDecimalAttr("counterValue"),
				operation = trx.GetAttr("operation"),
				operationValue = trx.GetDecimalAttr("operationValue")
			};
			return cmd;
        }

        /// <summary>
        /// Reads only the amount attribute into a new EventTRX_InitGTotal.
        /// </summary>
        private object ReadEventItemInitGTotal(XPathNavigator trx)
        {
			var cmd = new EventTRX_InitGTotal
			{
				amount = trx.GetDecimalAttr("amount")
			};
			return cmd;
        }
        
        /// <summary>
        /// Unlike most payload readers, this one reads its fields through GetValue rather than
        /// GetAttr. Only POSState is checked: if it does not parse, null is returned and the whole
        /// event is dropped, whatever the crew fields contain.
        /// </summary>
        private object ReadSmState(XPathNavigator trx)
        {
            EventTRX_SetSMStatePOSState eventState;

            if (TryParseEnum(trx.GetValue("POSState"), out eventState))
    		{
                var ret = new EventTRX_SetSMState(){
                    POSState = eventState,
                    CrewId = trx.GetValue("CrewId"),
                    CrewName = trx.GetValue("CrewName"),
                    CrewSecurityLevel = trx.GetValue("CrewSecurityLevel"),
                    LoginTime = trx.GetValue("LoginTime"),
                    LogoutTime = trx.GetValue("LogoutTime"),
                    InitialFloat = trx.GetDecimalValue("InitialFloat")
                };
                return ret;
            }

            return null;
        }

        /// <summary>
        /// Never returns null. An unparseable OperType falls back to Unknown and an unparseable
        /// TransferType falls back to Amount, so a register transfer with bad attributes is still
        /// kept.
        /// </summary>
        private object ReadEventItemRegTransfer(XPathNavigator trx)
        {
            EventTRX_RegTransferOperType eventOperType;
            EventTRX_RegTransferTransferType eventTransfType;

            var ret = new EventTRX_RegTransfer()
			{
				OperType = (TryParseEnum(trx.GetAttr("OperType"), out eventOperType) ? eventOperType : EventTRX_RegTransferOperType.Unknown),
                TransferType = (TryParseEnum(trx.GetAttr("TransferType"), out eventTransfType) ? eventTransfType : EventTRX_RegTransferTransferType.Amount),
                TenderID = trx.GetAttr("TenderID"),
                TenderName = trx.GetAttr("TenderName"),
                FaceValue = trx.GetDecimalAttr("FaceValue"),
                Amount = trx.GetDecimalAttr("Amount")
			};
            return ret;
        }

        /// <summary>
        /// Reads CrewID and CrewName through GetValue and never returns null.
        /// </summary>
        private object ReadEventItemOperLogout(XPathNavigator trx)
        {
			var ret = new EventTRX_OperLogout
			{
                CrewID = trx.GetValue("CrewID"),
                CrewName = trx.GetValue("CrewName")
			};
            return ret;
        }

        /// <summary>
        /// Mirrors the logout reader and never returns null.
        /// </summary>
        private object ReadEventItemOperLogin(XPathNavigator trx)
        {
			var ret = new EventTRX_OperLogin
			{
                CrewID = trx.GetValue("CrewID"),
                CrewName = trx.GetValue("CrewName"),
            };
            return ret;
        }

        /// <summary>
        /// Requires both a parseable POD attribute and an Order child element; otherwise null is
        /// returned and the event is dropped. The Overring and Refund readers below follow the same
        /// pattern with their own POD enums.
        /// </summary>
        private object ReadEventItemWaste(XPathNavigator trx)
        {
			EventTRX_WastePOD pod;
			if (TryParseEnum(trx.GetAttr("POD"), out pod))
			{
				var ret = new EventTRX_Waste{
					POD = pod,
					Order = ReadOrder(trx)
				};
				if (ret.Order != null)
					return ret;
			}
            return null;
        }

        private object ReadEventItemOverring(XPathNavigator trx)
        {
			EventTRX_OverringPOD pod;
			if (TryParseEnum(trx.GetAttr("POD"), out pod))
			{
				var ret = new EventTRX_Overring
				{
				    POD = pod,
				    Order = ReadOrder(trx)
				};
				if (ret.Order != null)
					return ret;
			}
			return null;
        }

        private object ReadEventItemRefund(XPathNavigator trx)
        {
			EventTRX_RefundPOD pod;
			if (TryParseEnum(trx.GetAttr("POD"), out pod))
			{
				var ret = new EventTRX_Refund{
					POD = pod,
					Order = ReadOrder(trx)
				};
				if (ret.Order != null)
					return ret;
			}
            return null;
        }

        /// <summary>
        /// An Ev_Custom payload without an Info child yields null, so the event is dropped.
        /// </summary>
        private object ReadEventItemCustom(XPathNavigator trx)
        {
            var ret = new EventEv_Custom{
                Info = ReadCustomInfo(trx)
            };
            if (ret.Info != null)
                return ret;
            return null;
        }

        /// <summary>
        /// Reads only the first Info child and wraps it in a one-element array. The data attribute
        /// goes into value, and only CR-LF pairs are removed. For example, "a\r\nb" becomes "ab",
        /// while a lone "\n" is left in place.
        /// </summary>
        private Info[] ReadCustomInfo(XPathNavigator parent)
        {
            var nav = parent.SelectSingleNode("Info");
			if (nav != null)
			{
				var info = new Info
				{
					code = nav.GetAttr("code"),
					value = nav.GetAttr("data")
				};
				if (info.value != null)
					info.value = info.value.Replace("\r\n","");
				return new[] { info };
			}
			return null;
        }

        /// <summary>
        /// Both status and POD must parse. Because of &amp;&amp;, POD is not parsed when status
        /// fails. An Order child is also required.
        /// </summary>
        private EventTRX_Sale ReadEventItemSale(XPathNavigator trx)
        {
            EventTRX_SaleStatus status;
			EventTRX_SalePOD pod;
			if (TryParseEnum(trx.GetAttr("status"), out status) && TryParseEnum(trx.GetAttr("POD"), out pod)) 
            {
                var ret = new EventTRX_Sale
                {
                    status = status,
                    POD = pod,
					Order = ReadOrder(trx)
                };
				if (ret.Order != null)
					return ret;
            }
            return null;
        }

        /// <summary>
        /// Returns null only when there is no Order child; an Order element with no content still
        /// yields a non-null object. Some sub-readers use SelectChildren and match only direct
        /// children of Order. Others (promotions, coupons, tenders, discounts, sale events) use
        /// SelectDescendants and match elements at any depth below Order, including inside Item
        /// elements.
        /// </summary>
        private Order ReadOrder(XPathNavigator parent)
        {
			var nav = parent.SelectSingleNode("Order");
			if (nav != null)
			{
				var order = new Order
				{
					key = nav.GetAttr("key"),
					saleType = nav.GetAttr("saleType"),
					totalAmount = nav.GetDecimalAttr("totalAmount"),
					totalTaxableAmount = nav.GetDecimalAttr("totalTaxableAmount"),
					receiptNumber = nav.GetAttr("receiptNumber"),
					startSaleDate = nav.GetAttr("startSaleDate"),
					startSaleTime = nav.GetAttr("startSaleTime"),
					endSaleDate = nav.GetAttr("endSaleDate"),
					endSaleTime = nav.GetAttr("endSaleTime"),
					Item = ReadItems(nav),
					Promotions = ReadPromotions(nav),
					Offers = ReadOrderOffers(nav),
					Customer = ReadOrderCustomer(nav),
					CustomInfos = ReadOrderCustomInfos(nav),
					BirDiscounts = ReadBIRDiscounts(nav),
					Tenders = ReadTenders(nav),
					POSTimings = ReadPOSTimings(nav),
					EventsDetail = ReadSaleEvents(nav),
					Reduction = ReadReaductions(nav),
					TaxChain = ReadTaxChains(nav),
					Discounts = ReadOrderDiscounts(nav),
					Coupons = ReadOrderCoupons(nav),
				};
				return order;
			}
			return null;
        }

        /// <summary>
        /// When the configuration flag is off, an empty array is returned rather than null.
        /// Otherwise all PWDDiscount entries come first, followed by all SCDiscount entries, each
        /// group in document order.
        /// </summary>
        private BIRDiscount[] ReadBIRDiscounts(XPathNavigator nav)
        {
            if (!NewPOSTLDConfiguration.NewPOSTLDLogBIRInformation)
            {
                return new List<BIRDiscount>().ToArray();
            }

            var discounts = new List<BIRDiscount>();

            this.ReadPWDDiscounts(nav, ref discounts);
            this.ReadSCDiscounts(nav, ref discounts);

            return discounts.ToArray();
        }

        private void ReadPWDDiscounts(XPathNavigator nav, ref List<BIRDiscount> Discounts)
        {
            var it = nav.SelectChildren("PWDDiscount", "");
            while (it.MoveNext())
            {
                Discounts.Add(this.ReadDiscountDetails(it, BIRDiscountType.PWD));
            }
        }
        private void ReadSCDiscounts(XPathNavigator nav, ref List<BIRDiscount> Discounts)
        {
            var it = nav.SelectChildren("SCDiscount", "");
            while (it.MoveNext())
            {
                Discounts.Add(this.ReadDiscountDetails(it, BIRDiscountType.SCD));
            }
        }

        /// <summary>
        /// Reads its attributes from the iterator's current element, tagging the result with the
        /// discount type passed in by the caller.
        /// </summary>
        private BIRDiscount ReadDiscountDetails(XPathNodeIterator it, BIRDiscountType discountType)
        {
            var discount = new BIRDiscount
            {
                DiscountType = discountType,
                fBaseAmount = it.Current.GetDecimalAttr("fBaseAmount"),
                fExemptAmount = it.Current.GetDecimalAttr("fExemptAmount"),
                fDiscountAmount = it.Current.GetDecimalAttr("fDiscountAmount"),
                fTaxExemptNetBaseAmount = it.Current.GetDecimalAttr("fTaxExemptNetBaseAmount"),
                dBaseAmount = it.Current.GetDecimalAttr("dBaseAmount"),
                dDiscountAmount = it.Current.GetDecimalAttr("dDiscountAmount"),
                dTaxAmount = it.Current.GetDecimalAttr("dTaxAmount"),
                dTaxNetBaseAmount = it.Current.GetDecimalAttr("dTaxNetBaseAmount"),
                eBaseAmount = it.Current.GetDecimalAttr("eBaseAmount"),
                eExemptAmount = it.Current.GetDecimalAttr("eExemptAmount"),
                eTaxExemptNetBaseAmount = it.Current.GetDecimalAttr("eTaxExemptNetBaseAmount")
                
            };
            return discount;
        }

        /// <summary>
        /// Flattens every Info element under every CustomInfo child into one list. Any name
        /// containing "PRINT_CONTENT" anywhere is skipped; for example, "RECEIPT_PRINT_CONTENT_1"
        /// is excluded. CR-LF pairs are stripped from values.
        /// </summary>
        private OrderCustomInfo[] ReadOrderCustomInfos(XPathNavigator nav)
        {
            var infos = new List<OrderCustomInfo>();
            var it = nav.SelectChildren("CustomInfo", "");
            while (it.MoveNext())
            {
                var it2 = it.Current.SelectChildren("Info", "");
                while (it2.MoveNext())
                {
                    var name = it2.Current.GetAttr("name");
                    if (name.IndexOf("PRINT_CONTENT") == -1)
                    {
                        var info = new OrderCustomInfo
                        {
                            Name = name,
                            Value = it2.Current.GetAttr("value"),
                        };
                        if (info.Value != null)
                            info.Value = info.Value.Replace("\r\n","");
                        infos.Add(info);
                    }
                }
            }
            return infos.ToArray();
        }

        /// <summary>
        /// Recursive: the Item children of each item are read into Item1, building a tree. An item
        /// whose type attribute does not map to ItemType is skipped together with its whole
        /// subtree. Note that totalPrice is read as a decimal but totalTax as a string.
        /// </summary>
        private Item[] ReadItems(XPathNavigator nav)
        {
            var items = new List<Item>();
            var it = nav.SelectChildren("Item", "");
            while (it.MoveNext()) 
            {
				ItemType type;
				if (TryParseEnum(it.Current.GetAttr("type"), out type))
				{
					var item = new Item
					{
					    code = it.Current.GetAttr("code"),
					    type = type,
					    qty = it.Current.GetAttr("qty"),
                        qtyVoided =it.Current.GetAttr("qtyVoided"),
                        grillQty = it.Current.GetAttr("grillQty"),
					    chgAfterTotal = it.Current.GetBoolAttr("chgAfterTotal"),
					    BPPrice = it.Current.GetDecimalAttr("BPPrice"),
					    BPTax = it.Current.GetDecimalAttr("BPTax"),
					    BDPrice = it.Current.GetDecimalAttr("BDPrice"),
					    BDTax = it.Current.GetDecimalAttr("BDTax"),
                        totalPrice = it.Current.GetDecimalAttr("totalPrice"),
                        totalTax = it.Current.GetAttr("totalTax"),
					    familyGroup = it.Current.GetAttr("familyGroup"),
					    action = it.Current.GetAttr("action"),
						qtyPromo = it.Current.GetAttr("qtyPromo"),
						Item1 = ReadItems(it.Current),
						Promo = ReadItemPromos(it.Current),
						PromotionApplied = ReadItemPromotionApplied(it.Current),
						Offers = ReadItemOffers(it.Current),
						TaxChain = ReadTaxChains(it.Current),
                        discounts = ReadItemDiscounts(it.Current),
					    description = it.Current.GetAttr("description"),
					};
					items.Add(item);
				}
			}
			return items.ToArray();
        }

        /// <summary>
        /// SelectDescendants with matchSelf false finds Promotion elements at any depth under the
        /// order, for example &lt;Promotions&gt;&lt;Promotion/&gt;&lt;/Promotions&gt;. CR-LF pairs
        /// are removed from promotionName only.
        /// </summary>
        private PromotionsPromotion[] ReadPromotions(XPathNavigator ord)
        {
            var promos = new List<PromotionsPromotion>();
            var it = ord.SelectDescendants("Promotion", "", false);
            while (it.MoveNext())
            {
                var promotionsPromotion = new PromotionsPromotion
                {
                    promotionName = it.Current.GetAttr("promotionName"),
                    promotionId = it.Current.GetAttr("promotionId"),
                    promotionCounter = it.Current.GetAttr("promotionCounter"),
                    discountType = it.Current.GetAttr("discountType"),
                    discountAmount = it.Current.GetDecimalAttr("discountAmount"),
                    offerId = it.Current.GetAttr("offerId"),
                    exclusive = it.Current.GetBoolAttr("exclusive"),
                    promotionOnTender = it.Current.GetBoolAttr("promotionOnTender"),
                    countTowardsPromotionLimit = it.Current.GetBoolAttr("countTowardsPromotionLimit"),
                    returnedValue = it.Current.GetDecimalAttr("returnedValue"),
                };
				if (promotionsPromotion.promotionName != null)
					promotionsPromotion.promotionName = promotionsPromotion.promotionName.Replace("\r\n","");
                promos.Add(promotionsPromotion);
            }
            return promos.ToArray();
        }

        /// <summary>
        /// Each direct Offers child becomes one OrderOffers entry, read from its attributes.
        /// </summary>
        private OrderOffers[] ReadOrderOffers(XPathNavigator ord)
        {
            var offers = new List<OrderOffers>();
            var it = ord.SelectChildren("Offers", "");
            while (it.MoveNext())
            {
                var orderOffer = new OrderOffers
                {
                    offerId = it.Current.GetAttr("offerId"),
                    @override = it.Current.GetBoolAttr("override"),
                    applied = it.Current.GetBoolAttr("applied"),
                    promotionId = it.Current.GetAttr("promotionId"),
                    offerBarcodeType = it.Current.GetAttr("offerBarcodeType"),
                    
                };
                offers.Add(orderOffer);
            }
            return offers.ToArray();
        }

        /// <summary>
        /// Returns null when the order has no Customer child; otherwise the customer is read from
        /// the attributes of the first Customer element.
        /// </summary>
        private OrderCustomer ReadOrderCustomer(XPathNavigator ord)
        {
            OrderCustomer customer = new OrderCustomer();
            var it = ord.SelectSingleNode("Customer");
			if (it != null)
			{
                customer = new OrderCustomer
				{
					id = it.GetAttr("id"),
					nickname = it.GetAttr("nickname"),
					greeting = it.GetAttr("greeting"),
					loyaltyCardId = it.GetAttr("loyaltyCardId"),
					loyaltyCardType = it.GetAttr("loyaltyCardType"),
				};
				return customer;
			}
			return null;
		}

        /// <summary>
        /// Returns from inside the loop, so only the first Discount element found under the order
        /// is used, and null is returned when there is none. TSSCValue is read from TSPWDValue for
        /// "PWD" and from TSSCValue for "SCD". For any other type it keeps its default. These
        /// comparisons are exact and case-sensitive.
        /// </summary>
        private OrderDiscounts ReadOrderDiscounts(XPathNavigator ord)
        {
            var discounts = new OrderDiscounts();
            var it = ord.SelectDescendants("Discount", "", false);
			while (it.MoveNext())
            {
                var discount = new OrderDiscountsDiscount
                {
                    Type = it.Current.GetValue("DiscountType"), 
					Id = it.Current.GetValue("DiscountId"), 
					TaxExemptionValue = it.Current.GetDecimalValue("TaxExemptionValue"), 
                    TaxableAmount = it.Current.GetDecimalValue("TaxableAmount"),
                    CustomerQty = it.Current.GetDecimalValue("CustomerQty")
                };

                switch (discount.Type)
                {
                    case "PWD":
                    {
                        discount.TSSCValue = it.Current.GetDecimalValue("TSPWDValue");
                        break;
                    }
                    case "SCD":
                    {
                        discount.TSSCValue = it.Current.GetDecimalValue("TSSCValue");
                        break;
                    }
                }

                discounts.Discount = discount;
                return discounts;
            }
			return null;
        }

        /// <summary>
        /// Coupon elements are collected from any depth under the order. Note the capitalised
        /// PromotionCounter attribute name, which must match the XML exactly.
        /// </summary>
        private OrderCoupon[] ReadOrderCoupons(XPathNavigator ord)
        {
            var coupons = new List<OrderCoupon>();
            var it = ord.SelectDescendants("Coupon", "", false);
			while (it.MoveNext())
            {
                var cpn = new OrderCoupon
                {
                    code = it.Current.GetAttr("code"), 
					promotionId = it.Current.GetAttr("promotionId"), 
					PromotionCounter = it.Current.GetAttr("PromotionCounter"), 
                };
                coupons.Add(cpn);
            }
            return coupons.ToArray();
        }

        /// <summary>
        /// Tender elements are collected from any depth under the order, with their fields read
        /// through GetValue. CashlessData is the only field read with the extra true argument.
        /// </summary>
        private Tender[] ReadTenders(XPathNavigator ord)
        {
            var tenders = new List<Tender>();
            var it = ord.SelectDescendants("Tender", "", false);
            while (it.MoveNext())
            {
                var tender = new Tender
                {
                    TenderId = it.Current.GetValue("TenderId"),
                    TenderKind = it.Current.GetValue("TenderKind"),
                    TenderName = it.Current.GetValue("TenderName"),
                    TenderQuantity = it.Current.GetDecimalValue("TenderQuantity"), 
					FaceValue = it.Current.GetDecimalValue("FaceValue"), 
					TenderAmount = it.Current.GetDecimalValue("TenderAmount"), 
                    DiscountDescription = it.Current.GetValue("DiscountDescription"), 
                    CashlessData = it.Current.GetValue("CashlessData", true), 
                };
                tenders.Add(tender);
            }
            return tenders.ToArray();
        }

        /// <summary>
        /// Each direct POSTimings child becomes one entry, with all timings kept as raw strings.
        /// </summary>
        private POSTimings[] ReadPOSTimings(XPathNavigator ord)
        {
            var discounts = new List<POSTimings>();
            var it = ord.SelectChildren("POSTimings", "");
			while (it.MoveNext())
			{
				var pOSTimings = new POSTimings
				{
					itemsCount = it.Current.GetAttr("itemsCount"), 
                    untilPay = it.Current.GetAttr("untilPay"), 
					untilTotal = it.Current.GetAttr("untilTotal"), 
					untilStore = it.Current.GetAttr("untilStore"), 
				};
				discounts.Add(pOSTimings);
			}
            return discounts.ToArray();
        }

        /// <summary>
        /// SaleEvent elements are collected from any depth under the order. Entries with an unknown
        /// Type, or with no payload from ReadSaleEventItem, are skipped.
        /// </summary>
        private SaleEvent[] ReadSaleEvents(XPathNavigator ord)
        {
            var events = new List<SaleEvent>();
            var it = ord.SelectDescendants("SaleEvent", "", false);
            while (it.MoveNext())
            {
                SaleEventType type;
                if (TryParseEnum(it.Current.GetAttr("Type"), out type))
                {
                    var evt = new SaleEvent
                              {
                                  Type = type,
                                  Item = ReadSaleEventItem(it.Current, type)
                              };
                    if (evt.Item != null)
                        events.Add(evt);
                }
            }
            return events.ToArray();
        }

        /// <summary>
        /// ev is the iterator's current navigator, so after reading the first child it is moved
        /// back with MoveToParent, leaving the caller's iteration undisturbed. Only the first child
        /// is examined. Ev_SaleEnd needs a parseable Type on that child. Ev_SaleCustomInfo needs a
        /// non-empty name attribute. Every other SaleEventType returns null.
        /// </summary>
        private object ReadSaleEventItem(XPathNavigator ev, SaleEventType type)
        {
            object ret = null;
            if (type == SaleEventType.Ev_SaleEnd)
            {
                if (ev.MoveToFirstChild())
                {
                    SaleEventEv_SaleEndType Type;
                    if (TryParseEnum(ev.GetValue("Type"), out Type))
                    {
                        ret = new SaleEventEv_SaleEnd{ Type = Type };
                    }
                    ev.MoveToParent();
                }
            }
            if (type == SaleEventType.Ev_SaleCustomInfo)
            {
                if (ev.MoveToFirstChild())
                {
                    ret = new SaleEventEv_SaleCustomInfo
                    {
                        Info = new Info
                        {
                            code = ev.GetAttr("name"),
                            value = ev.GetAttr("value")
                        }
                    };
                    // A custom-info sale event with a missing or empty name is discarded by
                    // returning null.
                    if (string.IsNullOrEmpty(((SaleEventEv_SaleCustomInfo)ret).Info.code))
                        ret = null;
                    ev.MoveToParent();
                }
            }

            return ret;
        }

        /// <summary>
        /// Each direct Reduction child is read; Qty, AfterTotal and BeforeTotal stay as strings,
        /// while the amounts are decimals.
        /// </summary>
        private OrderReduction[] ReadReaductions(XPathNavigator ord)
        {
            var discounts = new List<OrderReduction>();
            var it = ord.SelectChildren("Reduction", "");
            while (it.MoveNext())
            {
                var reduction = new OrderReduction
                {
                    Qty = it.Current.GetValue("Qty"),
                    AfterTotal = it.Current.GetValue("AfterTotal"),
                    BeforeTotal = it.Current.GetValue("BeforeTotal"),
                    Amount = it.Current.GetDecimalValue("Amount"),
                    AmountAfterTotal = it.Current.GetDecimalValue("AmountAfterTotal"),
                    AmountBeforeTotal = it.Current.GetDecimalValue("AmountBeforeTotal")
                };
                discounts.Add(reduction);
            }
            return discounts.ToArray();
        }

        /// <summary>
        /// Used for both orders and items. Because it matches direct children only, item-level
        /// TaxChain elements do not appear in the order-level array.
        /// </summary>
        private TaxChain[] ReadTaxChains(XPathNavigator ord)
        {
            var taxChains = new List<TaxChain>();
            var it = ord.SelectChildren("TaxChain", "");
            while (it.MoveNext())
            {
                var taxchain = new TaxChain
                {
                    id = it.Current.GetAttr("id"), 
                    name = it.Current.GetAttr("name"), 
                    amount = it.Current.GetDecimalAttr("amount"), 
                    rate = it.Current.GetDecimalAttr("rate"), 
                };
                taxChains.Add(taxchain);
            }
            return taxChains.ToArray();
        }

        /// <summary>
        /// Direct Promo children of an item only; nested items are handled through the ReadItems
        /// recursion.
        /// </summary>
        private ItemPromo[] ReadItemPromos(XPathNavigator item)
        {
            var promos = new List<ItemPromo>();
            var it = item.SelectChildren("Promo", "");
            while (it.MoveNext())
            {
				var promo = new ItemPromo
				{
				    id = it.Current.GetAttr("id"),
				    name = it.Current.GetAttr("name"),
				    qty = it.Current.GetAttr("qty"),
				};
				promos.Add(promo);
			}
			return promos.ToArray();
		}

		/// <summary>
		/// Reads each direct PromotionApplied child, keeping the original price and product code
		/// alongside the discount.
		/// </summary>
		private ItemPromotionApplied[] ReadItemPromotionApplied(XPathNavigator item)
		{
			var promos = new List<ItemPromotionApplied>();
			var it = item.SelectChildren("PromotionApplied", "");
			while (it.MoveNext())
			{
				var outPromo = new ItemPromotionApplied
				{
					promotionId = it.Current.GetAttr("promotionId"),
					promotionCounter = it.Current.GetAttr("promotionCounter"),
					eligible = it.Current.GetBoolAttr("eligible"),
					originalPrice = it.Current.GetDecimalAttr("originalPrice"),
					discountAmount = it.Current.GetDecimalAttr("discountAmount"),
					discountType = it.Current.GetAttr("discountType"),
                    originalItemPromoQty = it.Current.GetAttr("originalItemPromoQty"),
                    originalProductCode = it.Current.GetAttr("originalProductCode"),
                    offerId = it.Current.GetAttr("offerId"),
				};
				promos.Add(outPromo);
			}
			return promos.ToArray();
		}

		/// <summary>
		/// Reads item-level Offers children, which are distinct from the order-level Offers read by
		/// ReadOrderOffers.
		/// </summary>
		private ItemOffers[] ReadItemOffers(XPathNavigator item)
		{
			var promos = new List<ItemOffers>();
			var it = item.SelectChildren("Offers", "");
			while (it.MoveNext())
			{
				var outPromo = new ItemOffers
				{
				    offerId = it.Current.GetAttr("offerId"),
				    beforeOfferPrice = it.Current.GetDecimalAttr("beforeOfferPrice"),
				    discountAmount = it.Current.GetDecimalAttr("discountAmount"),
				    discountType = it.Current.GetAttr("discountType"),
				};
				promos.Add(outPromo);
			}
			return promos.ToArray();
		}

        /// <summary>
        /// Never returns null: with no "discounts" child, an empty ItemDiscounts with no discount
        /// set is returned. Only the first such element is read, and an unparseable type falls back
        /// to Amount.
        /// </summary>
        private ItemDiscounts ReadItemDiscounts(XPathNavigator item)
        {
            var discounts = new ItemDiscounts();
            var ds = item.SelectSingleNode("discounts");
			if (ds != null)
			{
                ItemDiscountsDiscountType DiscountType;

                var discount = new ItemDiscountsDiscount
				{
				    id = ds.GetAttr("id"),
                    type = (TryParseEnum(ds.GetAttr("type"), out DiscountType) ? DiscountType : ItemDiscountsDiscountType.Amount),
					value = ds.GetAttr("value"),
					amount = ds.GetDecimalAttr("amount"),
					reduction = ds.GetDecimalAttr("reduction"),
                    description = ds.GetAttr("description"),
				};
				discounts.discount = discount;
			}
			return discounts;
		}

        #region Utility methods
        /// <summary>
        /// First tries Enum.Parse ignoring case, which matches member names. It also accepts
        /// numeric strings such as "3", even when no member has that value. If that fails, it
        /// compares the value case-insensitively with each member's XmlEnum name. On failure,
        /// result is set to the first public static field and false is returned, so callers must
        /// check the return value rather than the result.
        /// </summary>
        public bool TryParseEnum<T>(string value, out T result) where T : struct
        {
            try
            {
                result = (T)Enum.Parse(typeof(T), value, true);
                return true;
            }
            catch {}
            // Reflection over the public static fields enumerates the enum's members, so their
            // XmlEnum attributes can be read.
            var fields = typeof(T).GetFields(System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);
            foreach (var field in fields)
            {
                var attrs = (XmlEnumAttribute[])field.GetCustomAttributes(typeof(XmlEnumAttribute), false);
                if (attrs.Length == 1 && 
                    attrs[0].Name.Equals(value, StringComparison.InvariantCultureIgnoreCase))
                {
                    result = (T)field.GetValue(null);
                    return true;
                }
            }
            // This fallback value is never meaningful on its own. It only satisfies the out
            // parameter, and every caller either checks the return value or replaces the result
            // with its own default.
            result = (T)typeof(T).GetFields(System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public)[0].GetValue(null);
            return false;
        }
        #endregion
    }
    
}
