/*
 * Represents one discount line of an order, loaded from an XML node, a dictionary or explicit
 * values, with each field exposed as a property that raises change notifications. The
 * XML-plus-cache constructor reads the fields first and then resolves the discount's display name
 * and its typed state from them. Every setter that changes a value clears the cached Items
 * dictionary, so the next read rebuilds it from the current fields. PropertyInformation lists the
 * same fifteen properties in the same order as Items, for reader-style consumers, and ToSalesMain
 * turns the discount into a sales line for a given quantity.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Reflection;
using System.Xml;
using System.Xml.Serialization;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;
using System.Xml.XPath;
namespace Brinofen.POS.Evralin.BusinessObjects
{
		[Serializable]
		public class OrderDiscount : EntityBase
		{
        /// <summary>
        /// Typed form of the raw statetype integer; only the values 1 to 7 are defined, so 0 or
        /// int.MinValue do not map to a member.
        /// </summary>
        public enum OrderDiscountStateType
        {
            Paid = 1,
            Suspended = 2,
            Saved = 3,
            Voided = 4,
            UserDeleted = 5,
            SystemDeleted = 6,
            Refunded = 7
        }
        /// <summary>
        /// Set only by the XML-plus-cache constructor; it stays at the enum's default of 0
        /// otherwise, and later statetype changes do not update it.
        /// </summary>
        private OrderDiscountStateType _discountStateType;
        public OrderDiscountStateType DiscountStateType
        {
            get
            {
                return this._discountStateType;
            }
        }
        /// <summary>
        /// Chains to the XML constructor first, so _discountid and _statetype are already read when
        /// the lookups below run.
        /// </summary>
        public OrderDiscount(XmlNode node, EvralinDataCache cache)
            : this(node)
        {
			if (cache != null)
			{
				// Takes the first cached Discount whose id equals this discount id; with a null
				// cache or no match, _discountName keeps its empty-string initial value.
				Discount discount = cache.Discounts.Find(delegate(Discount x) { return x.id == this._discountid; });
				if (discount != null)
				{
					this._discountName = discount.name;
				}
			}
			// Guards the cast so an unknown code, such as an absent statetype read as
			// int.MinValue, leaves DiscountStateType at its default instead of holding an
			// undefined enum value.
			if (Enum.IsDefined(typeof(OrderDiscountStateType), this._statetype))
			{
				this._discountStateType = (OrderDiscountStateType)this._statetype;
			}
		}
        /// <summary>
        /// Filled only from the cache lookup above; the other constructors leave it empty, so
        /// ToSalesMain then passes an empty name.
        /// </summary>
        private string _discountName = string.Empty;
        /// <summary>
        /// Return a SalesMain for this discount
        /// </summary>
        public SalesMain ToSalesMain(double quantity)
        {
            // Arguments are positional, so their order must match the SalesMain constructor; the
            // caller's quantity is passed along with this discount's amount, id, name, seqnum, sku
            // and promptinfo.
            return new SalesMain(null, "F", null, "Discount", null, 0, null, quantity, this._amount, null, null, null, 0, this._discountid, this._discountName, this._seqnum, 0, 0,
                        0, this._sku, null, this._promptinfo, null, null, null, null);
        }
		public OrderDiscount()
		{
		}

		/// <summary>
		/// Assigns the backing fields directly, so no change notifications are raised while
		/// building the object.
		/// </summary>
		public OrderDiscount (
			string serialnum, 
			int seqnum, 
			int discountid, 
			DateTime? entrytime, 
			int daypartid, 
			int destinationid, 
			string sku, 
			int discountstate, 
			int statetype, 
			int userid, 
			int approvalid, 
			DateTime? removetime, 
			decimal amount, 
			int reasonid, 
			string promptinfo
		) : this()
		{
			this._serialnum = serialnum;
			this._seqnum = seqnum;
			this._discountid = discountid;
			this._entrytime = entrytime;
			this._daypartid = daypartid;
			this._destinationid = destinationid;
			this._sku = sku;
			this._discountstate = discountstate;
			this._statetype = statetype;
			this._userid = userid;
			this._approvalid = approvalid;
			this._removetime = removetime;
			this._amount = amount;
			this._reasonid = reasonid;
			this._promptinfo = promptinfo;
		}
		
		/// <summary>
		/// Reads each field under the same key that Items uses; unlike the XML constructor, no
		/// fallback values are passed for absent keys.
		/// </summary>
		public OrderDiscount(IDictionary dictionary) : this()
		{
			_serialnum = DataHelper.TryGetValueFromDictionary<string>(dictionary,"serialnum");
			_seqnum = DataHelper.TryGetValueFromDictionary<int>(dictionary,"seqnum");
			_discountid = DataHelper.TryGetValueFromDictionary<int>(dictionary,"discountid");
			_entrytime = DataHelper.TryGetValueFromDictionary<DateTime?>(dictionary,"entrytime");
			_daypartid = DataHelper.TryGetValueFromDictionary<int>(dictionary,"daypartid");
			_destinationid = DataHelper.TryGetValueFromDictionary<int>(dictionary,"destinationid");
			_sku = DataHelper.TryGetValueFromDictionary<string>(dictionary,"sku");
			_discountstate = DataHelper.TryGetValueFromDictionary<int>(dictionary,"discountstate");
			_statetype = DataHelper.TryGetValueFromDictionary<int>(dictionary,"statetype");
			_userid = DataHelper.TryGetValueFromDictionary<int>(dictionary,"userid");
			_approvalid = DataHelper.TryGetValueFromDictionary<int>(dictionary,"approvalid");
			_removetime = DataHelper.TryGetValueFromDictionary<DateTime?>(dictionary,"removetime");
			_amount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary,"amount");
			_reasonid = DataHelper.TryGetValueFromDictionary<int>(dictionary,"reasonid");
			_promptinfo = DataHelper.TryGetValueFromDictionary<string>(dictionary,"promptinfo");
		}
		
		/// <summary>
		/// Passes int.MinValue or decimal.MinValue as the fallback for each numeric element; the
		/// strings and dates use the helper's own default.
		/// </summary>
		public OrderDiscount(XmlNode node) : this ()
		{
			_serialnum = DataHelper.TryGetValueFromNode<string>(node, "serialnum");
			_seqnum = DataHelper.TryGetValueFromNode<int>(node, "seqnum", int.MinValue);
			_discountid = DataHelper.TryGetValueFromNode<int>(node, "discountid", int.MinValue);
			_entrytime = DataHelper.TryGetValueFromNode<DateTime?>(node, "entrytime");
			_daypartid = DataHelper.TryGetValueFromNode<int>(node, "daypartid", int.MinValue);
			_destinationid = DataHelper.TryGetValueFromNode<int>(node, "destinationid", int.MinValue);
			_sku = DataHelper.TryGetValueFromNode<string>(node, "sku");
			_discountstate = DataHelper.TryGetValueFromNode<int>(node, "discountstate", int.MinValue);
			_statetype = DataHelper.TryGetValueFromNode<int>(node, "statetype", int.MinValue);
			_userid = DataHelper.TryGetValueFromNode<int>(node, "userid", int.MinValue);
			_approvalid = DataHelper.TryGetValueFromNode<int>(node, "approvalid", int.MinValue);
			_removetime = DataHelper.TryGetValueFromNode<DateTime?>(node, "removetime");
			_amount = DataHelper.TryGetValueFromNode<decimal>(node, "amount", decimal.MinValue);
			_reasonid = DataHelper.TryGetValueFromNode<int>(node, "reasonid", int.MinValue);
			_promptinfo = DataHelper.TryGetValueFromNode<string>(node, "promptinfo");
		}
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _serialnum;
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _seqnum;
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _discountid;
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime? _entrytime;
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _daypartid;
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _destinationid;
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _sku;
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _discountstate;
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _statetype;
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _userid;
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _approvalid;
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime? _removetime;
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _amount;
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _reasonid;
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _promptinfo;
		
		public virtual string serialnum
		{
			get
			{
				return _serialnum;
			}
			set
			{
				// Raises the notification and clears the Items cache only when the value actually
				// changes, with null-to-value and value-to-null both counting as changes.
				if(_serialnum == null && value != null || (value != null && !this._serialnum.Equals(value)) || value == null && _serialnum != null)
				{
					_serialnum = value;
					OnPropertyChanged("serialnum");
					// Clearing the cache makes the next Items read rebuild its dictionary from the
					// updated fields.
					_items = null;
				}
			}

		}

		public virtual int seqnum
		{
			get
			{
				return _seqnum;
			}
			set
			{
				if(_seqnum == null && value != null || (value != null && !this._seqnum.Equals(value)) || value == null && _seqnum != null)
				{
					_seqnum = value;
					OnPropertyChanged("seqnum");
					_items = null;
				}
			}

		}

		public virtual int discountid
		{
			get
			{
				return _discountid;
			}
			set
			{
				if(_discountid == null && value != null || (value != null && !this._discountid.Equals(value)) || value == null && _discountid != null)
				{
					_discountid = value;
					OnPropertyChanged("discountid");
					_items = null;
				}
			}

		}

		public virtual DateTime? entrytime
		{
			get
			{
				return _entrytime;
			}
			set
			{
				// Both null is treated as no change; otherwise the lifted == below compares
				// nullable values, so 10:00 to null counts as a change.
				if(_entrytime.HasValue || value.HasValue)
				{
					if(!(_entrytime == value))
					{
						_entrytime = value;
						OnPropertyChanged("entrytime");
						_items = null;
					}
				}
			}

		}

		public virtual int daypartid
		{
			get
			{
				return _daypartid;
			}
			set
			{
				if(_daypartid == null && value != null || (value != null && !this._daypartid.Equals(value)) || value == null && _daypartid != null)
				{
					_daypartid = value;
					OnPropertyChanged("daypartid");
					_items = null;
				}
			}

		}

		public virtual int destinationid
		{
			get
			{
				return _destinationid;
			}
			set
			{
				if(_destinationid == null && value != null || (value != null && !this._destinationid.Equals(value)) || value == null && _destinationid != null)
				{
					_destinationid = value;
					OnPropertyChanged("destinationid");
					_items = null;
				}
			}

		}

		public virtual string sku
		{
			get
			{
				return _sku;
			}
			set
			{
				if(_sku == null && value != null || (value != null && !this._sku.Equals(value)) || value == null && _sku != null)
				{
					_sku = value;
					OnPropertyChanged("sku");
					_items = null;
				}
			}

		}

		public virtual int discountstate
		{
			get
			{
				return _discountstate;
			}
			set
			{
				if(_discountstate == null && value != null || (value != null && !this._discountstate.Equals(value)) || value == null && _discountstate != null)
				{
					_discountstate = value;
					OnPropertyChanged("discountstate");
					_items = null;
				}
			}

		}

		public virtual int statetype
		{
			get
			{
				return _statetype;
			}
			set
			{
				if(_statetype == null && value != null || (value != null && !this._statetype.Equals(value)) || value == null && _statetype != null)
				{
					_statetype = value;
					OnPropertyChanged("statetype");
					_items = null;
				}
			}

		}

		public virtual int userid
		{
			get
			{
				return _userid;
			}
			set
			{
				if(_userid == null && value != null || (value != null && !this._userid.Equals(value)) || value == null && _userid != null)
				{
					_userid = value;
					OnPropertyChanged("userid");
					_items = null;
				}
			}

		}

		public virtual int approvalid
		{
			get
			{
				return _approvalid;
			}
			set
			{
				if(_approvalid == null && value != null || (value != null && !this._approvalid.Equals(value)) || value == null && _approvalid != null)
				{
					_approvalid = value;
					OnPropertyChanged("approvalid");
					_items = null;
				}
			}

		}

		public virtual DateTime? removetime
		{
			get
			{
				return _removetime;
			}
			set
			{
				// Same nullable comparison as entrytime: skipped when both are null, otherwise
				// updated only on a differing value.
				if(_removetime.HasValue || value.HasValue)
				{
					if(!(_removetime == value))
					{
						_removetime = value;
						OnPropertyChanged("removetime");
						_items = null;
					}
				}
			}

		}

		public virtual decimal amount
		{
			get
			{
				return _amount;
			}
			set
			{
				if(_amount == null && value != null || (value != null && !this._amount.Equals(value)) || value == null && _amount != null)
				{
					_amount = value;
					OnPropertyChanged("amount");
					_items = null;
				}
			}

		}

		public virtual int reasonid
		{
			get
			{
				return _reasonid;
			}
			set
			{
				if(_reasonid == null && value != null || (value != null && !this._reasonid.Equals(value)) || value == null && _reasonid != null)
				{
					_reasonid = value;
					OnPropertyChanged("reasonid");
					_items = null;
				}
			}

		}

		public virtual string promptinfo
		{
			get
			{
				return _promptinfo;
			}
			set
			{
				if(_promptinfo == null && value != null || (value != null && !this._promptinfo.Equals(value)) || value == null && _promptinfo != null)
				{
					_promptinfo = value;
					OnPropertyChanged("promptinfo");
					_items = null;
				}
			}

		}

        /// <summary>
        /// Excluded from XML serialization because it only mirrors the fields.
        /// </summary>
        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get
            {
                // Built lazily and kept until a setter clears it; the keys match those read by the
                // dictionary constructor.
                if(_items == null)
                {
                    _items = new Dictionary<string, object>();
                    _items.Add("serialnum", this._serialnum);
                    _items.Add("seqnum", this._seqnum);
                    _items.Add("discountid", this._discountid);
                    _items.Add("entrytime", this._entrytime);
                    _items.Add("daypartid", this._daypartid);
                    _items.Add("destinationid", this._destinationid);
                    _items.Add("sku", this._sku);
                    _items.Add("discountstate", this._discountstate);
                    _items.Add("statetype", this._statetype);
                    _items.Add("userid", this._userid);
                    _items.Add("approvalid", this._approvalid);
                    _items.Add("removetime", this._removetime);
                    _items.Add("amount", this._amount);
                    _items.Add("reasonid", this._reasonid);
                    _items.Add("promptinfo", this._promptinfo);
                }
                // Returns the cached instance itself, so a caller that edits it changes what later
                // reads see until the next property change.
                return _items;
            }
        }
        /// <summary>
        /// Lazily creates one shared instance; every assigned value equals the field's default, so
        /// the setters raise no notifications here.
        /// </summary>
        public static OrderDiscount Empty
        {
            get 
            {
                if(_empty == null)
                {
                    _empty = new OrderDiscount();
                    _empty.serialnum = null;
                    _empty.seqnum = 0;
                    _empty.discountid = 0;
                    _empty.entrytime = null;
                    _empty.daypartid = 0;
                    _empty.destinationid = 0;
                    _empty.sku = null;
                    _empty.discountstate = 0;
                    _empty.statetype = 0;
                    _empty.userid = 0;
                    _empty.approvalid = 0;
                    _empty.removetime = null;
                    _empty.amount = 0M;
                    _empty.reasonid = 0;
                    _empty.promptinfo = null;
                }
                return _empty;                
            }
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static OrderDiscount _empty = null;

        private Dictionary<string, Object> _items;		
        
        /// <summary>
        /// Looks the properties up by name through reflection in the same order as Items;
        /// GetProperty returns null for a name that no longer matches a public property.
        /// </summary>
        public static PropertyInfoCollection PropertyInformation()
        {
            PropertyInfoCollection list = new PropertyInfoCollection();
            Type objType = typeof(OrderDiscount);
            list.Add(objType.GetProperty("serialnum"));
            list.Add(objType.GetProperty("seqnum"));
            list.Add(objType.GetProperty("discountid"));
            list.Add(objType.GetProperty("entrytime"));
            list.Add(objType.GetProperty("daypartid"));
            list.Add(objType.GetProperty("destinationid"));
            list.Add(objType.GetProperty("sku"));
            list.Add(objType.GetProperty("discountstate"));
            list.Add(objType.GetProperty("statetype"));
            list.Add(objType.GetProperty("userid"));
            list.Add(objType.GetProperty("approvalid"));
            list.Add(objType.GetProperty("removetime"));
            list.Add(objType.GetProperty("amount"));
            list.Add(objType.GetProperty("reasonid"));
            list.Add(objType.GetProperty("promptinfo"));
            return list;
        } 

        /// <summary>
        /// Returns the same list as PropertyInformation, built fresh on each call.
        /// </summary>
        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            return PropertyInformation();
        } 
        
	}
}
