/*
 * Turns one promotion record from a Retalix transaction log into a typed ticket line holding POS,
 * till, batch, serial, barcode, promotion id, savings and promotion quantity. RecordHandler builds
 * a line from the record and appends it to the matching group in the shared
 * RetalixData.TranslatedData map. ToSalesMain later turns a line into a single sales row scaled by
 * the header's quantity. The Items dictionary is a lazily built copy of the field values; every
 * setter that changes a value clears it so the next read rebuilds it. The static members give a
 * shared MinValue-filled Empty instance and a reflection list of the eight data properties.
 */
namespace Brinofen.POS.Retalix.BusinessObjects
{
	using System;
	using System.Reflection;
	using System.Collections;
	using System.Data;
	using System.Data.SqlTypes;
	using System.Collections.Generic;
	using System.Xml.Serialization;
	using System.Xml.Schema;
	using System.Diagnostics;
	
	using Brinofen.POS.Retalix.BusinessObjects.Interfaces;
	using Brinofen.POS.Retalix.Data;

	/// <summary>
	/// Serializable so whole lines can be saved or copied as part of the translated transaction
	/// data.
	/// </summary>
	[Serializable]
	public class TicketItemLinePromotion : RetalixLineBase
	{
		/// <summary>
		/// Field positions inside a promotion record, read by the record constructor. Positions
		/// below 4 are not read by this class.
		/// </summary>
		private enum TicketItemLinePromotionIndex
		{
			/// <summary>
			/// The int value is cast and passed straight to GetFieldValue, so changing a number
			/// here changes which record column fills the field.
			/// </summary>
			POSID = 4,
			TillNum = 5,
			PosBatchID = 6,
			SerialNum = 7,
			ItemBarcodeEx = 8,
			PromoID = 9,
			TotalSavings = 10,
			PromotionQuantity = 11

		}

		#region Private Members
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _pOSID;
	
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _tillNum;
	
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _posBatchID;
	
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _serialNum;
	
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _itemBarcodeEx;
	
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _promoID;
	
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _totalSavings;
	
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private double _promotionQuantity;

		/// <summary>
		/// Cached name/value view built by Items; null means it must be rebuilt on the next read.
		/// </summary>
		private Dictionary<string, object> _items;

		/// <summary>
		/// Backing store for the Empty singleton, created on first access.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static TicketItemLinePromotion _empty;

		#endregion Private Members

		#region Retalix Process Record Members
		/// <summary>
		/// Returns true only when the line was filed under an existing group, and false when no
		/// matching key exists; in that case the line is dropped and nothing is added.
		/// </summary>
		public static bool RecordHandler(RetalixData data, RetalixRecordInfo record)
		{

			TicketItemLinePromotion line = new TicketItemLinePromotion(record);
			// The new line itself is used as the lookup key, so which group it joins depends on
			// how the key type compares lines, not on anything in this method.
			if (data.TranslatedData.ContainsKey(line))
			{
				data.TranslatedData[line].Add(line);
				return true;
			}

			return false;

		}
		#endregion Retalix Process Record Members
		
