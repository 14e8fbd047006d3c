using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using System.Xml;
using System.Diagnostics;
using Brinofen.Common.Domain;
using Brinofen.Common.Data;
using RENVATEC.Utilities;
using System.Collections;
using Brinofen.POS.Common;

namespace Brinofen.POS.Evralin.BusinessObjects
{
	/// <summary>
	/// Class to represent Evralin ClockRecord.
	/// </summary>
	[Serializable]
	public class ClockRecord : EntityBase
	{
		#region private members
		private string _employeeName;
		private BreakType _breakType;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _recordid;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _employeeid;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _intime;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _intype;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _outtime;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _outtype;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _jobcodeid;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _payrate;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _isdeleted;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _clockinapprovalid;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _declaredtips;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _indirecttips;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _dstinfo;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _breaktypeid;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static ClockRecord _empty;
		private Dictionary<string, object> _items;

		#endregion

		/// <summary>
		/// Field values are read from the node first by the chained constructor, so the lookups
		/// below can use _employeeid and _breaktypeid. With a null cache, the name stays null and
		/// the break type stays unset.
		/// </summary>
		public ClockRecord(XmlNode node, EvralinDataCache cache)
			: this(node)
		{
			if (cache!=null)
			{
				// Only the first employee whose id matches is used. When none matches,
				// _employeeName keeps its null value and the records are built with a null name.
				var employee = cache.Employees.Find(x => x.id == _employeeid);
				// Trim removes the separating space when either name part is empty. For example,
				// first name "Ana" and an empty last name gives "Ana", not "Ana ".
				if (employee != null) _employeeName = string.Format("{0} {1}", employee.firstname, employee.lastname).Trim();

				// A missing break type leaves _breakType null. The break records then carry an
				// empty name and a zero paid flag instead of failing.
				_breakType = cache.BreakTypes.Find(x => x.id == _breaktypeid);
			}
		}

        /// <summary>
        /// Returns a SalesMainList containing representations of a clock entry, if it is clocking in or clocking out
        /// </summary>
		public SalesMainList ToSalesMain(int entityID, DateTime businessDate)
		{
			SalesMainList retVal = new SalesMainList();

			// In and out are checked separately, so one entry can give zero, one or two records.
			// When both are set, the clock-in record is always added before the clock-out record.
			if (_intype != (int)ClockTypeIn.NotDefined)
			{
				SalesMain clockin = CreateClockIn(entityID, businessDate);
				if (clockin != null)
					retVal.Add(clockin);
			}

			if (_outtype != (int)ClockTypeOut.NotDefined)
			{
				SalesMain clockout = CreateClockOut(entityID, businessDate);
				if (clockout != null)
					retVal.Add(clockout);
			}

			return retVal;
		}

		public SalesMain CreateClockIn(int entityID, DateTime businessDate)
        {

            // Unknown type codes give null, and ToSalesMain then skips them. This covers the
            // int.MinValue default from the XmlNode constructor when the intype element is
            // missing. That value is not NotDefined, so it passes the first test and stops here.
            if (!Enum.IsDefined(typeof(ClockTypeIn), _intype))
                return null;

            switch ((ClockTypeIn)_intype)
            {
                case ClockTypeIn.ClockIn:
                    string clockInDescription = "StartShift";

                    // Shift starts use subtype "S" and the in time. The job code id is passed
                    // twice: once as text and once as a number.
                    return new SalesMain(null, "T", 0L, "S", entityID, 0, _intime, 0, _payrate,
						_employeeid, _employeeName, String.Empty, 0, 0L, _jobcodeid.ToString(), _jobcodeid, 0, 0, 0, string.Empty, null, clockInDescription, 0L, 0, null, businessDate);

                case ClockTypeIn.BreakIn:
					// Break records take their description and subtype from configuration, while
					// shift records use fixed values. Changing that configuration changes how
					// breaks appear in the journal.
					string breakInDescription = EvralinConfiguration.EvralinBreakInDescription;
					string breakInRecordSubType = EvralinConfiguration.EvralinBreakInRecordSubType;

                    // For breaks, the job code arguments carry the break type's name and paid flag
                    // instead of the job code.
                    return new SalesMain(null, "T", 0L, breakInRecordSubType, entityID, 0, _intime, 0, _payrate,
                        _employeeid, _employeeName, String.Empty, 0, 0L, (_breakType == null ? "" : _breakType.name), (_breakType == null ? 0 : _breakType.ispaid), 0, 0, 0, string.Empty, null, breakInDescription, 0L, 0, null, businessDate);

                // The automatic end-of-day clock-in produces exactly the same record as a manual
                // clock-in. Only the type code tells them apart.
                case ClockTypeIn.AutoClockInEOD:
                    string autoClockInDescription = "StartShift";

                    return new SalesMain(null, "T", 0L, "S", entityID, 0, _intime, 0, _payrate,
                        _employeeid, _employeeName, String.Empty, 0, 0L, _jobcodeid.ToString(), _jobcodeid, 0, 0, 0, string.Empty, null, autoClockInDescription, 0L, 0, null, businessDate);

                default:
                    return null;
            }
        }

