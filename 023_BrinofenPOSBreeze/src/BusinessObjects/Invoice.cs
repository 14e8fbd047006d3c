/*
 * Holds one invoice row as a change-tracking entity. It can be filled from explicit values, from
 * the current row of an IDataReader, or from a dictionary keyed by property name. Each property
 * setter raises OnPropertyChanged only when the stored value really changes, and it clears the
 * cached Items dictionary so the next read rebuilds it from the fields. Empty is a lazily built
 * shared instance holding the same sentinel values the reader and dictionary constructors use as
 * fallbacks. PropertyInformation lists the properties by reflection in the same order as Items,
 * and the list's CreateReader uses that list to expose invoices as a data reader.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using Brinofen.Common.Collections;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;
using System.Diagnostics;
using System.Xml.Serialization;

namespace Brinofen.POS.Breeze.BusinessObjects
{
	/// <summary>
	/// Serializable entity with 27 stored values; the properties are virtual, so a subclass can
	/// override them, and every setter follows the same compare, notify and invalidate pattern.
	/// </summary>
	[Serializable]
	public class Invoice : EntityBase
	{
		/// <summary>
		/// The backing fields are hidden from debugger variable windows, so the debugger shows the
		/// properties instead; the constructors write these fields directly rather than going
		/// through the setters.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int16 _site;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _date;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _time;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _pOSId;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int16 _shift;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int16 _operatorID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _sequenceNumber;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _docket;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int16 _taxRate;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Double _unitTaxPayClaim;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _productCode;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _customerCode;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int16 _pump;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int16 _hose;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Decimal _price;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Boolean _priceOverride;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Double _quantity;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _productGroup;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _productDept;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _custCategory;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Decimal _cost;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Decimal _value;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int16 _subAcct;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _productDescription;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _reference;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _recordType;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _supplier;
		public virtual Int16 Site
		{
			get { return _site; }
			set
			{
				// For a value-type field such as Int16, comparing with null is always false, so
				// only the Equals test decides: changing Site from 3 to 3 does nothing, while 3 to
				// 4 stores the value, raises the event and resets the cache.
				if (_site == null && value != null || (value != null && !_site.Equals(value)) || (value == null && _site != null))
				{
					_site = value;
					OnPropertyChanged("Site");
					// Clearing the cache here is what keeps Items in step with the fields; without
					// it, Items would keep returning the values boxed when it was first read.
					_items = null;
				}
			}
		}

		public virtual DateTime Date
		{
			get { return _date; }
			set
			{
				// DateTime.Equals compares ticks only, so assigning the same instant with a
				// different Kind counts as no change and raises no event.
				if (_date == null && value != null || (value != null && !_date.Equals(value)) || (value == null && _date != null))
				{
					_date = value;
					OnPropertyChanged("Date");
					_items = null;
				}
			}
		}

		public virtual DateTime Time
		{
			get { return _time; }
			set
			{
				// Time is stored as its own DateTime apart from Date, and the reader, dictionary
				// and Empty paths all use MxConstants.DATETIME_NULL for it.
				if (_time == null && value != null || (value != null && !_time.Equals(value)) || (value == null && _time != null))
				{
					_time = value;
					OnPropertyChanged("Time");
					_items = null;
				}
			}
		}

		public virtual Int32 POSId
		{
			get { return _pOSId; }
			set
			{
				if (_pOSId == null && value != null || (value != null && !_pOSId.Equals(value)) || (value == null && _pOSId != null))
				{
					_pOSId = value;
					OnPropertyChanged("POSId");
					_items = null;
				}
			}
		}

		public virtual Int16 Shift
		{
			get { return _shift; }
			set
			{
				if (_shift == null && value != null || (value != null && !_shift.Equals(value)) || (value == null && _shift != null))
				{
					_shift = value;
					OnPropertyChanged("Shift");
					_items = null;
				}
			}
		}

		public virtual Int16 OperatorID
		{
			get { return _operatorID; }
			set
			{
				if (_operatorID == null && value != null || (value != null && !_operatorID.Equals(value)) || (value == null && _operatorID != null))
				{
					_operatorID = value;
					OnPropertyChanged("OperatorID");
					_items = null;
				}
			}
		}

		public virtual Int32 SequenceNumber
		{
			get { return _sequenceNumber; }
			set
			{
				if (_sequenceNumber == null && value != null || (value != null && !_sequenceNumber.Equals(value)) || (value == null && _sequenceNumber != null))
				{
					_sequenceNumber = value;
					OnPropertyChanged("SequenceNumber");
					_items = null;
				}
			}
		}

		public virtual Int32 Docket
		{
			get { return _docket; }
			set
			{
				if (_docket == null && value != null || (value != null && !_docket.Equals(value)) || (value == null && _docket != null))
				{
					_docket = value;
					OnPropertyChanged("Docket");
					_items = null;
				}
			}
		}

		public virtual Int16 TaxRate
		{
			get { return _taxRate; }
			set
			{
				if (_taxRate == null && value != null || (value != null && !_taxRate.Equals(value)) || (value == null && _taxRate != null))
				{
					_taxRate = value;
					OnPropertyChanged("TaxRate");
					_items = null;
				}
			}
		}

		public virtual Double UnitTaxPayClaim
		{
			get { return _unitTaxPayClaim; }
			set
			{
				// Double.Equals treats NaN as equal to NaN, so assigning NaN twice in a row raises
				// only one change event.
				if (_unitTaxPayClaim == null && value != null || (value != null && !_unitTaxPayClaim.Equals(value)) || (value == null && _unitTaxPayClaim != null))
				{
					_unitTaxPayClaim = value;
					OnPropertyChanged("UnitTaxPayClaim");
					_items = null;
				}
			}
		}

		public virtual String ProductCode
		{
			get { return _productCode; }
			set
			{
				// For strings all three clauses matter: null to "A" hits the first clause, and the
				// short-circuit keeps Equals from running on a null field; "A" to "a" hits the
				// second, because the comparison is ordinal and case-sensitive; "A" to null hits
				// the third; null to null matches none and does nothing.
				if (_productCode == null && value != null || (value != null && !_productCode.Equals(value)) || (value == null && _productCode != null))
				{
					_productCode = value;
					OnPropertyChanged("ProductCode");
					_items = null;
				}
			}
		}

		public virtual String CustomerCode
		{
			get { return _customerCode; }
			set
			{
				if (_customerCode == null && value != null || (value != null && !_customerCode.Equals(value)) || (value == null && _customerCode != null))
				{
					_customerCode = value;
					OnPropertyChanged("CustomerCode");
					_items = null;
				}
			}
		}

		public virtual Int16 Pump
		{
			get { return _pump; }
			set
			{
				if (_pump == null && value != null || (value != null && !_pump.Equals(value)) || (value == null && _pump != null))
				{
					_pump = value;
					OnPropertyChanged("Pump");
					_items = null;
				}
			}
		}

		public virtual Int16 Hose
		{
			get { return _hose; }
			set
			{
				if (_hose == null && value != null || (value != null && !_hose.Equals(value)) || (value == null && _hose != null))
				{
					_hose = value;
					OnPropertyChanged("Hose");
					_items = null;
				}
			}
		}

		public virtual Decimal Price
		{
			get { return _price; }
			set
			{
				// Decimal.Equals compares numeric value and ignores scale, so changing Price from
				// 1.0m to 1.00m stores nothing and raises no event, and the field keeps its old
				// scale.
				if (_price == null && value != null || (value != null && !_price.Equals(value)) || (value == null && _price != null))
				{
					_price = value;
					OnPropertyChanged("Price");
					_items = null;
				}
			}
		}

		public virtual Boolean PriceOverride
		{
			get { return _priceOverride; }
			set
			{
				// A Boolean can only flip, so any assignment that differs from the current value
				// raises the event.
				if (_priceOverride == null && value != null || (value != null && !_priceOverride.Equals(value)) || (value == null && _priceOverride != null))
				{
					_priceOverride = value;
					OnPropertyChanged("PriceOverride");
					_items = null;
				}
			}
		}

		public virtual Double Quantity
		{
			get { return _quantity; }
			set
			{
				// Double.Equals treats 0.0 and -0.0 as equal, so switching Quantity between them
				// is not recorded.
				if (_quantity == null && value != null || (value != null && !_quantity.Equals(value)) || (value == null && _quantity != null))
				{
					_quantity = value;
					OnPropertyChanged("Quantity");
					_items = null;
				}
			}
		}

		public virtual String ProductGroup
		{
			get { return _productGroup; }
			set
			{
				if (_productGroup == null && value != null || (value != null && !_productGroup.Equals(value)) || (value == null && _productGroup != null))
				{
					_productGroup = value;
					OnPropertyChanged("ProductGroup");
					_items = null;
				}
			}
		}

		public virtual String ProductDept
		{
			get { return _productDept; }
			set
			{
				if (_productDept == null && value != null || (value != null && !_productDept.Equals(value)) || (value == null && _productDept != null))
				{
					_productDept = value;
					OnPropertyChanged("ProductDept");
					_items = null;
				}
			}
		}

		public virtual String CustCategory
		{
			get { return _custCategory; }
			set
			{
				if (_custCategory == null && value != null || (value != null && !_custCategory.Equals(value)) || (value == null && _custCategory != null))
				{
					_custCategory = value;
					OnPropertyChanged("CustCategory");
					_items = null;
				}
			}
		}

		public virtual Decimal Cost
		{
			get { return _cost; }
			set
			{
				if (_cost == null && value != null || (value != null && !_cost.Equals(value)) || (value == null && _cost != null))
				{
					_cost = value;
					OnPropertyChanged("Cost");
					_items = null;
				}
			}
		}

		public virtual Decimal Value
		{
			get { return _value; }
			set
			{
				// The lowercase value is the setter's incoming argument and _value is the backing
				// field; only their case tells them apart.
				if (_value == null && value != null || (value != null && !_value.Equals(value)) || (value == null && _value != null))
				{
					_value = value;
					OnPropertyChanged("Value");
					_items = null;
				}
			}
		}

		public virtual Int16 SubAcct
		{
			get { return _subAcct; }
			set
			{
				if (_subAcct == null && value != null || (value != null && !_subAcct.Equals(value)) || (value == null && _subAcct != null))
				{
					_subAcct = value;
					OnPropertyChanged("SubAcct");
					_items = null;
				}
			}
		}

		public virtual String ProductDescription
		{
			get { return _productDescription; }
			set
			{
				if (_productDescription == null && value != null || (value != null && !_productDescription.Equals(value)) || (value == null && _productDescription != null))
				{
					_productDescription = value;
					OnPropertyChanged("ProductDescription");
					_items = null;
				}
			}
		}

		public virtual String Reference
		{
			get { return _reference; }
			set
			{
				if (_reference == null && value != null || (value != null && !_reference.Equals(value)) || (value == null && _reference != null))
				{
					_reference = value;
					OnPropertyChanged("Reference");
					_items = null;
				}
			}
		}

		public virtual String RecordType
		{
			get { return _recordType; }
			set
			{
				if (_recordType == null && value != null || (value != null && !_recordType.Equals(value)) || (value == null && _recordType != null))
				{
					_recordType = value;
					OnPropertyChanged("RecordType");
					_items = null;
				}
			}
		}

		public virtual String Supplier
		{
			get { return _supplier; }
			set
			{
				if (_supplier == null && value != null || (value != null && !_supplier.Equals(value)) || (value == null && _supplier != null))
				{
					_supplier = value;
					OnPropertyChanged("Supplier");
					_items = null;
				}
			}
		}

	    /// <summary>
	    ///     This is a default constructor of <see cref="Invoice" />.
	    /// </summary>
	    public Invoice()
	    {
	    }

	    /// <summary>
	    /// 	This is a constructor of <see cref="Invoice" />.
	    /// </summary>
	    public Invoice(Int16 site, DateTime date, DateTime time, Int32 pOSId, Int16 shift, Int16 operatorID, Int32 sequenceNumber, Int32 docket, Int16 taxRate, Double unitTaxPayClaim, String productCode, String customerCode, Int16 pump, Int16 hose, Decimal price, Boolean priceOverride, Double quantity, String productGroup, String productDept, String custCategory, Decimal cost, Decimal value, Int16 subAcct, String productDescription, String reference, String recordType, String supplier)
            : this()
		{
			// Assigning fields directly raises no OnPropertyChanged events. The Items cache needs
			// no reset because it is still null on a new instance.
			_site = site;
			_date = date;
			_time = time;
			_pOSId = pOSId;
			_shift = shift;
			_operatorID = operatorID;
			_sequenceNumber = sequenceNumber;
			_docket = docket;
			_taxRate = taxRate;
			_unitTaxPayClaim = unitTaxPayClaim;
			_productCode = productCode;
			_customerCode = customerCode;
			_pump = pump;
			_hose = hose;
			_price = price;
			_priceOverride = priceOverride;
			_quantity = quantity;
			_productGroup = productGroup;
			_productDept = productDept;
			_custCategory = custCategory;
			_cost = cost;
			_value = value;
			_subAcct = subAcct;
			_productDescription = productDescription;
			_reference = reference;
			_recordType = recordType;
			_supplier = supplier;
		}

	    /// <summary>
	    /// 	This is a constructor from a <see cref="IDataReader" />.
	    /// </summary>
	    /// <param name="reader">
	    /// 	A <see cref="IDataReader" />
	    /// 	pointing to a valid data row.
	    /// </param>
	    /// <param name="closeAfterRead">
	    /// 	A <see cref="Boolean" />. <see langword="true" /> if
	    /// 	the reader should close after reading the data from the reader.
	    /// </param>
	    public Invoice(IDataReader reader, Boolean closeAfterRead)
	        : this()
	    {
	        // Every column is read by the same name as its property. The fallback passed for each
	        // one matches the value Empty assigns, for example Int16.MinValue for Site and null
	        // for the strings.
	        _site = DataHelper.TryGetValueFromReader(reader, "Site", Int16.MinValue);
	        _date = DataHelper.TryGetValueFromReader(reader, "Date", MxConstants.DATETIME_NULL);
	        _time = DataHelper.TryGetValueFromReader(reader, "Time", MxConstants.DATETIME_NULL);
	        _pOSId = DataHelper.TryGetValueFromReader(reader, "POSId", Int32.MinValue);
	        _shift = DataHelper.TryGetValueFromReader(reader, "Shift", Int16.MinValue);
	        _operatorID = DataHelper.TryGetValueFromReader(reader, "OperatorID", Int16.MinValue);
	        _sequenceNumber = DataHelper.TryGetValueFromReader(reader, "SequenceNumber", Int32.MinValue);
	        _docket = DataHelper.TryGetValueFromReader(reader, "Docket", Int32.MinValue);
	        _taxRate = DataHelper.TryGetValueFromReader(reader, "TaxRate", Int16.MinValue);
	        _unitTaxPayClaim = DataHelper.TryGetValueFromReader(reader, "UnitTaxPayClaim", Double.MinValue);
	        // The explicit (String) null cast gives the helper call a typed fallback, so the
	        // string overload is chosen.
	        _productCode = DataHelper.TryGetValueFromReader(reader, "ProductCode", (String) null);
	        _customerCode = DataHelper.TryGetValueFromReader(reader, "CustomerCode", (String) null);
	        _pump = DataHelper.TryGetValueFromReader(reader, "Pump", Int16.MinValue);
	        _hose = DataHelper.TryGetValueFromReader(reader, "Hose", Int16.MinValue);
	        _price = DataHelper.TryGetValueFromReader(reader, "Price", Decimal.MinValue);
	        // A false fallback for PriceOverride cannot be told apart from a stored false.
	        _priceOverride = DataHelper.TryGetValueFromReader(reader, "PriceOverride", false);
	        _quantity = DataHelper.TryGetValueFromReader(reader, "Quantity", Double.MinValue);
	        _productGroup = DataHelper.TryGetValueFromReader(reader, "ProductGroup", (String) null);
	        _productDept = DataHelper.TryGetValueFromReader(reader, "ProductDept", (String) null);
	        _custCategory = DataHelper.TryGetValueFromReader(reader, "CustCategory", (String) null);
	        _cost = DataHelper.TryGetValueFromReader(reader, "Cost", Decimal.MinValue);
	        _value = DataHelper.TryGetValueFromReader(reader, "Value", Decimal.MinValue);
	        _subAcct = DataHelper.TryGetValueFromReader(reader, "SubAcct", Int16.MinValue);
	        _productDescription = DataHelper.TryGetValueFromReader(reader, "ProductDescription", (String) null);
	        _reference = DataHelper.TryGetValueFromReader(reader, "Reference", (String) null);
	        _recordType = DataHelper.TryGetValueFromReader(reader, "RecordType", (String) null);
	        _supplier = DataHelper.TryGetValueFromReader(reader, "Supplier", (String) null);

            // The reader is closed only when closeAfterRead is true. The single-argument overload
            // passes true, so it reads one row and closes. The list constructor passes false for
            // every row so that its loop can keep calling Read.
            if (closeAfterRead) reader.Close();
        }

	    /// <summary>
	    /// 	This is a constructor from a <see cref="IDataReader" />.
	    /// </summary>
	    /// <param name="reader">
	    /// 	A <see cref="IDataReader" />
	    /// 	pointing to a valid data row.
	    /// </param>
	    public Invoice(IDataReader reader) : this(reader, true) { }

	    /// <summary>
	    /// 	This is a constructor from a dictionary of field names and field values.
	    /// </summary>
	    /// <param name="dictionary">
	    /// 	A <see cref="IDictionary" /> containing a list
	    /// 	of keys that match properties in this object and the associated
	    /// 	values for those properties.
	    /// </param>
	    public Invoice(IDictionary dictionary)
	        : this()
	    {
	        // Uses the same keys and fallbacks as the reader constructor but never touches any
	        // closing or ownership of the source, since a dictionary has none.
	        _site = DataHelper.TryGetValueFromDictionary(dictionary, "Site", Int16.MinValue);
	        _date = DataHelper.TryGetValueFromDictionary(dictionary, "Date", MxConstants.DATETIME_NULL);
	        _time = DataHelper.TryGetValueFromDictionary(dictionary, "Time", MxConstants.DATETIME_NULL);
	        _pOSId = DataHelper.TryGetValueFromDictionary(dictionary, "POSId", Int32.MinValue);
	        _shift = DataHelper.TryGetValueFromDictionary(dictionary, "Shift", Int16.MinValue);
	        _operatorID = DataHelper.TryGetValueFromDictionary(dictionary, "OperatorID", Int16.MinValue);
	        _sequenceNumber = DataHelper.TryGetValueFromDictionary(dictionary, "SequenceNumber", Int32.MinValue);
	        _docket = DataHelper.TryGetValueFromDictionary(dictionary, "Docket", Int32.MinValue);
	        _taxRate = DataHelper.TryGetValueFromDictionary(dictionary, "TaxRate", Int16.MinValue);
	        _unitTaxPayClaim = DataHelper.TryGetValueFromDictionary(dictionary, "UnitTaxPayClaim", Double.MinValue);
	        _productCode = DataHelper.TryGetValueFromDictionary(dictionary, "ProductCode", (String) null);
	        _customerCode = DataHelper.TryGetValueFromDictionary(dictionary, "CustomerCode", (String) null);
	        _pump = DataHelper.TryGetValueFromDictionary(dictionary, "Pump", Int16.MinValue);
	        _hose = DataHelper.TryGetValueFromDictionary(dictionary, "Hose", Int16.MinValue);
	        _price = DataHelper.TryGetValueFromDictionary(dictionary, "Price", Decimal.MinValue);
	        _priceOverride = DataHelper.TryGetValueFromDictionary(dictionary, "PriceOverride", false);
	        _quantity = DataHelper.TryGetValueFromDictionary(dictionary, "Quantity", Double.MinValue);
	        _productGroup = DataHelper.TryGetValueFromDictionary(dictionary, "ProductGroup", (String) null);
	        _productDept = DataHelper.TryGetValueFromDictionary(dictionary, "ProductDept", (String) null);
	        _custCategory = DataHelper.TryGetValueFromDictionary(dictionary, "CustCategory", (String) null);
	        _cost = DataHelper.TryGetValueFromDictionary(dictionary, "Cost", Decimal.MinValue);
	        _value = DataHelper.TryGetValueFromDictionary(dictionary, "Value", Decimal.MinValue);
	        _subAcct = DataHelper.TryGetValueFromDictionary(dictionary, "SubAcct", Int16.MinValue);
	        _productDescription = DataHelper.TryGetValueFromDictionary(dictionary, "ProductDescription", (String) null);
	        _reference = DataHelper.TryGetValueFromDictionary(dictionary, "Reference", (String) null);
	        _recordType = DataHelper.TryGetValueFromDictionary(dictionary, "RecordType", (String) null);
	        _supplier = DataHelper.TryGetValueFromDictionary(dictionary, "Supplier", (String) null);
        }

        /// <summary>
        /// Cache for Items. It is null until Items is first read, and any setter that changes a
        /// value resets it to null.
        /// </summary>
        private Dictionary<String, Object> _items;

	    /// <summary>
	    ///     This is a list of key/value pairs representing this instance's
	    ///     properties.
	    /// </summary>
	    [XmlIgnore]
        public override Dictionary<String, Object> Items
        {
            get
            {
                // The dictionary is built only on first access after construction or after a
                // change. Repeated reads with no setter call in between return the same dictionary
                // object.
                if (_items == null)
                {
                    _items = new Dictionary<String, Object>();
                    // Keys match the property names and the column names used by the reader and
                    // dictionary constructors, in the same order as PropertyInformation.
                    // Value-type fields are boxed at the moment the cache is built.
                    _items.Add("Site", _site);
                    _items.Add("Date", _date);
                    _items.Add("Time", _time);
                    _items.Add("POSId", _pOSId);
                    _items.Add("Shift", _shift);
                    _items.Add("OperatorID", _operatorID);
                    _items.Add("SequenceNumber", _sequenceNumber);
                    _items.Add("Docket", _docket);
                    _items.Add("TaxRate", _taxRate);
                    _items.Add("UnitTaxPayClaim", _unitTaxPayClaim);
                    _items.Add("ProductCode", _productCode);
                    _items.Add("CustomerCode", _customerCode);
                    _items.Add("Pump", _pump);
                    _items.Add("Hose", _hose);
                    _items.Add("Price", _price);
                    _items.Add("PriceOverride", _priceOverride);
                    _items.Add("Quantity", _quantity);
                    _items.Add("ProductGroup", _productGroup);
                    _items.Add("ProductDept", _productDept);
                    _items.Add("CustCategory", _custCategory);
                    _items.Add("Cost", _cost);
                    _items.Add("Value", _value);
                    _items.Add("SubAcct", _subAcct);
                    _items.Add("ProductDescription", _productDescription);
                    _items.Add("Reference", _reference);
                    _items.Add("RecordType", _recordType);
                    _items.Add("Supplier", _supplier);
                }
                return _items;
            }
        }

		/// <summary>
		/// Backing store for the shared Empty instance; it stays null until Empty is first read.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static Invoice _empty;

	    /// <summary>
	    /// 	Returns a version of this object containing the default values
	    /// 	for an empty object.
	    /// </summary>
	    public static Invoice Empty
	    {
            get
            {
                // Built on first access only; every later read returns that same object.
                if (_empty == null)
                {
                    _empty = new Invoice();
                    // Values go through the setters, not the fields, so property-changed events
                    // fire on the new object. Site moves from the default 0 to Int16.MinValue, a
                    // real change, so its event is raised.
                    _empty.Site = Int16.MinValue;
                    _empty.Date = MxConstants.DATETIME_NULL;
                    _empty.Time = MxConstants.DATETIME_NULL;
                    _empty.POSId = Int32.MinValue;
                    _empty.Shift = Int16.MinValue;
                    _empty.OperatorID = Int16.MinValue;
                    _empty.SequenceNumber = Int32.MinValue;
                    _empty.Docket = Int32.MinValue;
                    _empty.TaxRate = Int16.MinValue;
                    _empty.UnitTaxPayClaim = Double.MinValue;
                    _empty.ProductCode = null;
                    _empty.CustomerCode = null;
                    _empty.Pump = Int16.MinValue;
                    _empty.Hose = Int16.MinValue;
                    _empty.Price = Decimal.MinValue;
                    // false equals the new object's default, so this setter raises no event; the
                    // same applies to each null string assignment below.
                    _empty.PriceOverride = false;
                    _empty.Quantity = Double.MinValue;
                    _empty.ProductGroup = null;
                    _empty.ProductDept = null;
                    _empty.CustCategory = null;
                    _empty.Cost = Decimal.MinValue;
                    _empty.Value = Decimal.MinValue;
                    _empty.SubAcct = Int16.MinValue;
                    _empty.ProductDescription = null;
                    _empty.Reference = null;
                    _empty.RecordType = null;
                    _empty.Supplier = null;
                }
                // Callers all share this one object, so a property set through it is seen by every
                // later reader of Empty.
                return _empty;
			}
		}

        /// <summary>
        /// Builds a new collection on each call by looking up each property by name through
        /// reflection, in the same order as the Items keys. If a property is renamed without
        /// updating its name here, GetProperty returns null and that null is added to the
        /// collection.
        /// </summary>
        public static PropertyInfoCollection PropertyInformation()
        {
            PropertyInfoCollection properties = new PropertyInfoCollection();
            Type type = typeof(Invoice);
            properties.Add(type.GetProperty("Site"));
            properties.Add(type.GetProperty("Date"));
            properties.Add(type.GetProperty("Time"));
            properties.Add(type.GetProperty("POSId"));
            properties.Add(type.GetProperty("Shift"));
            properties.Add(type.GetProperty("OperatorID"));
            properties.Add(type.GetProperty("SequenceNumber"));
            properties.Add(type.GetProperty("Docket"));
            properties.Add(type.GetProperty("TaxRate"));
            properties.Add(type.GetProperty("UnitTaxPayClaim"));
            properties.Add(type.GetProperty("ProductCode"));
            properties.Add(type.GetProperty("CustomerCode"));
            properties.Add(type.GetProperty("Pump"));
            properties.Add(type.GetProperty("Hose"));
            properties.Add(type.GetProperty("Price"));
            properties.Add(type.GetProperty("PriceOverride"));
            properties.Add(type.GetProperty("Quantity"));
            properties.Add(type.GetProperty("ProductGroup"));
            properties.Add(type.GetProperty("ProductDept"));
            properties.Add(type.GetProperty("CustCategory"));
            properties.Add(type.GetProperty("Cost"));
            properties.Add(type.GetProperty("Value"));
            properties.Add(type.GetProperty("SubAcct"));
            properties.Add(type.GetProperty("ProductDescription"));
            properties.Add(type.GetProperty("Reference"));
            properties.Add(type.GetProperty("RecordType"));
            properties.Add(type.GetProperty("Supplier"));
            return properties;
        }

        /// <summary>
        /// Readers use the same full property list; the list's CreateReader passes this result to
        /// MxBusinessObjectDataReader to choose which properties it exposes.
        /// </summary>
        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            return PropertyInformation();
        }
    }
}
