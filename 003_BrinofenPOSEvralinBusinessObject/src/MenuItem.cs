/*
 * Holds a menu item record: id, name, description, major and minor category ids, a cost amount and
 * five further int fields, filled from explicit values, a dictionary or an XML node. Each setter
 * stores only a value that differs from the current one, raises a change notification and clears
 * the cached Items dictionary, which the next read rebuilds using the property names as keys.
 * Missing inputs fall back differently by source: the dictionary constructor and Empty use 0 and
 * 0.00M for most numbers, while the XML constructor uses int.MinValue and decimal.MinValue. The
 * static property lists expose the same eleven properties to validation, reporting and data
 * readers.
 */
using Brinofen.Common.Collections;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Reflection;
using System.Xml;
using System.Xml.Serialization;


namespace Brinofen.POS.Evralin.BusinessObjects
{
	[Serializable()]
	public class MenuItem : EntityBase
	{
		/// <summary>
		/// Snapshot of all eleven field values keyed by property name; null until Items is read and
		/// reset to null by any setter that changes a value.
		/// </summary>
		Dictionary<string, object> _items;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		int _id;
		public virtual int id 
		{
			get { return _id; }
			set 
			{
				// Only a differing id is stored; a change raises the notification and drops _items
				// so that Items is rebuilt.
				if ((_id == null && value != null) 
					||  ((value != null && !(_id.Equals(value))) || (value == null && _id != null)))
				{
					_id = value; 
					OnPropertyChanged("id");
					_items = null;
				}
			}
		}
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		string _name;
		public virtual string name 
		{
			get { return _name; }
			set 
			{
				// The null checks matter for this string: null to "Soup" changes, "Soup" to null
				// changes, "Soup" to "Soup" and null to null do nothing. The first clause
				// short-circuits before _name.Equals can run on a null _name.
				if ((_name == null && value != null) 
					||  ((value != null && !(_name.Equals(value))) || (value == null && _name != null)))
				{
					_name = value; 
					OnPropertyChanged("name");
					_items = null;
				}
			}
		}
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		string _desc;
		public virtual string desc 
		{
			get { return _desc; }
			set 
			{
				// Same string rule as name: a change into or out of null counts, and two nulls or
				// equal strings leave the value, the notification and the Items snapshot
				// untouched.
				if ((_desc == null && value != null) 
					||  ((value != null && !(_desc.Equals(value))) || (value == null && _desc != null)))
				{
					_desc = value; 
					OnPropertyChanged("desc");
					_items = null;
				}
			}
		}
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		int _majorcategoryid;
		public virtual int majorcategoryid 
		{
			get { return _majorcategoryid; }
			set 
			{
				// Same change rule for the category id: only a differing value is stored,
				// announced and clears the snapshot.
				if ((_majorcategoryid == null && value != null) 
					||  ((value != null && !(_majorcategoryid.Equals(value))) || (value == null && _majorcategoryid != null)))
				{
					_majorcategoryid = value; 
					OnPropertyChanged("majorcategoryid");
					_items = null;
				}
			}
		}
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		int _minorcategoryid;
		public virtual int minorcategoryid 
		{
			get { return _minorcategoryid; }
			set 
			{
				// Same change rule as majorcategoryid.
				if ((_minorcategoryid == null && value != null) 
					||  ((value != null && !(_minorcategoryid.Equals(value))) || (value == null && _minorcategoryid != null)))
				{
					_minorcategoryid = value; 
					OnPropertyChanged("minorcategoryid");
					_items = null;
				}
			}
		}
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		int _isweighed;
		public virtual int isweighed 
		{
			get { return _isweighed; }
			set 
			{
				// Same change rule: equal values leave the field, the notification and _items
				// untouched.
				if ((_isweighed == null && value != null) 
					||  ((value != null && !(_isweighed.Equals(value))) || (value == null && _isweighed != null)))
				{
					_isweighed = value; 
					OnPropertyChanged("isweighed");
					_items = null;
				}
			}
		}
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		int _isvariableprice;
		public virtual int isvariableprice 
		{
			get { return _isvariableprice; }
			set 
			{
				// Same change rule as the other int properties.
				if ((_isvariableprice == null && value != null) 
					||  ((value != null && !(_isvariableprice.Equals(value))) || (value == null && _isvariableprice != null)))
				{
					_isvariableprice = value; 
					OnPropertyChanged("isvariableprice");
					_items = null;
				}
			}
		}
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		int _istaxinclusive;
		public virtual int istaxinclusive 
		{
			get { return _istaxinclusive; }
			set 
			{
				// Same change rule as the other int properties.
				if ((_istaxinclusive == null && value != null) 
					||  ((value != null && !(_istaxinclusive.Equals(value))) || (value == null && _istaxinclusive != null)))
				{
					_istaxinclusive = value; 
					OnPropertyChanged("istaxinclusive");
					_items = null;
				}
			}
		}
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		int _isactive;
		public virtual int isactive 
		{
			get { return _isactive; }
			set 
			{
				// Same change rule as the other int properties.
				if ((_isactive == null && value != null) 
					||  ((value != null && !(_isactive.Equals(value))) || (value == null && _isactive != null)))
				{
					_isactive = value; 
					OnPropertyChanged("isactive");
					_items = null;
				}
			}
		}
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _costamount;
		public virtual decimal costamount 
		{
			get { return _costamount; }
			set 
			{
				// Decimal Equals compares by value, not by scale. Example: with 1.0M stored,
				// setting 1.00M counts as no change, so the field keeps 1.0M and no notification
				// is raised.
				if ((_costamount == null && value != null) 
					||  ((value != null && !(_costamount.Equals(value))) || (value == null && _costamount != null)))
				{
					_costamount = value; 
					OnPropertyChanged("costamount");
					_items = null;
				}
			}
		}
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		int _isnetsalesexempt;
		public virtual int isnetsalesexempt 
		{
			get { return _isnetsalesexempt; }
			set 
			{
				// Same change rule as the other int properties.
				if ((_isnetsalesexempt == null && value != null) 
					||  ((value != null && !(_isnetsalesexempt.Equals(value))) || (value == null && _isnetsalesexempt != null)))
				{
					_isnetsalesexempt = value; 
					OnPropertyChanged("isnetsalesexempt");
					_items = null;
				}
			}
		}

