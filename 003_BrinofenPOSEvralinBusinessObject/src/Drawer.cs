/*
 * Holds one drawer record (business date, drawer number, employee id, register number), built from
 * explicit values, a dictionary or an XML node, and, when built with a data cache, the drawer's
 * transactions as well. Each property setter stores only a value that differs from the current
 * one, raises a change notification and clears the cached Items dictionary, which the next read of
 * Items rebuilds from the fields. ToSalesMain passes the drawer's business date to its transaction
 * list for conversion, so it needs a drawer created by the constructor that loads transactions. A
 * shared Empty instance and reflection-based property lists serve validation, reporting and data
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
	public class Drawer : EntityBase
	{
		/// <summary>
		/// XPath relative to the drawer's own node: it selects each transaction element directly
		/// under a transactions child element.
		/// </summary>
		const string _xpathTransactions = "transactions/transaction";

		/// <summary>
		/// Snapshot of the four field values keyed by property name. Null means it must be rebuilt:
		/// the Items getter fills it, and every setter that changes a value sets it back to null.
		/// </summary>
		Dictionary<string, object> _items;

		// navigation properties
		TransactionList _transactions;
		/// <summary>
		/// Set only by the XmlNode-plus-cache constructor; a drawer made by any other constructor
		/// leaves this null.
		/// </summary>
		public TransactionList Transactions
		{
			get { return _transactions; }
		}

		/// <summary>
		/// Chaining to this(node) reads the four scalar fields before the transactions are loaded.
		/// If the node has no matching transaction elements, SelectNodes gives an empty node list
		/// and the TransactionList starts with no entries.
		/// </summary>
		public Drawer(XmlNode node, EvralinDataCache cache) : this(node)
		{
			// transactions
			XmlNodeList transactions = node.SelectNodes(_xpathTransactions);
			_transactions = new TransactionList(transactions, cache);
		}

		/// <summary>
		/// Needs _transactions to be set, so call it only on a drawer built with an XmlNode and a
		/// cache. The result is whatever the transaction list builds for the given entity id and
		/// this drawer's business date.
		/// </summary>
		public Dictionary<long,SalesMainList> ToSalesMain(int entityID)
		{
			return _transactions.ToSalesMain(entityID, _businessdate);
		}

		#region Logical Model

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		DateTime _businessdate;
		public virtual DateTime businessdate 
		{
			get { return _businessdate; }
			set 
			{
				// Assigns only when the new date differs by Equals. A change raises the
				// notification and discards _items so that Items picks up the new date; assigning
				// the same date again does nothing.
				if ((_businessdate == null && value != null) 
					||  ((value != null && !(_businessdate.Equals(value))) || (value == null && _businessdate != null)))
				{
					_businessdate = value;
					OnPropertyChanged("businessdate");
					_items = null;
				}
			}
		}
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		long _drawernum;
		public virtual long drawernum 
		{
			get { return _drawernum; }
			set 
			{
				// Same change rule as businessdate: a differing value is stored, announced and
				// invalidates the Items snapshot.
				if ((_drawernum == null && value != null) 
					||  ((value != null && !(_drawernum.Equals(value))) || (value == null && _drawernum != null)))
				{
					_drawernum = value;
					OnPropertyChanged("drawernum");
					_items = null;
				}
			}
		}
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		int _employeeid;
		public virtual int employeeid 
		{
			get { return _employeeid; }
			set 
			{
				// Same change rule: only a differing employee id is stored, announced and clears
				// the Items snapshot.
				if ((_employeeid == null && value != null) 
					||  ((value != null && !(_employeeid.Equals(value))) || (value == null && _employeeid != null)))
				{
					_employeeid = value;
					OnPropertyChanged("employeeid");
					_items = null;
				}
			}
		}
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		int _registernum;
		public virtual int registernum 
		{
			get { return _registernum; }
			set 
			{
				// Same change rule: only a differing register number is stored, announced and
				// clears the Items snapshot.
				if ((_registernum == null && value != null) 
					||  ((value != null && !(_registernum.Equals(value))) || (value == null && _registernum != null)))
				{
					_registernum = value;
					OnPropertyChanged("registernum");
					_items = null;
				}
			}
		}

		#endregion // Logical Model

		#region Constructors

		public Drawer() : base() {}

		/// <summary>
		/// Writes the fields directly, so no change notifications are raised; _items is still null,
		/// so the first Items read reflects these values.
		/// </summary>
		public Drawer(DateTime businessdate, long drawernum, int employeeid, int registernum) : this()
		{
			_businessdate = businessdate;
			_drawernum = drawernum;
			_employeeid = employeeid;
			_registernum = registernum;
		}

		public Drawer(IDictionary dictionary) : this()
		{
			// A missing dictionary key falls back to DATETIME_NULL, long.MinValue, 0 and 0, the
			// same values Empty holds.
			_businessdate = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "businessdate", MxConstants.DATETIME_NULL);
			_drawernum = DataHelper.TryGetValueFromDictionary<long>(dictionary, "drawernum", long.MinValue);
			_employeeid = DataHelper.TryGetValueFromDictionary<int>(dictionary, "employeeid", 0);
			_registernum = DataHelper.TryGetValueFromDictionary<int>(dictionary, "registernum", 0);
		}

		public Drawer(XmlNode node) : this()
		{
			// Unlike the dictionary constructor, a missing employeeid or registernum element
			// yields int.MinValue here, not 0.
			_businessdate = DataHelper.TryGetValueFromNode<DateTime>(node, "businessdate", MxConstants.DATETIME_NULL);
			_drawernum = DataHelper.TryGetValueFromNode<long>(node, "drawernum", long.MinValue);
			_employeeid = DataHelper.TryGetValueFromNode<int>(node, "employeeid", int.MinValue);
			_registernum = DataHelper.TryGetValueFromNode<int>(node, "registernum", int.MinValue);
		}

		#endregion // Constructors

		#region EntityBase members

		[XmlIgnore]
		public override Dictionary<string, object> Items
		{
			get
			{
				// Built lazily from the current fields. Example: read Items, then set drawernum to
				// 7; the setter nulls _items, so the next read rebuilds it with drawernum 7.
				if (_items == null)
				{
					_items = new Dictionary<string, object>();
					_items.Add("businessdate", _businessdate);
					_items.Add("drawernum", _drawernum);
					_items.Add("employeeid", _employeeid);
					_items.Add("registernum", _registernum);
				}
				return _items;
			}
		}

		#endregion // EntityBase members

		#region Shared Methods

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		static Drawer _empty;
		public static Drawer Empty
		{
			get
			{
				// Created on first access and then reused, so every caller receives the same
				// instance and sees any change made to it. Its values are assigned through the
				// setters, which raises change notifications on this new object.
				if (_empty == null)
				{
					_empty = new Drawer();
					_empty.businessdate = MxConstants.DATETIME_NULL;
					_empty.drawernum = long.MinValue;
					_empty.employeeid = 0;
					_empty.registernum = 0;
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
			// Looks up each property by name through reflection and adds them in a fixed order.
			// Type.GetProperty returns null for a name that matches no public property, so these
			// strings must follow any property rename.
			PropertyInfoCollection PropInfos = new PropertyInfoCollection();
			Type t = typeof(Drawer);
			
			PropInfos.Add(t.GetProperty("businessdate"));
			PropInfos.Add(t.GetProperty("drawernum"));
			PropInfos.Add(t.GetProperty("employeeid"));
			PropInfos.Add(t.GetProperty("registernum"));

			return PropInfos;
		}

		/// <summary>
		/// Serves as property documentation. Used for data readers.
		/// </summary>
		/// <returns>PropertyInfoCollection</returns>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			// Readers use exactly the same four properties as validation and reporting.
			return PropertyInformation();
		}		

		#endregion // Shared Methods
	}
}
