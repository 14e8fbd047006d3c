/*
 * Holds one row of totals as an entity with change notification: site, date, time, terminal,
 * shift, operator and sequence number, followed by amount and count pairs for cash, cheques,
 * account, manual EFT, nine card slots, tokens, float in and out, and eleven EFT slots. An
 * instance is filled in one of four ways: an IDataReader row, an IDictionary, the 58-argument
 * constructor, or its property setters. The reader and dictionary paths pass a MinValue-style
 * sentinel, or MxConstants.DATETIME_NULL for dates, as the fallback for each field. Each setter
 * that changes a value calls OnPropertyChanged and drops the cached name/value dictionary, which
 * Items rebuilds on its next read. Empty is a lazily built shared instance holding those same
 * sentinels, and PropertyInformation lists the 58 stored properties by reflection.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Reflection;
using System.Xml.Serialization;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Breeze.BusinessObjects
{
    /// <summary>
    /// This object represents the properties and methods of a OpEnteredTotals.
    /// </summary>
    [Serializable()]
    public class OpEnteredTotals : EntityBase
    {
            /// <summary>
            /// Computed on every read and never stored. It is not among the Items keys or the
            /// PropertyInformation list, and it raises no notification of its own, so code that
            /// tracks changes to it has to watch Date and Time instead.
            /// </summary>
            public virtual DateTime FullDate
            {
                get
                {
                    // Takes the calendar day from Date and the clock time from Time, dropping
                    // Date's own clock part and Time's own day. Example: Date holding some day at
                    // 09:15 and Time holding any day at 14:30:05 give Date's day at 14:30:05. Date
                    // is cut to midnight and TimeOfDay is always under one day, so the sum cannot
                    // pass DateTime.MaxValue. The result keeps Date's Kind. A Date still at
                    // MxConstants.DATETIME_NULL is not special-cased and yields that value's day
                    // plus Time's clock part.
                    return _date.Date + _time.TimeOfDay;
                }
            }

		#region Private Members
		/// <summary>
		/// _site through _sequenceNumber identify the row. After the parameterless constructor all
		/// numeric fields hold 0, not the MinValue sentinels that the reader, dictionary and Empty
		/// paths use. A blank instance made with new therefore differs from Empty field by field.
		/// </summary>
		int _site;
		/// <summary>
		/// After the parameterless constructor both date fields hold default(DateTime); only the
		/// reader, dictionary and Empty paths put MxConstants.DATETIME_NULL in them.
		/// </summary>
		DateTime _date;
		DateTime _time;
		int _pOSId;
		short _shift;
		short _operatorID;
		int _sequenceNumber;
		/// <summary>
		/// _cash holds an amount only. Unlike the cheque, account, manual EFT, card, token and EFT
		/// amounts below, each followed by its Qty count, cash has no matching count field.
		/// </summary>
		decimal _cash;
		decimal _cheques;
		/// <summary>
		/// Counts are int while amounts are decimal. Nothing in this class checks that a count
		/// agrees with its amount or that either one is non-negative.
		/// </summary>
		int _qtyCheques;
		decimal _acct;
		int _qtyAcct;
		decimal _manEFT;
		int _qtyManEFT;
		/// <summary>
		/// Card slots 1 to 9 are fixed pairs of a decimal total and an int count. There is no
		/// collection, so each slot has its own field, property, constructor argument, reader and
		/// dictionary lookup, Items key, Empty assignment and reflection entry, and a new slot has
		/// to be added in all of them.
		/// </summary>
		decimal _crd1Total;
		int _qtyCrd1;
		decimal _crd2Total;
		int _qtyCrd2;
		decimal _crd3Total;
		int _qtyCrd3;
		decimal _crd4Total;
		int _qtyCrd4;
		decimal _crd5Total;
		int _qtyCrd5;
		decimal _crd6Total;
		int _qtyCrd6;
		decimal _crd7Total;
		int _qtyCrd7;
		decimal _crd8Total;
		int _qtyCrd8;
		decimal _crd9Total;
		int _qtyCrd9;
		decimal _tokenTotal;
		int _qtyToken;
		decimal _floatin;
		decimal _floatout;
		/// <summary>
		/// EFT slots 1 to 11 follow the same amount-then-count pairing as the card slots, eleven
		/// pairs in all.
		/// </summary>
		decimal _eFT1;
		int _qtyEFT1;
		decimal _eFT2;
		int _qtyEFT2;
		decimal _eFT3;
		int _qtyEFT3;
		decimal _eFT4;
		int _qtyEFT4;
		decimal _eFT5;
		int _qtyEFT5;
		decimal _eFT6;
		int _qtyEFT6;
		decimal _eFT7;
		int _qtyEFT7;
		decimal _eFT8;
		int _qtyEFT8;
		decimal _eFT9;
		int _qtyEFT9;
		decimal _eFT10;
		int _qtyEFT10;
		decimal _eFT11;
		int _qtyEFT11;
        /// <summary>
        /// The attribute hides the static Empty cache from debugger variable windows. The field
        /// itself is shared by every instance and stays null until Empty is first read.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        static OpEnteredTotals _empty = null;
        /// <summary>
        /// Cache behind Items: null means not yet built or stale. Every setter that changes a value
        /// resets it to null, and the constructors leave it null because no read can happen before
        /// they finish. The first Items read after construction or after any change rebuilds it
        /// from the fields.
        /// </summary>
        Dictionary<string, object> _items = null;
		#endregion
		#region Public Properties
        /// <summary>
        /// Every property below uses this same setter pattern. For a value type the condition is
        /// decided by the Equals test. Only a differing value is stored, announced by name through
        /// OnPropertyChanged, and followed by clearing _items. Assigning the value already held
        /// does nothing, so listeners are never called for no-op writes.
        /// </summary>
        public virtual int Site
        {
            get { return _site; }
            set
            {
                // Equals compares the int values. Example: writing 12 over a stored 12 fires
                // nothing and keeps _items, while writing 13 stores it, raises one "Site"
                // notification and clears the cache.
                if((_site == null && value != null) || (value!= null && !_site.Equals(value)) || (value == null && _site != null))
                {
                    // The field is written before the notification, so a listener that reads Site
                    // back gets the new value.
                    _site = value;
                    OnPropertyChanged("Site");
                    // _items is cleared only after OnPropertyChanged returns, so anything that
                    // reads Items during that call still gets the dictionary cached before the
                    // change, if one had been built.
                    _items = null;
                }
            }
        }
        /// <summary>
        /// DateTime.Equals compares ticks only. Assigning the same instant with a different Kind
        /// therefore counts as no change, no notification fires, and the stored Kind stays as it
        /// was.
        /// </summary>
        public virtual DateTime Date
        {
            get { return _date; }
            set
            {
                if((_date == null && value != null) || (value!= null && !_date.Equals(value)) || (value == null && _date != null))
                {
                    _date = value;
                    OnPropertyChanged("Date");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Only Time's clock part matters to FullDate. Its day part is still stored, compared by
        /// the setter and exposed through Items.
        /// </summary>
        public virtual DateTime Time
        {
            get { return _time; }
            set
            {
                if((_time == null && value != null) || (value!= null && !_time.Equals(value)) || (value == null && _time != null))
                {
                    _time = value;
                    OnPropertyChanged("Time");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// The field is spelled _pOSId, but the notification string, the Items key, the reader
        /// column, the dictionary key and the reflection lookup all use "POSId". These strings must
        /// stay identical to the property name for name-based lookups to line up.
        /// </summary>
        public virtual int POSId
        {
            get { return _pOSId; }
            set
            {
                if((_pOSId == null && value != null) || (value!= null && !_pOSId.Equals(value)) || (value == null && _pOSId != null))
                {
                    _pOSId = value;
                    OnPropertyChanged("POSId");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// A short field, so the reader, dictionary and Empty use Int16.MinValue (-32768) as its
        /// sentinel; int.MinValue would not fit in it.
        /// </summary>
        public virtual short Shift
        {
            get { return _shift; }
            set
            {
                if((_shift == null && value != null) || (value!= null && !_shift.Equals(value)) || (value == null && _shift != null))
                {
                    _shift = value;
                    OnPropertyChanged("Shift");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Also a short, so it holds operator numbers from -32768 to 32767, with the lowest value
        /// taken by the sentinel.
        /// </summary>
        public virtual short OperatorID
        {
            get { return _operatorID; }
            set
            {
                if((_operatorID == null && value != null) || (value!= null && !_operatorID.Equals(value)) || (value == null && _operatorID != null))
                {
                    _operatorID = value;
                    OnPropertyChanged("OperatorID");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Stored and compared like every other int field. Nothing in this class assigns or
        /// increments it, so its value comes only from callers or the data source.
        /// </summary>
        public virtual int SequenceNumber
        {
            get { return _sequenceNumber; }
            set
            {
                if((_sequenceNumber == null && value != null) || (value!= null && !_sequenceNumber.Equals(value)) || (value == null && _sequenceNumber != null))
                {
                    _sequenceNumber = value;
                    OnPropertyChanged("SequenceNumber");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Every decimal property below uses this same change test, so it relies on Decimal.Equals,
        /// which compares numeric value and ignores scale.
        /// </summary>
        public virtual decimal Cash
        {
            get { return _cash; }
            set
            {
                // Example: with 10.0m stored, assigning 10.00m counts as unchanged, so no
                // notification fires and Cash still reads back as 10.0m. Assigning 10.01m is
                // stored and notified.
                if((_cash == null && value != null) || (value!= null && !_cash.Equals(value)) || (value == null && _cash != null))
                {
                    _cash = value;
                    OnPropertyChanged("Cash");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Cheques and QtyCheques are independent. Setting one never reads or changes the other, so
        /// the amount and count can disagree until both have been written.
        /// </summary>
        public virtual decimal Cheques
        {
            get { return _cheques; }
            set
            {
                if((_cheques == null && value != null) || (value!= null && !_cheques.Equals(value)) || (value == null && _cheques != null))
                {
                    _cheques = value;
                    OnPropertyChanged("Cheques");
                    _items = null;
                }
            }
        }
        public virtual int QtyCheques
        {
            get { return _qtyCheques; }
            set
            {
                if((_qtyCheques == null && value != null) || (value!= null && !_qtyCheques.Equals(value)) || (value == null && _qtyCheques != null))
                {
                    _qtyCheques = value;
                    OnPropertyChanged("QtyCheques");
                    _items = null;
                }
            }
        }
        public virtual decimal Acct
        {
            get { return _acct; }
            set
            {
                if((_acct == null && value != null) || (value!= null && !_acct.Equals(value)) || (value == null && _acct != null))
                {
                    _acct = value;
                    OnPropertyChanged("Acct");
                    _items = null;
                }
            }
        }
        public virtual int QtyAcct
        {
            get { return _qtyAcct; }
            set
            {
                if((_qtyAcct == null && value != null) || (value!= null && !_qtyAcct.Equals(value)) || (value == null && _qtyAcct != null))
                {
                    _qtyAcct = value;
                    OnPropertyChanged("QtyAcct");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Each property raises its own notification. Changing an amount and then its count fires
        /// two events and clears _items twice, but the dictionary is rebuilt only once, on the next
        /// Items read.
        /// </summary>
        public virtual decimal ManEFT
        {
            get { return _manEFT; }
            set
            {
                if((_manEFT == null && value != null) || (value!= null && !_manEFT.Equals(value)) || (value == null && _manEFT != null))
                {
                    _manEFT = value;
                    OnPropertyChanged("ManEFT");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Counts use int.Equals, so any different integer, negative ones included, is accepted,
        /// stored and notified.
        /// </summary>
        public virtual int QtyManEFT
        {
            get { return _qtyManEFT; }
            set
            {
                if((_qtyManEFT == null && value != null) || (value!= null && !_qtyManEFT.Equals(value)) || (value == null && _qtyManEFT != null))
                {
                    _qtyManEFT = value;
                    OnPropertyChanged("QtyManEFT");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Slot numbers appear only in names. Nothing in this class ties a card slot to any
        /// particular card type or sums the slots into a grand total.
        /// </summary>
        public virtual decimal Crd1Total
        {
            get { return _crd1Total; }
            set
            {
                if((_crd1Total == null && value != null) || (value!= null && !_crd1Total.Equals(value)) || (value == null && _crd1Total != null))
                {
                    _crd1Total = value;
                    OnPropertyChanged("Crd1Total");
                    _items = null;
                }
            }
        }
        public virtual int QtyCrd1
        {
            get { return _qtyCrd1; }
            set
            {
                if((_qtyCrd1 == null && value != null) || (value!= null && !_qtyCrd1.Equals(value)) || (value == null && _qtyCrd1 != null))
                {
                    _qtyCrd1 = value;
                    OnPropertyChanged("QtyCrd1");
                    _items = null;
                }
            }
        }
        public virtual decimal Crd2Total
        {
            get { return _crd2Total; }
            set
            {
                if((_crd2Total == null && value != null) || (value!= null && !_crd2Total.Equals(value)) || (value == null && _crd2Total != null))
                {
                    _crd2Total = value;
                    OnPropertyChanged("Crd2Total");
                    _items = null;
                }
            }
        }
        public virtual int QtyCrd2
        {
            get { return _qtyCrd2; }
            set
            {
                if((_qtyCrd2 == null && value != null) || (value!= null && !_qtyCrd2.Equals(value)) || (value == null && _qtyCrd2 != null))
                {
                    _qtyCrd2 = value;
                    OnPropertyChanged("QtyCrd2");
                    _items = null;
                }
            }
        }
        public virtual decimal Crd3Total
        {
            get { return _crd3Total; }
            set
            {
                if((_crd3Total == null && value != null) || (value!= null && !_crd3Total.Equals(value)) || (value == null && _crd3Total != null))
                {
                    _crd3Total = value;
                    OnPropertyChanged("Crd3Total");
                    _items = null;
                }
            }
        }
        public virtual int QtyCrd3
        {
            get { return _qtyCrd3; }
            set
            {
                if((_qtyCrd3 == null && value != null) || (value!= null && !_qtyCrd3.Equals(value)) || (value == null && _qtyCrd3 != null))
                {
                    _qtyCrd3 = value;
                    OnPropertyChanged("QtyCrd3");
                    _items = null;
                }
            }
        }
        public virtual decimal Crd4Total
        {
            get { return _crd4Total; }
            set
            {
                if((_crd4Total == null && value != null) || (value!= null && !_crd4Total.Equals(value)) || (value == null && _crd4Total != null))
                {
                    _crd4Total = value;
                    OnPropertyChanged("Crd4Total");
                    _items = null;
                }
            }
        }
        public virtual int QtyCrd4
        {
            get { return _qtyCrd4; }
            set
            {
                if((_qtyCrd4 == null && value != null) || (value!= null && !_qtyCrd4.Equals(value)) || (value == null && _qtyCrd4 != null))
                {
                    _qtyCrd4 = value;
                    OnPropertyChanged("QtyCrd4");
                    _items = null;
                }
            }
        }
        public virtual decimal Crd5Total
        {
            get { return _crd5Total; }
            set
            {
                if((_crd5Total == null && value != null) || (value!= null && !_crd5Total.Equals(value)) || (value == null && _crd5Total != null))
                {
                    _crd5Total = value;
                    OnPropertyChanged("Crd5Total");
                    _items = null;
                }
            }
        }
        public virtual int QtyCrd5
        {
            get { return _qtyCrd5; }
            set
            {
                if((_qtyCrd5 == null && value != null) || (value!= null && !_qtyCrd5.Equals(value)) || (value == null && _qtyCrd5 != null))
                {
                    _qtyCrd5 = value;
                    OnPropertyChanged("QtyCrd5");
                    _items = null;
                }
            }
        }
        public virtual decimal Crd6Total
        {
            get { return _crd6Total; }
            set
            {
                if((_crd6Total == null && value != null) || (value!= null && !_crd6Total.Equals(value)) || (value == null && _crd6Total != null))
                {
                    _crd6Total = value;
                    OnPropertyChanged("Crd6Total");
                    _items = null;
                }
            }
        }
        public virtual int QtyCrd6
        {
            get { return _qtyCrd6; }
            set
            {
                if((_qtyCrd6 == null && value != null) || (value!= null && !_qtyCrd6.Equals(value)) || (value == null && _qtyCrd6 != null))
                {
                    _qtyCrd6 = value;
                    OnPropertyChanged("QtyCrd6");
                    _items = null;
                }
            }
        }
        public virtual decimal Crd7Total
        {
            get { return _crd7Total; }
            set
            {
                if((_crd7Total == null && value != null) || (value!= null && !_crd7Total.Equals(value)) || (value == null && _crd7Total != null))
                {
                    _crd7Total = value;
                    OnPropertyChanged("Crd7Total");
                    _items = null;
                }
            }
        }
        public virtual int QtyCrd7
        {
            get { return _qtyCrd7; }
            set
            {
                if((_qtyCrd7 == null && value != null) || (value!= null && !_qtyCrd7.Equals(value)) || (value == null && _qtyCrd7 != null))
                {
                    _qtyCrd7 = value;
                    OnPropertyChanged("QtyCrd7");
                    _items = null;
                }
            }
        }
        public virtual decimal Crd8Total
        {
            get { return _crd8Total; }
            set
            {
                if((_crd8Total == null && value != null) || (value!= null && !_crd8Total.Equals(value)) || (value == null && _crd8Total != null))
                {
                    _crd8Total = value;
                    OnPropertyChanged("Crd8Total");
                    _items = null;
                }
            }
        }
        public virtual int QtyCrd8
        {
            get { return _qtyCrd8; }
            set
            {
                if((_qtyCrd8 == null && value != null) || (value!= null && !_qtyCrd8.Equals(value)) || (value == null && _qtyCrd8 != null))
                {
                    _qtyCrd8 = value;
                    OnPropertyChanged("QtyCrd8");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Slot 9 is the last card slot; the reader, dictionary, Items, Empty and
        /// PropertyInformation lists all stop at 9 too.
        /// </summary>
        public virtual decimal Crd9Total
        {
            get { return _crd9Total; }
            set
            {
                if((_crd9Total == null && value != null) || (value!= null && !_crd9Total.Equals(value)) || (value == null && _crd9Total != null))
                {
                    _crd9Total = value;
                    OnPropertyChanged("Crd9Total");
                    _items = null;
                }
            }
        }
        public virtual int QtyCrd9
        {
            get { return _qtyCrd9; }
            set
            {
                if((_qtyCrd9 == null && value != null) || (value!= null && !_qtyCrd9.Equals(value)) || (value == null && _qtyCrd9 != null))
                {
                    _qtyCrd9 = value;
                    OnPropertyChanged("QtyCrd9");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// The token amount carries a Total suffix like the card slots, but its count is QtyToken
        /// rather than QtyTokenTotal. Every string use must repeat these exact spellings.
        /// </summary>
        public virtual decimal TokenTotal
        {
            get { return _tokenTotal; }
            set
            {
                if((_tokenTotal == null && value != null) || (value!= null && !_tokenTotal.Equals(value)) || (value == null && _tokenTotal != null))
                {
                    _tokenTotal = value;
                    OnPropertyChanged("TokenTotal");
                    _items = null;
                }
            }
        }
        public virtual int QtyToken
        {
            get { return _qtyToken; }
            set
            {
                if((_qtyToken == null && value != null) || (value!= null && !_qtyToken.Equals(value)) || (value == null && _qtyToken != null))
                {
                    _qtyToken = value;
                    OnPropertyChanged("QtyToken");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Floatin and Floatout are separate amounts with no count. Nothing here subtracts one from
        /// the other or relates them to Cash, and each keeps the lower-case "in"/"out" spelling in
        /// every string key.
        /// </summary>
        public virtual decimal Floatin
        {
            get { return _floatin; }
            set
            {
                if((_floatin == null && value != null) || (value!= null && !_floatin.Equals(value)) || (value == null && _floatin != null))
                {
                    _floatin = value;
                    OnPropertyChanged("Floatin");
                    _items = null;
                }
            }
        }
        public virtual decimal Floatout
        {
            get { return _floatout; }
            set
            {
                if((_floatout == null && value != null) || (value!= null && !_floatout.Equals(value)) || (value == null && _floatout != null))
                {
                    _floatout = value;
                    OnPropertyChanged("Floatout");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// EFT slots have no Total suffix (EFT1, not EFT1Total), unlike the card slots, and their
        /// counts are QtyEFT1 to QtyEFT11.
        /// </summary>
        public virtual decimal EFT1
        {
            get { return _eFT1; }
            set
            {
                if((_eFT1 == null && value != null) || (value!= null && !_eFT1.Equals(value)) || (value == null && _eFT1 != null))
                {
                    _eFT1 = value;
                    OnPropertyChanged("EFT1");
                    _items = null;
                }
            }
        }
        public virtual int QtyEFT1
        {
            get { return _qtyEFT1; }
            set
            {
                if((_qtyEFT1 == null && value != null) || (value!= null && !_qtyEFT1.Equals(value)) || (value == null && _qtyEFT1 != null))
                {
                    _qtyEFT1 = value;
                    OnPropertyChanged("QtyEFT1");
                    _items = null;
                }
            }
        }
        public virtual decimal EFT2
        {
            get { return _eFT2; }
            set
            {
                if((_eFT2 == null && value != null) || (value!= null && !_eFT2.Equals(value)) || (value == null && _eFT2 != null))
                {
                    _eFT2 = value;
                    OnPropertyChanged("EFT2");
                    _items = null;
                }
            }
        }
        public virtual int QtyEFT2
        {
            get { return _qtyEFT2; }
            set
            {
                if((_qtyEFT2 == null && value != null) || (value!= null && !_qtyEFT2.Equals(value)) || (value == null && _qtyEFT2 != null))
                {
                    _qtyEFT2 = value;
                    OnPropertyChanged("QtyEFT2");
                    _items = null;
                }
            }
        }
        public virtual decimal EFT3
        {
            get { return _eFT3; }
            set
            {
                if((_eFT3 == null && value != null) || (value!= null && !_eFT3.Equals(value)) || (value == null && _eFT3 != null))
                {
                    _eFT3 = value;
                    OnPropertyChanged("EFT3");
                    _items = null;
                }
            }
        }
        public virtual int QtyEFT3
        {
            get { return _qtyEFT3; }
            set
            {
                if((_qtyEFT3 == null && value != null) || (value!= null && !_qtyEFT3.Equals(value)) || (value == null && _qtyEFT3 != null))
                {
                    _qtyEFT3 = value;
                    OnPropertyChanged("QtyEFT3");
                    _items = null;
                }
            }
        }
        public virtual decimal EFT4
        {
            get { return _eFT4; }
            set
            {
                if((_eFT4 == null && value != null) || (value!= null && !_eFT4.Equals(value)) || (value == null && _eFT4 != null))
                {
                    _eFT4 = value;
                    OnPropertyChanged("EFT4");
                    _items = null;
                }
            }
        }
        public virtual int QtyEFT4
        {
            get { return _qtyEFT4; }
            set
            {
                if((_qtyEFT4 == null && value != null) || (value!= null && !_qtyEFT4.Equals(value)) || (value == null && _qtyEFT4 != null))
                {
                    _qtyEFT4 = value;
                    OnPropertyChanged("QtyEFT4");
                    _items = null;
                }
            }
        }
        public virtual decimal EFT5
        {
            get { return _eFT5; }
            set
            {
                if((_eFT5 == null && value != null) || (value!= null && !_eFT5.Equals(value)) || (value == null && _eFT5 != null))
                {
                    _eFT5 = value;
                    OnPropertyChanged("EFT5");
                    _items = null;
                }
            }
        }
        public virtual int QtyEFT5
        {
            get { return _qtyEFT5; }
            set
            {
                if((_qtyEFT5 == null && value != null) || (value!= null && !_qtyEFT5.Equals(value)) || (value == null && _qtyEFT5 != null))
                {
                    _qtyEFT5 = value;
                    OnPropertyChanged("QtyEFT5");
                    _items = null;
                }
            }
        }
        public virtual decimal EFT6
        {
            get { return _eFT6; }
            set
            {
                if((_eFT6 == null && value != null) || (value!= null && !_eFT6.Equals(value)) || (value == null && _eFT6 != null))
                {
                    _eFT6 = value;
                    OnPropertyChanged("EFT6");
                    _items = null;
                }
            }
        }
        public virtual int QtyEFT6
        {
            get { return _qtyEFT6; }
            set
            {
                if((_qtyEFT6 == null && value != null) || (value!= null && !_qtyEFT6.Equals(value)) || (value == null && _qtyEFT6 != null))
                {
                    _qtyEFT6 = value;
                    OnPropertyChanged("QtyEFT6");
                    _items = null;
                }
            }
        }
        public virtual decimal EFT7
        {
            get { return _eFT7; }
            set
            {
                if((_eFT7 == null && value != null) || (value!= null && !_eFT7.Equals(value)) || (value == null && _eFT7 != null))
                {
                    _eFT7 = value;
                    OnPropertyChanged("EFT7");
                    _items = null;
                }
            }
        }
        public virtual int QtyEFT7
        {
            get { return _qtyEFT7; }
            set
            {
                if((_qtyEFT7 == null && value != null) || (value!= null && !_qtyEFT7.Equals(value)) || (value == null && _qtyEFT7 != null))
                {
                    _qtyEFT7 = value;
                    OnPropertyChanged("QtyEFT7");
                    _items = null;
                }
            }
        }
        public virtual decimal EFT8
        {
            get { return _eFT8; }
            set
            {
                if((_eFT8 == null && value != null) || (value!= null && !_eFT8.Equals(value)) || (value == null && _eFT8 != null))
                {
                    _eFT8 = value;
                    OnPropertyChanged("EFT8");
                    _items = null;
                }
            }
        }
        public virtual int QtyEFT8
        {
            get { return _qtyEFT8; }
            set
            {
                if((_qtyEFT8 == null && value != null) || (value!= null && !_qtyEFT8.Equals(value)) || (value == null && _qtyEFT8 != null))
                {
                    _qtyEFT8 = value;
                    OnPropertyChanged("QtyEFT8");
                    _items = null;
                }
            }
        }
        public virtual decimal EFT9
        {
            get { return _eFT9; }
            set
            {
                if((_eFT9 == null && value != null) || (value!= null && !_eFT9.Equals(value)) || (value == null && _eFT9 != null))
                {
                    _eFT9 = value;
                    OnPropertyChanged("EFT9");
                    _items = null;
                }
            }
        }
        public virtual int QtyEFT9
        {
            get { return _qtyEFT9; }
            set
            {
                if((_qtyEFT9 == null && value != null) || (value!= null && !_qtyEFT9.Equals(value)) || (value == null && _qtyEFT9 != null))
                {
                    _qtyEFT9 = value;
                    OnPropertyChanged("QtyEFT9");
                    _items = null;
                }
            }
        }
        public virtual decimal EFT10
        {
            get { return _eFT10; }
            set
            {
                if((_eFT10 == null && value != null) || (value!= null && !_eFT10.Equals(value)) || (value == null && _eFT10 != null))
                {
                    _eFT10 = value;
                    OnPropertyChanged("EFT10");
                    _items = null;
                }
            }
        }
        public virtual int QtyEFT10
        {
            get { return _qtyEFT10; }
            set
            {
                if((_qtyEFT10 == null && value != null) || (value!= null && !_qtyEFT10.Equals(value)) || (value == null && _qtyEFT10 != null))
                {
                    _qtyEFT10 = value;
                    OnPropertyChanged("QtyEFT10");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// Last EFT slot; every list of fields in this class ends with EFT11 and QtyEFT11.
        /// </summary>
        public virtual decimal EFT11
        {
            get { return _eFT11; }
            set
            {
                if((_eFT11 == null && value != null) || (value!= null && !_eFT11.Equals(value)) || (value == null && _eFT11 != null))
                {
                    _eFT11 = value;
                    OnPropertyChanged("EFT11");
                    _items = null;
                }
            }
        }
        public virtual int QtyEFT11
        {
            get { return _qtyEFT11; }
            set
            {
                if((_qtyEFT11 == null && value != null) || (value!= null && !_qtyEFT11.Equals(value)) || (value == null && _qtyEFT11 != null))
                {
                    _qtyEFT11 = value;
                    OnPropertyChanged("QtyEFT11");
                    _items = null;
                }
            }
        }
		#endregion

		#region Constructors
        /// <summary>
        /// Initializes a new OpEnteredTotals
        /// </summary>
        public OpEnteredTotals(){}
        /// <summary>
        /// Initializes a new OpEnteredTotals instance with all non-boolean properties.
        /// </summary>
        public OpEnteredTotals(int site, DateTime date, DateTime time, int pOSId, short shift, short operatorID, int sequenceNumber, decimal cash, decimal cheques, int qtyCheques, decimal acct, int qtyAcct, decimal manEFT, int qtyManEFT, decimal crd1Total, int qtyCrd1, decimal crd2Total, int qtyCrd2, decimal crd3Total, int qtyCrd3, decimal crd4Total, int qtyCrd4, decimal crd5Total, int qtyCrd5, decimal crd6Total, int qtyCrd6, decimal crd7Total, int qtyCrd7, decimal crd8Total, int qtyCrd8, decimal crd9Total, int qtyCrd9, decimal tokenTotal, int qtyToken, decimal floatin, decimal floatout, decimal eFT1, int qtyEFT1, decimal eFT2, int qtyEFT2, decimal eFT3, int qtyEFT3, decimal eFT4, int qtyEFT4, decimal eFT5, int qtyEFT5, decimal eFT6, int qtyEFT6, decimal eFT7, int qtyEFT7, decimal eFT8, int qtyEFT8, decimal eFT9, int qtyEFT9, decimal eFT10, int qtyEFT10, decimal eFT11, int qtyEFT11)
        {
            // Assigns fields directly and bypasses the setters, so no OnPropertyChanged call is
            // made while the object is built. Arguments are stored as given, with no sentinel
            // substitution or range checks. Parameters follow the same order as the fields, Items
            // and PropertyInformation, so positional callers must keep that order; two
            // neighbouring int or decimal arguments swapped would compile silently.
            _site = site;
            _date = date;
            _time = time;
            _pOSId = pOSId;
            _shift = shift;
            _operatorID = operatorID;
            _sequenceNumber = sequenceNumber;
            _cash = cash;
            _cheques = cheques;
            _qtyCheques = qtyCheques;
            _acct = acct;
            _qtyAcct = qtyAcct;
            _manEFT = manEFT;
            _qtyManEFT = qtyManEFT;
            _crd1Total = crd1Total;
            _qtyCrd1 = qtyCrd1;
            _crd2Total = crd2Total;
            _qtyCrd2 = qtyCrd2;
            _crd3Total = crd3Total;
            _qtyCrd3 = qtyCrd3;
            _crd4Total = crd4Total;
            _qtyCrd4 = qtyCrd4;
            _crd5Total = crd5Total;
            _qtyCrd5 = qtyCrd5;
            _crd6Total = crd6Total;
            _qtyCrd6 = qtyCrd6;
            _crd7Total = crd7Total;
            _qtyCrd7 = qtyCrd7;
            _crd8Total = crd8Total;
            _qtyCrd8 = qtyCrd8;
            _crd9Total = crd9Total;
            _qtyCrd9 = qtyCrd9;
            _tokenTotal = tokenTotal;
            _qtyToken = qtyToken;
            _floatin = floatin;
            _floatout = floatout;
            _eFT1 = eFT1;
            _qtyEFT1 = qtyEFT1;
            _eFT2 = eFT2;
            _qtyEFT2 = qtyEFT2;
            _eFT3 = eFT3;
            _qtyEFT3 = qtyEFT3;
            _eFT4 = eFT4;
            _qtyEFT4 = qtyEFT4;
            _eFT5 = eFT5;
            _qtyEFT5 = qtyEFT5;
            _eFT6 = eFT6;
            _qtyEFT6 = qtyEFT6;
            _eFT7 = eFT7;
            _qtyEFT7 = qtyEFT7;
            _eFT8 = eFT8;
            _qtyEFT8 = qtyEFT8;
            _eFT9 = eFT9;
            _qtyEFT9 = qtyEFT9;
            _eFT10 = eFT10;
            _qtyEFT10 = qtyEFT10;
            _eFT11 = eFT11;
            _qtyEFT11 = qtyEFT11;
        }
        /// <summary>
        /// Initializes a new OpEnteredTotals instance from an IDataReader.
        /// </summary>
        public OpEnteredTotals(IDataReader reader, bool closeAfterRead):this()
        {
            // Reads the reader's current row without calling Read, so the caller must already have
            // advanced it to the wanted row. Each field is looked up by column name with a
            // fallback suited to its type: int.MinValue, Int16.MinValue, Decimal.MinValue or
            // MxConstants.DATETIME_NULL. These are the same sentinels Empty uses, so a field left
            // at its fallback equals the matching Empty property. Fields are written directly, so
            // no notifications fire.
            _site = DataHelper.TryGetValueFromReader<int>(reader, "Site", int.MinValue);
            // Date and Time come from two separate columns; FullDate joins them later.
            _date = DataHelper.TryGetValueFromReader<DateTime>(reader, "Date", MxConstants.DATETIME_NULL);
            _time = DataHelper.TryGetValueFromReader<DateTime>(reader, "Time", MxConstants.DATETIME_NULL);
            _pOSId = DataHelper.TryGetValueFromReader<int>(reader, "POSId", int.MinValue);
            _shift = DataHelper.TryGetValueFromReader<short>(reader, "Shift", Int16.MinValue);
            _operatorID = DataHelper.TryGetValueFromReader<short>(reader, "OperatorID", Int16.MinValue);
            _sequenceNumber = DataHelper.TryGetValueFromReader<int>(reader, "SequenceNumber", int.MinValue);
            _cash = DataHelper.TryGetValueFromReader<decimal>(reader, "Cash", Decimal.MinValue);
            _cheques = DataHelper.TryGetValueFromReader<decimal>(reader, "Cheques", Decimal.MinValue);
            _qtyCheques = DataHelper.TryGetValueFromReader<int>(reader, "QtyCheques", int.MinValue);
            _acct = DataHelper.TryGetValueFromReader<decimal>(reader, "Acct", Decimal.MinValue);
            _qtyAcct = DataHelper.TryGetValueFromReader<int>(reader, "QtyAcct", int.MinValue);
            _manEFT = DataHelper.TryGetValueFromReader<decimal>(reader, "ManEFT", Decimal.MinValue);
            _qtyManEFT = DataHelper.TryGetValueFromReader<int>(reader, "QtyManEFT", int.MinValue);
            _crd1Total = DataHelper.TryGetValueFromReader<decimal>(reader, "Crd1Total", Decimal.MinValue);
            _qtyCrd1 = DataHelper.TryGetValueFromReader<int>(reader, "QtyCrd1", int.MinValue);
            _crd2Total = DataHelper.TryGetValueFromReader<decimal>(reader, "Crd2Total", Decimal.MinValue);
            _qtyCrd2 = DataHelper.TryGetValueFromReader<int>(reader, "QtyCrd2", int.MinValue);
            _crd3Total = DataHelper.TryGetValueFromReader<decimal>(reader, "Crd3Total", Decimal.MinValue);
            _qtyCrd3 = DataHelper.TryGetValueFromReader<int>(reader, "QtyCrd3", int.MinValue);
            _crd4Total = DataHelper.TryGetValueFromReader<decimal>(reader, "Crd4Total", Decimal.MinValue);
            _qtyCrd4 = DataHelper.TryGetValueFromReader<int>(reader, "QtyCrd4", int.MinValue);
            _crd5Total = DataHelper.TryGetValueFromReader<decimal>(reader, "Crd5Total", Decimal.MinValue);
            _qtyCrd5 = DataHelper.TryGetValueFromReader<int>(reader, "QtyCrd5", int.MinValue);
            _crd6Total = DataHelper.TryGetValueFromReader<decimal>(reader, "Crd6Total", Decimal.MinValue);
            _qtyCrd6 = DataHelper.TryGetValueFromReader<int>(reader, "QtyCrd6", int.MinValue);
            _crd7Total = DataHelper.TryGetValueFromReader<decimal>(reader, "Crd7Total", Decimal.MinValue);
            _qtyCrd7 = DataHelper.TryGetValueFromReader<int>(reader, "QtyCrd7", int.MinValue);
            _crd8Total = DataHelper.TryGetValueFromReader<decimal>(reader, "Crd8Total", Decimal.MinValue);
            _qtyCrd8 = DataHelper.TryGetValueFromReader<int>(reader, "QtyCrd8", int.MinValue);
            _crd9Total = DataHelper.TryGetValueFromReader<decimal>(reader, "Crd9Total", Decimal.MinValue);
            _qtyCrd9 = DataHelper.TryGetValueFromReader<int>(reader, "QtyCrd9", int.MinValue);
            _tokenTotal = DataHelper.TryGetValueFromReader<decimal>(reader, "TokenTotal", Decimal.MinValue);
            _qtyToken = DataHelper.TryGetValueFromReader<int>(reader, "QtyToken", int.MinValue);
            _floatin = DataHelper.TryGetValueFromReader<decimal>(reader, "Floatin", Decimal.MinValue);
            _floatout = DataHelper.TryGetValueFromReader<decimal>(reader, "Floatout", Decimal.MinValue);
            _eFT1 = DataHelper.TryGetValueFromReader<decimal>(reader, "EFT1", Decimal.MinValue);
            _qtyEFT1 = DataHelper.TryGetValueFromReader<int>(reader, "QtyEFT1", int.MinValue);
            _eFT2 = DataHelper.TryGetValueFromReader<decimal>(reader, "EFT2", Decimal.MinValue);
            _qtyEFT2 = DataHelper.TryGetValueFromReader<int>(reader, "QtyEFT2", int.MinValue);
            _eFT3 = DataHelper.TryGetValueFromReader<decimal>(reader, "EFT3", Decimal.MinValue);
            _qtyEFT3 = DataHelper.TryGetValueFromReader<int>(reader, "QtyEFT3", int.MinValue);
            _eFT4 = DataHelper.TryGetValueFromReader<decimal>(reader, "EFT4", Decimal.MinValue);
            _qtyEFT4 = DataHelper.TryGetValueFromReader<int>(reader, "QtyEFT4", int.MinValue);
            _eFT5 = DataHelper.TryGetValueFromReader<decimal>(reader, "EFT5", Decimal.MinValue);
            _qtyEFT5 = DataHelper.TryGetValueFromReader<int>(reader, "QtyEFT5", int.MinValue);
            _eFT6 = DataHelper.TryGetValueFromReader<decimal>(reader, "EFT6", Decimal.MinValue);
            _qtyEFT6 = DataHelper.TryGetValueFromReader<int>(reader, "QtyEFT6", int.MinValue);
            _eFT7 = DataHelper.TryGetValueFromReader<decimal>(reader, "EFT7", Decimal.MinValue);
            _qtyEFT7 = DataHelper.TryGetValueFromReader<int>(reader, "QtyEFT7", int.MinValue);
            _eFT8 = DataHelper.TryGetValueFromReader<decimal>(reader, "EFT8", Decimal.MinValue);
            _qtyEFT8 = DataHelper.TryGetValueFromReader<int>(reader, "QtyEFT8", int.MinValue);
            _eFT9 = DataHelper.TryGetValueFromReader<decimal>(reader, "EFT9", Decimal.MinValue);
            _qtyEFT9 = DataHelper.TryGetValueFromReader<int>(reader, "QtyEFT9", int.MinValue);
            _eFT10 = DataHelper.TryGetValueFromReader<decimal>(reader, "EFT10", Decimal.MinValue);
            _qtyEFT10 = DataHelper.TryGetValueFromReader<int>(reader, "QtyEFT10", int.MinValue);
            _eFT11 = DataHelper.TryGetValueFromReader<decimal>(reader, "EFT11", Decimal.MinValue);
            _qtyEFT11 = DataHelper.TryGetValueFromReader<int>(reader, "QtyEFT11", int.MinValue);
            // Closing happens only after every field has been read. Pass false when building one
            // object per row from a multi-row reader, since a closed IDataReader cannot be read
            // any further.
            if (closeAfterRead)
            {   reader.Close(); }
        }
        /// <summary>
        /// The one-argument form always closes the reader. It suits a reader that holds a single
        /// row; looping over rows with it would close the reader after the first object is built.
        /// </summary>
        public OpEnteredTotals(IDataReader reader):this(reader, true){}
        /// <summary>
        /// Initializes a new OpEnteredTotals instance from an IDictionary.
        /// </summary>
        public OpEnteredTotals(IDictionary dictionary):this()
        {
            // Dictionary counterpart of the reader constructor, with the same keys and fallbacks
            // but no close step. The keys match those Items produces, so the Items dictionary of
            // one instance carries every key this constructor asks for.
            _site = DataHelper.TryGetValueFromDictionary<int>(dictionary, "Site", int.MinValue);
            _date = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "Date", MxConstants.DATETIME_NULL);
            _time = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "Time", MxConstants.DATETIME_NULL);
            _pOSId = DataHelper.TryGetValueFromDictionary<int>(dictionary, "POSId", int.MinValue);
            _shift = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Shift", Int16.MinValue);
            _operatorID = DataHelper.TryGetValueFromDictionary<short>(dictionary, "OperatorID", Int16.MinValue);
            _sequenceNumber = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SequenceNumber", int.MinValue);
            _cash = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Cash", Decimal.MinValue);
            _cheques = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Cheques", Decimal.MinValue);
            _qtyCheques = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyCheques", int.MinValue);
            _acct = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Acct", Decimal.MinValue);
            _qtyAcct = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyAcct", int.MinValue);
            _manEFT = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "ManEFT", Decimal.MinValue);
            _qtyManEFT = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyManEFT", int.MinValue);
            _crd1Total = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Crd1Total", Decimal.MinValue);
            _qtyCrd1 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyCrd1", int.MinValue);
            _crd2Total = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Crd2Total", Decimal.MinValue);
            _qtyCrd2 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyCrd2", int.MinValue);
            _crd3Total = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Crd3Total", Decimal.MinValue);
            _qtyCrd3 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyCrd3", int.MinValue);
            _crd4Total = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Crd4Total", Decimal.MinValue);
            _qtyCrd4 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyCrd4", int.MinValue);
            _crd5Total = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Crd5Total", Decimal.MinValue);
            _qtyCrd5 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyCrd5", int.MinValue);
            _crd6Total = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Crd6Total", Decimal.MinValue);
            _qtyCrd6 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyCrd6", int.MinValue);
            _crd7Total = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Crd7Total", Decimal.MinValue);
            _qtyCrd7 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyCrd7", int.MinValue);
            _crd8Total = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Crd8Total", Decimal.MinValue);
            _qtyCrd8 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyCrd8", int.MinValue);
            _crd9Total = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Crd9Total", Decimal.MinValue);
            _qtyCrd9 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyCrd9", int.MinValue);
            _tokenTotal = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "TokenTotal", Decimal.MinValue);
            _qtyToken = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyToken", int.MinValue);
            _floatin = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Floatin", Decimal.MinValue);
            _floatout = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Floatout", Decimal.MinValue);
            _eFT1 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "EFT1", Decimal.MinValue);
            _qtyEFT1 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyEFT1", int.MinValue);
            _eFT2 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "EFT2", Decimal.MinValue);
            _qtyEFT2 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyEFT2", int.MinValue);
            _eFT3 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "EFT3", Decimal.MinValue);
            _qtyEFT3 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyEFT3", int.MinValue);
            _eFT4 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "EFT4", Decimal.MinValue);
            _qtyEFT4 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyEFT4", int.MinValue);
            _eFT5 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "EFT5", Decimal.MinValue);
            _qtyEFT5 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyEFT5", int.MinValue);
            _eFT6 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "EFT6", Decimal.MinValue);
            _qtyEFT6 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyEFT6", int.MinValue);
            _eFT7 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "EFT7", Decimal.MinValue);
            _qtyEFT7 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyEFT7", int.MinValue);
            _eFT8 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "EFT8", Decimal.MinValue);
            _qtyEFT8 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyEFT8", int.MinValue);
            _eFT9 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "EFT9", Decimal.MinValue);
            _qtyEFT9 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyEFT9", int.MinValue);
            _eFT10 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "EFT10", Decimal.MinValue);
            _qtyEFT10 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyEFT10", int.MinValue);
            _eFT11 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "EFT11", Decimal.MinValue);
            _qtyEFT11 = DataHelper.TryGetValueFromDictionary<int>(dictionary, "QtyEFT11", int.MinValue);
        }
		#endregion

		#region Public Methods/Properties
        /// <summary>
        /// Gets a Dictionary instance containing the property names and current values of the OpEnteredTotals instance.
        /// </summary>
        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            // XmlIgnore keeps XmlSerializer from writing or reading this dictionary, so XML output
            // carries the individual properties only. This override supplies EntityBase's Items
            // for this entity.
            get
            {
                // Builds the dictionary only when the cache is empty, and repeated reads with no
                // change in between return the very same instance. Example: read Items, set Cash
                // to a new value, read again. The second read finds _items null and builds a fresh
                // dictionary holding the new Cash.
                if(_items == null)
                {
                    // Values are boxed copies of the fields at build time. Edits made to the
                    // returned dictionary therefore never reach the fields, and such edits stay
                    // visible to later Items reads until some setter clears the cache.
                    _items = new Dictionary<string, object>();
                    // Keys are the property names in field order, 58 entries, with FullDate left
                    // out. Dictionary.Add throws on a repeated key, so any new entry needs a name
                    // not already used here.
                    _items.Add("Site", _site);
                    _items.Add("Date", _date);
                    _items.Add("Time", _time);
                    _items.Add("POSId", _pOSId);
                    _items.Add("Shift", _shift);
                    _items.Add("OperatorID", _operatorID);
                    _items.Add("SequenceNumber", _sequenceNumber);
                    _items.Add("Cash", _cash);
                    _items.Add("Cheques", _cheques);
                    _items.Add("QtyCheques", _qtyCheques);
                    _items.Add("Acct", _acct);
                    _items.Add("QtyAcct", _qtyAcct);
                    _items.Add("ManEFT", _manEFT);
                    _items.Add("QtyManEFT", _qtyManEFT);
                    _items.Add("Crd1Total", _crd1Total);
                    _items.Add("QtyCrd1", _qtyCrd1);
                    _items.Add("Crd2Total", _crd2Total);
                    _items.Add("QtyCrd2", _qtyCrd2);
                    _items.Add("Crd3Total", _crd3Total);
                    _items.Add("QtyCrd3", _qtyCrd3);
                    _items.Add("Crd4Total", _crd4Total);
                    _items.Add("QtyCrd4", _qtyCrd4);
                    _items.Add("Crd5Total", _crd5Total);
                    _items.Add("QtyCrd5", _qtyCrd5);
                    _items.Add("Crd6Total", _crd6Total);
                    _items.Add("QtyCrd6", _qtyCrd6);
                    _items.Add("Crd7Total", _crd7Total);
                    _items.Add("QtyCrd7", _qtyCrd7);
                    _items.Add("Crd8Total", _crd8Total);
                    _items.Add("QtyCrd8", _qtyCrd8);
                    _items.Add("Crd9Total", _crd9Total);
                    _items.Add("QtyCrd9", _qtyCrd9);
                    _items.Add("TokenTotal", _tokenTotal);
                    _items.Add("QtyToken", _qtyToken);
                    _items.Add("Floatin", _floatin);
                    _items.Add("Floatout", _floatout);
                    _items.Add("EFT1", _eFT1);
                    _items.Add("QtyEFT1", _qtyEFT1);
                    _items.Add("EFT2", _eFT2);
                    _items.Add("QtyEFT2", _qtyEFT2);
                    _items.Add("EFT3", _eFT3);
                    _items.Add("QtyEFT3", _qtyEFT3);
                    _items.Add("EFT4", _eFT4);
                    _items.Add("QtyEFT4", _qtyEFT4);
                    _items.Add("EFT5", _eFT5);
                    _items.Add("QtyEFT5", _qtyEFT5);
                    _items.Add("EFT6", _eFT6);
                    _items.Add("QtyEFT6", _qtyEFT6);
                    _items.Add("EFT7", _eFT7);
                    _items.Add("QtyEFT7", _qtyEFT7);
                    _items.Add("EFT8", _eFT8);
                    _items.Add("QtyEFT8", _qtyEFT8);
                    _items.Add("EFT9", _eFT9);
                    _items.Add("QtyEFT9", _qtyEFT9);
                    _items.Add("EFT10", _eFT10);
                    _items.Add("QtyEFT10", _qtyEFT10);
                    _items.Add("EFT11", _eFT11);
                    _items.Add("QtyEFT11", _qtyEFT11);
                }
                return _items;
            }
        }
        /// <summary>
        /// One lazily built instance shared by all callers. It is an ordinary mutable object, so
        /// setting a property on it changes what every later Empty read returns.
        /// </summary>
        public static OpEnteredTotals Empty
        {
            get
            {
                // Built on the first read only; later reads return the stored instance without
                // resetting any of its fields.
                if(_empty == null)
                {
                    // Unlike the other constructors, this uses the parameterless constructor and
                    // then the setters. Each assignment whose sentinel differs from the field's
                    // default therefore raises OnPropertyChanged on the new instance. Example:
                    // _site starts at 0, so assigning int.MinValue differs, is stored and raises
                    // "Site".
                    _empty = new OpEnteredTotals();
                    _empty.Site = int.MinValue;
                    // MxConstants.DATETIME_NULL is the same date fallback the reader and
                    // dictionary constructors use. Empty's Date and Time therefore equal those of
                    // a row whose date values fell back.
                    _empty.Date = MxConstants.DATETIME_NULL;
                    _empty.Time = MxConstants.DATETIME_NULL;
                    _empty.POSId = int.MinValue;
                    // Int16.MinValue matches the short fallback used for Shift and OperatorID by
                    // the reader and dictionary constructors.
                    _empty.Shift = Int16.MinValue;
                    _empty.OperatorID = Int16.MinValue;
                    _empty.SequenceNumber = int.MinValue;
                    // Decimal.MinValue marks amounts, so a sentinel amount is a very large
                    // negative number and distorts any sum that includes it. Adding two of them
                    // throws OverflowException.
                    _empty.Cash = Decimal.MinValue;
                    _empty.Cheques = Decimal.MinValue;
                    _empty.QtyCheques = int.MinValue;
                    _empty.Acct = Decimal.MinValue;
                    _empty.QtyAcct = int.MinValue;
                    _empty.ManEFT = Decimal.MinValue;
                    _empty.QtyManEFT = int.MinValue;
                    _empty.Crd1Total = Decimal.MinValue;
                    _empty.QtyCrd1 = int.MinValue;
                    _empty.Crd2Total = Decimal.MinValue;
                    _empty.QtyCrd2 = int.MinValue;
                    _empty.Crd3Total = Decimal.MinValue;
                    _empty.QtyCrd3 = int.MinValue;
                    _empty.Crd4Total = Decimal.MinValue;
                    _empty.QtyCrd4 = int.MinValue;
                    _empty.Crd5Total = Decimal.MinValue;
                    _empty.QtyCrd5 = int.MinValue;
                    _empty.Crd6Total = Decimal.MinValue;
                    _empty.QtyCrd6 = int.MinValue;
                    _empty.Crd7Total = Decimal.MinValue;
                    _empty.QtyCrd7 = int.MinValue;
                    _empty.Crd8Total = Decimal.MinValue;
                    _empty.QtyCrd8 = int.MinValue;
                    _empty.Crd9Total = Decimal.MinValue;
                    _empty.QtyCrd9 = int.MinValue;
                    _empty.TokenTotal = Decimal.MinValue;
                    _empty.QtyToken = int.MinValue;
                    _empty.Floatin = Decimal.MinValue;
                    _empty.Floatout = Decimal.MinValue;
                    _empty.EFT1 = Decimal.MinValue;
                    _empty.QtyEFT1 = int.MinValue;
                    _empty.EFT2 = Decimal.MinValue;
                    _empty.QtyEFT2 = int.MinValue;
                    _empty.EFT3 = Decimal.MinValue;
                    _empty.QtyEFT3 = int.MinValue;
                    _empty.EFT4 = Decimal.MinValue;
                    _empty.QtyEFT4 = int.MinValue;
                    _empty.EFT5 = Decimal.MinValue;
                    _empty.QtyEFT5 = int.MinValue;
                    _empty.EFT6 = Decimal.MinValue;
                    _empty.QtyEFT6 = int.MinValue;
                    _empty.EFT7 = Decimal.MinValue;
                    _empty.QtyEFT7 = int.MinValue;
                    _empty.EFT8 = Decimal.MinValue;
                    _empty.QtyEFT8 = int.MinValue;
                    _empty.EFT9 = Decimal.MinValue;
                    _empty.QtyEFT9 = int.MinValue;
                    _empty.EFT10 = Decimal.MinValue;
                    _empty.QtyEFT10 = int.MinValue;
                    _empty.EFT11 = Decimal.MinValue;
                    _empty.QtyEFT11 = int.MinValue;
                }
                return _empty;
            }
        }

        #region Methods

        /// <summary>
        /// Builds a new PropertyInfoCollection on each call by looking up the 58 stored properties
        /// by name, in the same order as Items. FullDate and Items are not included.
        /// </summary>
        public static PropertyInfoCollection PropertyInformation()
        {
            PropertyInfoCollection properties = new PropertyInfoCollection();
            // The type is fixed to OpEnteredTotals, so a subclass calling this still gets the
            // properties as declared here, not its own overrides' declarations.
            Type classType = typeof(OpEnteredTotals);
            // Type.GetProperty is case-sensitive and returns null for a name it cannot find. A
            // renamed property whose string here is not updated passes null to Add rather than
            // failing at the lookup.
            properties.Add(classType.GetProperty("Site"));
            properties.Add(classType.GetProperty("Date"));
            properties.Add(classType.GetProperty("Time"));
            properties.Add(classType.GetProperty("POSId"));
            properties.Add(classType.GetProperty("Shift"));
            properties.Add(classType.GetProperty("OperatorID"));
            properties.Add(classType.GetProperty("SequenceNumber"));
            properties.Add(classType.GetProperty("Cash"));
            properties.Add(classType.GetProperty("Cheques"));
            properties.Add(classType.GetProperty("QtyCheques"));
            properties.Add(classType.GetProperty("Acct"));
            properties.Add(classType.GetProperty("QtyAcct"));
            properties.Add(classType.GetProperty("ManEFT"));
            properties.Add(classType.GetProperty("QtyManEFT"));
            properties.Add(classType.GetProperty("Crd1Total"));
            properties.Add(classType.GetProperty("QtyCrd1"));
            properties.Add(classType.GetProperty("Crd2Total"));
            properties.Add(classType.GetProperty("QtyCrd2"));
            properties.Add(classType.GetProperty("Crd3Total"));
            properties.Add(classType.GetProperty("QtyCrd3"));
            properties.Add(classType.GetProperty("Crd4Total"));
            properties.Add(classType.GetProperty("QtyCrd4"));
            properties.Add(classType.GetProperty("Crd5Total"));
            properties.Add(classType.GetProperty("QtyCrd5"));
            properties.Add(classType.GetProperty("Crd6Total"));
            properties.Add(classType.GetProperty("QtyCrd6"));
            properties.Add(classType.GetProperty("Crd7Total"));
            properties.Add(classType.GetProperty("QtyCrd7"));
            properties.Add(classType.GetProperty("Crd8Total"));
            properties.Add(classType.GetProperty("QtyCrd8"));
            properties.Add(classType.GetProperty("Crd9Total"));
            properties.Add(classType.GetProperty("QtyCrd9"));
            properties.Add(classType.GetProperty("TokenTotal"));
            properties.Add(classType.GetProperty("QtyToken"));
            properties.Add(classType.GetProperty("Floatin"));
            properties.Add(classType.GetProperty("Floatout"));
            properties.Add(classType.GetProperty("EFT1"));
            properties.Add(classType.GetProperty("QtyEFT1"));
            properties.Add(classType.GetProperty("EFT2"));
            properties.Add(classType.GetProperty("QtyEFT2"));
            properties.Add(classType.GetProperty("EFT3"));
            properties.Add(classType.GetProperty("QtyEFT3"));
            properties.Add(classType.GetProperty("EFT4"));
            properties.Add(classType.GetProperty("QtyEFT4"));
            properties.Add(classType.GetProperty("EFT5"));
            properties.Add(classType.GetProperty("QtyEFT5"));
            properties.Add(classType.GetProperty("EFT6"));
            properties.Add(classType.GetProperty("QtyEFT6"));
            properties.Add(classType.GetProperty("EFT7"));
            properties.Add(classType.GetProperty("QtyEFT7"));
            properties.Add(classType.GetProperty("EFT8"));
            properties.Add(classType.GetProperty("QtyEFT8"));
            properties.Add(classType.GetProperty("EFT9"));
            properties.Add(classType.GetProperty("QtyEFT9"));
            properties.Add(classType.GetProperty("EFT10"));
            properties.Add(classType.GetProperty("QtyEFT10"));
            properties.Add(classType.GetProperty("EFT11"));
            properties.Add(classType.GetProperty("QtyEFT11"));
            // Callers get a fresh collection each time, so changing it has no effect on later
            // calls.
            return properties;
        }

        /// <summary>
        /// Gets a PropertyInfoCollection of the class properties that can be used to populate an instance of the class from an IDataReader.
        /// </summary>
        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            // Forwards to PropertyInformation, so every stored property is treated as fillable
            // from a data row, and each call builds and returns a new collection.
            return PropertyInformation();
        }

        #endregion
		#endregion

    }
}
