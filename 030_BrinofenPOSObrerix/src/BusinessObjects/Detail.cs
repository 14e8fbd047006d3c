/*
 * Defines Detail, a record whose 19 properties share their names with the column names it reads,
 * and DetailTypeEnum, a set of five numbered codes. A Detail can be filled from the current row of
 * an IDataReader or from an IDictionary keyed by column name. It can also be built field by field
 * or copied from another Detail. Each read passes a fallback to DataHelper: int.MinValue or
 * decimal.MinValue for numbers, null for text and nullable ids, false for flags, and
 * MxConstants.DATETIME_NULL for entrydate. These are the same values the shared Empty instance
 * carries. Setters raise OnPropertyChanged only on a real change and then drop the cached Items
 * dictionary. PropertyInformation lists the properties in column order so DetailList can expose
 * records through a data reader.
 */
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;
using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Diagnostics;
using System.Xml.Serialization;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
	/// <summary>
	/// Codes are fixed explicitly from 0 to 4. Detail itself stores dtl_type as a string and never
	/// reads this enum.
	/// </summary>
	public enum DetailTypeEnum
	{
		MenuItem = 0,
		MenuItemVoid = 1,
		Surcharge = 2,
		Tender = 3,
		Discount = 4
	}

	/// <summary>
	/// Items is marked XmlIgnore, so the name-to-value dictionary is left out of XML serialization
	/// while the fields below carry the data.
	/// </summary>
	[Serializable()]	
	public class Detail : EntityBase
	{
		#region Private fields

		/// <summary>
		/// Backing fields are hidden from the debugger so each value shows once, through its
		/// property. Outside the constructors these fields are written only by their own setters.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _trans_seq;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _chk_seq;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _dtl_seq;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _dtl_type;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _number;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _name;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _sales_type_seq;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private bool _voided;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private bool _error_correct;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Nullable<int> _reason_seq;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _entrydate;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _chk_cnt;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _chk_ttl;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _rpt_ttl;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _tm_tips;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Nullable<int> _ds_seq;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Nullable<int> _ds_parent_dtl_seq;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Nullable<int> _mi_seq;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _remarks1;
		/// <summary>
		/// Cache of column name to value, built on the first Items read. Every setter that changes
		/// a value sets it back to null so the next read rebuilds it.
		/// </summary>
		private Dictionary<string, object> _items;

		#endregion
		
		#region Public and internal properties


		public virtual int trans_seq
		{
			get { return _trans_seq; }
			// An int is never null, so both null tests are always false and the condition reduces
			// to !Equals(value). Assigning the current value does nothing, while a new value
			// raises OnPropertyChanged with the column name and clears the Items cache.
			set {
				if (this._trans_seq == null ? value != null : (!this._trans_seq.Equals(value) || value == null && this._trans_seq != null))
				{
					this._trans_seq = value;
					OnPropertyChanged("trans_seq");
					// Clearing the cache makes the next Items read rebuild from the fields.
					// Without this step Items would keep returning the values from before the
					// change.
					this._items = null;
				}
			}
		}

		public virtual int chk_seq
		{
			get { return _chk_seq; }
			set {
				if (this._chk_seq == null ? value != null : (!this._chk_seq.Equals(value) || value == null && this._chk_seq != null))
				{
					this._chk_seq = value;
					OnPropertyChanged("chk_seq");
					this._items = null;
				}
			}
		}

		public virtual int dtl_seq
		{
			get { return _dtl_seq; }
			set {
				if (this._dtl_seq == null ? value != null : (!this._dtl_seq.Equals(value) || value == null && this._dtl_seq != null))
				{
					this._dtl_seq = value;
					OnPropertyChanged("dtl_seq");
					this._items = null;
				}
			}
		}

		public virtual string dtl_type
		{
			get { return _dtl_type; }
			set {
				// The comparison is null-safe: null to null and equal text are no-ops. Null to
				// text, text to null, or differing text counts as a change. string.Equals is
				// ordinal, so "Tea" and "tea" differ.
				if (this._dtl_type == null ? value != null : (!this._dtl_type.Equals(value) || value == null && this._dtl_type != null))
				{
					this._dtl_type = value;
					OnPropertyChanged("dtl_type");
					this._items = null;
				}
			}
		}

		public virtual int number
		{
			get { return _number; }
			set {
				if (this._number == null ? value != null : (!this._number.Equals(value) || value == null && this._number != null))
				{
					this._number = value;
					OnPropertyChanged("number");
					this._items = null;
				}
			}
		}

		public virtual string name
		{
			get { return _name; }
			set {
				if (this._name == null ? value != null : (!this._name.Equals(value) || value == null && this._name != null))
				{
					this._name = value;
					OnPropertyChanged("name");
					this._items = null;
				}
			}
		}

		public virtual int sales_type_seq
		{
			get { return _sales_type_seq; }
			set {
				if (this._sales_type_seq == null ? value != null : (!this._sales_type_seq.Equals(value) || value == null && this._sales_type_seq != null))
				{
					this._sales_type_seq = value;
					OnPropertyChanged("sales_type_seq");
					this._items = null;
				}
			}
		}

		public virtual bool voided
		{
			get { return _voided; }
			set {
				// As with the int setters, the null tests can never hold for a bool, so only a
				// real flip between false and true raises the event.
				if (this._voided == null ? value != null : (!this._voided.Equals(value) || value == null && this._voided != null))
				{
					this._voided = value;
					OnPropertyChanged("voided");
					this._items = null;
				}
			}
		}

		public virtual bool error_correct
		{
			get { return _error_correct; }
			set {
				if (this._error_correct == null ? value != null : (!this._error_correct.Equals(value) || value == null && this._error_correct != null))
				{
					this._error_correct = value;
					OnPropertyChanged("error_correct");
					this._items = null;
				}
			}
		}

		public virtual Nullable<int> reason_seq
		{
			get { return _reason_seq; }
			set {
				// Nullable<int> uses a lifted comparison: null against null is equal and raises
				// nothing, while null against 0, or 3 against 4, is a change.
				if (this._reason_seq != value)
				{
					this._reason_seq = value;
					OnPropertyChanged("reason_seq");
					this._items = null;
				}
			}
		}

		public virtual DateTime entrydate
		{
			get { return _entrydate; }
			set {
				// DateTime.Equals compares ticks only, so two values at the same instant but with
				// a different Kind count as equal and raise no event.
				if (this._entrydate == null ? value != null : (!this._entrydate.Equals(value) || value == null && this._entrydate != null))
				{
					this._entrydate = value;
					OnPropertyChanged("entrydate");
					this._items = null;
				}
			}
		}

		public virtual int chk_cnt
		{
			get { return _chk_cnt; }
			set {
				if (this._chk_cnt == null ? value != null : (!this._chk_cnt.Equals(value) || value == null && this._chk_cnt != null))
				{
					this._chk_cnt = value;
					OnPropertyChanged("chk_cnt");
					this._items = null;
				}
			}
		}

		public virtual decimal chk_ttl
		{
			get { return _chk_ttl; }
			set {
				// decimal.Equals compares numeric value, not scale. Setting 10.5 over a stored
				// 10.50 is therefore no change and raises no event.
				if (this._chk_ttl == null ? value != null : (!this._chk_ttl.Equals(value) || value == null && this._chk_ttl != null))
				{
					this._chk_ttl = value;
					OnPropertyChanged("chk_ttl");
					this._items = null;
				}
			}
		}

		public virtual decimal rpt_ttl
		{
			get { return _rpt_ttl; }
			set {
				if (this._rpt_ttl == null ? value != null : (!this._rpt_ttl.Equals(value) || value == null && this._rpt_ttl != null))
				{
					this._rpt_ttl = value;
					OnPropertyChanged("rpt_ttl");
					this._items = null;
				}
			}
		}

		public virtual decimal tm_tips
		{
			get { return _tm_tips; }
			set {
				if (this._tm_tips == null ? value != null : (!this._tm_tips.Equals(value) || value == null && this._tm_tips != null))
				{
					this._tm_tips = value;
					OnPropertyChanged("tm_tips");
					this._items = null;
				}
			}
		}

		public virtual Nullable<int> ds_seq
		{
			get { return _ds_seq; }
			set {
				// Same lifted comparison as reason_seq; clearing ds_seq from 5 to null is a change
				// and clears the Items cache.
				if (this._ds_seq != value)
				{
					this._ds_seq = value;
					OnPropertyChanged("ds_seq");
					this._items = null;
				}
			}
		}

		public virtual Nullable<int> ds_parent_dtl_seq
		{
			get { return _ds_parent_dtl_seq; }
			set {
				if (this._ds_parent_dtl_seq != value)
				{
					this._ds_parent_dtl_seq = value;
					OnPropertyChanged("ds_parent_dtl_seq");
					this._items = null;
				}
			}
		}

		public virtual Nullable<int> mi_seq
		{
			get { return _mi_seq; }
			set {
				if (this._mi_seq != value)
				{
					this._mi_seq = value;
					OnPropertyChanged("mi_seq");
					this._items = null;
				}
			}
		}

		public virtual string remarks1
		{
			get { return _remarks1; }
			set {
				if (this._remarks1 == null ? value != null : (!this._remarks1.Equals(value) || value == null && this._remarks1 != null))
				{
					this._remarks1 = value;
					OnPropertyChanged("remarks1");
					this._items = null;
				}
			}
		}

		#endregion
		
		#region public constructors
		/// <summary>
		/// Leaves every field at its CLR default: 0 for ints and decimals, false, null, and default
		/// DateTime. These differ from the int.MinValue and decimal.MinValue values that Empty and
		/// the reader and dictionary constructors use.
		/// </summary>
		public Detail()
		{
		}

		/// <summary>
		/// Writes fields directly, so no change events fire and the Items cache stays unbuilt.
		/// Arguments are stored as given, with no range or null checks.
		/// </summary>
		public Detail(
			int trans_seq,
			int chk_seq,
			int dtl_seq,
			string dtl_type,
			int number,
			string name,
			int sales_type_seq,
			bool voided,
			bool error_correct,
			Nullable<int> reason_seq,
			DateTime entrydate,
			int chk_cnt,
			decimal chk_ttl,
			decimal rpt_ttl,
			decimal tm_tips,
			Nullable<int> ds_seq,
			Nullable<int> ds_parent_dtl_seq,
			Nullable<int> mi_seq,
			string remarks1)
			: this()
		{
			this._trans_seq = trans_seq;
			this._chk_seq = chk_seq;
			this._dtl_seq = dtl_seq;
			this._dtl_type = dtl_type;
			this._number = number;
			this._name = name;
			this._sales_type_seq = sales_type_seq;
			this._voided = voided;
			this._error_correct = error_correct;
			this._reason_seq = reason_seq;
			this._entrydate = entrydate;
			this._chk_cnt = chk_cnt;
			this._chk_ttl = chk_ttl;
			this._rpt_ttl = rpt_ttl;
			this._tm_tips = tm_tips;
			this._ds_seq = ds_seq;
			this._ds_parent_dtl_seq = ds_parent_dtl_seq;
			this._mi_seq = mi_seq;
			this._remarks1 = remarks1;
		}

		/// <summary>
		/// Reads the row the reader is on now. It never calls Read, so the caller must already have
		/// advanced the reader to a row. Each column is fetched by name with the fallback shown as
		/// the third argument.
		/// </summary>
		public Detail(IDataReader reader, bool closeAfterRead)
			: this()
		{
			this._trans_seq = DataHelper.TryGetValueFromReader(reader, "trans_seq", int.MinValue);
			this._chk_seq = DataHelper.TryGetValueFromReader(reader, "chk_seq", int.MinValue);
			this._dtl_seq = DataHelper.TryGetValueFromReader(reader, "dtl_seq", int.MinValue);
			this._dtl_type = DataHelper.TryGetValueFromReader(reader, "dtl_type", (string)null);
			this._number = DataHelper.TryGetValueFromReader(reader, "number", int.MinValue);
			this._name = DataHelper.TryGetValueFromReader(reader, "name", (string)null);
			this._sales_type_seq = DataHelper.TryGetValueFromReader(reader, "sales_type_seq", int.MinValue);
			this._voided = DataHelper.TryGetValueFromReader(reader, "voided", false);
			this._error_correct = DataHelper.TryGetValueFromReader(reader, "error_correct", false);
			this._reason_seq = DataHelper.TryGetValueFromReader(reader, "reason_seq", default(Nullable<int>));
			this._entrydate = DataHelper.TryGetValueFromReader(reader, "entrydate", MxConstants.DATETIME_NULL);
			this._chk_cnt = DataHelper.TryGetValueFromReader(reader, "chk_cnt", int.MinValue);
			this._chk_ttl = DataHelper.TryGetValueFromReader(reader, "chk_ttl", decimal.MinValue);
			this._rpt_ttl = DataHelper.TryGetValueFromReader(reader, "rpt_ttl", decimal.MinValue);
			this._tm_tips = DataHelper.TryGetValueFromReader(reader, "tm_tips", decimal.MinValue);
			this._ds_seq = DataHelper.TryGetValueFromReader(reader, "ds_seq", default(Nullable<int>));
			this._ds_parent_dtl_seq = DataHelper.TryGetValueFromReader(reader, "ds_parent_dtl_seq", default(Nullable<int>));
			this._mi_seq = DataHelper.TryGetValueFromReader(reader, "mi_seq", default(Nullable<int>));
			this._remarks1 = DataHelper.TryGetValueFromReader(reader, "remarks1", (string)null);

			// DetailList passes false so the reader stays open for its next rows. Passing true
			// ends the reader after this single row.
			if (closeAfterRead)
			{
				reader.Close();
			}
		}

		/// <summary>
		/// Closes the reader after filling this one record, so it suits a reader already positioned
		/// on the only row wanted.
		/// </summary>
		public Detail(IDataReader reader)
			: this(reader, true)
		{
		}

		/// <summary>
		/// Uses the same column names and fallbacks as the reader constructor, looked up in a
		/// dictionary keyed by column name. The keys match those that Items produces.
		/// </summary>
		public Detail(IDictionary dictionary)
			: this()
		{
			this._trans_seq = DataHelper.TryGetValueFromDictionary(dictionary, "trans_seq", int.MinValue);
			this._chk_seq = DataHelper.TryGetValueFromDictionary(dictionary, "chk_seq", int.MinValue);
			this._dtl_seq = DataHelper.TryGetValueFromDictionary(dictionary, "dtl_seq", int.MinValue);
			this._dtl_type = DataHelper.TryGetValueFromDictionary(dictionary, "dtl_type", (string)null);
			this._number = DataHelper.TryGetValueFromDictionary(dictionary, "number", int.MinValue);
			this._name = DataHelper.TryGetValueFromDictionary(dictionary, "name", (string)null);
			this._sales_type_seq = DataHelper.TryGetValueFromDictionary(dictionary, "sales_type_seq", int.MinValue);
			this._voided = DataHelper.TryGetValueFromDictionary(dictionary, "voided", false);
			this._error_correct = DataHelper.TryGetValueFromDictionary(dictionary, "error_correct", false);
			this._reason_seq = DataHelper.TryGetValueFromDictionary(dictionary, "reason_seq", default(Nullable<int>));
			this._entrydate = DataHelper.TryGetValueFromDictionary(dictionary, "entrydate", MxConstants.DATETIME_NULL);
			this._chk_cnt = DataHelper.TryGetValueFromDictionary(dictionary, "chk_cnt", int.MinValue);
			this._chk_ttl = DataHelper.TryGetValueFromDictionary(dictionary, "chk_ttl", decimal.MinValue);
			this._rpt_ttl = DataHelper.TryGetValueFromDictionary(dictionary, "rpt_ttl", decimal.MinValue);
			this._tm_tips = DataHelper.TryGetValueFromDictionary(dictionary, "tm_tips", decimal.MinValue);
			this._ds_seq = DataHelper.TryGetValueFromDictionary(dictionary, "ds_seq", default(Nullable<int>));
			this._ds_parent_dtl_seq = DataHelper.TryGetValueFromDictionary(dictionary, "ds_parent_dtl_seq", default(Nullable<int>));
			this._mi_seq = DataHelper.TryGetValueFromDictionary(dictionary, "mi_seq", default(Nullable<int>));
			this._remarks1 = DataHelper.TryGetValueFromDictionary(dictionary, "remarks1", (string)null);
		}

		/// <summary>
		/// Copies through the property setters, not the fields, so each value that differs from
		/// this new object's CLR defaults raises OnPropertyChanged. For example, a source with
		/// trans_seq 7 fires a trans_seq event, while voided false fires none. A null source throws
		/// NullReferenceException at the first read.
		/// </summary>
		public Detail(Detail source)
			: this()
		{
			this.trans_seq = source.trans_seq;
			this.chk_seq = source.chk_seq;
			this.dtl_seq = source.dtl_seq;
			this.dtl_type = source.dtl_type;
			this.number = source.number;
			this.name = source.name;
			this.sales_type_seq = source.sales_type_seq;
			this.voided = source.voided;
			this.error_correct = source.error_correct;
			this.reason_seq = source.reason_seq;
			this.entrydate = source.entrydate;
			this.chk_cnt = source.chk_cnt;
			this.chk_ttl = source.chk_ttl;
			this.rpt_ttl = source.rpt_ttl;
			this.tm_tips = source.tm_tips;
			this.ds_seq = source.ds_seq;
			this.ds_parent_dtl_seq = source.ds_parent_dtl_seq;
			this.mi_seq = source.mi_seq;
			this.remarks1 = source.remarks1;
		}

		#endregion
		
		/// <summary>
		/// Dictionary collection of properties, used by column name.
		/// </summary>
		[XmlIgnore]			
		public override Dictionary<string, object> Items
		{
			get
			{
				// Built once and reused until a setter clears it. Value-type fields are boxed
				// copies, so editing the returned dictionary changes no property. Keys and order
				// match the reader and dictionary constructors.
				if (this._items == null) {
					this._items = new Dictionary<string, object>();
					this._items.Add("trans_seq", this._trans_seq);
					this._items.Add("chk_seq", this._chk_seq);
					this._items.Add("dtl_seq", this._dtl_seq);
					this._items.Add("dtl_type", this._dtl_type);
					this._items.Add("number", this._number);
					this._items.Add("name", this._name);
					this._items.Add("sales_type_seq", this._sales_type_seq);
					this._items.Add("voided", this._voided);
					this._items.Add("error_correct", this._error_correct);
					this._items.Add("reason_seq", this._reason_seq);
					this._items.Add("entrydate", this._entrydate);
					this._items.Add("chk_cnt", this._chk_cnt);
					this._items.Add("chk_ttl", this._chk_ttl);
					this._items.Add("rpt_ttl", this._rpt_ttl);
					this._items.Add("tm_tips", this._tm_tips);
					this._items.Add("ds_seq", this._ds_seq);
					this._items.Add("ds_parent_dtl_seq", this._ds_parent_dtl_seq);
					this._items.Add("mi_seq", this._mi_seq);
					this._items.Add("remarks1", this._remarks1);
				}

				return this._items;
			}
		}

		/// <summary>
		/// Backing store for Empty, created on first access and then shared by every caller of
		/// Empty.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static Detail _empty;
		public static Detail Empty
		{
			get
			{
				// Built through the setters, so each sentinel lands in the same fields the reader
				// constructor's fallbacks fill. Any caller that sets a property on Empty changes
				// this one shared instance for all others.
				if (Detail._empty == null) {
					Detail._empty = new Detail();
					Detail._empty.trans_seq = int.MinValue;
					Detail._empty.chk_seq = int.MinValue;
					Detail._empty.dtl_seq = int.MinValue;
					Detail._empty.dtl_type = null;
					Detail._empty.number = int.MinValue;
					Detail._empty.name = null;
					Detail._empty.sales_type_seq = int.MinValue;
					Detail._empty.voided = false;
					Detail._empty.error_correct = false;
					Detail._empty.reason_seq = default(Nullable<int>);
					Detail._empty.entrydate = MxConstants.DATETIME_NULL;
					Detail._empty.chk_cnt = int.MinValue;
					Detail._empty.chk_ttl = decimal.MinValue;
					Detail._empty.rpt_ttl = decimal.MinValue;
					Detail._empty.tm_tips = decimal.MinValue;
					Detail._empty.ds_seq = default(Nullable<int>);
					Detail._empty.ds_parent_dtl_seq = default(Nullable<int>);
					Detail._empty.mi_seq = default(Nullable<int>);
					Detail._empty.remarks1 = null;
				}

				return Detail._empty;
			}
		}

		/// <summary>
		/// Returns a new collection on each call, listing the 19 properties in the same order as
		/// Items. Each name string must match a public property name exactly for GetProperty to
		/// find it.
		/// </summary>
		public static PropertyInfoCollection PropertyInformation()
		{
			Type type = typeof(Detail);
			PropertyInfoCollection pic = new PropertyInfoCollection();
			pic.Add(type.GetProperty("trans_seq"));
			pic.Add(type.GetProperty("chk_seq"));
			pic.Add(type.GetProperty("dtl_seq"));
			pic.Add(type.GetProperty("dtl_type"));
			pic.Add(type.GetProperty("number"));
			pic.Add(type.GetProperty("name"));
			pic.Add(type.GetProperty("sales_type_seq"));
			pic.Add(type.GetProperty("voided"));
			pic.Add(type.GetProperty("error_correct"));
			pic.Add(type.GetProperty("reason_seq"));
			pic.Add(type.GetProperty("entrydate"));
			pic.Add(type.GetProperty("chk_cnt"));
			pic.Add(type.GetProperty("chk_ttl"));
			pic.Add(type.GetProperty("rpt_ttl"));
			pic.Add(type.GetProperty("tm_tips"));
			pic.Add(type.GetProperty("ds_seq"));
			pic.Add(type.GetProperty("ds_parent_dtl_seq"));
			pic.Add(type.GetProperty("mi_seq"));
			pic.Add(type.GetProperty("remarks1"));

			return pic;
		}

		/// <summary>
		/// DetailList.CreateReader calls this to expose a list of Detail as a data reader. It
		/// simply reuses PropertyInformation.
		/// </summary>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			// Table columns and properties identical.
			return Detail.PropertyInformation();
		}
	}
}