        public SalesMain CreateClockOut(int entityID, DateTime businessDate)
        {
            // Same rule as CreateClockIn: unknown or defaulted out types give null and produce no
            // record.
            if (!Enum.IsDefined(typeof(ClockTypeOut), _outtype))
                return null;

            switch ((ClockTypeOut)_outtype)
            {
                case ClockTypeOut.ClockOut:
                    string clockOutDescription = "EndShift";

                    // Shift ends use subtype "E" and the out time, not the in time.
                    return new SalesMain(null, "T", 0L, "E", entityID, 0, _outtime, 0, _payrate,
                        _employeeid, _employeeName, String.Empty, 0, 0L, _jobcodeid.ToString(), _jobcodeid, 0, 0, 0, string.Empty, null, clockOutDescription, 0L, 0, null, businessDate);

                case ClockTypeOut.BreakOut:
					string breakOutDescription = EvralinConfiguration.EvralinBreakOutDescription;
					string breakOutRecordSubType = EvralinConfiguration.EvralinBreakOutRecordSubType;

                    return new SalesMain(null, "T", 0L, breakOutRecordSubType, entityID, 0, _outtime, 0, _payrate,
                        _employeeid, _employeeName, String.Empty, 0, 0L, (_breakType == null ? "" : _breakType.name), (_breakType == null ? 0 : _breakType.ispaid), 0, 0, 0, string.Empty, null, breakOutDescription, 0L, 0, null, businessDate);

                // The automatic end-of-day clock-out produces the same record as a manual
                // clock-out.
                case ClockTypeOut.AutoClockOutEOD:
                    string autoClockOutDescription = "EndShift";

                    return new SalesMain(null, "T", 0L, "E", entityID, 0, _outtime, 0, _payrate,
                        _employeeid, _employeeName, String.Empty, 0, 0L, _jobcodeid.ToString(), _jobcodeid, 0, 0, 0, string.Empty, null, autoClockOutDescription, 0L, 0, null, businessDate);

                default:
                    return null;
            }
        }

