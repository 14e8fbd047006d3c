/*
 * Models one point-of-sale order as a flat record of 36 scalar fields, filled from constructor
 * arguments, an IDictionary or an XmlNode, plus child lists of items, payments, tips and discounts
 * that only the XmlNode-and-cache constructor builds. Each property setter stores a changed value,
 * raises OnPropertyChanged and drops the cached Items dictionary, so the next read of Items
 * rebuilds it from the fields. ToSalesMain flattens a paid or refund order into SalesMain rows: an
 * order-level row, then either one training row or the child lists' rows, timing rows and total
 * rows, with signs flipped for refunds. For a non-training order, the cache constructor must have
 * been used before ToSalesMain, because it is the only place that assigns the child lists, the tax
 * totals and the cashier's display name. Empty hands out one shared instance filled with the same
 * sentinel values the IDictionary constructor passes.
 */
namespace Brinofen.POS.Evralin.BusinessObjects
{
    using Brinofen.Common.Data;
    using Brinofen.Common.Domain;
    using System;
    using System.Diagnostics;
    using System.Collections;
    using System.Collections.Generic;
    using System.Diagnostics.CodeAnalysis;
    using System.Reflection;
    using System.Xml;
    using System.Xml.Serialization;
    using System.Xml.Schema;
    
    using RENVATEC.Utilities;
    /// <summary>
    /// Serializable marks the type for runtime serialization. Items overrides a member declared by
    /// EntityBase. Every data property below follows one pattern: a private field, a getter, and a
    /// setter that only acts on a real change.
    /// </summary>
    [Serializable()]
    public class Order : EntityBase
    {
        #region "OrderStateTypeEnum"
        /// <summary>
        /// Values are grouped by hundreds. ToSalesMain casts the stored int orderstate to this enum
        /// and produces rows only for PaidOrder and RefundOrder, so any other member, such as
        /// SavedOrder (301), yields an empty list.
        /// </summary>
        public enum OrderStateType
        {
            /// <summary>
            /// Along with RefundOrder, this is one of the two states ToSalesMain turns into rows.
            /// Renumbering it changes which stored orderstate values reach the paid branch.
            /// </summary>
            PaidOrder = 101,
            PostAdjustedOrder = 102,
            SuspendedOrder = 201,
            ParkedOrder = 202,
            SavedOrder = 301,
            SavedOrderwithPaymentWaitingforTip = 302,
            VoidedOrder = 401,
            OverringOrder = 402,
            ClearedOrder = 502,
            SystemDeletedOrder = 601,
            CombinedOrder = 602,
            /// <summary>
            /// The second state ToSalesMain handles; its branch negates counts and amounts on
            /// several rows.
            /// </summary>
            RefundOrder = 701,
            WasteOrder = 801,
            ReOpenedFromPreviousBusinessDay = 901
        }
        #endregion

        #region "StateTypeEnum"
        /// <summary>
        /// A separate numbering from 1 to 9. ToSalesMain switches only on OrderStateType, and this
        /// class keeps statetype as a plain int that it never casts to this enum.
        /// </summary>
        public enum StateType
        {
            Paid = 1,
            Suspended = 2,
            Saved = 3,
            Voided = 4,
            UserDeleted = 5,
            SystemDeleted = 6,
            Refunded = 7,
            Wasted = 8,
            AuditCopy = 9
        }
        #endregion

        /// <summary>
        /// Backing field for the shared Empty instance, null until Empty is first read.
        /// DebuggerBrowsable(Never) hides it from the debugger's variable windows.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static Order _empty;

        /// <summary>
        /// Cached name-to-value snapshot of the 36 data fields, built on demand by Items. Every
        /// setter resets it to null when it changes a field, so the snapshot never outlives a
        /// change made through a property. The constructors write fields directly, but they run
        /// while this is still null.
        /// </summary>
        private System.Collections.Generic.Dictionary<string, object> _items;

        #region Constructors
        /// <summary>
        /// Creates a new <see cref="Order"/> instance.
        /// </summary>
        public Order()
        {
        }
        
        /// <summary>
        /// Creates a new <see cref="Order"/> instance.
        /// </summary>
        public Order(
            System.DateTime businessdate,
            long ordernum,
            string orderpoint,
            short registernum,
            short cashregisternum,
            string cashdrawernum,
            string cashierdrawernum,
            short daypartid,
            short destinationid,
            int ownerid,
            int cashierid,
            int customercnt,
            int transactioncnt,
            int orderstate,
            int statetype,
            short istaxexempt,
            System.Nullable<System.DateTime> seattime,
            System.Nullable<System.DateTime> starttime,
            System.Nullable<System.DateTime> firsttime,
            System.Nullable<System.DateTime> kitchensenttime,
            System.Nullable<System.DateTime> savetime,
            System.Nullable<System.DateTime> recalledtime,
            System.Nullable<System.DateTime> closetime,
            System.Nullable<System.DateTime> parkcartime,
            System.Nullable<System.DateTime> kitchenbumptime,
            System.Nullable<System.DateTime> servetime,
            System.Nullable<System.DateTime> pickupdatetime,
            System.Nullable<System.DateTime> dispatchtime,
            decimal cashtips,
            decimal credittips,
            decimal subtotal,
            decimal nettotal,
            decimal netexempttotal,
            decimal istrainingmode,
            decimal tipspaidamt,
            short signaturecaptured) : this()
        {
            // Fields are assigned directly rather than through the properties, so no
            // OnPropertyChanged notifications fire during construction. The arguments are stored
            // as given, with no range or null checks; nullable times left null later simply
            // produce no speed-of-service row.
            _businessdate = businessdate;
            _ordernum = ordernum;
            _orderpoint = orderpoint;
            _registernum = registernum;
            _cashregisternum = cashregisternum;
            _cashdrawernum = cashdrawernum;
            _cashierdrawernum = cashierdrawernum;
            _daypartid = daypartid;
            _destinationid = destinationid;
            _ownerid = ownerid;
            _cashierid = cashierid;
            _customercnt = customercnt;
            _transactioncnt = transactioncnt;
            _orderstate = orderstate;
            _statetype = statetype;
            _istaxexempt = istaxexempt;
            _seattime = seattime;
            _starttime = starttime;
            _firsttime = firsttime;
            _kitchensenttime = kitchensenttime;
            _savetime = savetime;
            _recalledtime = recalledtime;
            _closetime = closetime;
            _parkcartime = parkcartime;
            _kitchenbumptime = kitchenbumptime;
            _servetime = servetime;
            _pickupdatetime = pickupdatetime;
            _dispatchtime = dispatchtime;
            _cashtips = cashtips;
            _credittips = credittips;
            _subtotal = subtotal;
            _nettotal = nettotal;
            _netexempttotal = netexempttotal;
            // istrainingmode is a decimal; ToSalesMain treats any value above zero as training
            // mode, so both 1 and 0.5 count, while 0 or a negative value does not.
            _istrainingmode = istrainingmode;
            _tipspaidamt = tipspaidamt;
            _signaturecaptured = signaturecaptured;
        }

