/*
 * Models one order line and the sub-items and discounts nested under it, loaded from an order XML
 * node, a column dictionary or explicit arguments. The constructor that takes a node and a data
 * cache first reads the flat columns, then looks up the menu item name, maps the numeric state to
 * OrderItemStateType, and builds child item and discount lists from nested nodes. CombinedTax,
 * CombinedRefundTax and ToSalesMain then walk that tree, each level adding its own figures before
 * delegating to its children. Property setters raise change notifications and drop the cached
 * Items dictionary so the next read rebuilds it from current field values.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Xml;
using Brinofen.Common.Domain;
using Brinofen.Common.Data;
using RENVATEC.Utilities;
using System.Xml.Serialization;

namespace Brinofen.POS.Evralin.BusinessObjects {
	/// <summary>
	/// Class holding property information for OrderItem members
	/// </summary>
	[Serializable]
	public class OrderItem : EntityBase
	{
		#region Private Members

		/// <summary>
		/// Starts empty and is filled only by the node-and-cache constructor when the cache holds a
		/// menu item with a matching id; ToSalesMain writes it into the item's sales row, so an
		/// unresolved item gets an empty name there.
		/// </summary>
		private string _menuItemName = string.Empty;
		/// <summary>
		/// Only the node-and-cache constructor assigns this and _itemDiscounts; on instances built
		/// any other way both stay null, and CombinedTax, CombinedRefundTax and ToSalesMain
		/// dereference them without a check, so those methods need that constructor.
		/// </summary>
		private OrderItemList _orderItems;
		private OrderDiscountList _itemDiscounts;
		/// <summary>
		/// Set once at construction from _statetype; left at the enum default 0, which matches no
		/// named state, when the raw value is not a defined member, so such an item counts as
		/// neither paid nor refunded.
		/// </summary>
		private OrderItemStateType _itemStateType;

        /// <summary>
        /// Both paths are relative, so SelectNodes only finds nested entries directly beneath this
        /// item's own node, not items elsewhere in the document.
        /// </summary>
        private string _xpathOrderItems = "orderitems/orderitem";
        private string _xpathItemDiscounts = "itemdiscounts/itemdiscount";

		#endregion

		#region Public Members

		public OrderItemList OrderItems { get { return _orderItems; } }
		public OrderDiscountList ItemDiscounts { get { return _itemDiscounts; } }
		public OrderItemStateType ItemStateType { get { return _itemStateType; } }

		#endregion

		#region Constructors
		
		/// <summary>
		/// Chains to the XmlNode constructor first so every column, including _menuitemid and
		/// _statetype, is already read before the lookups and child construction below use them.
		/// </summary>
		public OrderItem(XmlNode node, EvralinDataCache cache)
			: this(node)
		{
			// Selects the child nodes before anything else runs, but the lists built from them are
			// created only at the end, after name and state are resolved.
			var childOrderItemNodes = node.SelectNodes(_xpathOrderItems);
			var itemDiscountNodes = node.SelectNodes(_xpathItemDiscounts);

			//populate menu item name
			if (cache != null) {
				// Linear search by id through the cached menu items; with no match, or with a null
				// cache, the name stays empty rather than throwing.
				var menuItem = cache.MenuItems.Find(delegate(MenuItem x) { return x.id == _menuitemid; });
				if (menuItem != null)
					_menuItemName = menuItem.name;
			}

			//populate type
			if (Enum.IsDefined(typeof(OrderItemStateType), _statetype)) {
				// The enum's underlying type is short, the same type as _statetype, which
				// Enum.IsDefined requires or it throws; a missing column read as Int16.MinValue
				// fails this check and leaves the default state.
				_itemStateType = (OrderItemStateType)_statetype;
			}

			// Each list receives the same cache, so nested items resolve their names and states
			// the same way this item did.
			_orderItems = new OrderItemList(childOrderItemNodes, cache);
			_itemDiscounts = new OrderDiscountList(itemDiscountNodes, cache);
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Counts this item's own taxamt only while it is Paid, then adds the children's combined
		/// tax regardless of this item's state; e.g. a paid item with taxamt 0.80 whose children
		/// total 0.20 gives 1.00, while the same item voided gives 0.20.
		/// </summary>
		public decimal CombinedTax()
		{
			// Recursion ends at items with no nested orderitem nodes, whose child list contributes
			// its empty total.
			return (_itemStateType == OrderItemStateType.Paid) ? taxamt + _orderItems.CombinedTax() : _orderItems.CombinedTax();
		}

		/// <summary>
		/// Mirrors CombinedTax but counts this item's taxamt only when Refunded, so one item's tax
		/// falls into at most one of the two totals while its children are summed by their own
		/// states.
		/// </summary>
		public decimal CombinedRefundTax()
		{
			return (_itemStateType == OrderItemStateType.Refunded) ? taxamt + _orderItems.CombinedRefundTax() : _orderItems.CombinedRefundTax();
		}

        /// <summary>
        /// Returns list of SalesMain
        /// </summary>
        /// <returns></returns>
        public SalesMainList ToSalesMain(long? parentID)
        {
            // Rows are appended in a fixed order: this item's row first, then its nested items'
            // rows, then its discount rows.
            SalesMainList list = new SalesMainList();

            // The first constructor argument is always null for item rows built here.
            long? voidcheckid = null;

			// Builds this item's row, tagged "I", with parentID passed through unchanged. For a
			// Refunded item quantity and extended price are negated, so quantity 2 and extprice
			// 9.50 become -2 and -9.50, while taxamt is passed with its stored sign; the price
			// period id is written as its decimal string.
			list.Add(
				new SalesMain(voidcheckid,
			                   "I",
			                   null,
			                   string.Empty,
			                   null,
			                   0,
							   null,
							   (_itemStateType == OrderItemStateType.Refunded ? -_quantity : _quantity),
							   (_itemStateType == OrderItemStateType.Refunded ? -_extprice : _extprice),
			                   null,
			                   null,
			                   null,
			                   0,
							   _menuitemid,
			                   _menuItemName,
							   _seqnum,
			                   0, // CYCLE NUMBER PART ONE UNUSED BY EVRALIN
			                   0,
							   _taxamt,
							   _priceperiodid.ToString(),
							   null,
							   string.Empty,
							   null,
							   null,
							   parentID,
							   null)
			);

			// Child rows receive this item's sequence number as their parent id, linking each
			// nested item's row back to this one.
			list.AddRange(_orderItems.ToSalesMain(_seqnum));
			// Discount rows receive this item's stored quantity, not the sign-adjusted one used in
			// the row above.
			list.AddRange(_itemDiscounts.ToSalesMain(_quantity));

            return list;
        }

		#endregion

		#region Properties

		/// <summary />
		public virtual System.Int32 seqnum
		{
			get { return _seqnum; }
			set {
				// The setter assigns and notifies only when the new value differs by Equals, so
				// re-assigning the same value raises no change event; clearing _items forces the
				// Items dictionary to be rebuilt on its next read. Every property below follows
				// this same pattern.
				if ((_seqnum == null && value != null) || (value != null && !_seqnum.Equals(value)) || (value == null && _seqnum != null))
				{
					_seqnum = value;
					OnPropertyChanged("seqnum");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Int32 serialnum
		{
			get { return _serialnum; }
			set {
				if ((_serialnum == null && value != null) || (value != null && !_serialnum.Equals(value)) || (value == null && _serialnum != null))
				{
					_serialnum = value;
					OnPropertyChanged("serialnum");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Int32 seatnum
		{
			get { return _seatnum; }
			set {
				if ((_seatnum == null && value != null) || (value != null && !_seatnum.Equals(value)) || (value == null && _seatnum != null))
				{
					_seatnum = value;
					OnPropertyChanged("seatnum");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Int64 menuitemid
		{
			get { return _menuitemid; }
			set {
				if ((_menuitemid == null && value != null) || (value != null && !_menuitemid.Equals(value)) || (value == null && _menuitemid != null))
				{
					_menuitemid = value;
					OnPropertyChanged("menuitemid");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Int32 itemstate
		{
			get { return _itemstate; }
			set {
				if ((_itemstate == null && value != null) || (value != null && !_itemstate.Equals(value)) || (value == null && _itemstate != null))
				{
					_itemstate = value;
					OnPropertyChanged("itemstate");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Int16 statetype
		{
			get { return _statetype; }
			set {
				// Changing statetype here does not update ItemStateType, which is derived only
				// once by the node-and-cache constructor, so tax totals and sales rows keep using
				// the state read at construction.
				if ((_statetype == null && value != null) || (value != null && !_statetype.Equals(value)) || (value == null && _statetype != null))
				{
					_statetype = value;
					OnPropertyChanged("statetype");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Int32 userid
		{
			get { return _userid; }
			set {
				if ((_userid == null && value != null) || (value != null && !_userid.Equals(value)) || (value == null && _userid != null))
				{
					_userid = value;
					OnPropertyChanged("userid");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.DateTime entrytime
		{
			get { return _entrytime; }
			set {
				if ((_entrytime == null && value != null) || (value != null && !_entrytime.Equals(value)) || (value == null && _entrytime != null))
				{
					_entrytime = value;
					OnPropertyChanged("entrytime");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.DateTime sendtime
		{
			get { return _sendtime; }
			set {
				if ((_sendtime == null && value != null) || (value != null && !_sendtime.Equals(value)) || (value == null && _sendtime != null))
				{
					_sendtime = value;
					OnPropertyChanged("sendtime");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Double quantity
		{
			get { return _quantity; }
			set {
				if ((_quantity == null && value != null) || (value != null && !_quantity.Equals(value)) || (value == null && _quantity != null))
				{
					_quantity = value;
					OnPropertyChanged("quantity");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Decimal price
		{
			get { return _price; }
			set {
				if ((_price == null && value != null) || (value != null && !_price.Equals(value)) || (value == null && _price != null))
				{
					_price = value;
					OnPropertyChanged("price");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Decimal origprice
		{
			get { return _origprice; }
			set {
				if ((_origprice == null && value != null) || (value != null && !_origprice.Equals(value)) || (value == null && _origprice != null))
				{
					_origprice = value;
					OnPropertyChanged("origprice");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Decimal childupchargeamt
		{
			get { return _childupchargeamt; }
			set {
				if ((_childupchargeamt == null && value != null) || (value != null && !_childupchargeamt.Equals(value)) || (value == null && _childupchargeamt != null))
				{
					_childupchargeamt = value;
					OnPropertyChanged("childupchargeamt");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Decimal extprice
		{
			get { return _extprice; }
			set {
				if ((_extprice == null && value != null) || (value != null && !_extprice.Equals(value)) || (value == null && _extprice != null))
				{
					_extprice = value;
					OnPropertyChanged("extprice");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Decimal displayprice
		{
			get { return _displayprice; }
			set {
				if ((_displayprice == null && value != null) || (value != null && !_displayprice.Equals(value)) || (value == null && _displayprice != null))
				{
					_displayprice = value;
					OnPropertyChanged("displayprice");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Int16 destinationid
		{
			get { return _destinationid; }
			set {
				if ((_destinationid == null && value != null) || (value != null && !_destinationid.Equals(value)) || (value == null && _destinationid != null))
				{
					_destinationid = value;
					OnPropertyChanged("destinationid");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Int16 daypartid
		{
			get { return _daypartid; }
			set {
				if ((_daypartid == null && value != null) || (value != null && !_daypartid.Equals(value)) || (value == null && _daypartid != null))
				{
					_daypartid = value;
					OnPropertyChanged("daypartid");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Int16 priceperiodid
		{
			get { return _priceperiodid; }
			set {
				if ((_priceperiodid == null && value != null) || (value != null && !_priceperiodid.Equals(value)) || (value == null && _priceperiodid != null))
				{
					_priceperiodid = value;
					OnPropertyChanged("priceperiodid");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Decimal inclusivetaxamt
		{
			get { return _inclusivetaxamt; }
			set {
				if ((_inclusivetaxamt == null && value != null) || (value != null && !_inclusivetaxamt.Equals(value)) || (value == null && _inclusivetaxamt != null))
				{
					_inclusivetaxamt = value;
					OnPropertyChanged("inclusivetaxamt");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Decimal taxamt
		{
			get { return _taxamt; }
			set {
				if ((_taxamt == null && value != null) || (value != null && !_taxamt.Equals(value)) || (value == null && _taxamt != null))
				{
					_taxamt = value;
					OnPropertyChanged("taxamt");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Decimal combosavings
		{
			get { return _combosavings; }
			set {
				if ((_combosavings == null && value != null) || (value != null && !_combosavings.Equals(value)) || (value == null && _combosavings != null))
				{
					_combosavings = value;
					OnPropertyChanged("combosavings");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Decimal surchargeamt
		{
			get { return _surchargeamt; }
			set {
				if ((_surchargeamt == null && value != null) || (value != null && !_surchargeamt.Equals(value)) || (value == null && _surchargeamt != null))
				{
					_surchargeamt = value;
					OnPropertyChanged("surchargeamt");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Int32 tipserverid
		{
			get { return _tipserverid; }
			set {
				if ((_tipserverid == null && value != null) || (value != null && !_tipserverid.Equals(value)) || (value == null && _tipserverid != null))
				{
					_tipserverid = value;
					OnPropertyChanged("tipserverid");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Decimal tipsamt
		{
			get { return _tipsamt; }
			set {
				if ((_tipsamt == null && value != null) || (value != null && !_tipsamt.Equals(value)) || (value == null && _tipsamt != null))
				{
					_tipsamt = value;
					OnPropertyChanged("tipsamt");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Int32 tipserverdrawernum
		{
			get { return _tipserverdrawernum; }
			set {
				if ((_tipserverdrawernum == null && value != null) || (value != null && !_tipserverdrawernum.Equals(value)) || (value == null && _tipserverdrawernum != null))
				{
					_tipserverdrawernum = value;
					OnPropertyChanged("tipserverdrawernum");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Decimal tippablesales
		{
			get { return _tippablesales; }
			set {
				if ((_tippablesales == null && value != null) || (value != null && !_tippablesales.Equals(value)) || (value == null && _tippablesales != null))
				{
					_tippablesales = value;
					OnPropertyChanged("tippablesales");
					_items = null;
				}
			}
		}
		/// <summary />
		public virtual System.Decimal discountamt
		{
			get { return _discountamt; }
			set {
				if ((_discountamt == null && value != null) || (value != null && !_discountamt.Equals(value)) || (value == null && _discountamt != null))
				{
					_discountamt = value;
					OnPropertyChanged("discountamt");
					_items = null;
				}
			}
		}
		#endregion

		#region Enumerations

		/// <summary>
		/// Values are read from the statetype column; only Paid and Refunded change the tax totals
		/// and the sign of sales rows, every other state is treated alike by the methods here.
		/// </summary>
		public enum OrderItemStateType : short
		{
			Paid = 1,
			Suspended = 2,
			Saved = 3,
			Voided = 4,
			UserDeleted = 5,
			SystemDeleted = 6,
			Refunded = 7,
			Wasted = 8
		}
		#endregion
		
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Int32 _seqnum;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Int32 _serialnum;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Int32 _seatnum;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Int64 _menuitemid;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Int32 _itemstate;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Int16 _statetype;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Int32 _userid;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.DateTime _entrytime;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.DateTime _sendtime;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Double _quantity;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Decimal _price;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Decimal _origprice;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Decimal _childupchargeamt;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Decimal _extprice;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Decimal _displayprice;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Int16 _destinationid;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Int16 _daypartid;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Int16 _priceperiodid;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Decimal _inclusivetaxamt;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Decimal _taxamt;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Decimal _combosavings;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Decimal _surchargeamt;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Int32 _tipserverid;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Decimal _tipsamt;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Int32 _tipserverdrawernum;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Decimal _tippablesales;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Decimal _discountamt;
		/// <summary />
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static OrderItem _empty;
		/// <summary>
		/// Lazily built snapshot of all column values returned by Items; null means stale, and
		/// every property setter resets it to null.
		/// </summary>
		private Dictionary<string, object> _items;
		#region Generated Constructors

		///<summary>
		/// Initializes a new instance of the <see cref="OrderItem"/> class.
		///</summary>
		public OrderItem() 
		{
		}

		///<summary>
		/// Initializes a new instance of <see cref="OrderItem"/> class.
		///</summary>
		/// <param name="seqnum"></param>
		/// <param name="serialnum"></param>
		/// <param name="seatnum"></param>
		/// <param name="menuitemid"></param>
		/// <param name="itemstate"></param>
		/// <param name="statetype"></param>
		/// <param name="userid"></param>
		/// <param name="entrytime"></param>
		/// <param name="sendtime"></param>
		/// <param name="quantity"></param>
		/// <param name="price"></param>
		/// <param name="origprice"></param>
		/// <param name="childupchargeamt"></param>
		/// <param name="extprice"></param>
		/// <param name="displayprice"></param>
		/// <param name="destinationid"></param>
		/// <param name="daypartid"></param>
		/// <param name="priceperiodid"></param>
		/// <param name="inclusivetaxamt"></param>
		/// <param name="taxamt"></param>
		/// <param name="combosavings"></param>
		/// <param name="surchargeamt"></param>
		/// <param name="tipserverid"></param>
		/// <param name="tipsamt"></param>
		/// <param name="tipserverdrawernum"></param>
		/// <param name="tippablesales"></param>
		/// <param name="discountamt"></param>
		public OrderItem(
				 System.Int32 seqnum
				,System.Int32 serialnum
				,System.Int32 seatnum
				,System.Int64 menuitemid
				,System.Int32 itemstate
				,System.Int16 statetype
				,System.Int32 userid
				,System.DateTime entrytime
				,System.DateTime sendtime
				,System.Double quantity
				,System.Decimal price
				,System.Decimal origprice
				,System.Decimal childupchargeamt
				,System.Decimal extprice
				,System.Decimal displayprice
				,System.Int16 destinationid
				,System.Int16 daypartid
				,System.Int16 priceperiodid
				,System.Decimal inclusivetaxamt
				,System.Decimal taxamt
				,System.Decimal combosavings
				,System.Decimal surchargeamt
				,System.Int32 tipserverid
				,System.Decimal tipsamt
				,System.Int32 tipserverdrawernum
				,System.Decimal tippablesales
				,System.Decimal discountamt
			) : this()
		{
			// Assigns fields directly rather than through the setters, so no change notifications
			// are raised while constructing.
			_seqnum = seqnum;
			_serialnum = serialnum;
			_seatnum = seatnum;
			_menuitemid = menuitemid;
			_itemstate = itemstate;
			_statetype = statetype;
			_userid = userid;
			_entrytime = entrytime;
			_sendtime = sendtime;
			_quantity = quantity;
			_price = price;
			_origprice = origprice;
			_childupchargeamt = childupchargeamt;
			_extprice = extprice;
			_displayprice = displayprice;
			_destinationid = destinationid;
			_daypartid = daypartid;
			_priceperiodid = priceperiodid;
			_inclusivetaxamt = inclusivetaxamt;
			_taxamt = taxamt;
			_combosavings = combosavings;
			_surchargeamt = surchargeamt;
			_tipserverid = tipserverid;
			_tipsamt = tipsamt;
			_tipserverdrawernum = tipserverdrawernum;
			_tippablesales = tippablesales;
			_discountamt = discountamt;
		}

		///<summary>
		/// Initializes a new instance of <see cref="OrderItem"/> class.
		///</summary>
		/// <param name="dictionary">Key is column name.</param>
		public OrderItem(IDictionary dictionary): this()
		{
		    // Each column falls back to its type's MinValue, or MxConstants.DATETIME_NULL for
		    // times, the same markers Empty uses, so an absent column reads the same way as an
		    // empty object's value.
		    _seqnum = DataHelper.TryGetValueFromDictionary(dictionary, "seqnum", System.Int32.MinValue);	
		    _serialnum = DataHelper.TryGetValueFromDictionary(dictionary, "serialnum", System.Int32.MinValue);	
		    _seatnum = DataHelper.TryGetValueFromDictionary(dictionary, "seatnum", System.Int32.MinValue);	
		    _menuitemid = DataHelper.TryGetValueFromDictionary(dictionary, "menuitemid", System.Int64.MinValue);	
		    _itemstate = DataHelper.TryGetValueFromDictionary(dictionary, "itemstate", System.Int32.MinValue);	
		    _statetype = DataHelper.TryGetValueFromDictionary(dictionary, "statetype", System.Int16.MinValue);	
		    _userid = DataHelper.TryGetValueFromDictionary(dictionary, "userid", System.Int32.MinValue);	
		    _entrytime = DataHelper.TryGetValueFromDictionary(dictionary, "entrytime", MxConstants.DATETIME_NULL);	
		    _sendtime = DataHelper.TryGetValueFromDictionary(dictionary, "sendtime", MxConstants.DATETIME_NULL);	
		    _quantity = DataHelper.TryGetValueFromDictionary(dictionary, "quantity", System.Double.MinValue);	
		    _price = DataHelper.TryGetValueFromDictionary(dictionary, "price", System.Decimal.MinValue);	
		    _origprice = DataHelper.TryGetValueFromDictionary(dictionary, "origprice", System.Decimal.MinValue);	
		    _childupchargeamt = DataHelper.TryGetValueFromDictionary(dictionary, "childupchargeamt", System.Decimal.MinValue);	
		    _extprice = DataHelper.TryGetValueFromDictionary(dictionary, "extprice", System.Decimal.MinValue);	
		    _displayprice = DataHelper.TryGetValueFromDictionary(dictionary, "displayprice", System.Decimal.MinValue);	
		    _destinationid = DataHelper.TryGetValueFromDictionary(dictionary, "destinationid", System.Int16.MinValue);	
		    _daypartid = DataHelper.TryGetValueFromDictionary(dictionary, "daypartid", System.Int16.MinValue);	
		    _priceperiodid = DataHelper.TryGetValueFromDictionary(dictionary, "priceperiodid", System.Int16.MinValue);	
		    _inclusivetaxamt = DataHelper.TryGetValueFromDictionary(dictionary, "inclusivetaxamt", System.Decimal.MinValue);	
		    _taxamt = DataHelper.TryGetValueFromDictionary(dictionary, "taxamt", System.Decimal.MinValue);	
		    _combosavings = DataHelper.TryGetValueFromDictionary(dictionary, "combosavings", System.Decimal.MinValue);	
		    _surchargeamt = DataHelper.TryGetValueFromDictionary(dictionary, "surchargeamt", System.Decimal.MinValue);	
		    _tipserverid = DataHelper.TryGetValueFromDictionary(dictionary, "tipserverid", System.Int32.MinValue);	
		    _tipsamt = DataHelper.TryGetValueFromDictionary(dictionary, "tipsamt", System.Decimal.MinValue);	
		    _tipserverdrawernum = DataHelper.TryGetValueFromDictionary(dictionary, "tipserverdrawernum", System.Int32.MinValue);	
		    _tippablesales = DataHelper.TryGetValueFromDictionary(dictionary, "tippablesales", System.Decimal.MinValue);	
		    _discountamt = DataHelper.TryGetValueFromDictionary(dictionary, "discountamt", System.Decimal.MinValue);	
		}

		///<summary>
		/// Initializes a new instance of <see cref="OrderItem"/> class.
		///</summary>
		/// <param name="node">Xml Node</param>
		public OrderItem(System.Xml.XmlNode node): this()
		{
		    // Reads the same 27 columns with the same fallbacks as the dictionary constructor, so
		    // an item loaded from XML and one loaded from a row with equal values hold equal
		    // fields.
		    _seqnum = DataHelper.TryGetValueFromNode(node, "seqnum", System.Int32.MinValue);	
		    _serialnum = DataHelper.TryGetValueFromNode(node, "serialnum", System.Int32.MinValue);	
		    _seatnum = DataHelper.TryGetValueFromNode(node, "seatnum", System.Int32.MinValue);	
		    _menuitemid = DataHelper.TryGetValueFromNode(node, "menuitemid", System.Int64.MinValue);	
		    _itemstate = DataHelper.TryGetValueFromNode(node, "itemstate", System.Int32.MinValue);	
		    _statetype = DataHelper.TryGetValueFromNode(node, "statetype", System.Int16.MinValue);	
		    _userid = DataHelper.TryGetValueFromNode(node, "userid", System.Int32.MinValue);	
		    _entrytime = DataHelper.TryGetValueFromNode(node, "entrytime", MxConstants.DATETIME_NULL);	
		    _sendtime = DataHelper.TryGetValueFromNode(node, "sendtime", MxConstants.DATETIME_NULL);	
		    _quantity = DataHelper.TryGetValueFromNode(node, "quantity", System.Double.MinValue);	
		    _price = DataHelper.TryGetValueFromNode(node, "price", System.Decimal.MinValue);	
		    _origprice = DataHelper.TryGetValueFromNode(node, "origprice", System.Decimal.MinValue);	
		    _childupchargeamt = DataHelper.TryGetValueFromNode(node, "childupchargeamt", System.Decimal.MinValue);	
		    _extprice = DataHelper.TryGetValueFromNode(node, "extprice", System.Decimal.MinValue);	
		    _displayprice = DataHelper.TryGetValueFromNode(node, "displayprice", System.Decimal.MinValue);	
		    _destinationid = DataHelper.TryGetValueFromNode(node, "destinationid", System.Int16.MinValue);	
		    _daypartid = DataHelper.TryGetValueFromNode(node, "daypartid", System.Int16.MinValue);	
		    _priceperiodid = DataHelper.TryGetValueFromNode(node, "priceperiodid", System.Int16.MinValue);	
		    _inclusivetaxamt = DataHelper.TryGetValueFromNode(node, "inclusivetaxamt", System.Decimal.MinValue);	
		    _taxamt = DataHelper.TryGetValueFromNode(node, "taxamt", System.Decimal.MinValue);	
		    _combosavings = DataHelper.TryGetValueFromNode(node, "combosavings", System.Decimal.MinValue);	
		    _surchargeamt = DataHelper.TryGetValueFromNode(node, "surchargeamt", System.Decimal.MinValue);	
		    _tipserverid = DataHelper.TryGetValueFromNode(node, "tipserverid", System.Int32.MinValue);	
		    _tipsamt = DataHelper.TryGetValueFromNode(node, "tipsamt", System.Decimal.MinValue);	
		    _tipserverdrawernum = DataHelper.TryGetValueFromNode(node, "tipserverdrawernum", System.Int32.MinValue);	
		    _tippablesales = DataHelper.TryGetValueFromNode(node, "tippablesales", System.Decimal.MinValue);	
		    _discountamt = DataHelper.TryGetValueFromNode(node, "discountamt", System.Decimal.MinValue);	
		}

		#endregion

		#region Populate Items Dictionary

		/// <summary>
		/// Generates dictionary of Items
		/// </summary>
		[XmlIgnore]
		public override Dictionary<string, object> Items
		{
			get {
				// Built once and then reused until a setter clears it; since Add throws on a
				// repeated key, the dictionary must only be filled while freshly created, as the
				// null check ensures.
				if (_items == null)
				{
					//populate
					_items = new Dictionary<string, object>();
					
					// Keys are the same column names the dictionary constructor reads, so feeding
					// this dictionary back into that constructor reproduces the column values; the
					// menu name, state type and child lists are not included.
					_items.Add("seqnum", _seqnum); 
					_items.Add("serialnum", _serialnum); 
					_items.Add("seatnum", _seatnum); 
					_items.Add("menuitemid", _menuitemid); 
					_items.Add("itemstate", _itemstate); 
					_items.Add("statetype", _statetype); 
					_items.Add("userid", _userid); 
					_items.Add("entrytime", _entrytime); 
					_items.Add("sendtime", _sendtime); 
					_items.Add("quantity", _quantity); 
					_items.Add("price", _price); 
					_items.Add("origprice", _origprice); 
					_items.Add("childupchargeamt", _childupchargeamt); 
					_items.Add("extprice", _extprice); 
					_items.Add("displayprice", _displayprice); 
					_items.Add("destinationid", _destinationid); 
					_items.Add("daypartid", _daypartid); 
					_items.Add("priceperiodid", _priceperiodid); 
					_items.Add("inclusivetaxamt", _inclusivetaxamt); 
					_items.Add("taxamt", _taxamt); 
					_items.Add("combosavings", _combosavings); 
					_items.Add("surchargeamt", _surchargeamt); 
					_items.Add("tipserverid", _tipserverid); 
					_items.Add("tipsamt", _tipsamt); 
					_items.Add("tipserverdrawernum", _tipserverdrawernum); 
					_items.Add("tippablesales", _tippablesales); 
					_items.Add("discountamt", _discountamt); 
				}
				return _items;
			}
		}

	#endregion

		#region Static "Empty" property

		/// <summary>
		/// Gets an instance of OrderItem
		/// with all properties set to empty.  Useful when an
		/// empty object needs returned, but validation on required
		/// fields needs to be bypassed.
		/// </summary>
		public static OrderItem Empty
		{
			get {
				// Creates the shared instance on first access and returns that same object on
				// every later call, so changing a property on it changes what every caller of
				// Empty sees.
				if (_empty == null)
				{
					// Goes through the property setters, so each assignment raises a change
					// notification on the new instance and clears its Items cache.
					_empty = new OrderItem();
					// Every column gets its MinValue marker, matching the fallbacks of the
					// dictionary and XML constructors; the nested item and discount lists stay
					// null.
					_empty.seqnum = System.Int32.MinValue;
					_empty.serialnum = System.Int32.MinValue;
					_empty.seatnum = System.Int32.MinValue;
					_empty.menuitemid = System.Int64.MinValue;
					_empty.itemstate = System.Int32.MinValue;
					_empty.statetype = System.Int16.MinValue;
					_empty.userid = System.Int32.MinValue;
					_empty.entrytime = MxConstants.DATETIME_NULL;
					_empty.sendtime = MxConstants.DATETIME_NULL;
					_empty.quantity = System.Double.MinValue;
					_empty.price = System.Decimal.MinValue;
					_empty.origprice = System.Decimal.MinValue;
					_empty.childupchargeamt = System.Decimal.MinValue;
					_empty.extprice = System.Decimal.MinValue;
					_empty.displayprice = System.Decimal.MinValue;
					_empty.destinationid = System.Int16.MinValue;
					_empty.daypartid = System.Int16.MinValue;
					_empty.priceperiodid = System.Int16.MinValue;
					_empty.inclusivetaxamt = System.Decimal.MinValue;
					_empty.taxamt = System.Decimal.MinValue;
					_empty.combosavings = System.Decimal.MinValue;
					_empty.surchargeamt = System.Decimal.MinValue;
					_empty.tipserverid = System.Int32.MinValue;
					_empty.tipsamt = System.Decimal.MinValue;
					_empty.tipserverdrawernum = System.Int32.MinValue;
					_empty.tippablesales = System.Decimal.MinValue;
					_empty.discountamt = System.Decimal.MinValue;
				}
				
				return _empty;
			}
		}
	#endregion

		#region PropertyInformation
		/// <summary>
		/// Method PropertyInformation
		/// </summary>
		public static PropertyInfoCollection PropertyInformation()
		{
			// Lists the 27 column properties in the same order as the Items dictionary.
			PropertyInfoCollection retVal = new PropertyInfoCollection();
			Type t = typeof(OrderItem);
			// Type.GetProperty returns null when no public property has the given name, so
			// renaming a property without changing its string here adds a null entry instead of
			// failing.
			retVal.Add(t.GetProperty("seqnum"));		
			retVal.Add(t.GetProperty("serialnum"));		
			retVal.Add(t.GetProperty("seatnum"));		
			retVal.Add(t.GetProperty("menuitemid"));		
			retVal.Add(t.GetProperty("itemstate"));		
			retVal.Add(t.GetProperty("statetype"));		
			retVal.Add(t.GetProperty("userid"));		
			retVal.Add(t.GetProperty("entrytime"));		
			retVal.Add(t.GetProperty("sendtime"));		
			retVal.Add(t.GetProperty("quantity"));		
			retVal.Add(t.GetProperty("price"));		
			retVal.Add(t.GetProperty("origprice"));		
			retVal.Add(t.GetProperty("childupchargeamt"));		
			retVal.Add(t.GetProperty("extprice"));		
			retVal.Add(t.GetProperty("displayprice"));		
			retVal.Add(t.GetProperty("destinationid"));		
			retVal.Add(t.GetProperty("daypartid"));		
			retVal.Add(t.GetProperty("priceperiodid"));		
			retVal.Add(t.GetProperty("inclusivetaxamt"));		
			retVal.Add(t.GetProperty("taxamt"));		
			retVal.Add(t.GetProperty("combosavings"));		
			retVal.Add(t.GetProperty("surchargeamt"));		
			retVal.Add(t.GetProperty("tipserverid"));		
			retVal.Add(t.GetProperty("tipsamt"));		
			retVal.Add(t.GetProperty("tipserverdrawernum"));		
			retVal.Add(t.GetProperty("tippablesales"));		
			retVal.Add(t.GetProperty("discountamt"));		

			return retVal;
		}
		#endregion

		#region ReaderPropertyInformation
		/// <summary>
		/// Retrieves a collection of PropertyInfo objects
		/// for this class that accounts for all name mappings
		/// for each column.
		/// </summary>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			// No column name mappings exist for this class, so reader mapping uses exactly the
			// list from PropertyInformation.
			return PropertyInformation();
		#endregion

		}
	}
}