		#region public properties
		/// <summary>
		/// An instance field that represents the object's state. The
		/// runtime creates one copy for each instance of the class.
		/// </summary>
		public virtual int recordid
		{
			get { return _recordid; }
			set
			{
				// Each setter raises a change notice and clears the cached Items dictionary only
				// when the value really changes. Setting the same value again does nothing.
				if (((_recordid == null) && (value != null))
								|| ((value != null) && (!_recordid.Equals(value))
											|| ((value == null) && (_recordid != null))))
				{
					_recordid = value;
					OnPropertyChanged("recordid");
					// The cached Items dictionary is cleared so the next read rebuilds it with the
					// new value.
					_items = null;
				}
			}
		}
		/// <summary>
		/// An instance field that represents the object's state. The
		/// runtime creates one copy for each instance of the class.
		/// </summary>
		public virtual int employeeid
		{
			get { return _employeeid; }
			set
			{
				if (((_employeeid == null) && (value != null))
								|| ((value != null) && (!_employeeid.Equals(value))
											|| ((value == null) && (_employeeid != null))))
				{
					_employeeid = value;
					OnPropertyChanged("employeeid");
					_items = null;
				}
			}
		}
		/// <summary>
		/// An instance field that represents the object's state. The
		/// runtime creates one copy for each instance of the class.
		/// </summary>
		public virtual DateTime intime
		{
			get { return _intime; }
			set
			{
				if (((_intime == null) && (value != null))
								|| ((value != null) && (!_intime.Equals(value))
											|| ((value == null) && (_intime != null))))
				{
					_intime = value;
					OnPropertyChanged("intime");
					_items = null;
				}
			}
		}
		/// <summary>
		/// An instance field that represents the object's state. The
		/// runtime creates one copy for each instance of the class.
		/// </summary>
		public virtual int intype
		{
			get { return _intype; }
			set
			{
				if (((_intype == null) && (value != null))
								|| ((value != null) && (!_intype.Equals(value))
											|| ((value == null) && (_intype != null))))
				{
					_intype = value;
					OnPropertyChanged("intype");
					_items = null;
				}
			}
		}
		/// <summary>
		/// An instance field that represents the object's state. The
		/// runtime creates one copy for each instance of the class.
		/// </summary>
		public virtual DateTime outtime
		{
			get { return _outtime; }
			set
			{
				if (((_outtime == null) && (value != null))
								|| ((value != null) && (!_outtime.Equals(value))
											|| ((value == null) && (_outtime != null))))
				{
					_outtime = value;
					OnPropertyChanged("outtime");
					_items = null;
				}
			}
		}
		/// <summary>
		/// An instance field that represents the object's state. The
		/// runtime creates one copy for each instance of the class.
		/// </summary>
		public virtual int outtype
		{
			get { return _outtype; }
			set
			{
				if (((_outtype == null) && (value != null))
								|| ((value != null) && (!_outtype.Equals(value))
											|| ((value == null) && (_outtype != null))))
				{
					_outtype = value;
					OnPropertyChanged("outtype");
					_items = null;
				}
			}
		}
		/// <summary>
		/// An instance field that represents the object's state. The
		/// runtime creates one copy for each instance of the class.
		/// </summary>
		public virtual int jobcodeid
		{
			get { return _jobcodeid; }
			set
			{
				if (((_jobcodeid == null) && (value != null))
								|| ((value != null) && (!_jobcodeid.Equals(value))
											|| ((value == null) && (_jobcodeid != null))))
				{
					_jobcodeid = value;
					OnPropertyChanged("jobcodeid");
					_items = null;
				}
			}
		}
		/// <summary>
		/// An instance field that represents the object's state. The
		/// runtime creates one copy for each instance of the class.
		/// </summary>
		public virtual decimal payrate
		{
			get { return _payrate; }
			set
			{
				if (((_payrate == null) && (value != null))
								|| ((value != null) && (!_payrate.Equals(value))
											|| ((value == null) && (_payrate != null))))
				{
					_payrate = value;
					OnPropertyChanged("payrate");
					_items = null;
				}
			}
		}
		/// <summary>
		/// An instance field that represents the object's state. The
		/// runtime creates one copy for each instance of the class.
		/// </summary>
		public virtual int isdeleted
		{
			get { return _isdeleted; }
			set
			{
				if (((_isdeleted == null) && (value != null))
								|| ((value != null) && (!_isdeleted.Equals(value))
											|| ((value == null) && (_isdeleted != null))))
				{
					_isdeleted = value;
					OnPropertyChanged("isdeleted");
					_items = null;
				}
			}
		}
		/// <summary>
		/// An instance field that represents the object's state. The
		/// runtime creates one copy for each instance of the class.
		/// </summary>
		public virtual string clockinapprovalid
		{
			get { return _clockinapprovalid; }
			set
			{
				if (((_clockinapprovalid == null) && (value != null))
								|| ((value != null) && (!_clockinapprovalid.Equals(value))
											|| ((value == null) && (_clockinapprovalid != null))))
				{
					_clockinapprovalid = value;
					OnPropertyChanged("clockinapprovalid");
					_items = null;
				}
			}
		}
		/// <summary>
		/// An instance field that represents the object's state. The
		/// runtime creates one copy for each instance of the class.
		/// </summary>
		public virtual decimal declaredtips
		{
			get { return _declaredtips; }
			set
			{
				if (((_declaredtips == null) && (value != null))
								|| ((value != null) && (!_declaredtips.Equals(value))
											|| ((value == null) && (_declaredtips != null))))
				{
					_declaredtips = value;
					OnPropertyChanged("declaredtips");
					_items = null;
				}
			}
		}
		/// <summary>
		/// An instance field that represents the object's state. The
		/// runtime creates one copy for each instance of the class.
		/// </summary>
		public virtual decimal indirecttips
		{
			get { return _indirecttips; }
			set
			{
				if (((_indirecttips == null) && (value != null))
								|| ((value != null) && (!_indirecttips.Equals(value))
											|| ((value == null) && (_indirecttips != null))))
				{
					_indirecttips = value;
					OnPropertyChanged("indirecttips");
					_items = null;
				}
			}
		}
		/// <summary>
		/// An instance field that represents the object's state. The
		/// runtime creates one copy for each instance of the class.
		/// </summary>
		public virtual int dstinfo
		{
			get { return _dstinfo; }
			set
			{
				if (((_dstinfo == null) && (value != null))
								|| ((value != null) && (!_dstinfo.Equals(value))
											|| ((value == null) && (_dstinfo != null))))
				{
					_dstinfo = value;
					OnPropertyChanged("dstinfo");
					_items = null;
				}
			}
		}
		/// <summary>
		/// An instance field that represents the object's state. The
		/// runtime creates one copy for each instance of the class.
		/// </summary>
		public virtual int breaktypeid
		{
			get { return _breaktypeid; }
			set
			{
				if (((_breaktypeid == null) && (value != null))
								|| ((value != null) && (!_breaktypeid.Equals(value))
											|| ((value == null) && (_breaktypeid != null))))
				{
					_breaktypeid = value;
					OnPropertyChanged("breaktypeid");
					_items = null;
				}
			}
		}