        /// <summary>
        /// Reads each field by the same lower-case key that Items writes, passing a typed value per
        /// field: MxConstants.DATETIME_NULL for the business date, the type's MinValue for numbers,
        /// and null for strings and nullable times. These are the same values Empty assigns. Fields
        /// are written directly, so no change notifications are raised.
        /// </summary>
        public Order(IDictionary dictionary) : this()
        {
            _businessdate = DataHelper.TryGetValueFromDictionary<System.DateTime>(dictionary, "businessdate", MxConstants.DATETIME_NULL);
            _ordernum = DataHelper.TryGetValueFromDictionary<long>(dictionary, "ordernum", long.MinValue);
            _orderpoint = DataHelper.TryGetValueFromDictionary<string>(dictionary, "orderpoint", null);
            _registernum = DataHelper.TryGetValueFromDictionary<short>(dictionary, "registernum", short.MinValue);
            _cashregisternum = DataHelper.TryGetValueFromDictionary<short>(dictionary, "cashregisternum", short.MinValue);
            _cashdrawernum = DataHelper.TryGetValueFromDictionary<string>(dictionary, "cashdrawernum", null);
            _cashierdrawernum = DataHelper.TryGetValueFromDictionary<string>(dictionary, "cashierdrawernum", null);
            _daypartid = DataHelper.TryGetValueFromDictionary<short>(dictionary, "daypartid", short.MinValue);
            _destinationid = DataHelper.TryGetValueFromDictionary<short>(dictionary, "destinationid", short.MinValue);
            _ownerid = DataHelper.TryGetValueFromDictionary<int>(dictionary, "ownerid", int.MinValue);
            _cashierid = DataHelper.TryGetValueFromDictionary<int>(dictionary, "cashierid", int.MinValue);
            _customercnt = DataHelper.TryGetValueFromDictionary<int>(dictionary, "customercnt", int.MinValue);
            _transactioncnt = DataHelper.TryGetValueFromDictionary<int>(dictionary, "transactioncnt", int.MinValue);
            // orderstate arrives as a plain int and is not checked against OrderStateType here;
            // ToSalesMain does that check with Enum.IsDefined before casting.
            _orderstate = DataHelper.TryGetValueFromDictionary<int>(dictionary, "orderstate", int.MinValue);
            _statetype = DataHelper.TryGetValueFromDictionary<int>(dictionary, "statetype", int.MinValue);
            _istaxexempt = DataHelper.TryGetValueFromDictionary<short>(dictionary, "istaxexempt", short.MinValue);
            _seattime = DataHelper.TryGetValueFromDictionary<System.Nullable<System.DateTime>>(dictionary, "seattime", null);
            _starttime = DataHelper.TryGetValueFromDictionary<System.Nullable<System.DateTime>>(dictionary, "starttime", null);
            _firsttime = DataHelper.TryGetValueFromDictionary<System.Nullable<System.DateTime>>(dictionary, "firsttime", null);
            _kitchensenttime = DataHelper.TryGetValueFromDictionary<System.Nullable<System.DateTime>>(dictionary, "kitchensenttime", null);
            _savetime = DataHelper.TryGetValueFromDictionary<System.Nullable<System.DateTime>>(dictionary, "savetime", null);
            _recalledtime = DataHelper.TryGetValueFromDictionary<System.Nullable<System.DateTime>>(dictionary, "recalledtime", null);
            _closetime = DataHelper.TryGetValueFromDictionary<System.Nullable<System.DateTime>>(dictionary, "closetime", null);
            _parkcartime = DataHelper.TryGetValueFromDictionary<System.Nullable<System.DateTime>>(dictionary, "parkcartime", null);
            _kitchenbumptime = DataHelper.TryGetValueFromDictionary<System.Nullable<System.DateTime>>(dictionary, "kitchenbumptime", null);
            _servetime = DataHelper.TryGetValueFromDictionary<System.Nullable<System.DateTime>>(dictionary, "servetime", null);
            _pickupdatetime = DataHelper.TryGetValueFromDictionary<System.Nullable<System.DateTime>>(dictionary, "pickupdatetime", null);
            _dispatchtime = DataHelper.TryGetValueFromDictionary<System.Nullable<System.DateTime>>(dictionary, "dispatchtime", null);
            _cashtips = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "cashtips", decimal.MinValue);
            _credittips = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "credittips", decimal.MinValue);
            _subtotal = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "subtotal", decimal.MinValue);
            _nettotal = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "nettotal", decimal.MinValue);
            _netexempttotal = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "netexempttotal", decimal.MinValue);
            _istrainingmode = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "istrainingmode", decimal.MinValue);
            _tipspaidamt = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "tipspaidamt", decimal.MinValue);
            _signaturecaptured = DataHelper.TryGetValueFromDictionary<short>(dictionary, "signaturecaptured", short.MinValue);
        }

        /// <summary>
        /// Reads each value by element name from the given XmlNode through
        /// DataHelper.TryGetValueFromNode, again assigning fields directly without notifications.
        /// The Order(XmlNode, EvralinDataCache) constructor runs this one first, so every scalar
        /// field, including _cashierid, is set before the cashier lookup and the child lists.
        /// </summary>
        public Order(XmlNode node) : this()
        {
            _businessdate = DataHelper.TryGetValueFromNode<System.DateTime>(node, "businessdate", MxConstants.DATETIME_NULL);
            _ordernum = DataHelper.TryGetValueFromNode<long>(node, "ordernum", long.MinValue);
            _orderpoint = DataHelper.TryGetValueFromNode<string>(node, "orderpoint", null);
            _registernum = DataHelper.TryGetValueFromNode<short>(node, "registernum", short.MinValue);
            _cashregisternum = DataHelper.TryGetValueFromNode<short>(node, "cashregisternum", short.MinValue);
            _cashdrawernum = DataHelper.TryGetValueFromNode<string>(node, "cashdrawernum", null);
            _cashierdrawernum = DataHelper.TryGetValueFromNode<string>(node, "cashierdrawernum", null);
            _daypartid = DataHelper.TryGetValueFromNode<short>(node, "daypartid", short.MinValue);
            _destinationid = DataHelper.TryGetValueFromNode<short>(node, "destinationid", short.MinValue);
            _ownerid = DataHelper.TryGetValueFromNode<int>(node, "ownerid", short.MinValue);
            _cashierid = DataHelper.TryGetValueFromNode<int>(node, "cashierid", short.MinValue);
            _customercnt = DataHelper.TryGetValueFromNode<int>(node, "customercnt", int.MinValue);
            _transactioncnt = DataHelper.TryGetValueFromNode<int>(node, "transactioncnt", int.MinValue);
            _orderstate = DataHelper.TryGetValueFromNode<int>(node, "orderstate", int.MinValue);
            _statetype = DataHelper.TryGetValueFromNode<int>(node, "statetype", int.MinValue);
            _istaxexempt = DataHelper.TryGetValueFromNode<short>(node, "istaxexempt", short.MinValue);
            _seattime = DataHelper.TryGetValueFromNode<System.Nullable<System.DateTime>>(node, "seattime", null);
            _starttime = DataHelper.TryGetValueFromNode<System.Nullable<System.DateTime>>(node, "starttime", null);
            _firsttime = DataHelper.TryGetValueFromNode<System.Nullable<System.DateTime>>(node, "firsttime", null);
            _kitchensenttime = DataHelper.TryGetValueFromNode<System.Nullable<System.DateTime>>(node, "kitchensenttime", null);
            _savetime = DataHelper.TryGetValueFromNode<System.Nullable<System.DateTime>>(node, "savetime", null);
            _recalledtime = DataHelper.TryGetValueFromNode<System.Nullable<System.DateTime>>(node, "recalledtime", null);
            _closetime = DataHelper.TryGetValueFromNode<System.Nullable<System.DateTime>>(node, "closetime", null);
            _parkcartime = DataHelper.TryGetValueFromNode<System.Nullable<System.DateTime>>(node, "parkcartime", null);
            _kitchenbumptime = DataHelper.TryGetValueFromNode<System.Nullable<System.DateTime>>(node, "kitchenbumptime", null);
            _servetime = DataHelper.TryGetValueFromNode<System.Nullable<System.DateTime>>(node, "servetime", null);
            _pickupdatetime = DataHelper.TryGetValueFromNode<System.Nullable<System.DateTime>>(node, "pickupdatetime", null);
            _dispatchtime = DataHelper.TryGetValueFromNode<System.Nullable<System.DateTime>>(node, "dispatchtime", null);
            _cashtips = DataHelper.TryGetValueFromNode<decimal>(node, "cashtips", decimal.MinValue);
            _credittips = DataHelper.TryGetValueFromNode<decimal>(node, "credittips", decimal.MinValue);
            _subtotal = DataHelper.TryGetValueFromNode<decimal>(node, "subtotal", decimal.MinValue);
            _nettotal = DataHelper.TryGetValueFromNode<decimal>(node, "nettotal", decimal.MinValue);
            _netexempttotal = DataHelper.TryGetValueFromNode<decimal>(node, "netexempttotal", decimal.MinValue);
            _istrainingmode = DataHelper.TryGetValueFromNode<decimal>(node, "istrainingmode", decimal.MinValue);
            _tipspaidamt = DataHelper.TryGetValueFromNode<decimal>(node, "tipspaidamt", decimal.MinValue);
            _signaturecaptured = DataHelper.TryGetValueFromNode<short>(node, "signaturecaptured", short.MinValue);
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Returns one Dictionary with an entry for each data field, keyed by its lower-case
        /// property name. Later reads return that same object until a setter clears the cache, so
        /// callers share it and any edit made through it stays visible until then. XmlIgnore keeps
        /// XmlSerializer from including the dictionary when it serializes an Order.
        /// </summary>
        [XmlIgnore()]
        public override System.Collections.Generic.Dictionary<string, object> Items
        {
            get {
                // Lazy build: only the first read after construction or after a property change
                // pays for the 36 Add calls. Dictionary.Add throws on a repeated key, so every key
                // must stay unique. A new field needs a line here and in both reader constructors,
                // Empty and PropertyInformation.
                if ((_items == null))
                    {
                    _items = new System.Collections.Generic.Dictionary<string, object>();
                    // Value-type fields are boxed into the dictionary when it is built, so each
                    // entry holds the value as of that moment.
                    _items.Add("businessdate",_businessdate);
                    _items.Add("ordernum",_ordernum);
                    _items.Add("orderpoint",_orderpoint);
                    _items.Add("registernum",_registernum);
                    _items.Add("cashregisternum",_cashregisternum);
                    _items.Add("cashdrawernum",_cashdrawernum);
                    _items.Add("cashierdrawernum",_cashierdrawernum);
                    _items.Add("daypartid",_daypartid);
                    _items.Add("destinationid",_destinationid);
                    _items.Add("ownerid",_ownerid);
                    _items.Add("cashierid",_cashierid);
                    _items.Add("customercnt",_customercnt);
                    _items.Add("transactioncnt",_transactioncnt);
                    _items.Add("orderstate",_orderstate);
                    _items.Add("statetype",_statetype);
                    _items.Add("istaxexempt",_istaxexempt);
                    // A nullable time without a value boxes to null, so unset times appear as null
                    // entries rather than as missing keys.
                    _items.Add("seattime",_seattime);
                    _items.Add("starttime",_starttime);
                    _items.Add("firsttime",_firsttime);
                    _items.Add("kitchensenttime",_kitchensenttime);
                    _items.Add("savetime",_savetime);
                    _items.Add("recalledtime",_recalledtime);
                    _items.Add("closetime",_closetime);
                    _items.Add("parkcartime",_parkcartime);
                    _items.Add("kitchenbumptime",_kitchenbumptime);
                    _items.Add("servetime",_servetime);
                    _items.Add("pickupdatetime",_pickupdatetime);
                    _items.Add("dispatchtime",_dispatchtime);
                    _items.Add("cashtips",_cashtips);
                    _items.Add("credittips",_credittips);
                    _items.Add("subtotal",_subtotal);
                    _items.Add("nettotal",_nettotal);
                    _items.Add("netexempttotal",_netexempttotal);
                    _items.Add("istrainingmode",_istrainingmode);
                    _items.Add("tipspaidamt",_tipspaidamt);
                    _items.Add("signaturecaptured",_signaturecaptured);
                    }
                return _items;
            }
        }
        #endregion

        #region Null Instance
        /// <summary>
        /// Creates one Order on first read and fills it through the public setters: MinValue for
        /// numbers, null for strings and times, and MxConstants.DATETIME_NULL for the business
        /// date. Every later read returns that same object, so a caller who changes a property on
        /// Empty changes it for every other caller too. Each value that differs from the new
        /// instance's defaults raises OnPropertyChanged before the instance is returned.
        /// </summary>
        public static Order Empty
        {
            get {
                if ((_empty == null))
                    {
                    _empty = new Order();
                    _empty.businessdate = MxConstants.DATETIME_NULL;
                    // A new instance starts its numeric fields at 0, so each MinValue assignment
                    // differs from the current value and is stored, with a notification.
                    _empty.ordernum = long.MinValue;
                    // The string is already null on a new instance, so the setter sees no change
                    // and raises nothing. The same holds for the nullable times below, which start
                    // without a value.
                    _empty.orderpoint = null;
                    _empty.registernum = short.MinValue;
                    _empty.cashregisternum = short.MinValue;
                    _empty.cashdrawernum = null;
                    _empty.cashierdrawernum = null;
                    _empty.daypartid = short.MinValue;
                    _empty.destinationid = short.MinValue;
                    _empty.ownerid = int.MinValue;
                    _empty.cashierid = int.MinValue;
                    _empty.customercnt = int.MinValue;
                    _empty.transactioncnt = int.MinValue;
                    _empty.orderstate = int.MinValue;
                    _empty.statetype = int.MinValue;
                    _empty.istaxexempt = short.MinValue;
                    _empty.seattime = null;
                    _empty.starttime = null;
                    _empty.firsttime = null;
                    _empty.kitchensenttime = null;
                    _empty.savetime = null;
                    _empty.recalledtime = null;
                    _empty.closetime = null;
                    _empty.parkcartime = null;
                    _empty.kitchenbumptime = null;
                    _empty.servetime = null;
                    _empty.pickupdatetime = null;
                    _empty.dispatchtime = null;
                    _empty.cashtips = decimal.MinValue;
                    _empty.credittips = decimal.MinValue;
                    _empty.subtotal = decimal.MinValue;
                    _empty.nettotal = decimal.MinValue;
                    _empty.netexempttotal = decimal.MinValue;
                    _empty.istrainingmode = decimal.MinValue;
                    _empty.tipspaidamt = decimal.MinValue;
                    _empty.signaturecaptured = short.MinValue;
                    }
                return _empty;
            }
        }
        #endregion
        #region Manual
        /// <summary>
        /// A relative XPath evaluated against the order node by the cache constructor; it selects
        /// every orderitem element inside an orderitems child. Instance field initializers run
        /// before any constructor body, so these paths are set by the time the cache constructor
        /// reads them.
        /// </summary>
        private string _xpathOrderItems = "orderitems/orderitem";
        /// <summary>
        /// Same child-then-element pattern for payments; the matching nodes are handed to
        /// OrderPaymentList.
        /// </summary>
        private string _xpathOrderPayments = "orderpayments/orderpayment";
        /// <summary>
        /// Tip elements; their node list goes to OrderTipList, which is the only list built without
        /// the cache.
        /// </summary>
        private string _xpathOrderTips = "ordertips/ordertip";
        /// <summary>
        /// Discount elements, passed to OrderDiscountList together with the cache.
        /// </summary>
        private string _xpathOrderDiscounts = "orderdiscounts/orderdiscount";

        //Cached from cache
        private string _employeeName;

        //Non SQL fields
        private OrderItemList _orderItems;
        /// <summary>
        /// The child lists stay null unless the XmlNode-and-cache constructor runs. The
        /// non-training paid and refund paths of ToSalesMain call ToSalesMain on each of them.
        /// </summary>
        private OrderPaymentList _payments;
        private OrderTipList _tips;
        private OrderDiscountList _discounts;

        /// <summary>
        /// Combined item tax, taken from OrderItemList.CombinedTax in the cache constructor; the
        /// Tax setter can replace it. The paid path reports it on its Tax row, and the refund path
        /// passes its negation on the Refund row.
        /// </summary>
        private decimal _tax;
        /// <summary>
        /// Taken from CombinedRefundTax. The refund path reports its negation on both its RefundTax
        /// and Tax rows.
        /// </summary>
        private decimal _refundTax;

        // SOS - Speed Of Service
        private const string _dateFormatSOS = @"yyyy-MM-dd HH:mm:ss";

        /// <summary>
        /// Constructor to use device cache
        /// </summary>
        /// <param name="node"></param>
        /// <param name="cache"></param>
        public Order(XmlNode node, EvralinDataCache cache) : this(node)
        {
            // SelectNodes runs relative to the node passed in, so the child collections come from
            // this order's own elements, not from the rest of the document. By this point
            // this(node) has already filled every scalar field.
            XmlNodeList list = node.SelectNodes(_xpathOrderItems);
            XmlNodeList paymentList = node.SelectNodes(_xpathOrderPayments);
            XmlNodeList tipList = node.SelectNodes(_xpathOrderTips);
            XmlNodeList discountList = node.SelectNodes(_xpathOrderDiscounts);

            // With a null cache the employee name stays null, and the child lists below are still
            // built, each receiving the null cache.
            if (cache != null)
            {
                // Finds the cashier by matching Employee.id against _cashierid, which the XmlNode
                // constructor has just read. A null result leaves the name unset.
                Employee employee = cache.Employees.Find(x => x.id == _cashierid);
                if (employee != null)
                {
                    // Joins first and last name with one space and trims both ends, so an empty
                    // first name yields just the last name with no leading space. The name is
                    // looked up only here; a later change to cashierid does not refresh it.
                    _employeeName = string.Format("{0} {1}", employee.firstname, employee.lastname).Trim();
                }
            }

            // Each list gets the node list its XPath matched; the item list is built first because
            // both tax totals below come from it.
            _orderItems = new OrderItemList(list, cache);
            _payments = new OrderPaymentList(paymentList, cache);
            _discounts = new OrderDiscountList(discountList, cache);
            // Unlike the other three lists, the tip list is built from its nodes alone, without
            // the cache.
            _tips = new OrderTipList(tipList);

            // The totals are computed only after _orderItems exists and are copied into decimal
            // fields, so later edits to the item list leave them unchanged unless Tax or RefundTax
            // is set.
            _tax = _orderItems.CombinedTax();
            _refundTax = _orderItems.CombinedRefundTax();
        }

        /// <summary>
        /// Returns the list built by the cache constructor, or null after any other constructor.
        /// </summary>
        public OrderItemList OrderItems
        {
            get
            {
                return _orderItems;
            }
        }

        /// <summary>
        /// The same list object comes back on every read, so changes made through it are seen when
        /// ToSalesMain runs.
        /// </summary>
        public OrderPaymentList Payments
        {
            get
            {
                return _payments;
            }
        }

        /// <summary>
        /// Null unless the cache constructor ran; its rows follow the payment rows in ToSalesMain.
        /// </summary>
        public OrderTipList Tips
        {
            get
            {
                return _tips;
            }
        }

        /// <summary>
        /// Null unless the cache constructor ran; its rows are the last detail rows in both the
        /// paid and refund paths.
        /// </summary>
        public OrderDiscountList Discounts
        {
            get
            {
                return _discounts;
            }
        }

        /// <summary>
        /// Settable so a caller can override the value derived from the items. The setter raises no
        /// notification and does not clear Items, because Items holds no tax entry.
        /// </summary>
        public decimal Tax
        {
            get
            {
                return _tax;
            }
            set
            {
                _tax = value;
            }
        }

        /// <summary>
        /// Same shape as Tax; only the refund branch of ToSalesMain reads it, and always negated.
        /// </summary>
        public decimal RefundTax
        {
            get
            {
                return _refundTax;
            }
            set
            {
                _refundTax = value;
            }
        }

        /// <summary>
        /// Appends one row of kind "S" for a single timestamp, or nothing when eventTime has no
        /// value, so absent events leave no placeholder rows. The event name fills both description
        /// slots, and the time is written as text in _dateFormatSOS, whose HH gives a 24-hour
        /// clock: 2:05:09 PM shows 14:05:09 in the time part. Every row also passes
        /// _closetime.Value, so closetime must have a value whenever any event is present, or
        /// reading Value throws InvalidOperationException.
        /// </summary>
        private void AddSpeedOfServiceEvent(
            SalesMainList sales,
            int entityID,
            DateTime? eventTime,
            string eventDescription)
        {
            if (eventTime.HasValue)
            {
                sales.Add(new SalesMain(
                    null,
                    "S",
                    _ordernum,
                    eventDescription,
                    entityID,
                    _registernum,
                    _closetime.Value,
                    _transactioncnt,
                    _nettotal,
                    _cashierid,
                    _employeeName,
                    string.Empty,
                    0,
                    0,
                    eventTime.Value.ToString(_dateFormatSOS),
                    0,
                    0,
                    0,
                    0,
                    string.Empty,
                    null,
                    eventDescription,
                    _ordernum,
                    0,
                    null,
                    _businessdate
                    ));
            }
        }

        /// <summary>
        /// Offers all twelve timestamps to AddSpeedOfServiceEvent in a fixed order, from firsttime
        /// to closetime, each named by its property name. Rows follow this call order, not time
        /// order, and only timestamps that have values produce one. An order with only starttime
        /// and closetime set gets two S rows: starttime, then closetime.
        /// </summary>
        private void AddSpeedOfService(SalesMainList sales, int entityID)
        {
            AddSpeedOfServiceEvent(sales, entityID, firsttime, "firsttime");
            AddSpeedOfServiceEvent(sales, entityID, starttime, "starttime");
            AddSpeedOfServiceEvent(sales, entityID, seattime, "seattime");
            AddSpeedOfServiceEvent(sales, entityID, savetime, "savetime");
            AddSpeedOfServiceEvent(sales, entityID, kitchensenttime, "kitchensenttime");
            AddSpeedOfServiceEvent(sales, entityID, kitchenbumptime, "kitchenbumptime");
            AddSpeedOfServiceEvent(sales, entityID, parkcartime, "parkcartime");
            AddSpeedOfServiceEvent(sales, entityID, dispatchtime, "dispatchtime");
            AddSpeedOfServiceEvent(sales, entityID, pickupdatetime, "pickupdatetime");
            AddSpeedOfServiceEvent(sales, entityID, recalledtime, "recalledtime");
            AddSpeedOfServiceEvent(sales, entityID, servetime, "servetime");
            AddSpeedOfServiceEvent(sales, entityID, closetime, "closetime");
        }

        /// <summary>
        /// Converts the order into a summarized type order for SalesMain
        /// </summary>
        /// <param name="entityID"></param>
        /// <returns></returns>
        public SalesMainList ToSalesMain(int entityID)
        {
            // The list starts empty and is returned unchanged for any state that has no rows, so
            // callers get a list in every case, never null.
            SalesMainList result = new SalesMainList();

            // Enum.IsDefined on the raw int rejects values that have no OrderStateType member,
            // such as the int.MinValue sentinel or 999. Defined states other than PaidOrder and
            // RefundOrder pass this check but match no case below, so 301 also yields an empty
            // list.
            if (!Enum.IsDefined(typeof(OrderStateType), _orderstate))
            {
                return result; //Never write empty type
            }

            // After the check, the cast always names a declared member.
            OrderStateType stateType = (OrderStateType)_orderstate;
            switch (stateType)
            {
                // A paid order first gets one order-level row of kind "H" carrying transactioncnt,
                // nettotal and the cashier's name; closetime must have a value here. The flag
                // argument _istaxexempt == 0 ? 1 : 0 is 1 only when istaxexempt is exactly 0, so
                // both 1 and the short.MinValue sentinel give 0.
                case OrderStateType.PaidOrder:
                    result.Add(new SalesMain(
                        null,
                        "H",
                        _ordernum,
                        string.Empty,
                        entityID,
                        _registernum,
                        _closetime.Value,
                        _transactioncnt,
                        _nettotal,
                        _cashierid,
                        _employeeName,
                        string.Empty,
                        0, //panelID
                        0,
                        String.Empty,
                        0,
                        0,
                        _istaxexempt == 0 ? 1 : 0,
                        0,
                        string.Empty,
                        null,
                        string.Empty,
                        _ordernum,
                        0,
                        null,
                        _businessdate
                        ));
                    // A training order stops after one extra "F" row labelled Training that
                    // carries the subtotal, so its items, payments, tips, discounts, timing and
                    // total rows are never written.
                    if (_istrainingmode > 0)
                    {
                        result.Add(new SalesMain(
                            null,
                            "F",
                            _ordernum,
                            @"Training",
                            entityID,
                            _registernum,
                            _closetime.Value,
                            _transactioncnt,
                            _subtotal,
                            _cashierid,
                            _employeeName,
                            string.Empty,
                            0, //panelID
                            0,
                            String.Empty,
                            0,
                            0,
                            _istaxexempt == 0 ? 1 : 0,
                            0,
                            string.Empty,
                            null,
                            string.Empty,
                            _ordernum,
                            0,
                            null,
                            businessdate
                            ));
                    }
                    else
                    {
                        // Detail rows come from each child list in a fixed order: items, then
                        // payments, tips and discounts. The items get null and the other three
                        // lists get 1. These lists exist only after the cache constructor; calling
                        // ToSalesMain on a null list throws NullReferenceException.
                        result.AddRange(_orderItems.ToSalesMain(null));
                        result.AddRange(_payments.ToSalesMain(1));
                        result.AddRange(_tips.ToSalesMain(1));
                        result.AddRange(_discounts.ToSalesMain(1));
                        // Timing rows come after the detail rows and before the three total rows.
                        AddSpeedOfService(result, entityID);

                        // The total rows leave the employee name slot empty, unlike the H row.
                        // SubTotal carries subtotal with transactioncnt.
                        result.Add(new SalesMain(
                            null,
                            @"F",
                            _ordernum,
                            @"SubTotal",
                            entityID,
                            _registernum,
                            _closetime.Value,
                            _transactioncnt,
                            _subtotal,
                            _cashierid,
                            string.Empty,
                            string.Empty,
                            0,
                            0,
                            String.Empty,
                            0,
                            0,
                            _istaxexempt == 0 ? 1 : 0,
                            0,
                            string.Empty,
                            null,
                            string.Empty,
                            _ordernum,
                            0,
                            null,
                            businessdate
                            ));

                        // NetTotal repeats the nettotal already on the H row, this time as its own
                        // F row with an empty name.
                        result.Add(new SalesMain(
                            null,
                            @"F",
                            _ordernum,
                            @"NetTotal",
                            entityID,
                            _registernum,
                            _closetime.Value,
                            _transactioncnt,
                            _nettotal,
                            _cashierid,
                            string.Empty,
                            string.Empty,
                            0,
                            0,
                            String.Empty,
                            0,
                            0,
                            _istaxexempt == 0 ? 1 : 0,
                            0,
                            string.Empty,
                            null,
                            string.Empty,
                            _ordernum,
                            0,
                            null,
                            businessdate
                            ));

                        // The Tax row passes a count of 1 instead of transactioncnt, plus the
                        // item-derived _tax or whatever was set through Tax. For example, with
                        // subtotal 10.00, nettotal 10.80 and tax 0.80, the SubTotal, NetTotal and
                        // Tax rows carry exactly those three amounts, in that order.
                        result.Add(new SalesMain(
                            null,
                            @"F",
                            _ordernum,
                            @"Tax",
                            entityID,
                            _registernum,
                            _closetime.Value,
                            1,
                            _tax,
                            _cashierid,
                            string.Empty,
                            string.Empty,
                            0,
                            0,
                            String.Empty,
                            0,
                            0,
                            _istaxexempt == 0 ? 1 : 0,
                            0,
                            string.Empty,
                            null,
                            string.Empty,
                            _ordernum,
                            0,
                            null,
                            businessdate
                            ));

                    }
                    break;
                // The refund header negates transactioncnt, so a count of 1 is written as -1,
                // while nettotal is passed unchanged.
                case OrderStateType.RefundOrder:
                    result.Add(new SalesMain(
                        null,
                        "H",
                        _ordernum,
                        string.Empty,
                        entityID,
                        _registernum,
                        _closetime.Value,
                        (_transactioncnt * -1),
                        _nettotal,
                        _cashierid,
                        _employeeName,
                        string.Empty,
                        0, //panelID
                        0,
                        String.Empty,
                        0,
                        0,
                        _istaxexempt == 0 ? 1 : 0,
                        0,
                        string.Empty,
                        null,
                        string.Empty,
                        _ordernum,
                        0,
                        null,
                        _businessdate
                        ));

                    // A training refund gets one TrainingRefund row with the positive count and
                    // the subtotal as stored, and no detail rows.
                    if (_istrainingmode > 0)
                    {
                        result.Add(new SalesMain(
                            null,
                            "F",
                            _ordernum,
                            "TrainingRefund",
                            entityID,
                            _registernum,
                            _closetime.Value,
                            _transactioncnt,
                            _subtotal,
                            _cashierid,
                            _employeeName,
                            string.Empty,
                            0,
                            0,
                            String.Empty,
                            0,
                            0,
                            _istaxexempt == 0 ? 1 : 0,
                            0,
                            string.Empty,
                            null,
                            string.Empty,
                            _ordernum,
                            0,
                            null,
                            _businessdate
                            ));

                    }
                    else
                    {
                        // The Refund row keeps transactioncnt positive, multiplies subtotal by -1,
                        // and passes _tax times -1 in a later argument slot. Subtotal 10.00 with
                        // tax 0.80 gives -10.00 and -0.80.
                        result.Add(new SalesMain(
                            null,
                            "F",
                            _ordernum,
                            "Refund",
                            entityID,
                            _registernum,
                            _closetime.Value,
                            _transactioncnt,
                            _subtotal * decimal.MinusOne,
                            _cashierid,
                            string.Empty,
                            string.Empty,
                            0,
                            0,
                            String.Empty,
                            0,
                            0,
                            _istaxexempt == 0 ? 1 : 0,
                            _tax * decimal.MinusOne,
                            string.Empty,
                            null,
                            string.Empty,
                            _ordernum,
                            0,
                            null,
                            _businessdate
                            ));

                        // RefundTax and the Tax row below both carry the negated count and
                        // _refundTax times -1: a count of 1 with refund tax 0.80 gives -1 and
                        // -0.80. This Tax row shares its label with the paid path's Tax row, but
                        // its amount comes from _refundTax, not _tax.
                        result.Add(new SalesMain(
                            null, //parentID
                            @"F",
                            _ordernum,
                            @"RefundTax",
                            entityID,
                            _registernum,
                            _closetime.Value,
                            _transactioncnt * -1,
                            _refundTax * decimal.MinusOne, //nettotal
                            _cashierid,
                            string.Empty,
                            string.Empty,
                            0,
                            0,
                            String.Empty,
                            0,
                            0,
                            _istaxexempt == 0 ? 1 : 0,
                            0,
                            string.Empty,
                            null,
                            string.Empty,
                            _ordernum,
                            0,
                            null,
                            _businessdate
                            ));

                        result.Add(new SalesMain(
                            null,
                            @"F",
                            _ordernum,
                            @"Tax",
                            entityID,
                            _registernum,
                            _closetime.Value,
                            _transactioncnt * -1,
                            _refundTax * decimal.MinusOne,
                            _cashierid,
                            string.Empty,
                            string.Empty,
                            0,
                            0,
                            String.Empty,
                            0,
                            0,
                            _istaxexempt == 0 ? 1 : 0,
                            0,
                            string.Empty,
                            null,
                            string.Empty,
                            _ordernum,
                            0,
                            null,
                            _businessdate
                            ));

                        // Refunds append the child rows after their summary rows, the reverse of
                        // the paid path, and add no speed-of-service rows.
                        result.AddRange(_orderItems.ToSalesMain(null));
                        result.AddRange(_payments.ToSalesMain(1));
                        result.AddRange(_tips.ToSalesMain(1));
                        result.AddRange(_discounts.ToSalesMain(1));
                    }
                    break;
            }
            // An order in any state other than the two handled cases reaches here with result
            // still empty.
            return result;
        }
        #endregion

        //Data Items

        #region businessdate Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.DateTime _businessdate;

        /// <summary>
        /// The business date goes into the last argument of every SalesMain row that ToSalesMain
        /// and AddSpeedOfServiceEvent build.
        /// </summary>
        public virtual System.DateTime businessdate
        {
            get
            {
                return _businessdate;
            }
            set
            {
                // DateTime is a value type, so the field is never equal to null and value is never
                // unequal to it; the whole test reduces to !_businessdate.Equals(value). Assigning
                // an equal date therefore does nothing: no store, no event, no cache reset.
                if (((_businessdate == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_businessdate.Equals(value)) 
                            || ((value == null) 
                            && (_businessdate != null)))))
                {
                    _businessdate = value;
                    // The notification is raised after the store, so handlers that read the
                    // property see the new value.
                    this.OnPropertyChanged("businessdate");
                    // Clearing the cache after a real change keeps the next read of Items from
                    // returning the old snapshot.
                    _items = null;
                }
            }
        }
        #endregion
        #region ordernum Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private long _ordernum;

        /// <summary>
        /// The order number fills two argument slots of every SalesMain row, the header, total and
        /// timing rows alike.
        /// </summary>
        public virtual long ordernum
        {
            get
            {
                return _ordernum;
            }
            set
            {
                // long is a value type, so as with businessdate the test comes down to !Equals;
                // assigning the current number again raises no event.
                if (((_ordernum == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_ordernum.Equals(value)) 
                            || ((value == null) 
                            && (_ordernum != null)))))
                {
                    _ordernum = value;
                    this.OnPropertyChanged("ordernum");
                    _items = null;
                }
            }
        }
        #endregion
        #region orderpoint Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _orderpoint;

        /// <summary>
        /// A free-form string; this class only copies it into Items and PropertyInformation.
        /// </summary>
        public virtual string orderpoint
        {
            get
            {
                return _orderpoint;
            }
            set
            {
                // For this string field the null tests do matter. The value is stored when the
                // field is null and the new value is not, or when the new value is non-null and
                // differs by string.Equals. That comparison is ordinal and case-sensitive, so "A1"
                // replacing "a1" counts as a change. The first clause short-circuits before
                // _orderpoint.Equals, so a null field is never dereferenced.
                if (((_orderpoint == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_orderpoint.Equals(value)) 
                            || ((value == null) 
                            && (_orderpoint != null)))))
                {
                    _orderpoint = value;
                    this.OnPropertyChanged("orderpoint");
                    _items = null;
                }
            }
        }
        #endregion
        #region registernum Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private short _registernum;

        /// <summary>
        /// Passed into every SalesMain row alongside the order number.
        /// </summary>
        public virtual short registernum
        {
            get
            {
                return _registernum;
            }
            set
            {
                // A short compared by value, so the null tests drop out and only !Equals decides.
                if (((_registernum == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_registernum.Equals(value)) 
                            || ((value == null) 
                            && (_registernum != null)))))
                {
                    _registernum = value;
                    this.OnPropertyChanged("registernum");
                    _items = null;
                }
            }
        }
        #endregion
        #region cashregisternum Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private short _cashregisternum;

        /// <summary>
        /// Carried through the constructors, Items and PropertyInformation; ToSalesMain does not
        /// read it.
        /// </summary>
        public virtual short cashregisternum
        {
            get
            {
                return _cashregisternum;
            }
            set
            {
                if (((_cashregisternum == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_cashregisternum.Equals(value)) 
                            || ((value == null) 
                            && (_cashregisternum != null)))))
                {
                    _cashregisternum = value;
                    this.OnPropertyChanged("cashregisternum");
                    _items = null;
                }
            }
        }
        #endregion
        #region cashdrawernum Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _cashdrawernum;

        public virtual string cashdrawernum
        {
            get
            {
                return _cashdrawernum;
            }
            set
            {
                // Follows the same string rule as orderpoint: a null field takes any non-null
                // value, and otherwise a non-null value must differ ordinally to be stored.
                if (((_cashdrawernum == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_cashdrawernum.Equals(value)) 
                            || ((value == null) 
                            && (_cashdrawernum != null)))))
                {
                    _cashdrawernum = value;
                    this.OnPropertyChanged("cashdrawernum");
                    _items = null;
                }
            }
        }
        #endregion
        #region cashierdrawernum Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _cashierdrawernum;

        public virtual string cashierdrawernum
        {
            get
            {
                return _cashierdrawernum;
            }
            set
            {
                // The same string change test as cashdrawernum, applied to its own field.
                if (((_cashierdrawernum == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_cashierdrawernum.Equals(value)) 
                            || ((value == null) 
                            && (_cashierdrawernum != null)))))
                {
                    _cashierdrawernum = value;
                    this.OnPropertyChanged("cashierdrawernum");
                    _items = null;
                }
            }
        }
        #endregion
        #region daypartid Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private short _daypartid;

        /// <summary>
        /// A short sentinel of short.MinValue marks it as absent in Empty and in both reader
        /// constructors.
        /// </summary>
        public virtual short daypartid
        {
            get
            {
                return _daypartid;
            }
            set
            {
                if (((_daypartid == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_daypartid.Equals(value)) 
                            || ((value == null) 
                            && (_daypartid != null)))))
                {
                    _daypartid = value;
                    this.OnPropertyChanged("daypartid");
                    _items = null;
                }
            }
        }
        #endregion
        #region destinationid Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private short _destinationid;

        /// <summary>
        /// Stored and reported through Items only; the change test is the plain value compare used
        /// for every short.
        /// </summary>
        public virtual short destinationid
        {
            get
            {
                return _destinationid;
            }
            set
            {
                if (((_destinationid == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_destinationid.Equals(value)) 
                            || ((value == null) 
                            && (_destinationid != null)))))
                {
                    _destinationid = value;
                    this.OnPropertyChanged("destinationid");
                    _items = null;
                }
            }
        }
        #endregion
        #region ownerid Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _ownerid;

        /// <summary>
        /// An int compared by value; an equal assignment leaves both the field and the Items cache
        /// untouched.
        /// </summary>
        public virtual int ownerid
        {
            get
            {
                return _ownerid;
            }
            set
            {
                if (((_ownerid == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_ownerid.Equals(value)) 
                            || ((value == null) 
                            && (_ownerid != null)))))
                {
                    _ownerid = value;
                    this.OnPropertyChanged("ownerid");
                    _items = null;
                }
            }
        }
        #endregion
        #region cashierid Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _cashierid;

        /// <summary>
        /// Setting a new cashier id raises a notification but does not repeat the employee lookup
        /// done in the cache constructor, so _employeeName keeps the name found for the old id.
        /// </summary>
        public virtual int cashierid
        {
            get
            {
                return _cashierid;
            }
            set
            {
                if (((_cashierid == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_cashierid.Equals(value)) 
                            || ((value == null) 
                            && (_cashierid != null)))))
                {
                    _cashierid = value;
                    this.OnPropertyChanged("cashierid");
                    _items = null;
                }
            }
        }
        #endregion
        #region customercnt Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _customercnt;

        /// <summary>
        /// An int count with int.MinValue as its Empty sentinel; ToSalesMain does not read it.
        /// </summary>
        public virtual int customercnt
        {
            get
            {
                return _customercnt;
            }
            set
            {
                if (((_customercnt == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_customercnt.Equals(value)) 
                            || ((value == null) 
                            && (_customercnt != null)))))
                {
                    _customercnt = value;
                    this.OnPropertyChanged("customercnt");
                    _items = null;
                }
            }
        }
        #endregion
        #region transactioncnt Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _transactioncnt;

        /// <summary>
        /// Paid rows carry this count as is. The refund header, RefundTax and Tax rows negate it,
        /// while the Refund and TrainingRefund rows keep it positive.
        /// </summary>
        public virtual int transactioncnt
        {
            get
            {
                return _transactioncnt;
            }
            set
            {
                if (((_transactioncnt == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_transactioncnt.Equals(value)) 
                            || ((value == null) 
                            && (_transactioncnt != null)))))
                {
                    _transactioncnt = value;
                    this.OnPropertyChanged("transactioncnt");
                    _items = null;
                }
            }
        }
        #endregion
        #region orderstate Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _orderstate;

        /// <summary>
        /// Changing it selects the ToSalesMain branch: 101 and 701 produce rows, and any other
        /// value produces none.
        /// </summary>
        public virtual int orderstate
        {
            get
            {
                return _orderstate;
            }
            set
            {
                if (((_orderstate == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_orderstate.Equals(value)) 
                            || ((value == null) 
                            && (_orderstate != null)))))
                {
                    _orderstate = value;
                    this.OnPropertyChanged("orderstate");
                    _items = null;
                }
            }
        }
        #endregion
        #region statetype Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _statetype;

        /// <summary>
        /// Stored as a plain int with no enum check, unlike orderstate, which ToSalesMain
        /// validates.
        /// </summary>
        public virtual int statetype
        {
            get
            {
                return _statetype;
            }
            set
            {
                if (((_statetype == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_statetype.Equals(value)) 
                            || ((value == null) 
                            && (_statetype != null)))))
                {
                    _statetype = value;
                    this.OnPropertyChanged("statetype");
                    _items = null;
                }
            }
        }
        #endregion
        #region istaxexempt Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private short _istaxexempt;

        /// <summary>
        /// ToSalesMain turns this into a 0 or 1 flag on each row it builds: 0 here gives 1, and any
        /// other value gives 0.
        /// </summary>
        public virtual short istaxexempt
        {
            get
            {
                return _istaxexempt;
            }
            set
            {
                if (((_istaxexempt == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_istaxexempt.Equals(value)) 
                            || ((value == null) 
                            && (_istaxexempt != null)))))
                {
                    _istaxexempt = value;
                    this.OnPropertyChanged("istaxexempt");
                    _items = null;
                }
            }
        }
        #endregion
        #region seattime Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Nullable<System.DateTime> _seattime;

        /// <summary>
        /// The first of the twelve nullable timestamps; each one feeds one optional
        /// speed-of-service row.
        /// </summary>
        public virtual System.Nullable<System.DateTime> seattime
        {
            get
            {
                return _seattime;
            }
            set
            {
                // A nullable time is stored when either side has a value and the two differ: a
                // value replacing none, none replacing a value, or two different times.
                // _seattime.Value is read only when both sides have values, so it never throws;
                // two empty sides, or two equal times, change nothing.
                if (((_seattime.HasValue 
                            || value.HasValue) 
                            && (!(_seattime.HasValue 
                            && value.HasValue) 
                            || (_seattime.Value != value.GetValueOrDefault()))))
                {
                    _seattime = value;
                    this.OnPropertyChanged("seattime");
                    _items = null;
                }
            }
        }
        #endregion
        #region starttime Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Nullable<System.DateTime> _starttime;

        /// <summary>
        /// Offered second to AddSpeedOfService, after firsttime.
        /// </summary>
        public virtual System.Nullable<System.DateTime> starttime
        {
            get
            {
                return _starttime;
            }
            set
            {
                if (((_starttime.HasValue 
                            || value.HasValue) 
                            && (!(_starttime.HasValue 
                            && value.HasValue) 
                            || (_starttime.Value != value.GetValueOrDefault()))))
                {
                    _starttime = value;
                    this.OnPropertyChanged("starttime");
                    _items = null;
                }
            }
        }
        #endregion
        #region firsttime Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Nullable<System.DateTime> _firsttime;

        /// <summary>
        /// Offered first to AddSpeedOfService, so when present its S row heads the timing rows.
        /// </summary>
        public virtual System.Nullable<System.DateTime> firsttime
        {
            get
            {
                return _firsttime;
            }
            set
            {
                if (((_firsttime.HasValue 
                            || value.HasValue) 
                            && (!(_firsttime.HasValue 
                            && value.HasValue) 
                            || (_firsttime.Value != value.GetValueOrDefault()))))
                {
                    _firsttime = value;
                    this.OnPropertyChanged("firsttime");
                    _items = null;
                }
            }
        }
        #endregion
        #region kitchensenttime Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Nullable<System.DateTime> _kitchensenttime;

        /// <summary>
        /// Offered fifth, after savetime and before kitchenbumptime.
        /// </summary>
        public virtual System.Nullable<System.DateTime> kitchensenttime
        {
            get
            {
                return _kitchensenttime;
            }
            set
            {
                if (((_kitchensenttime.HasValue 
                            || value.HasValue) 
                            && (!(_kitchensenttime.HasValue 
                            && value.HasValue) 
                            || (_kitchensenttime.Value != value.GetValueOrDefault()))))
                {
                    _kitchensenttime = value;
                    this.OnPropertyChanged("kitchensenttime");
                    _items = null;
                }
            }
        }
        #endregion
        #region savetime Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Nullable<System.DateTime> _savetime;

        /// <summary>
        /// Offered fourth, between seattime and kitchensenttime.
        /// </summary>
        public virtual System.Nullable<System.DateTime> savetime
        {
            get
            {
                return _savetime;
            }
            set
            {
                if (((_savetime.HasValue 
                            || value.HasValue) 
                            && (!(_savetime.HasValue 
                            && value.HasValue) 
                            || (_savetime.Value != value.GetValueOrDefault()))))
                {
                    _savetime = value;
                    this.OnPropertyChanged("savetime");
                    _items = null;
                }
            }
        }
        #endregion
        #region recalledtime Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Nullable<System.DateTime> _recalledtime;

        /// <summary>
        /// Offered tenth, after pickupdatetime and before servetime.
        /// </summary>
        public virtual System.Nullable<System.DateTime> recalledtime
        {
            get
            {
                return _recalledtime;
            }
            set
            {
                if (((_recalledtime.HasValue 
                            || value.HasValue) 
                            && (!(_recalledtime.HasValue 
                            && value.HasValue) 
                            || (_recalledtime.Value != value.GetValueOrDefault()))))
                {
                    _recalledtime = value;
                    this.OnPropertyChanged("recalledtime");
                    _items = null;
                }
            }
        }
        #endregion
        #region closetime Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Nullable<System.DateTime> _closetime;

        /// <summary>
        /// Required by both ToSalesMain branches and by every S row: each reads closetime.Value,
        /// which throws InvalidOperationException when there is no value. It is also offered last
        /// to AddSpeedOfService, so its own S row comes last.
        /// </summary>
        public virtual System.Nullable<System.DateTime> closetime
        {
            get
            {
                return _closetime;
            }
            set
            {
                if (((_closetime.HasValue 
                            || value.HasValue) 
                            && (!(_closetime.HasValue 
                            && value.HasValue) 
                            || (_closetime.Value != value.GetValueOrDefault()))))
                {
                    _closetime = value;
                    this.OnPropertyChanged("closetime");
                    _items = null;
                }
            }
        }
        #endregion
        #region parkcartime Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Nullable<System.DateTime> _parkcartime;

        /// <summary>
        /// Offered seventh, after kitchenbumptime.
        /// </summary>
        public virtual System.Nullable<System.DateTime> parkcartime
        {
            get
            {
                return _parkcartime;
            }
            set
            {
                if (((_parkcartime.HasValue 
                            || value.HasValue) 
                            && (!(_parkcartime.HasValue 
                            && value.HasValue) 
                            || (_parkcartime.Value != value.GetValueOrDefault()))))
                {
                    _parkcartime = value;
                    this.OnPropertyChanged("parkcartime");
                    _items = null;
                }
            }
        }
        #endregion
        #region kitchenbumptime Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Nullable<System.DateTime> _kitchenbumptime;

        /// <summary>
        /// Offered sixth, right after kitchensenttime.
        /// </summary>
        public virtual System.Nullable<System.DateTime> kitchenbumptime
        {
            get
            {
                return _kitchenbumptime;
            }
            set
            {
                if (((_kitchenbumptime.HasValue 
                            || value.HasValue) 
                            && (!(_kitchenbumptime.HasValue 
                            && value.HasValue) 
                            || (_kitchenbumptime.Value != value.GetValueOrDefault()))))
                {
                    _kitchenbumptime = value;
                    this.OnPropertyChanged("kitchenbumptime");
                    _items = null;
                }
            }
        }
        #endregion
        #region servetime Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Nullable<System.DateTime> _servetime;

        /// <summary>
        /// Offered eleventh, just before closetime.
        /// </summary>
        public virtual System.Nullable<System.DateTime> servetime
        {
            get
            {
                return _servetime;
            }
            set
            {
                if (((_servetime.HasValue 
                            || value.HasValue) 
                            && (!(_servetime.HasValue 
                            && value.HasValue) 
                            || (_servetime.Value != value.GetValueOrDefault()))))
                {
                    _servetime = value;
                    this.OnPropertyChanged("servetime");
                    _items = null;
                }
            }
        }
        #endregion
        #region pickupdatetime Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Nullable<System.DateTime> _pickupdatetime;

        /// <summary>
        /// Offered ninth, after dispatchtime.
        /// </summary>
        public virtual System.Nullable<System.DateTime> pickupdatetime
        {
            get
            {
                return _pickupdatetime;
            }
            set
            {
                if (((_pickupdatetime.HasValue 
                            || value.HasValue) 
                            && (!(_pickupdatetime.HasValue 
                            && value.HasValue) 
                            || (_pickupdatetime.Value != value.GetValueOrDefault()))))
                {
                    _pickupdatetime = value;
                    this.OnPropertyChanged("pickupdatetime");
                    _items = null;
                }
            }
        }
        #endregion
        #region dispatchtime Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Nullable<System.DateTime> _dispatchtime;

        /// <summary>
        /// Offered eighth, after parkcartime.
        /// </summary>
        public virtual System.Nullable<System.DateTime> dispatchtime
        {
            get
            {
                return _dispatchtime;
            }
            set
            {
                if (((_dispatchtime.HasValue 
                            || value.HasValue) 
                            && (!(_dispatchtime.HasValue 
                            && value.HasValue) 
                            || (_dispatchtime.Value != value.GetValueOrDefault()))))
                {
                    _dispatchtime = value;
                    this.OnPropertyChanged("dispatchtime");
                    _items = null;
                }
            }
        }
        #endregion
        #region cashtips Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _cashtips;

        /// <summary>
        /// Decimals are compared by value, and decimal.Equals ignores trailing zeros, so setting
        /// 1.50 over 1.5 is not a change.
        /// </summary>
        public virtual decimal cashtips
        {
            get
            {
                return _cashtips;
            }
            set
            {
                if (((_cashtips == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_cashtips.Equals(value)) 
                            || ((value == null) 
                            && (_cashtips != null)))))
                {
                    _cashtips = value;
                    this.OnPropertyChanged("cashtips");
                    _items = null;
                }
            }
        }
        #endregion
        #region credittips Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _credittips;

        /// <summary>
        /// Stored like cashtips, with decimal.MinValue as its Empty sentinel; ToSalesMain does not
        /// read it.
        /// </summary>
        public virtual decimal credittips
        {
            get
            {
                return _credittips;
            }
            set
            {
                if (((_credittips == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_credittips.Equals(value)) 
                            || ((value == null) 
                            && (_credittips != null)))))
                {
                    _credittips = value;
                    this.OnPropertyChanged("credittips");
                    _items = null;
                }
            }
        }
        #endregion
        #region subtotal Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _subtotal;

        /// <summary>
        /// Used as stored on the SubTotal, Training and TrainingRefund rows, and multiplied by -1
        /// on the Refund row.
        /// </summary>
        public virtual decimal subtotal
        {
            get
            {
                return _subtotal;
            }
            set
            {
                if (((_subtotal == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_subtotal.Equals(value)) 
                            || ((value == null) 
                            && (_subtotal != null)))))
                {
                    _subtotal = value;
                    this.OnPropertyChanged("subtotal");
                    _items = null;
                }
            }
        }
        #endregion
        #region nettotal Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _nettotal;

        /// <summary>
        /// Carried on the H row of both paid and refund orders, on the NetTotal row and on every S
        /// row.
        /// </summary>
        public virtual decimal nettotal
        {
            get
            {
                return _nettotal;
            }
            set
            {
                if (((_nettotal == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_nettotal.Equals(value)) 
                            || ((value == null) 
                            && (_nettotal != null)))))
                {
                    _nettotal = value;
                    this.OnPropertyChanged("nettotal");
                    _items = null;
                }
            }
        }
        #endregion
        #region netexempttotal Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _netexempttotal;

        /// <summary>
        /// Carried through the constructors and Items only; its Empty sentinel is decimal.MinValue.
        /// </summary>
        public virtual decimal netexempttotal
        {
            get
            {
                return _netexempttotal;
            }
            set
            {
                if (((_netexempttotal == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_netexempttotal.Equals(value)) 
                            || ((value == null) 
                            && (_netexempttotal != null)))))
                {
                    _netexempttotal = value;
                    this.OnPropertyChanged("netexempttotal");
                    _items = null;
                }
            }
        }
        #endregion
        #region istrainingmode Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _istrainingmode;

        /// <summary>
        /// A decimal used as a flag: ToSalesMain's &gt; 0 test sends 1 to the training path, and 0
        /// or the MinValue sentinel to the full path.
        /// </summary>
        public virtual decimal istrainingmode
        {
            get
            {
                return _istrainingmode;
            }
            set
            {
                if (((_istrainingmode == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_istrainingmode.Equals(value)) 
                            || ((value == null) 
                            && (_istrainingmode != null)))))
                {
                    _istrainingmode = value;
                    this.OnPropertyChanged("istrainingmode");
                    _items = null;
                }
            }
        }
        #endregion
        #region tipspaidamt Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _tipspaidamt;

        /// <summary>
        /// A decimal amount with the standard value-compare setter; ToSalesMain does not read it.
        /// </summary>
        public virtual decimal tipspaidamt
        {
            get
            {
                return _tipspaidamt;
            }
            set
            {
                if (((_tipspaidamt == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_tipspaidamt.Equals(value)) 
                            || ((value == null) 
                            && (_tipspaidamt != null)))))
                {
                    _tipspaidamt = value;
                    this.OnPropertyChanged("tipspaidamt");
                    _items = null;
                }
            }
        }
        #endregion
        #region signaturecaptured Field
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private short _signaturecaptured;

        /// <summary>
        /// The last data field; it appears last in Items, Empty and PropertyInformation alike.
        /// </summary>
        public virtual short signaturecaptured
        {
            get
            {
                return _signaturecaptured;
            }
            set
            {
                if (((_signaturecaptured == null) 
                            && (value != null)) 
                            || ((value != null) 
                            && (!(_signaturecaptured.Equals(value)) 
                            || ((value == null) 
                            && (_signaturecaptured != null)))))
                {
                    _signaturecaptured = value;
                    this.OnPropertyChanged("signaturecaptured");
                    _items = null;
                }
            }
        }
        #endregion
        #region PropertyInformation
        /// <summary>
        /// Collects the PropertyInfo of each data property by name through reflection, in the same
        /// order Items uses. Type.GetProperty returns null for a name that does not exist, so
        /// renaming a property without updating its string here adds a null entry instead of
        /// failing at compile time. A new collection is built on every call.
        /// </summary>
        public static RENVATEC.Utilities.PropertyInfoCollection PropertyInformation()
        {
            System.Type objectType = typeof(Order);
            RENVATEC.Utilities.PropertyInfoCollection infoCollection = new RENVATEC.Utilities.PropertyInfoCollection();
            infoCollection.Add(objectType.GetProperty("businessdate"));
            infoCollection.Add(objectType.GetProperty("ordernum"));
            infoCollection.Add(objectType.GetProperty("orderpoint"));
            infoCollection.Add(objectType.GetProperty("registernum"));
            infoCollection.Add(objectType.GetProperty("cashregisternum"));
            infoCollection.Add(objectType.GetProperty("cashdrawernum"));
            infoCollection.Add(objectType.GetProperty("cashierdrawernum"));
            infoCollection.Add(objectType.GetProperty("daypartid"));
            infoCollection.Add(objectType.GetProperty("destinationid"));
            infoCollection.Add(objectType.GetProperty("ownerid"));
            infoCollection.Add(objectType.GetProperty("cashierid"));
            infoCollection.Add(objectType.GetProperty("customercnt"));
            infoCollection.Add(objectType.GetProperty("transactioncnt"));
            infoCollection.Add(objectType.GetProperty("orderstate"));
            infoCollection.Add(objectType.GetProperty("statetype"));
            infoCollection.Add(objectType.GetProperty("istaxexempt"));
            infoCollection.Add(objectType.GetProperty("seattime"));
            infoCollection.Add(objectType.GetProperty("starttime"));
            infoCollection.Add(objectType.GetProperty("firsttime"));
            infoCollection.Add(objectType.GetProperty("kitchensenttime"));
            infoCollection.Add(objectType.GetProperty("savetime"));
            infoCollection.Add(objectType.GetProperty("recalledtime"));
            infoCollection.Add(objectType.GetProperty("closetime"));
            infoCollection.Add(objectType.GetProperty("parkcartime"));
            infoCollection.Add(objectType.GetProperty("kitchenbumptime"));
            infoCollection.Add(objectType.GetProperty("servetime"));
            infoCollection.Add(objectType.GetProperty("pickupdatetime"));
            infoCollection.Add(objectType.GetProperty("dispatchtime"));
            infoCollection.Add(objectType.GetProperty("cashtips"));
            infoCollection.Add(objectType.GetProperty("credittips"));
            infoCollection.Add(objectType.GetProperty("subtotal"));
            infoCollection.Add(objectType.GetProperty("nettotal"));
            infoCollection.Add(objectType.GetProperty("netexempttotal"));
            infoCollection.Add(objectType.GetProperty("istrainingmode"));
            infoCollection.Add(objectType.GetProperty("tipspaidamt"));
            infoCollection.Add(objectType.GetProperty("signaturecaptured"));
            return infoCollection;
        }
        #endregion
        #region ReaderPropertyInformation
        public static RENVATEC.Utilities.PropertyInfoCollection ReaderPropertyInformation()
        {
            // Returns exactly the set PropertyInformation builds, as a fresh collection on each
            // call, so readers and writers work from the same properties in the same order.
            return PropertyInformation();
        }
        #endregion
    }
}