		#region Constructors

		public MenuItem() : base() {}

		/// <summary>
		/// Assigns all eleven fields directly, with no change notifications; _items stays null
		/// until Items is first read.
		/// </summary>
		public MenuItem(int id, string name, string desc, int majorcategoryid, int minorcategoryid, int isweighed, int isvariableprice, int istaxinclusive, int isactive, decimal costamount, int isnetsalesexempt) : this()
		{
			_id = id;
			_name = name;
			_desc = desc;
			_majorcategoryid = majorcategoryid;
			_minorcategoryid = minorcategoryid;
			_isweighed = isweighed;
			_isvariableprice = isvariableprice;
			_istaxinclusive = istaxinclusive;
			_isactive = isactive;
			_costamount = costamount;
			_isnetsalesexempt = isnetsalesexempt;
		}

		public MenuItem(IDictionary dictionary) : this()
		{
			// Only id and the two strings have non-zero fallbacks here: a missing id gives
			// int.MinValue, a missing name or desc gives null, and every other missing number
			// becomes 0 or 0.00M.
			_id = DataHelper.TryGetValueFromDictionary<int>(dictionary, "id", int.MinValue);
			_name = DataHelper.TryGetValueFromDictionary<string>(dictionary, "name", null);
			_desc = DataHelper.TryGetValueFromDictionary<string>(dictionary, "desc", null);
			_majorcategoryid = DataHelper.TryGetValueFromDictionary<int>(dictionary, "majorcategoryid", 0);
			_minorcategoryid = DataHelper.TryGetValueFromDictionary<int>(dictionary, "minorcategoryid", 0);
			_isweighed = DataHelper.TryGetValueFromDictionary<int>(dictionary, "isweighed", 0);
			_isvariableprice = DataHelper.TryGetValueFromDictionary<int>(dictionary, "isvariableprice", 0);
			_istaxinclusive = DataHelper.TryGetValueFromDictionary<int>(dictionary, "istaxinclusive", 0);
			_isactive = DataHelper.TryGetValueFromDictionary<int>(dictionary, "isactive", 0);
			_costamount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "costamount", 0.00M);
			_isnetsalesexempt = DataHelper.TryGetValueFromDictionary<int>(dictionary, "isnetsalesexempt", 0);
		}