		#endregion


		#region constructors

		/// <summary>
		/// Default Constructor.
		/// </summary>
		public ClockRecord()
		{
		}

		/// <summary>
		/// Constructor using every property.
		/// </summary>
		public ClockRecord
			(
			int recordid,
			int employeeid,
			DateTime intime,
			int intype,
			DateTime outtime,
			int outtype,
			int jobcodeid,
			decimal payrate,
			int isdeleted,
			string clockinapprovalid,
			decimal declaredtips,
			decimal indirecttips,
			int dstinfo,
			int breaktypeid
			)
			: this()
		{
			_recordid = recordid;
			_employeeid = employeeid;
			_intime = intime;
			_intype = intype;
			_outtime = outtime;
			_outtype = outtype;
			_jobcodeid = jobcodeid;
			_payrate = payrate;
			_isdeleted = isdeleted;
			_clockinapprovalid = clockinapprovalid;
			_declaredtips = declaredtips;
			_indirecttips = indirecttips;
			_dstinfo = dstinfo;
			_breaktypeid = breaktypeid;
		}

		/// <summary>
		/// Constructor using IDictionary.
		/// </summary>
		public ClockRecord(IDictionary dictionary)
			: this()
		{
			// Missing dictionary keys fall back to zero, null or DATETIME_NULL. This differs from
			// the XmlNode constructor, which uses MinValue defaults. A missing intype therefore
			// reads as NotDefined here, but as an undefined code there.
			_recordid = DataHelper.TryGetValueFromDictionary(dictionary, "recordid", 0);
			_employeeid = DataHelper.TryGetValueFromDictionary(dictionary, "employeeid", 0);
			_intime = DataHelper.TryGetValueFromDictionary(dictionary, "intime", MxConstants.DATETIME_NULL);
			_intype = DataHelper.TryGetValueFromDictionary(dictionary, "intype", 0);
			_outtime = DataHelper.TryGetValueFromDictionary(dictionary, "outtime", MxConstants.DATETIME_NULL);
			_outtype = DataHelper.TryGetValueFromDictionary(dictionary, "outtype", 0);
			_jobcodeid = DataHelper.TryGetValueFromDictionary(dictionary, "jobcodeid", 0);
			_payrate = DataHelper.TryGetValueFromDictionary(dictionary, "payrate", decimal.Zero);
			_isdeleted = DataHelper.TryGetValueFromDictionary(dictionary, "isdeleted", 0);
			_clockinapprovalid = DataHelper.TryGetValueFromDictionary<string>(dictionary, "clockinapprovalid", null);
			_declaredtips = DataHelper.TryGetValueFromDictionary(dictionary, "declaredtips", decimal.Zero);
			_indirecttips = DataHelper.TryGetValueFromDictionary(dictionary, "indirecttips", decimal.Zero);
			_dstinfo = DataHelper.TryGetValueFromDictionary(dictionary, "dstinfo", 0);
			_breaktypeid = DataHelper.TryGetValueFromDictionary(dictionary, "breaktypeid", 0);
		}

