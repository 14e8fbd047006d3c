/*
 * Holds one discount record of four values, plus a list type for sets of them. A Discount is
 * filled from explicit arguments, from an IDictionary or from an XmlNode; the two keyed
 * constructors read each value through DataHelper by its lower-case property name, with
 * int.MinValue or null as the fallback. A property setter stores the value, raises a change
 * notification and drops the cached Items dictionary only when the value actually changes, so
 * Items is rebuilt from the fields on its next read. DiscountList builds Discounts from XML nodes
 * and exposes them through a data reader described by PropertyInformation.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Reflection;
using System.Xml;
using System.Xml.Serialization;

using Brinofen.Common.Collections;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Evralin.BusinessObjects {
	/// <summary>
	/// A validatable list of Discount; the XML constructor creates one Discount per node in node
	/// order, so an empty node list gives an empty list.
	/// </summary>
	[System.Serializable]
	public class DiscountList : ValidatableList<Discount> {
		public DiscountList(XmlNodeList nodeList) {
			foreach(XmlNode node in nodeList) {
				this.Add(new Discount(node));
			}
		}
		public DiscountList() {}
		public DiscountList(IEnumerable<Discount> collection) : base(collection) {}
		/// <summary>
		/// Copies the current items into a new List typed as the base entity, for code that works
		/// on EntityBase.
		/// </summary>
		public List<EntityBase> ToBusinessObjectList() {
			return new List<EntityBase>(this.ToArray());
		}
		/// <summary>
		/// Passes this list together with the four properties from
		/// Discount.ReaderPropertyInformation to the reader.
		/// </summary>
		public MxBusinessObjectDataReader<Discount> CreateReader() {
			return new MxBusinessObjectDataReader<Discount>(this, Discount.ReaderPropertyInformation());
		}
	}

	[System.Serializable]
	public class Discount : Brinofen.Common.Domain.EntityBase {

		#region Fields

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _id;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _name = null;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _discountcategory;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _isactive;
		/// <summary>
		/// Backing field for Empty: null until Empty is first read, then shared by every caller.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static Discount _empty = null;

		#endregion

		#region Constructor(s)

		public Discount() {}

		public Discount(
			int id,
			string name, 
			int discountcategory, 
			int isactive) : this () {
			_id = id;
			_name = name;
			_discountcategory = discountcategory;
			_isactive = isactive;
		}
		/// <summary>
		/// The third argument of each DataHelper call is its fallback: int.MinValue for the numbers
		/// and null for name, the same values Empty holds.
		/// </summary>
		public Discount(IDictionary dictionary) : this() {			
			_id = DataHelper.TryGetValueFromDictionary<int>(dictionary, "id", int.MinValue);
			_name = DataHelper.TryGetValueFromDictionary<string>(dictionary, "name", null);
			_discountcategory = DataHelper.TryGetValueFromDictionary<int>(dictionary, "discountcategory", int.MinValue);
			_isactive = DataHelper.TryGetValueFromDictionary<int>(dictionary, "isactive", int.MinValue);
		}
		public Discount(System.Xml.XmlNode node) : this() {			
			_id = DataHelper.TryGetValueFromNode<int>(node, "id", int.MinValue);
			_name = DataHelper.TryGetValueFromNode<string>(node, "name", null);
			_discountcategory = DataHelper.TryGetValueFromNode<int>(node, "discountcategory", int.MinValue);
			_isactive = DataHelper.TryGetValueFromNode<int>(node, "isactive", int.MinValue);
		}

		#endregion

		#region Properties

		public virtual int id {
			get { return _id; }
			set {
				// Stores, notifies and clears the Items cache only when Equals reports a different
				// value; e.g. id 5 set to 5 does nothing, while set to 7 stores 7, raises "id" and
				// makes the next Items read show 7.
				if ((_id == null && value != null) || (value != null && _id.Equals(value) == false) || (value == null && _id != null)) {
					_id = value;
					OnPropertyChanged("id");
					_items = null;
				}
			}
		}
		public virtual string name {
			get { return _name; }
			set {
				if ((_name == null && value != null) || (value != null && _name.Equals(value) == false) || (value == null && _name != null)) {
					_name = value;
					OnPropertyChanged("name");
					_items = null;
				}
			}
		}
		public virtual int discountcategory {
			get { return _discountcategory; }
			set {
				if ((_discountcategory == null && value != null) || (value != null && _discountcategory.Equals(value) == false) || (value == null && _discountcategory != null)) {
					_discountcategory = value;
					OnPropertyChanged("discountcategory");
					_items = null;
				}
			}
		}
		public virtual int isactive {
			get { return _isactive; }
			set {
				if ((_isactive == null && value != null) || (value != null && _isactive.Equals(value) == false) || (value == null && _isactive != null)) {
					_isactive = value;
					OnPropertyChanged("isactive");
					_items = null;
				}
			}
		}

		#endregion

		#region Items

		/// <summary>
		/// Cache for Items, reset by every setter that changes a value; constructors write the
		/// fields directly while it is still null.
		/// </summary>
		private Dictionary<string, object> _items;
		[XmlIgnore]
		public override Dictionary<string, object> Items {
			get {
				if(_items == null) {
					_items = new Dictionary<string, object>();
					_items.Add("id", _id);
					_items.Add("name", _name);
					_items.Add("discountcategory", _discountcategory);
					_items.Add("isactive", _isactive);
				}
				
				return _items;
			}	
		}

		#endregion

		/// <summary>
		/// Built through the setters, so id moving from 0 to int.MinValue raises a notification on
		/// the new instance. One instance is reused, so a change made to it is seen wherever Empty
		/// is read.
		/// </summary>
		public static Discount Empty {
			get {
				if(_empty == null) {
					_empty = new Discount();
					_empty.id = int.MinValue;
					_empty.name = null;
					_empty.discountcategory = int.MinValue;
					_empty.isactive = int.MinValue;
				}
				return _empty;
			}
		}

		#region Reader Information static methods

		/// <summary>
		/// Type.GetProperty returns null for a name that no longer exists, so a property rename
		/// must be matched in these strings.
		/// </summary>
		public static PropertyInfoCollection PropertyInformation() {
			System.Type type = typeof(Discount);
			PropertyInfoCollection propertyCollection = new PropertyInfoCollection();
			propertyCollection.Add(type.GetProperty("id"));
			propertyCollection.Add(type.GetProperty("name"));
			propertyCollection.Add(type.GetProperty("discountcategory"));
			propertyCollection.Add(type.GetProperty("isactive"));
			return propertyCollection;
		}

		public static PropertyInfoCollection ReaderPropertyInformation() { return PropertyInformation(); }
		#endregion
	}
}