		/// <summary>
		/// Initializes a new instance of the <see cref="TicketItemLinePromotion"/> class.
		/// </summary>
		/// <param name="record">The record.</param>
		public TicketItemLinePromotion(RetalixRecordInfo record) : base(record)
		{

			// Reusable out targets: GetFieldValue writes typed values through out parameters,
			// which cannot target the properties directly.
			int readInt;
			decimal readDecimal;
			double readDouble;

			// Each read passes the type's default value, so a missing column yields 0, 0m, 0.0 or
			// an empty barcode rather than the MinValue markers used by Empty and the dictionary
			// constructor.
			record.GetFieldValue((int)TicketItemLinePromotionIndex.POSID, out readInt, default(int));
			_pOSID = readInt;

			record.GetFieldValue((int)TicketItemLinePromotionIndex.TillNum, out readInt, default(int));
			_tillNum = readInt;

			record.GetFieldValue((int)TicketItemLinePromotionIndex.PosBatchID, out readInt, default(int));
			_posBatchID = readInt;

			record.GetFieldValue((int)TicketItemLinePromotionIndex.SerialNum, out readInt, default(int));
			_serialNum = readInt;

			// The barcode goes straight into its field because a string field can be an out
			// target.
			record.GetFieldValue((int)TicketItemLinePromotionIndex.ItemBarcodeEx, out _itemBarcodeEx, string.Empty);

			record.GetFieldValue((int)TicketItemLinePromotionIndex.PromoID, out readInt, default(int));
			_promoID = readInt;

			record.GetFieldValue((int)TicketItemLinePromotionIndex.TotalSavings, out readDecimal, default(decimal));
			_totalSavings = readDecimal;

			// PromotionQuantity is read as a double, so fractional quantities such as weights are
			// kept.
			record.GetFieldValue((int)TicketItemLinePromotionIndex.PromotionQuantity, out readDouble, default(double));
			_promotionQuantity = readDouble;

			// Runs after all fields are read, so the transaction id takes the till number just
			// parsed; for example, a record with till 7 gets transaction id 7.
			_transactionID = TillNum;
		}

		/// <summary>
		/// Always returns a list with exactly one row for this promotion line.
		/// </summary>
		public override SalesMainList ToSalesMain(IRetalixHeader header)
		{
			SalesMainList returnList = new SalesMainList();
			// Quantity is the promotion quantity times the header's master quantity, for example 2
			// × 3 = 6, while the savings amount is passed unscaled. The promotion id and barcode
			// fill their own slots, and the remaining arguments are fixed literals, nulls, zeros
			// or empty strings.
			returnList.Add(new SalesMain(null, "F", null, "Promo", null, null, null, _promotionQuantity * header.MasterQuantity, _totalSavings, null, null, null, 0, _promoID, _itemBarcodeEx, 0, 0, 0, 0, string.Empty, null, string.Empty, null, null, null, null));
            
			return returnList;
		}
		#region Data Properties

		///<summary>
		///POSID
		///</summary>
		public virtual int POSID
		{
			get { return _pOSID; }
			set
			{
				// The first comparison alone decides for int values; when a value changes, the
				// field is updated, listeners are notified, and the cached Items view is cleared.
				if (this._pOSID != value || (this._pOSID == null && value != null) || (value != null && !(this._pOSID.Equals(value))))
				{
					this._pOSID = value;
					OnPropertyChanged("POSID");
					// Clearing the cache here keeps Items in step with the property values;
					// without it Items would keep returning the old value.
					_items = null;
				}
			}
		}

		///<summary>
		///TillNum
		///</summary>
		public virtual int TillNum
		{
			get { return _tillNum; }
			set
			{
				if (this._tillNum != value || (this._tillNum == null && value != null) || (value != null && !(this._tillNum.Equals(value))))
				{
					this._tillNum = value;
					OnPropertyChanged("TillNum");
					_items = null;
				}
			}
		}

		///<summary>
		///PosBatchID
		///</summary>
		public virtual int PosBatchID
		{
			get { return _posBatchID; }
			set
			{
				if (this._posBatchID != value || (this._posBatchID == null && value != null) || (value != null && !(this._posBatchID.Equals(value))))
				{
					this._posBatchID = value;
					OnPropertyChanged("PosBatchID");
					_items = null;
				}
			}
		}

		///<summary>
		///SerialNum
		///</summary>
		public virtual int SerialNum
		{
			get { return _serialNum; }
			set
			{
				if (this._serialNum != value || (this._serialNum == null && value != null) || (value != null && !(this._serialNum.Equals(value))))
				{
					this._serialNum = value;
					OnPropertyChanged("SerialNum");
					_items = null;
				}
			}
		}