		/// <summary>
		/// Constructor using XmlNode.
		/// </summary>
		public ClockRecord(XmlNode node)
			: this()
		{
			// Missing elements become int.MinValue or decimal.MinValue, not zero. A missing intype
			// or outtype is therefore not NotDefined, and the record is skipped only later by the
			// Enum.IsDefined check.
			_recordid = DataHelper.TryGetValueFromNode(node, "recordid", int.MinValue);
			_employeeid = DataHelper.TryGetValueFromNode(node, "employeeid", int.MinValue);
			_intime = DataHelper.TryGetValueFromNode(node, "intime", MxConstants.DATETIME_NULL);
			_intype = DataHelper.TryGetValueFromNode(node, "intype", int.MinValue);
			_outtime = DataHelper.TryGetValueFromNode(node, "outtime", MxConstants.DATETIME_NULL);
			_outtype = DataHelper.TryGetValueFromNode(node, "outtype", int.MinValue);
			_jobcodeid = DataHelper.TryGetValueFromNode(node, "jobcodeid", int.MinValue);
			_payrate = DataHelper.TryGetValueFromNode(node, "payrate", decimal.MinValue);
			_isdeleted = DataHelper.TryGetValueFromNode(node, "isdeleted", int.MinValue);
			// A missing approval id is stored as null.
			_clockinapprovalid = DataHelper.TryGetValueFromNode<string>(node, "clockinapprovalid", null);
			_declaredtips = DataHelper.TryGetValueFromNode(node, "declaredtips", decimal.MinValue);
			_indirecttips = DataHelper.TryGetValueFromNode(node, "indirecttips", decimal.MinValue);
			_dstinfo = DataHelper.TryGetValueFromNode(node, "dstinfo", int.MinValue);
			_breaktypeid = DataHelper.TryGetValueFromNode(node, "breaktypeid", int.MinValue);
		}

		#endregion

		#region DomainObject inheritance

		/// <summary>
		/// Hashtable of items
		/// </summary>
		[XmlIgnore]
		public override Dictionary<string, object> Items
		{
			get
			{
				// The dictionary is built lazily and cached until a property setter clears it. The
				// keys match the property names, in the same order as PropertyInformation.
				if (_items == null)
				{
					_items = new Dictionary<string, object>();
					_items.Add("recordid", _recordid);
					_items.Add("employeeid", _employeeid);
					_items.Add("intime", _intime);
					_items.Add("intype", _intype);
					_items.Add("outtime", _outtime);
					_items.Add("outtype", _outtype);
					_items.Add("jobcodeid", _jobcodeid);
					_items.Add("payrate", _payrate);
					_items.Add("isdeleted", _isdeleted);
					_items.Add("clockinapprovalid", _clockinapprovalid);
					_items.Add("declaredtips", _declaredtips);
					_items.Add("indirecttips", _indirecttips);
					_items.Add("dstinfo", _dstinfo);
					_items.Add("breaktypeid", _breaktypeid);
				}
				return _items;
			}
		}

