/*
 * Holds one payment record for a point-of-sale transaction as a set of typed fields, and gives
 * that record to the rest of the program as properties, as a name-to-value dictionary, and as a
 * list of reflected properties. A record can be filled in four ways: field by field through the
 * full constructor, from the current row of an IDataReader, from an IDictionary with the same key
 * names, or by the setters one property at a time. Only the setters raise change events; the
 * constructors write the fields directly. Every setter that changes a value also drops the cached
 * Items dictionary, so the next read of Items rebuilds it from the current fields. Empty returns
 * one shared instance whose fields hold the same fallback values that the reader and dictionary
 * constructors pass to DataHelper.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Data;
using System.Diagnostics;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;
using System.Xml.Serialization;

namespace Brinofen.POS.Breeze.BusinessObjects
{
	/// <summary>
	/// The entity gets its change notification (OnPropertyChanged) and the Items contract it
	/// overrides from EntityBase, and it implements IPaymentRecord. Because it is marked
	/// Serializable, its private fields, including the _items cache and the fields below, are what
	/// binary serialization writes out. The static _empty is not written out.
	/// </summary>
	[Serializable()]
	public class Payments : EntityBase, IPaymentRecord
	{
		/// <summary>
		/// Each backing field is hidden from the debugger's variable windows, so during a debug
		/// session only the public properties show. The fields still hold the real state that the
		/// constructors fill directly.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		short _site;

		/// <summary>
		/// Only the calendar-day part of this value is used by FullDate. Any time of day stored
		/// here is kept by the Date property but ignored when the two parts are joined.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		DateTime _date;

		/// <summary>
		/// Only the time-of-day part of this value is used by FullDate. Any calendar day stored
		/// here is kept by the Time property but dropped when the two parts are joined.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		DateTime _time;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		int _pOSId;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		short _shift;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		short _operatorID;

		/// <summary>
		/// Like the other numeric fields, this is a plain value. Nothing in this class generates
		/// it, checks that it is unique, or orders records by it.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		int _sequenceNumber;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		int _docket;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _saleValue;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tendered;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _change;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _rounding;

		/// <summary>
		/// String fields can hold null. Empty and both loading constructors use null as their "no
		/// value" marker for strings, where numeric fields use the MinValue of their type.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		string _creditAcc;

		/// <summary>
		/// The first of two groups of nine decimal amounts. The class only stores them: it never
		/// totals them or compares them with SaleValue, Tendered or Change. Any rule that ties them
		/// together lives outside this class.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp1Amt1;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp1Amt2;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp1Amt3;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp1Amt4;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp1Amt5;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp1Amt6;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp1Amt7;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp1Amt8;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp1Amt9;

		/// <summary>
		/// The second group of nine amounts has the same shape as the first group, and the same
		/// MinValue marker in Empty and in the loaders. Each property name, column name and
		/// dictionary key ends in the slot number.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp2Amt1;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp2Amt2;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp2Amt3;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp2Amt4;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp2Amt5;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp2Amt6;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp2Amt7;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp2Amt8;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		decimal _tenderGrp2Amt9;

		/// <summary>
		/// These strings are stored exactly as given. No trimming, case folding or length check
		/// happens here, so a value with trailing spaces differs from one without in the setters'
		/// equality test.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		string _paymentType;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		string _account;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		string _eFTPrefix;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		string _eFTExtendedPrefix;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		string _eFTType;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		string _distCardNumber;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		string _reference;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		string _customerCode;

		/// <summary>
		/// Backing store for the shared Empty instance. It is created on first use and then kept
		/// for the life of the process. It is static and not serialized with instances.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static Payments _empty;

		/// <summary>
		/// The result is built from the day part of Date and the time of day in Time. For example,
		/// a Date at midnight and a Time whose time of day is 14:30:05 give that same day at
		/// 14:30:05. If Date also carries 09:00, that hour is dropped, because .Date truncates it
		/// before the addition.
		/// </summary>
		public virtual DateTime FullDate
		{ 
			get
			{ 
				return _date.Date + _time.TimeOfDay; 
			} 
		}
		
		/// <summary>
		/// Setting Site, like every other setter here, does three things in order when the value
		/// differs: it stores the value, raises OnPropertyChanged with the property name, and
		/// clears the Items cache. Setting the value it already has does nothing at all.
		/// </summary>
		public virtual short Site 
		{ 
			get
			{ 
				return _site; 
			} 
			set
			{ 
				// For a short, the null tests can never be true, because the comparison is lifted
				// to a nullable type and a non-null short never equals null. So only
				// !_site.Equals(value) decides. For example, setting 3 when it is already 3 raises
				// no event, while setting 4 stores it, notifies and clears the cache.
				if ( ( _site == null && value != null ) || ( value != null && ! _site.Equals( value ) ) || ( value == null && _site != null ) )
				{ 
					_site = value; 
					// Handlers run before _items is reset. A handler that reads Items during this
					// event still gets the dictionary built before the change.
					OnPropertyChanged("Site"); 
					// Setting the cache to null rather than updating one key keeps a single place,
					// the Items getter, that decides what the dictionary holds. The next Items
					// read rebuilds it from all the fields.
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// DateTime.Equals compares ticks, so a value on the same day but at a different time of
		/// day still counts as a change. It raises an event even though FullDate only reads the day
		/// part.
		/// </summary>
		public virtual DateTime Date 
		{ 
			get
			{ 
				return _date; 
			} 
			set
			{ 
				// A DateTime is a value type, so the null checks never hold here. The change test
				// is tick equality on the whole value, Kind not included.
				if ( ( _date == null && value != null ) || ( value != null && ! _date.Equals( value ) ) || ( value == null && _date != null ) )
				{ 
					_date = value; 
					OnPropertyChanged("Date"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// The full DateTime is stored, including its day part. Two Time values with the same time
		/// of day but different days are different here and raise a change, although FullDate would
		/// be the same for both.
		/// </summary>
		public virtual DateTime Time 
		{ 
			get
			{ 
				return _time; 
			} 
			set
			{ 
				if ( ( _time == null && value != null ) || ( value != null && ! _time.Equals( value ) ) || ( value == null && _time != null ) )
				{ 
					_time = value; 
					OnPropertyChanged("Time"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// POSId follows the same compare, store, notify and clear-cache steps as Site, with int
		/// equality deciding whether anything happens.
		/// </summary>
		public virtual int POSId 
		{ 
			get
			{ 
				return _pOSId; 
			} 
			set
			{ 
				if ( ( _pOSId == null && value != null ) || ( value != null && ! _pOSId.Equals( value ) ) || ( value == null && _pOSId != null ) )
				{ 
					_pOSId = value; 
					OnPropertyChanged("POSId"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// Shift uses short equality, so setting the same number twice in a row raises a single
		/// event.
		/// </summary>
		public virtual short Shift 
		{ 
			get
			{ 
				return _shift; 
			} 
			set
			{ 
				if ( ( _shift == null && value != null ) || ( value != null && ! _shift.Equals( value ) ) || ( value == null && _shift != null ) )
				{ 
					_shift = value; 
					OnPropertyChanged("Shift"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// OperatorID uses the same pattern. short.MinValue is the value Empty and the loaders use
		/// when there is no operator value, so a real operator number must stay above it to be told
		/// apart.
		/// </summary>
		public virtual short OperatorID 
		{ 
			get
			{ 
				return _operatorID; 
			} 
			set
			{ 
				if ( ( _operatorID == null && value != null ) || ( value != null && ! _operatorID.Equals( value ) ) || ( value == null && _operatorID != null ) )
				{ 
					_operatorID = value; 
					OnPropertyChanged("OperatorID"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// SequenceNumber is stored as given. No increment or uniqueness check happens in this
		/// class.
		/// </summary>
		public virtual int SequenceNumber 
		{ 
			get
			{ 
				return _sequenceNumber; 
			} 
			set
			{ 
				if ( ( _sequenceNumber == null && value != null ) || ( value != null && ! _sequenceNumber.Equals( value ) ) || ( value == null && _sequenceNumber != null ) )
				{ 
					_sequenceNumber = value; 
					OnPropertyChanged("SequenceNumber"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// Docket uses int equality. Setting it back to its old value after a change counts as a
		/// second change, with its own event.
		/// </summary>
		public virtual int Docket 
		{ 
			get
			{ 
				return _docket; 
			} 
			set
			{ 
				if ( ( _docket == null && value != null ) || ( value != null && ! _docket.Equals( value ) ) || ( value == null && _docket != null ) )
				{ 
					_docket = value; 
					OnPropertyChanged("Docket"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// decimal.Equals compares numeric value and ignores scale, so changing SaleValue from 1.0m
		/// to 1.00m raises no event and keeps the old field value with its old scale.
		/// </summary>
		public virtual decimal SaleValue 
		{ 
			get
			{ 
				return _saleValue; 
			} 
			set
			{ 
				if ( ( _saleValue == null && value != null ) || ( value != null && ! _saleValue.Equals( value ) ) || ( value == null && _saleValue != null ) )
				{ 
					_saleValue = value; 
					OnPropertyChanged("SaleValue"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// Tendered is independent of SaleValue and Change here. Setting it does not recompute
		/// Change or Rounding.
		/// </summary>
		public virtual decimal Tendered 
		{ 
			get
			{ 
				return _tendered; 
			} 
			set
			{ 
				if ( ( _tendered == null && value != null ) || ( value != null && ! _tendered.Equals( value ) ) || ( value == null && _tendered != null ) )
				{ 
					_tendered = value; 
					OnPropertyChanged("Tendered"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// Change is stored as supplied. The class never derives it from Tendered minus SaleValue,
		/// so callers must keep the three consistent themselves.
		/// </summary>
		public virtual decimal Change 
		{ 
			get
			{ 
				return _change; 
			} 
			set
			{ 
				if ( ( _change == null && value != null ) || ( value != null && ! _change.Equals( value ) ) || ( value == null && _change != null ) )
				{ 
					_change = value; 
					OnPropertyChanged("Change"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// Rounding uses the same decimal equality as the other amounts. A value that differs only
		/// in trailing zeros is treated as unchanged.
		/// </summary>
		public virtual decimal Rounding 
		{ 
			get
			{ 
				return _rounding; 
			} 
			set
			{ 
				if ( ( _rounding == null && value != null ) || ( value != null && ! _rounding.Equals( value ) ) || ( value == null && _rounding != null ) )
				{ 
					_rounding = value; 
					OnPropertyChanged("Rounding"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// CreditAcc is the first reference-typed property in the list. For strings the three null
		/// checks in its setter matter, as described below.
		/// </summary>
		public virtual string CreditAcc 
		{ 
			get
			{ 
				return _creditAcc; 
			} 
			set
			{ 
				// The three clauses cover null to text, text to different text, and text to null.
				// Because C# stops at the first true clause and the second clause checks value !=
				// null first, _creditAcc.Equals is only reached when value is not null. When
				// _creditAcc is null and value is not, the first clause already matched. Example:
				// changing "" to null matches the third clause and raises an event.
				if ( ( _creditAcc == null && value != null ) || ( value != null && ! _creditAcc.Equals( value ) ) || ( value == null && _creditAcc != null ) )
				{ 
					_creditAcc = value; 
					OnPropertyChanged("CreditAcc"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// The eighteen tender-group amounts share one setter shape. A maintainer who adds a slot
		/// must also add it to both loaders, the full constructor, Items, Empty and
		/// PropertyInformation, with the same key string.
		/// </summary>
		public virtual decimal TenderGrp1Amt1 
		{ 
			get
			{ 
				return _tenderGrp1Amt1; 
			} 
			set
			{ 
				// Setting decimal.MinValue, the value Empty uses, is a normal change here. No
				// setter rejects the marker values.
				if ( ( _tenderGrp1Amt1 == null && value != null ) || ( value != null && ! _tenderGrp1Amt1.Equals( value ) ) || ( value == null && _tenderGrp1Amt1 != null ) )
				{ 
					_tenderGrp1Amt1 = value; 
					OnPropertyChanged("TenderGrp1Amt1"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual decimal TenderGrp1Amt2 
		{ 
			get
			{ 
				return _tenderGrp1Amt2; 
			} 
			set
			{ 
				if ( ( _tenderGrp1Amt2 == null && value != null ) || ( value != null && ! _tenderGrp1Amt2.Equals( value ) ) || ( value == null && _tenderGrp1Amt2 != null ) )
				{ 
					_tenderGrp1Amt2 = value; 
					OnPropertyChanged("TenderGrp1Amt2"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual decimal TenderGrp1Amt3 
		{ 
			get
			{ 
				return _tenderGrp1Amt3; 
			} 
			set
			{ 
				if ( ( _tenderGrp1Amt3 == null && value != null ) || ( value != null && ! _tenderGrp1Amt3.Equals( value ) ) || ( value == null && _tenderGrp1Amt3 != null ) )
				{ 
					_tenderGrp1Amt3 = value; 
					OnPropertyChanged("TenderGrp1Amt3"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual decimal TenderGrp1Amt4 
		{ 
			get
			{ 
				return _tenderGrp1Amt4; 
			} 
			set
			{ 
				if ( ( _tenderGrp1Amt4 == null && value != null ) || ( value != null && ! _tenderGrp1Amt4.Equals( value ) ) || ( value == null && _tenderGrp1Amt4 != null ) )
				{ 
					_tenderGrp1Amt4 = value; 
					OnPropertyChanged("TenderGrp1Amt4"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual decimal TenderGrp1Amt5 
		{ 
			get
			{ 
				return _tenderGrp1Amt5; 
			} 
			set
			{ 
				if ( ( _tenderGrp1Amt5 == null && value != null ) || ( value != null && ! _tenderGrp1Amt5.Equals( value ) ) || ( value == null && _tenderGrp1Amt5 != null ) )
				{ 
					_tenderGrp1Amt5 = value; 
					OnPropertyChanged("TenderGrp1Amt5"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual decimal TenderGrp1Amt6 
		{ 
			get
			{ 
				return _tenderGrp1Amt6; 
			} 
			set
			{ 
				if ( ( _tenderGrp1Amt6 == null && value != null ) || ( value != null && ! _tenderGrp1Amt6.Equals( value ) ) || ( value == null && _tenderGrp1Amt6 != null ) )
				{ 
					_tenderGrp1Amt6 = value; 
					OnPropertyChanged("TenderGrp1Amt6"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual decimal TenderGrp1Amt7 
		{ 
			get
			{ 
				return _tenderGrp1Amt7; 
			} 
			set
			{ 
				if ( ( _tenderGrp1Amt7 == null && value != null ) || ( value != null && ! _tenderGrp1Amt7.Equals( value ) ) || ( value == null && _tenderGrp1Amt7 != null ) )
				{ 
					_tenderGrp1Amt7 = value; 
					OnPropertyChanged("TenderGrp1Amt7"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual decimal TenderGrp1Amt8 
		{ 
			get
			{ 
				return _tenderGrp1Amt8; 
			} 
			set
			{ 
				if ( ( _tenderGrp1Amt8 == null && value != null ) || ( value != null && ! _tenderGrp1Amt8.Equals( value ) ) || ( value == null && _tenderGrp1Amt8 != null ) )
				{ 
					_tenderGrp1Amt8 = value; 
					OnPropertyChanged("TenderGrp1Amt8"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// The last slot of the first group. Its key "TenderGrp1Amt9" must match the column name
		/// the reader constructor asks for, or the loader receives its fallback instead.
		/// </summary>
		public virtual decimal TenderGrp1Amt9 
		{ 
			get
			{ 
				return _tenderGrp1Amt9; 
			} 
			set
			{ 
				if ( ( _tenderGrp1Amt9 == null && value != null ) || ( value != null && ! _tenderGrp1Amt9.Equals( value ) ) || ( value == null && _tenderGrp1Amt9 != null ) )
				{ 
					_tenderGrp1Amt9 = value; 
					OnPropertyChanged("TenderGrp1Amt9"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// The second group's setters behave the same way as the first group's. Each one raises its
		/// own property name, so a listener can tell the two groups' slot 1 apart.
		/// </summary>
		public virtual decimal TenderGrp2Amt1 
		{ 
			get
			{ 
				return _tenderGrp2Amt1; 
			} 
			set
			{ 
				if ( ( _tenderGrp2Amt1 == null && value != null ) || ( value != null && ! _tenderGrp2Amt1.Equals( value ) ) || ( value == null && _tenderGrp2Amt1 != null ) )
				{ 
					_tenderGrp2Amt1 = value; 
					OnPropertyChanged("TenderGrp2Amt1"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual decimal TenderGrp2Amt2 
		{ 
			get
			{ 
				return _tenderGrp2Amt2; 
			} 
			set
			{ 
				if ( ( _tenderGrp2Amt2 == null && value != null ) || ( value != null && ! _tenderGrp2Amt2.Equals( value ) ) || ( value == null && _tenderGrp2Amt2 != null ) )
				{ 
					_tenderGrp2Amt2 = value; 
					OnPropertyChanged("TenderGrp2Amt2"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual decimal TenderGrp2Amt3 
		{ 
			get
			{ 
				return _tenderGrp2Amt3; 
			} 
			set
			{ 
				if ( ( _tenderGrp2Amt3 == null && value != null ) || ( value != null && ! _tenderGrp2Amt3.Equals( value ) ) || ( value == null && _tenderGrp2Amt3 != null ) )
				{ 
					_tenderGrp2Amt3 = value; 
					OnPropertyChanged("TenderGrp2Amt3"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual decimal TenderGrp2Amt4 
		{ 
			get
			{ 
				return _tenderGrp2Amt4; 
			} 
			set
			{ 
				if ( ( _tenderGrp2Amt4 == null && value != null ) || ( value != null && ! _tenderGrp2Amt4.Equals( value ) ) || ( value == null && _tenderGrp2Amt4 != null ) )
				{ 
					_tenderGrp2Amt4 = value; 
					OnPropertyChanged("TenderGrp2Amt4"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual decimal TenderGrp2Amt5 
		{ 
			get
			{ 
				return _tenderGrp2Amt5; 
			} 
			set
			{ 
				if ( ( _tenderGrp2Amt5 == null && value != null ) || ( value != null && ! _tenderGrp2Amt5.Equals( value ) ) || ( value == null && _tenderGrp2Amt5 != null ) )
				{ 
					_tenderGrp2Amt5 = value; 
					OnPropertyChanged("TenderGrp2Amt5"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual decimal TenderGrp2Amt6 
		{ 
			get
			{ 
				return _tenderGrp2Amt6; 
			} 
			set
			{ 
				if ( ( _tenderGrp2Amt6 == null && value != null ) || ( value != null && ! _tenderGrp2Amt6.Equals( value ) ) || ( value == null && _tenderGrp2Amt6 != null ) )
				{ 
					_tenderGrp2Amt6 = value; 
					OnPropertyChanged("TenderGrp2Amt6"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual decimal TenderGrp2Amt7 
		{ 
			get
			{ 
				return _tenderGrp2Amt7; 
			} 
			set
			{ 
				if ( ( _tenderGrp2Amt7 == null && value != null ) || ( value != null && ! _tenderGrp2Amt7.Equals( value ) ) || ( value == null && _tenderGrp2Amt7 != null ) )
				{ 
					_tenderGrp2Amt7 = value; 
					OnPropertyChanged("TenderGrp2Amt7"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual decimal TenderGrp2Amt8 
		{ 
			get
			{ 
				return _tenderGrp2Amt8; 
			} 
			set
			{ 
				if ( ( _tenderGrp2Amt8 == null && value != null ) || ( value != null && ! _tenderGrp2Amt8.Equals( value ) ) || ( value == null && _tenderGrp2Amt8 != null ) )
				{ 
					_tenderGrp2Amt8 = value; 
					OnPropertyChanged("TenderGrp2Amt8"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// The last slot of the second group, and the last decimal property before the string
		/// properties.
		/// </summary>
		public virtual decimal TenderGrp2Amt9 
		{ 
			get
			{ 
				return _tenderGrp2Amt9; 
			} 
			set
			{ 
				if ( ( _tenderGrp2Amt9 == null && value != null ) || ( value != null && ! _tenderGrp2Amt9.Equals( value ) ) || ( value == null && _tenderGrp2Amt9 != null ) )
				{ 
					_tenderGrp2Amt9 = value; 
					OnPropertyChanged("TenderGrp2Amt9"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// string.Equals(string) is an ordinal, case-sensitive comparison, so changing "A" to "a"
		/// counts as a change, raises an event and clears Items.
		/// </summary>
		public virtual string PaymentType 
		{ 
			get
			{ 
				return _paymentType; 
			} 
			set
			{ 
				if ( ( _paymentType == null && value != null ) || ( value != null && ! _paymentType.Equals( value ) ) || ( value == null && _paymentType != null ) )
				{ 
					_paymentType = value; 
					OnPropertyChanged("PaymentType"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// Account and CreditAcc are separate fields with separate keys. Setting one never touches
		/// the other.
		/// </summary>
		public virtual string Account 
		{ 
			get
			{ 
				return _account; 
			} 
			set
			{ 
				if ( ( _account == null && value != null ) || ( value != null && ! _account.Equals( value ) ) || ( value == null && _account != null ) )
				{ 
					_account = value; 
					OnPropertyChanged("Account"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// EFTPrefix, EFTExtendedPrefix and EFTType are three independent strings. No setter checks
		/// that one agrees with another.
		/// </summary>
		public virtual string EFTPrefix 
		{ 
			get
			{ 
				return _eFTPrefix; 
			} 
			set
			{ 
				if ( ( _eFTPrefix == null && value != null ) || ( value != null && ! _eFTPrefix.Equals( value ) ) || ( value == null && _eFTPrefix != null ) )
				{ 
					_eFTPrefix = value; 
					OnPropertyChanged("EFTPrefix"); 
					_items = null; 
				} 
			} 
		}
 		
		public virtual string EFTExtendedPrefix 
		{ 
			get
			{ 
				return _eFTExtendedPrefix; 
			} 
			set
			{ 
				if ( ( _eFTExtendedPrefix == null && value != null ) || ( value != null && ! _eFTExtendedPrefix.Equals( value ) ) || ( value == null && _eFTExtendedPrefix != null ) )
				{ 
					_eFTExtendedPrefix = value; 
					OnPropertyChanged("EFTExtendedPrefix"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// EFTType follows the same null-aware string comparison as the other string setters.
		/// </summary>
		public virtual string EFTType 
		{ 
			get
			{ 
				return _eFTType; 
			} 
			set
			{ 
				if ( ( _eFTType == null && value != null ) || ( value != null && ! _eFTType.Equals( value ) ) || ( value == null && _eFTType != null ) )
				{ 
					_eFTType = value; 
					OnPropertyChanged("EFTType"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// DistCardNumber is stored and handed out exactly as given, including through Items and
		/// serialization, with no masking in this class.
		/// </summary>
		public virtual string DistCardNumber 
		{ 
			get
			{ 
				return _distCardNumber; 
			} 
			set
			{ 
				if ( ( _distCardNumber == null && value != null ) || ( value != null && ! _distCardNumber.Equals( value ) ) || ( value == null && _distCardNumber != null ) )
				{ 
					_distCardNumber = value; 
					OnPropertyChanged("DistCardNumber"); 
					_items = null; 
				} 
			} 
		}
 		
		/// <summary>
		/// Reference uses the same three-clause string test. Setting null when it is already null
		/// raises nothing.
		/// </summary>
		public virtual string Reference 
		{ 
			get
			{ 
				return _reference; 
			} 
			set
			{ 
				if ( ( _reference == null && value != null ) || ( value != null && ! _reference.Equals( value ) ) || ( value == null && _reference != null ) )
				{ 
					_reference = value; 
					OnPropertyChanged("Reference");
					_items = null;
				} 
			} 
		}
 		
		/// <summary>
		/// CustomerCode is the last property. Items, PropertyInformation and both loaders also list
		/// it last, keeping the same order everywhere.
		/// </summary>
		public virtual string CustomerCode 
		{ 
			get
			{ 
				return _customerCode; 
			} 
			set
			{ 
				if ( ( _customerCode == null && value != null ) || ( value != null && ! _customerCode.Equals( value ) ) || ( value == null && _customerCode != null ) )
				{ 
					_customerCode = value; 
					OnPropertyChanged("CustomerCode");
					_items = null;
				} 
			} 
		}
		
		/// <summary>
		/// Fields stay at their type defaults: 0, the default DateTime and null. These differ from
		/// the MinValue and DATETIME_NULL markers that Empty and the loaders use, so a record built
		/// this way does not look empty by those markers.
		/// </summary>
		public Payments()
		{
		}

		/// <summary>
		/// Takes every field in the same order as the properties. Because all the parameters share
		/// a few types, swapping two neighbouring amounts or strings at a call site still compiles.
		/// </summary>
		public Payments
		(
			short site,
			DateTime date,
			DateTime time,
			int pOSId,
			short shift,
			short operatorID,
			int sequenceNumber,
			int docket,
			decimal saleValue,
			decimal tendered,
			decimal change,
			decimal rounding,
			string creditAcc,
			decimal tenderGrp1Amt1,
			decimal tenderGrp1Amt2,
			decimal tenderGrp1Amt3,
			decimal tenderGrp1Amt4,
			decimal tenderGrp1Amt5,
			decimal tenderGrp1Amt6,
			decimal tenderGrp1Amt7,
			decimal tenderGrp1Amt8,
			decimal tenderGrp1Amt9,
			decimal tenderGrp2Amt1,
			decimal tenderGrp2Amt2,
			decimal tenderGrp2Amt3,
			decimal tenderGrp2Amt4,
			decimal tenderGrp2Amt5,
			decimal tenderGrp2Amt6,
			decimal tenderGrp2Amt7,
			decimal tenderGrp2Amt8,
			decimal tenderGrp2Amt9,
			string paymentType,
			string account,
			string eFTPrefix,
			string eFTExtendedPrefix,
			string eFTType,
			string distCardNumber,
			string reference,
			string customerCode
		)
			: this()
		{
			// The fields are written directly instead of through the setters, so no
			// OnPropertyChanged is raised during construction, and _items stays null until the
			// first Items read.
			_site = site;
			_date = date;
			_time = time;
			_pOSId = pOSId;
			_shift = shift;
			_operatorID = operatorID;
			_sequenceNumber = sequenceNumber;
			_docket = docket;
			_saleValue = saleValue;
			_tendered = tendered;
			_change = change;
			_rounding = rounding;
			_creditAcc = creditAcc;
			_tenderGrp1Amt1 = tenderGrp1Amt1;
			_tenderGrp1Amt2 = tenderGrp1Amt2;
			_tenderGrp1Amt3 = tenderGrp1Amt3;
			_tenderGrp1Amt4 = tenderGrp1Amt4;
			_tenderGrp1Amt5 = tenderGrp1Amt5;
			_tenderGrp1Amt6 = tenderGrp1Amt6;
			_tenderGrp1Amt7 = tenderGrp1Amt7;
			_tenderGrp1Amt8 = tenderGrp1Amt8;
			_tenderGrp1Amt9 = tenderGrp1Amt9;
			_tenderGrp2Amt1 = tenderGrp2Amt1;
			_tenderGrp2Amt2 = tenderGrp2Amt2;
			_tenderGrp2Amt3 = tenderGrp2Amt3;
			_tenderGrp2Amt4 = tenderGrp2Amt4;
			_tenderGrp2Amt5 = tenderGrp2Amt5;
			_tenderGrp2Amt6 = tenderGrp2Amt6;
			_tenderGrp2Amt7 = tenderGrp2Amt7;
			_tenderGrp2Amt8 = tenderGrp2Amt8;
			_tenderGrp2Amt9 = tenderGrp2Amt9;
			_paymentType = paymentType;
			_account = account;
			_eFTPrefix = eFTPrefix;
			_eFTExtendedPrefix = eFTExtendedPrefix;
			_eFTType = eFTType;
			_distCardNumber = distCardNumber;
			_reference = reference;
			_customerCode = customerCode;
		}

		/// <summary>
		/// Reads the row the reader is currently on. This constructor does not call Read itself, so
		/// the caller must have moved the reader to the wanted row first. The column names match
		/// the property names.
		/// </summary>
		public Payments(IDataReader reader, bool closeAfterRead) : this()
		{
			// The third argument is the fallback passed to DataHelper for this column. It is the
			// same marker Empty assigns to Site, so loaded and empty records use one convention.
			_site = DataHelper.TryGetValueFromReader<short>( reader, "Site", short.MinValue );
			// Date and Time both pass MxConstants.DATETIME_NULL as their fallback, the same
			// constant Empty uses for these two fields.
			_date = DataHelper.TryGetValueFromReader<DateTime>( reader, "Date", MxConstants.DATETIME_NULL );
			_time = DataHelper.TryGetValueFromReader<DateTime>( reader, "Time", MxConstants.DATETIME_NULL );
			_pOSId = DataHelper.TryGetValueFromReader<int>( reader, "POSId", int.MinValue );
			_shift = DataHelper.TryGetValueFromReader<short>( reader, "Shift", short.MinValue );
			_operatorID = DataHelper.TryGetValueFromReader<short>( reader, "OperatorID", short.MinValue );
			_sequenceNumber = DataHelper.TryGetValueFromReader<int>( reader, "SequenceNumber", int.MinValue );
			_docket = DataHelper.TryGetValueFromReader<int>( reader, "Docket", int.MinValue );
			_saleValue = DataHelper.TryGetValueFromReader<decimal>( reader, "SaleValue", decimal.MinValue );
			_tendered = DataHelper.TryGetValueFromReader<decimal>( reader, "Tendered", decimal.MinValue );
			_change = DataHelper.TryGetValueFromReader<decimal>( reader, "Change", decimal.MinValue );
			_rounding = DataHelper.TryGetValueFromReader<decimal>( reader, "Rounding", decimal.MinValue );
			// String columns pass null as their fallback, matching the null that Empty assigns to
			// every string property.
			_creditAcc = DataHelper.TryGetValueFromReader<string>( reader, "CreditAcc", (string) null );
			_tenderGrp1Amt1 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp1Amt1", decimal.MinValue );
			_tenderGrp1Amt2 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp1Amt2", decimal.MinValue );
			_tenderGrp1Amt3 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp1Amt3", decimal.MinValue );
			_tenderGrp1Amt4 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp1Amt4", decimal.MinValue );
			_tenderGrp1Amt5 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp1Amt5", decimal.MinValue );
			_tenderGrp1Amt6 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp1Amt6", decimal.MinValue );
			_tenderGrp1Amt7 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp1Amt7", decimal.MinValue );
			_tenderGrp1Amt8 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp1Amt8", decimal.MinValue );
			_tenderGrp1Amt9 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp1Amt9", decimal.MinValue );
			_tenderGrp2Amt1 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp2Amt1", decimal.MinValue );
			_tenderGrp2Amt2 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp2Amt2", decimal.MinValue );
			_tenderGrp2Amt3 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp2Amt3", decimal.MinValue );
			_tenderGrp2Amt4 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp2Amt4", decimal.MinValue );
			_tenderGrp2Amt5 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp2Amt5", decimal.MinValue );
			_tenderGrp2Amt6 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp2Amt6", decimal.MinValue );
			_tenderGrp2Amt7 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp2Amt7", decimal.MinValue );
			_tenderGrp2Amt8 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp2Amt8", decimal.MinValue );
			_tenderGrp2Amt9 = DataHelper.TryGetValueFromReader<decimal>( reader, "TenderGrp2Amt9", decimal.MinValue );
			_paymentType = DataHelper.TryGetValueFromReader<string>( reader, "PaymentType", (string) null );
			_account = DataHelper.TryGetValueFromReader<string>( reader, "Account", (string) null );
			_eFTPrefix = DataHelper.TryGetValueFromReader<string>( reader, "EFTPrefix", (string) null );
			_eFTExtendedPrefix = DataHelper.TryGetValueFromReader<string>( reader, "EFTExtendedPrefix", (string) null );
			_eFTType = DataHelper.TryGetValueFromReader<string>( reader, "EFTType", (string) null );
			_distCardNumber = DataHelper.TryGetValueFromReader<string>( reader, "DistCardNumber", (string) null );
			_reference = DataHelper.TryGetValueFromReader<string>( reader, "Reference", (string) null );
			_customerCode = DataHelper.TryGetValueFromReader<string>( reader, "CustomerCode", (string) null );
			
			// With closeAfterRead true, the reader is closed right after this one row, so it
			// cannot be used for more rows. Pass false when loading several records from the same
			// reader in a loop.
			if(closeAfterRead)
			{
				reader.Close();
			}
		}

		/// <summary>
		/// This overload always closes the reader, so it suits single-row reads only.
		/// </summary>
		public Payments( IDataReader reader ) : this(reader, true)
		{
		}
		
		/// <summary>
		/// Uses the same key names and fallback values as the reader constructor, but looks them up
		/// in an IDictionary. Nothing is closed or released afterward.
		/// </summary>
		public Payments(IDictionary dictionary) : this()
		{
			// Each lookup goes through DataHelper with the key and a fallback. Keys follow the
			// same spelling as the Items dictionary, so a dictionary taken from Items can be fed
			// back here.
			_site = DataHelper.TryGetValueFromDictionary<short>( dictionary, "Site", short.MinValue );
			_date = DataHelper.TryGetValueFromDictionary<DateTime>( dictionary, "Date", MxConstants.DATETIME_NULL );
			_time = DataHelper.TryGetValueFromDictionary<DateTime>( dictionary, "Time", MxConstants.DATETIME_NULL );
			_pOSId = DataHelper.TryGetValueFromDictionary<int>( dictionary, "POSId", int.MinValue );
			_shift = DataHelper.TryGetValueFromDictionary<short>( dictionary, "Shift", short.MinValue );
			_operatorID = DataHelper.TryGetValueFromDictionary<short>( dictionary, "OperatorID", short.MinValue );
			_sequenceNumber = DataHelper.TryGetValueFromDictionary<int>( dictionary, "SequenceNumber", int.MinValue );
			_docket = DataHelper.TryGetValueFromDictionary<int>( dictionary, "Docket", int.MinValue );
			_saleValue = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "SaleValue", decimal.MinValue );
			_tendered = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "Tendered", decimal.MinValue );
			_change = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "Change", decimal.MinValue );
			_rounding = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "Rounding", decimal.MinValue );
			_creditAcc = DataHelper.TryGetValueFromDictionary<string>( dictionary, "CreditAcc", (string)null );
			_tenderGrp1Amt1 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp1Amt1", decimal.MinValue );
			_tenderGrp1Amt2 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp1Amt2", decimal.MinValue );
			_tenderGrp1Amt3 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp1Amt3", decimal.MinValue );
			_tenderGrp1Amt4 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp1Amt4", decimal.MinValue );
			_tenderGrp1Amt5 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp1Amt5", decimal.MinValue );
			_tenderGrp1Amt6 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp1Amt6", decimal.MinValue );
			_tenderGrp1Amt7 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp1Amt7", decimal.MinValue );
			_tenderGrp1Amt8 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp1Amt8", decimal.MinValue );
			_tenderGrp1Amt9 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp1Amt9", decimal.MinValue );
			_tenderGrp2Amt1 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp2Amt1", decimal.MinValue );
			_tenderGrp2Amt2 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp2Amt2", decimal.MinValue );
			_tenderGrp2Amt3 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp2Amt3", decimal.MinValue );
			_tenderGrp2Amt4 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp2Amt4", decimal.MinValue );
			_tenderGrp2Amt5 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp2Amt5", decimal.MinValue );
			_tenderGrp2Amt6 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp2Amt6", decimal.MinValue );
			_tenderGrp2Amt7 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp2Amt7", decimal.MinValue );
			_tenderGrp2Amt8 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp2Amt8", decimal.MinValue );
			_tenderGrp2Amt9 = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "TenderGrp2Amt9", decimal.MinValue );
			_paymentType = DataHelper.TryGetValueFromDictionary<string>( dictionary, "PaymentType", (string)null );
			_account = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Account", (string)null );
			_eFTPrefix = DataHelper.TryGetValueFromDictionary<string>( dictionary, "EFTPrefix", (string)null );
			_eFTExtendedPrefix = DataHelper.TryGetValueFromDictionary<string>( dictionary, "EFTExtendedPrefix", (string)null );
			_eFTType = DataHelper.TryGetValueFromDictionary<string>( dictionary, "EFTType", (string)null );
			_distCardNumber = DataHelper.TryGetValueFromDictionary<string>( dictionary, "DistCardNumber", (string)null );
			_reference = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Reference", (string)null );
			_customerCode = DataHelper.TryGetValueFromDictionary<string>( dictionary, "CustomerCode", (string)null );
		}
		
		/// <summary>
		/// Lazily built cache for Items. Every setter that changes a value resets it to null. No
		/// constructor sets it, so it starts null.
		/// </summary>
		Dictionary<string, object> _items;
		/// <summary>
		/// Left out of XML serialization; XmlSerializer writes the public properties instead.
		/// </summary>
		[XmlIgnore]
		public override Dictionary<string, object> Items
		{
			get
			{
				// The dictionary is built only on the first read after creation or after a change,
				// and later reads return the same instance until a setter clears it.
				if( _items == null )
				{
					// Values are boxed into the dictionary when it is built, so it is a snapshot.
					// Editing an entry does not change any field, and the edit stays visible to
					// later Items reads until some setter resets the cache.
					_items = new Dictionary<string, object>();
					// Keys use the property names. Dictionary.Add throws on a duplicate key, so
					// each name may appear only once in this list.
					_items.Add( "Site", _site );
					_items.Add( "Date", _date );
					_items.Add( "Time", _time );
					_items.Add( "POSId", _pOSId );
					_items.Add( "Shift", _shift );
					_items.Add( "OperatorID", _operatorID );
					_items.Add( "SequenceNumber", _sequenceNumber );
					_items.Add( "Docket", _docket );
					_items.Add( "SaleValue", _saleValue );
					_items.Add( "Tendered", _tendered );
					_items.Add( "Change", _change );
					_items.Add( "Rounding", _rounding );
					_items.Add( "CreditAcc", _creditAcc );
					_items.Add( "TenderGrp1Amt1", _tenderGrp1Amt1 );
					_items.Add( "TenderGrp1Amt2", _tenderGrp1Amt2 );
					_items.Add( "TenderGrp1Amt3", _tenderGrp1Amt3 );
					_items.Add( "TenderGrp1Amt4", _tenderGrp1Amt4 );
					_items.Add( "TenderGrp1Amt5", _tenderGrp1Amt5 );
					_items.Add( "TenderGrp1Amt6", _tenderGrp1Amt6 );
					_items.Add( "TenderGrp1Amt7", _tenderGrp1Amt7 );
					_items.Add( "TenderGrp1Amt8", _tenderGrp1Amt8 );
					_items.Add( "TenderGrp1Amt9", _tenderGrp1Amt9 );
					_items.Add( "TenderGrp2Amt1", _tenderGrp2Amt1 );
					_items.Add( "TenderGrp2Amt2", _tenderGrp2Amt2 );
					_items.Add( "TenderGrp2Amt3", _tenderGrp2Amt3 );
					_items.Add( "TenderGrp2Amt4", _tenderGrp2Amt4 );
					_items.Add( "TenderGrp2Amt5", _tenderGrp2Amt5 );
					_items.Add( "TenderGrp2Amt6", _tenderGrp2Amt6 );
					_items.Add( "TenderGrp2Amt7", _tenderGrp2Amt7 );
					_items.Add( "TenderGrp2Amt8", _tenderGrp2Amt8 );
					_items.Add( "TenderGrp2Amt9", _tenderGrp2Amt9 );
					_items.Add( "PaymentType", _paymentType );
					_items.Add( "Account", _account );
					_items.Add( "EFTPrefix", _eFTPrefix );
					_items.Add( "EFTExtendedPrefix", _eFTExtendedPrefix );
					_items.Add( "EFTType", _eFTType );
					_items.Add( "DistCardNumber", _distCardNumber );
					_items.Add( "Reference", _reference );
					_items.Add( "CustomerCode", _customerCode );
				}
				
				// Returns the cached instance itself, not a copy, so every caller shares it.
				return _items;
			}
		}
		
		/// <summary>
		/// Every call after the first returns the same instance. Because the object stays mutable
		/// through its setters, a change made through Empty by one caller is seen by every later
		/// caller.
		/// </summary>
		public static Payments Empty
		{ 
			get
			{ 
				if((Payments)_empty == null)
				{
					// The instance is filled through the setters, not direct field writes. Each
					// assignment that differs from the constructor default raises
					// OnPropertyChanged on the new object and clears its _items.
					_empty = new Payments();
					// Site moves from the default 0 to short.MinValue, which counts as a change.
					// The string assignments below set null over null and raise nothing.
					_empty.Site = short.MinValue;
					_empty.Date = MxConstants.DATETIME_NULL;
					_empty.Time = MxConstants.DATETIME_NULL;
					_empty.POSId = int.MinValue;
					_empty.Shift = short.MinValue;
					_empty.OperatorID = short.MinValue;
					_empty.SequenceNumber = int.MinValue;
					_empty.Docket = int.MinValue;
					_empty.SaleValue = decimal.MinValue;
					_empty.Tendered = decimal.MinValue;
					_empty.Change = decimal.MinValue;
					_empty.Rounding = decimal.MinValue;
					_empty.CreditAcc = null;
					_empty.TenderGrp1Amt1 = decimal.MinValue;
					_empty.TenderGrp1Amt2 = decimal.MinValue;
					_empty.TenderGrp1Amt3 = decimal.MinValue;
					_empty.TenderGrp1Amt4 = decimal.MinValue;
					_empty.TenderGrp1Amt5 = decimal.MinValue;
					_empty.TenderGrp1Amt6 = decimal.MinValue;
					_empty.TenderGrp1Amt7 = decimal.MinValue;
					_empty.TenderGrp1Amt8 = decimal.MinValue;
					_empty.TenderGrp1Amt9 = decimal.MinValue;
					_empty.TenderGrp2Amt1 = decimal.MinValue;
					_empty.TenderGrp2Amt2 = decimal.MinValue;
					_empty.TenderGrp2Amt3 = decimal.MinValue;
					_empty.TenderGrp2Amt4 = decimal.MinValue;
					_empty.TenderGrp2Amt5 = decimal.MinValue;
					_empty.TenderGrp2Amt6 = decimal.MinValue;
					_empty.TenderGrp2Amt7 = decimal.MinValue;
					_empty.TenderGrp2Amt8 = decimal.MinValue;
					_empty.TenderGrp2Amt9 = decimal.MinValue;
					_empty.PaymentType = null;
					_empty.Account = null;
					_empty.EFTPrefix = null;
					_empty.EFTExtendedPrefix = null;
					_empty.EFTType = null;
					_empty.DistCardNumber = null;
					_empty.Reference = null;
					_empty.CustomerCode = null;
				}
				return _empty; 
			}
		}
		
		/// <summary>
		/// Builds a new collection on every call by looking up each property by name, in the same
		/// order as Items and the constructors. Callers get their own collection and can change it
		/// without affecting other callers.
		/// </summary>
		public static PropertyInfoCollection PropertyInformation()
		{
			PropertyInfoCollection propertyInfoCollection = new PropertyInfoCollection();
			Type type = typeof(Payments);
			// Type.GetProperty returns null when no public property has that name. After a rename,
			// this list would then hold a null entry unless the string here is changed too.
			propertyInfoCollection.Add(type.GetProperty("Site"));
			propertyInfoCollection.Add(type.GetProperty("Date"));
			propertyInfoCollection.Add(type.GetProperty("Time"));
			propertyInfoCollection.Add(type.GetProperty("POSId"));
			propertyInfoCollection.Add(type.GetProperty("Shift"));
			propertyInfoCollection.Add(type.GetProperty("OperatorID"));
			propertyInfoCollection.Add(type.GetProperty("SequenceNumber"));
			propertyInfoCollection.Add(type.GetProperty("Docket"));
			propertyInfoCollection.Add(type.GetProperty("SaleValue"));
			propertyInfoCollection.Add(type.GetProperty("Tendered"));
			propertyInfoCollection.Add(type.GetProperty("Change"));
			propertyInfoCollection.Add(type.GetProperty("Rounding"));
			propertyInfoCollection.Add(type.GetProperty("CreditAcc"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp1Amt1"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp1Amt2"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp1Amt3"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp1Amt4"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp1Amt5"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp1Amt6"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp1Amt7"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp1Amt8"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp1Amt9"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp2Amt1"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp2Amt2"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp2Amt3"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp2Amt4"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp2Amt5"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp2Amt6"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp2Amt7"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp2Amt8"));
			propertyInfoCollection.Add(type.GetProperty("TenderGrp2Amt9"));
			propertyInfoCollection.Add(type.GetProperty("PaymentType"));
			propertyInfoCollection.Add(type.GetProperty("Account"));
			propertyInfoCollection.Add(type.GetProperty("EFTPrefix"));
			propertyInfoCollection.Add(type.GetProperty("EFTExtendedPrefix"));
			propertyInfoCollection.Add(type.GetProperty("EFTType"));
			propertyInfoCollection.Add(type.GetProperty("DistCardNumber"));
			propertyInfoCollection.Add(type.GetProperty("Reference"));
			propertyInfoCollection.Add(type.GetProperty("CustomerCode"));
			
			return propertyInfoCollection;
		}
		
		/// <summary>
		/// Returns the same set and order as PropertyInformation, as a new collection from that
		/// call. Readers therefore map exactly the properties listed there.
		/// </summary>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			PropertyInfoCollection propertyInfoCollection = PropertyInformation();

			return propertyInfoCollection;
		}		
	}
}