		///<summary>
		///The item barcode
		///</summary>
		public virtual string ItemBarcodeEx
		{
			get { return _itemBarcodeEx; }
			set
			{
				// For the string property, every part of the test applies: going from null to a
				// value, or from a value to null, counts as a change and clears the cache.
				if (this._itemBarcodeEx != value || (this._itemBarcodeEx == null && value != null) || (value != null && !(this._itemBarcodeEx.Equals(value))))
				{
					this._itemBarcodeEx = value;
					OnPropertyChanged("ItemBarcodeEx");
					_items = null;
				}
			}
		}

		///<summary>
		///PromoID
		///</summary>
		public virtual int PromoID
		{
			get { return _promoID; }
			set
			{
				if (this._promoID != value || (this._promoID == null && value != null) || (value != null && !(this._promoID.Equals(value))))
				{
					this._promoID = value;
					OnPropertyChanged("PromoID");
					_items = null;
				}
			}
		}

		///<summary>
		///Total amount saved
		///</summary>
		public virtual decimal TotalSavings
		{
			get { return _totalSavings; }
			set
			{
				if (this._totalSavings != value || (this._totalSavings == null && value != null) || (value != null && !(this._totalSavings.Equals(value))))
				{
					this._totalSavings = value;
					OnPropertyChanged("TotalSavings");
					_items = null;
				}
			}
		}

		///<summary>
		///PromotionQuantity
		///</summary>
		public virtual double PromotionQuantity
		{
			get { return _promotionQuantity; }
			set
			{
				if (this._promotionQuantity != value || (this._promotionQuantity == null && value != null) || (value != null && !(this._promotionQuantity.Equals(value))))
				{
					this._promotionQuantity = value;
					OnPropertyChanged("PromotionQuantity");
					_items = null;
				}
			}
		}
	/// <summary>
	/// Initializes a new instance of the <see cref="TicketItemLinePromotion"/> class.
	/// </summary>
	public TicketItemLinePromotion()
	{
	}

	/// <summary>
	/// Initializes a new instance of the <see cref="TicketItemLinePromotion"/> class.
	/// </summary>
	/// <param name="pOSID">The POSID.</param>
	/// <param name="tillNum">The TillNum.</param>
	/// <param name="posBatchID">The PosBatchID.</param>
	/// <param name="serialNum">The SerialNum.</param>
	/// <param name="itemBarcodeEx">The ItemBarCodeEx.</param>
	/// <param name="promoID">The PromoID.</param>
	/// <param name="totalSavings">The TotalSavings.</param>
	/// <param name="promotionQuantity">The PromotionQuantity.</param>
	public TicketItemLinePromotion(int pOSID, int tillNum, int posBatchID, int serialNum, string itemBarcodeEx, int promoID, decimal totalSavings, double promotionQuantity) : this()
	{
	
		_pOSID = pOSID;
	
		_tillNum = tillNum;
	
		_posBatchID = posBatchID;
	
		_serialNum = serialNum;
	
		_itemBarcodeEx = itemBarcodeEx;
	
		_promoID = promoID;
	
		_totalSavings = totalSavings;
	
		_promotionQuantity = promotionQuantity;
	
	}
	
	/// <summary>
	/// Initializes a new instance of the <see cref="TicketItemLinePromotion" /> class.
	/// </summary>
	/// <param name="dictionary">The dictionary.</param>
	public TicketItemLinePromotion(IDictionary dictionary) : this()
	{

		// Missing keys fall back to int.MinValue and similar minimums, the same markers Empty
		// uses, so a line built from a partial dictionary can be told apart from one read from a
		// record with zero values.
		this._pOSID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "POSID", int.MinValue);

		this._tillNum = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "TillNum", int.MinValue);

		this._posBatchID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PosBatchID", int.MinValue);