		#endregion


		/// <summary>
		/// The Empty property represents a non-existent ClockRecord
		/// object.  This object can be used when you want to return a
		/// ClockRecord object from a method but do not have a ClockRecord to
		/// return (i.e. an error occurring.)
		/// </summary>
		public static ClockRecord Empty
		{
			get
			{
				// The shared instance is created on first use and the same object is returned
				// afterwards. It is built through the setters, so change notices are raised while
				// it is filled.
				if (_empty == null)
				{
					_empty = new ClockRecord();
					_empty.recordid = 0;
					_empty.employeeid = 0;
					_empty.intime = MxConstants.DATETIME_NULL;
					_empty.intype = 0;
					_empty.outtime = MxConstants.DATETIME_NULL;
					_empty.outtype = 0;
					_empty.jobcodeid = 0;
					_empty.payrate = decimal.Zero;
					_empty.isdeleted = 0;
					_empty.clockinapprovalid = null;
					_empty.declaredtips = decimal.Zero;
					_empty.indirecttips = decimal.Zero;
					_empty.dstinfo = 0;
					_empty.breaktypeid = 0;
				}
				return _empty;
			}
		}

		/// <summary>
		/// Create a PropertyInfoCollection for reflection purposes.
		/// </summary>
		public static PropertyInfoCollection PropertyInformation()
		{
			// The order of properties here follows the field order used by the constructors and by
			// Items. ReaderPropertyInformation returns this same collection.
			PropertyInfoCollection props = new PropertyInfoCollection();
			Type thisType = typeof(ClockRecord);
			// Fill in database persistent field of type int and name recordid.
			props.Add(thisType.GetProperty("recordid"));
			// Fill in database persistent field of type int and name employeeid.
			props.Add(thisType.GetProperty("employeeid"));
			// Fill in database persistent field of type DateTime and name intime.
			props.Add(thisType.GetProperty("intime"));
			// Fill in database persistent field of type int and name intype.
			props.Add(thisType.GetProperty("intype"));
			// Fill in database persistent field of type DateTime and name outtime.
			props.Add(thisType.GetProperty("outtime"));
			// Fill in database persistent field of type int and name outtype.
			props.Add(thisType.GetProperty("outtype"));
			// Fill in database persistent field of type int and name jobcodeid.
			props.Add(thisType.GetProperty("jobcodeid"));
			// Fill in database persistent field of type decimal and name payrate.
			props.Add(thisType.GetProperty("payrate"));
			// Fill in database persistent field of type int and name isdeleted.
			props.Add(thisType.GetProperty("isdeleted"));
			// Fill in database persistent field of type string and name clockinapprovalid.
			props.Add(thisType.GetProperty("clockinapprovalid"));
			// Fill in database persistent field of type decimal and name declaredtips.
			props.Add(thisType.GetProperty("declaredtips"));
			// Fill in database persistent field of type decimal and name indirecttips.
			props.Add(thisType.GetProperty("indirecttips"));
			// Fill in database persistent field of type int and name dstinfo.
			props.Add(thisType.GetProperty("dstinfo"));
			// Fill in database persistent field of type int and name breaktypeid.
			props.Add(thisType.GetProperty("breaktypeid"));
			return props;
		}

		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			PropertyInfoCollection props = PropertyInformation();
			return props;
		}

        /// <summary>
        /// In codes are odd numbers and out codes are even numbers, in pairs: 1 and 2 for a shift,
        /// 3 and 4 for a break, 5 and 6 for the automatic end-of-day entries. Zero means that side
        /// of the entry is not set.
        /// </summary>
        public enum ClockTypeIn
        {
            NotDefined = 0,
            ClockIn = 1,
            BreakIn = 3,
            AutoClockInEOD = 5
        }

        public enum ClockTypeOut
        {
            NotDefined = 0,
            ClockOut = 2,
            BreakOut = 4,
            AutoClockOutEOD = 6
        }
	}
}