		public MenuItem(XmlNode node) : this()
		{
			// A missing element gives int.MinValue for every int field here, not only id. Example:
			// a node without majorcategoryid yields int.MinValue, where the dictionary constructor
			// would give 0.
			_id = DataHelper.TryGetValueFromNode<int>(node, "id", int.MinValue);
			_name = DataHelper.TryGetValueFromNode<string>(node, "name", null);
			_desc = DataHelper.TryGetValueFromNode<string>(node, "desc", null);
			_majorcategoryid = DataHelper.TryGetValueFromNode<int>(node, "majorcategoryid", int.MinValue);
			_minorcategoryid = DataHelper.TryGetValueFromNode<int>(node, "minorcategoryid", int.MinValue);
			_isweighed = DataHelper.TryGetValueFromNode<int>(node, "isweighed", int.MinValue);
			_isvariableprice = DataHelper.TryGetValueFromNode<int>(node, "isvariableprice", int.MinValue);
			_istaxinclusive = DataHelper.TryGetValueFromNode<int>(node, "istaxinclusive", int.MinValue);
			_isactive = DataHelper.TryGetValueFromNode<int>(node, "isactive", int.MinValue);
			// A missing costamount element becomes decimal.MinValue here, against 0.00M from the
			// dictionary constructor and in Empty.
			_costamount = DataHelper.TryGetValueFromNode<decimal>(node, "costamount", decimal.MinValue);
			_isnetsalesexempt = DataHelper.TryGetValueFromNode<int>(node, "isnetsalesexempt", int.MinValue);
		}

		#endregion // Constructors

		#region EntityBase members

		[XmlIgnore]
		public override Dictionary<string, object> Items
		{
			get
			{
				// Rebuilt from the fields when a setter has cleared it; the keys match the
				// property names used by PropertyInformation.
				if (_items == null)
				{
					_items = new Dictionary<string, object>();
					_items.Add("id", _id);
					_items.Add("name", _name);
					_items.Add("desc", _desc);
					_items.Add("majorcategoryid", _majorcategoryid);
					_items.Add("minorcategoryid", _minorcategoryid);
					_items.Add("isweighed", _isweighed);
					_items.Add("isvariableprice", _isvariableprice);
					_items.Add("istaxinclusive", _istaxinclusive);
					_items.Add("isactive", _isactive);
					_items.Add("costamount", _costamount);
					_items.Add("isnetsalesexempt", _isnetsalesexempt);
				}
				return _items;
			}
		}

		#endregion // EntityBase members

		#region Shared Methods

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		static MenuItem _empty;
		public static MenuItem Empty
		{
			get
			{
				// Created once and shared by every caller, so changes made to it affect all users.
				// It holds the same values the dictionary constructor uses for missing keys.
				if (_empty == null)
				{
					_empty = new MenuItem();
					_empty.id = int.MinValue;
					_empty.name = null;
					_empty.desc = null;
					_empty.majorcategoryid = 0;
					_empty.minorcategoryid = 0;
					_empty.isweighed = 0;
					_empty.isvariableprice = 0;
					_empty.istaxinclusive = 0;
					_empty.isactive = 0;
					_empty.costamount = 0.00M;
					_empty.isnetsalesexempt = 0;
				}
				return _empty;
			}
		}

		/// <summary>
		/// Serves as property documentation. Used for validation and reporting schema.
		/// </summary>
		/// <returns>PropertyInfoCollection</returns>
		public static PropertyInfoCollection PropertyInformation()
		{
			// Properties are found by name through reflection in a fixed order; a name that no
			// longer matches a public property makes GetProperty return null.
			PropertyInfoCollection PropInfos = new PropertyInfoCollection();
			Type t = typeof(MenuItem);
			
			PropInfos.Add(t.GetProperty("id"));
			PropInfos.Add(t.GetProperty("name"));
			PropInfos.Add(t.GetProperty("desc"));
			PropInfos.Add(t.GetProperty("majorcategoryid"));
			PropInfos.Add(t.GetProperty("minorcategoryid"));
			PropInfos.Add(t.GetProperty("isweighed"));
			PropInfos.Add(t.GetProperty("isvariableprice"));
			PropInfos.Add(t.GetProperty("istaxinclusive"));
			PropInfos.Add(t.GetProperty("isactive"));
			PropInfos.Add(t.GetProperty("costamount"));
			PropInfos.Add(t.GetProperty("isnetsalesexempt"));

			return PropInfos;
		}

		/// <summary>
		/// Serves as property documentation. Used for data readers.
		/// </summary>
		/// <returns>PropertyInfoCollection</returns>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			// Data readers use the same eleven properties as validation and reporting.
			return PropertyInformation();
		}		

		#endregion // Shared Methods
	}
}