		this._serialNum = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "SerialNum", int.MinValue);

		// The barcode falls back to null, matching Empty's ItemBarcodeEx.
		this._itemBarcodeEx = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "ItemBarcodeEx", default(string));

		this._promoID = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PromoID", int.MinValue);

		this._totalSavings = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "TotalSavings", decimal.MinValue);

		this._promotionQuantity = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary(dictionary, "PromotionQuantity", double.MinValue);

	}
	
	#endregion Data Properties
	


	#region public IDictionary Items

	/// <summary>
	/// Items stored in the object.
	/// </summary>

	[XmlIgnore]
	public override Dictionary<string,object> Items
	{
		get
		{
			// Built on first read after construction or after any setter change; the keys match
			// the property names, which lets the dictionary constructor read this output back in.
			if (_items == null)
			{
				_items = new Dictionary<string, object>();
				_items.Add("POSID", _pOSID);
				_items.Add("TillNum", _tillNum);
				_items.Add("PosBatchID", _posBatchID);
				_items.Add("SerialNum", _serialNum);
				_items.Add("ItemBarcodeEx", _itemBarcodeEx);
				_items.Add("PromoID", _promoID);
				_items.Add("TotalSavings", _totalSavings);
				_items.Add("PromotionQuantity", _promotionQuantity);
			}
			return _items;
		}
	}
	#endregion public IDictionary Items

	#region public static TicketItemLinePromotion Empty
	/// <summary>
	/// Gets the empty.
	/// </summary>
	/// <value>The empty.</value>
	public static TicketItemLinePromotion Empty
	{
		get
		{
			// After the first call the same instance is returned every time, so any change made to
			// it through its setters is seen by all later callers.
			if (_empty == null)
			{
				_empty = new TicketItemLinePromotion();
				// Assigning through the setters raises OnPropertyChanged for each field while the
				// singleton is being built.
				_empty.POSID = int.MinValue;
				_empty.TillNum = int.MinValue;
				_empty.PosBatchID = int.MinValue;
				_empty.SerialNum = int.MinValue;
				_empty.ItemBarcodeEx = null;
				_empty.PromoID = int.MinValue;
				_empty.TotalSavings = decimal.MinValue;
				_empty.PromotionQuantity = double.MinValue;
			}
			return _empty;
		}
	}
	#endregion public static TicketItemLinePromotion Empty

	#region public static PropertyInfoCollection PropertyInformation()
	/// <summary>
	/// Propertieses the info collection.
	/// </summary>
	/// <returns></returns>
	public static RENVATEC.Utilities.PropertyInfoCollection PropertyInformation()
	{
		// A new collection is built on each call, listing the same eight properties in the same
		// order as the Items keys.
		RENVATEC.Utilities.PropertyInfoCollection returnValue = new RENVATEC.Utilities.PropertyInfoCollection();
		
		Type objectType = typeof(TicketItemLinePromotion);

		// Properties are looked up by name through reflection; Type.GetProperty returns null for a
		// name that does not exist, so renaming a property without updating this list adds a null
		// entry.
		returnValue.Add(objectType.GetProperty("POSID"));
		returnValue.Add(objectType.GetProperty("TillNum"));
		returnValue.Add(objectType.GetProperty("PosBatchID"));
		returnValue.Add(objectType.GetProperty("SerialNum"));
		returnValue.Add(objectType.GetProperty("ItemBarcodeEx"));
		returnValue.Add(objectType.GetProperty("PromoID"));
		returnValue.Add(objectType.GetProperty("TotalSavings"));
		returnValue.Add(objectType.GetProperty("PromotionQuantity"));

		return returnValue;
	}
	#endregion public static PropertyInfoCollection PropertyInformation()
	#region public static PropertyInfoCollection ReaderPropertyInformation()

	/// <summary>
	/// Properties the info collection.
	/// </summary>
	/// <returns></returns>
	public static RENVATEC.Utilities.PropertyInfoCollection ReaderPropertyInformation()
	{
		// Returns the same property set as PropertyInformation, so reader and general consumers
		// see identical metadata.
		return PropertyInformation();
	}
	#endregion public static PropertyInfoCollection ReaderPropertyInformation()
}
}
