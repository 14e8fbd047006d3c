/*
 * Holds one meter-reading record. It has eight identifying fields (site, date, time, POS id,
 * shift, operator, sequence number and group) and 24 numbered pairs, each an int meter value with
 * a string product value. An instance can be filled directly through the full constructor, from
 * the current row of an IDataReader, or from an IDictionary. The reader and dictionary paths look
 * up keys equal to the property names and fall back to int.MinValue, short.MinValue, the
 * DATETIME_NULL constant or null. Setters act only when the value changes: they raise
 * OnPropertyChanged and drop the cached Items dictionary, which the next read rebuilds. Static
 * members give a shared Empty instance with those same sentinels and a reflection list of the 56
 * public properties in Items order.
 */
namespace Brinofen.POS.Breeze.BusinessObjects
{
	using System;
	using System.Collections.Generic;
	using System.Collections;
	using System.Collections.ObjectModel;
	using System.Configuration;
	using System.Data;
	using System.Data.SqlClient;
	using System.Diagnostics;
	using System.Data.Common;
	using System.Reflection;
	using RENVATEC.Utilities;
	using System.Xml.Serialization;
	using Brinofen.Common.Domain;
	using Brinofen.Common.Domain;
	using Brinofen.Common.Data;

	/// <summary>
	/// MeterReading Domain Class
	/// </summary>
	[Serializable]
	public class MeterReading : EntityBase
	{
#region Private Instance Variables

		/// <summary>
		/// Every backing field carries DebuggerBrowsableState.Never, so debugger windows list the
		/// public properties and not these fields. Removing the attribute changes only what the
		/// debugger shows, not how the object behaves.
		/// </summary>
		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _site;

		/// <summary>
		/// Date and time are kept in two separate DateTime fields. The reader and dictionary
		/// constructors give each its own DATETIME_NULL fallback, so one can be set while the other
		/// holds the sentinel.
		/// </summary>
		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private DateTime _date;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private DateTime _time;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _pOSId;

		/// <summary>
		/// Stored as short, and short.MinValue is the fallback when loading. A value outside the
		/// short range has to be narrowed by the caller before it reaches the constructor or
		/// setter.
		/// </summary>
		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private short _shift;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private short _operatorID;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _sequenceNumber;

		/// <summary>
		/// The only identifying field that is a reference type, so null is a legal stored value
		/// here. Null is also what the reader, dictionary and Empty paths put in when nothing is
		/// supplied.
		/// </summary>
		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _group;

		/// <summary>
		/// First of 24 int/string pairs named _meterN and _prodN. Each pair appears in the same
		/// position in the full constructor, the reader and dictionary constructors, Items, Empty
		/// and PropertyInformation, so adding or removing a pair means editing all six places in
		/// step.
		/// </summary>
		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter1;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod1;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter2;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod2;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter3;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod3;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter4;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod4;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter5;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod5;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter6;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod6;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter7;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod7;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter8;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod8;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter9;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod9;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter10;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod10;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter11;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod11;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter12;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod12;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter13;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod13;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter14;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod14;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter15;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod15;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter16;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod16;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter17;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod17;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter18;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod18;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter19;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod19;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter20;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod20;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter21;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod21;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter22;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod22;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter23;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod23;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private int _meter24;

		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private string _prod24;

		/// <summary>
		/// Lazily built cache behind Items. Every setter that changes a value sets it back to null,
		/// and the Items getter rebuilds it from the fields on the next read.
		/// </summary>
		private Dictionary<string, object> _items;

		#endregion

#region Public Properties
		/// <summary>
		/// All 56 properties follow this same shape: the getter returns the field, and the setter
		/// runs the change test, assigns, raises the event named after the property and clears the
		/// Items cache.
		/// </summary>
		public virtual int Site 
		{ 
			get 
			{ 
				return _site; 
			}
			set 
			{ 
				// For an int the two null comparisons can never be true, so the test reduces to
				// !_site.Equals(value). With _site 5 and value 5, Equals is true and nothing
				// happens, with no event and the cache kept. With value 7 the field becomes 7,
				// "Site" is raised and _items is cleared.
				if ( !(this._site == null && value == null || this._site != null && this._site.Equals( value ) && value != null)) 
				{ 
					_site = value; 
					// The field is assigned before the event is raised, so a handler that reads
					// Site sees the new value. The string must match the property name exactly for
					// listeners that filter by name.
					OnPropertyChanged( "Site" ); 
					// The cache is cleared only after OnPropertyChanged returns. A handler that
					// reads Items inside the event therefore still gets the dictionary built
					// before this change, holding the old value.
					_items = null; 
				} 
			} 
		}

		public virtual DateTime Date 
		{ 
			get 
			{ 
				return _date; 
			}
			set 
			{ 
				// DateTime.Equals compares ticks only and ignores Kind. Assigning the same instant
				// with a different Kind counts as no change: the stored Kind stays as it was and
				// no event fires.
				if ( !(this._date == null && value == null || this._date != null && this._date.Equals( value ) && value != null)) 
				{ 
					_date = value; 
					OnPropertyChanged( "Date" ); 
					_items = null; 
				} 
			} 
		}

		/// <summary>
		/// Time is stored as a full DateTime, not a TimeSpan, so its date part is kept and compared
		/// as well. Two values with the same clock time but different dates count as a change.
		/// </summary>
		public virtual DateTime Time 
		{ 
			get 
			{ 
				return _time; 
			}
			set 
			{ 
				if ( !(this._time == null && value == null || this._time != null && this._time.Equals( value ) && value != null)) 
				{ 
					_time = value; 
					OnPropertyChanged( "Time" ); 
					_items = null; 
				} 
			} 
		}

		/// <summary>
		/// Same int pattern as Site. Setting POSId to int.MinValue is accepted like any other
		/// value, so the setter does not tell a real id apart from the sentinel the loaders use.
		/// </summary>
		public virtual int POSId 
		{ 
			get 
			{ 
				return _pOSId; 
			}
			set 
			{ 
				if ( !(this._pOSId == null && value == null || this._pOSId != null && this._pOSId.Equals( value ) && value != null)) 
				{ 
					_pOSId = value; 
					OnPropertyChanged( "POSId" ); 
					_items = null; 
				} 
			} 
		}

		/// <summary>
		/// value is a short, so short.Equals(short) decides the change. Setting 2 over a stored 2
		/// fires nothing, while 3 over 2 raises "Shift".
		/// </summary>
		public virtual short Shift 
		{ 
			get 
			{ 
				return _shift; 
			}
			set 
			{ 
				if ( !(this._shift == null && value == null || this._shift != null && this._shift.Equals( value ) && value != null)) 
				{ 
					_shift = value; 
					OnPropertyChanged( "Shift" ); 
					_items = null; 
				} 
			} 
		}

		/// <summary>
		/// Same short pattern as Shift, and short.MinValue is the value used when loading finds
		/// nothing and in Empty.
		/// </summary>
		public virtual short OperatorID 
		{ 
			get 
			{ 
				return _operatorID; 
			}
			set 
			{ 
				if ( !(this._operatorID == null && value == null || this._operatorID != null && this._operatorID.Equals( value ) && value != null)) 
				{ 
					_operatorID = value; 
					OnPropertyChanged( "OperatorID" ); 
					_items = null; 
				} 
			} 
		}

		/// <summary>
		/// Same int pattern as Site; the setter places no range or ordering rule on the sequence
		/// number.
		/// </summary>
		public virtual int SequenceNumber 
		{ 
			get 
			{ 
				return _sequenceNumber; 
			}
			set 
			{ 
				if ( !(this._sequenceNumber == null && value == null || this._sequenceNumber != null && this._sequenceNumber.Equals( value ) && value != null)) 
				{ 
					_sequenceNumber = value; 
					OnPropertyChanged( "SequenceNumber" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Group 
		{ 
			get 
			{ 
				return _group; 
			}
			set 
			{ 
				// For strings the test covers four cases. Both null skips. Stored "A" with value
				// "A" skips. Stored null with value "A" assigns, because the first clause is false
				// and _group != null fails. Stored "A" with value null also assigns, because
				// Equals(null) is false, so clearing a string raises the event.
				if ( !(this._group == null && value == null || this._group != null && this._group.Equals( value ) && value != null)) 
				{ 
					_group = value; 
					OnPropertyChanged( "Group" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter1 
		{ 
			get 
			{ 
				return _meter1; 
			}
			set 
			{ 
				if ( !(this._meter1 == null && value == null || this._meter1 != null && this._meter1.Equals( value ) && value != null)) 
				{ 
					_meter1 = value; 
					OnPropertyChanged( "Meter1" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod1 
		{ 
			get 
			{ 
				return _prod1; 
			}
			set 
			{ 
				// string.Equals is ordinal and case-sensitive, so replacing "abc" with "ABC" is
				// treated as a change and raises "Prod1". Replacing "abc" with another "abc"
				// instance is not.
				if ( !(this._prod1 == null && value == null || this._prod1 != null && this._prod1.Equals( value ) && value != null)) 
				{ 
					_prod1 = value; 
					OnPropertyChanged( "Prod1" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter2 
		{ 
			get 
			{ 
				return _meter2; 
			}
			set 
			{ 
				if ( !(this._meter2 == null && value == null || this._meter2 != null && this._meter2.Equals( value ) && value != null)) 
				{ 
					_meter2 = value; 
					OnPropertyChanged( "Meter2" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod2 
		{ 
			get 
			{ 
				return _prod2; 
			}
			set 
			{ 
				if ( !(this._prod2 == null && value == null || this._prod2 != null && this._prod2.Equals( value ) && value != null)) 
				{ 
					_prod2 = value; 
					OnPropertyChanged( "Prod2" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter3 
		{ 
			get 
			{ 
				return _meter3; 
			}
			set 
			{ 
				if ( !(this._meter3 == null && value == null || this._meter3 != null && this._meter3.Equals( value ) && value != null)) 
				{ 
					_meter3 = value; 
					OnPropertyChanged( "Meter3" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod3 
		{ 
			get 
			{ 
				return _prod3; 
			}
			set 
			{ 
				if ( !(this._prod3 == null && value == null || this._prod3 != null && this._prod3.Equals( value ) && value != null)) 
				{ 
					_prod3 = value; 
					OnPropertyChanged( "Prod3" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter4 
		{ 
			get 
			{ 
				return _meter4; 
			}
			set 
			{ 
				if ( !(this._meter4 == null && value == null || this._meter4 != null && this._meter4.Equals( value ) && value != null)) 
				{ 
					_meter4 = value; 
					OnPropertyChanged( "Meter4" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod4 
		{ 
			get 
			{ 
				return _prod4; 
			}
			set 
			{ 
				if ( !(this._prod4 == null && value == null || this._prod4 != null && this._prod4.Equals( value ) && value != null)) 
				{ 
					_prod4 = value; 
					OnPropertyChanged( "Prod4" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter5 
		{ 
			get 
			{ 
				return _meter5; 
			}
			set 
			{ 
				if ( !(this._meter5 == null && value == null || this._meter5 != null && this._meter5.Equals( value ) && value != null)) 
				{ 
					_meter5 = value; 
					OnPropertyChanged( "Meter5" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod5 
		{ 
			get 
			{ 
				return _prod5; 
			}
			set 
			{ 
				if ( !(this._prod5 == null && value == null || this._prod5 != null && this._prod5.Equals( value ) && value != null)) 
				{ 
					_prod5 = value; 
					OnPropertyChanged( "Prod5" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter6 
		{ 
			get 
			{ 
				return _meter6; 
			}
			set 
			{ 
				if ( !(this._meter6 == null && value == null || this._meter6 != null && this._meter6.Equals( value ) && value != null)) 
				{ 
					_meter6 = value; 
					OnPropertyChanged( "Meter6" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod6 
		{ 
			get 
			{ 
				return _prod6; 
			}
			set 
			{ 
				if ( !(this._prod6 == null && value == null || this._prod6 != null && this._prod6.Equals( value ) && value != null)) 
				{ 
					_prod6 = value; 
					OnPropertyChanged( "Prod6" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter7 
		{ 
			get 
			{ 
				return _meter7; 
			}
			set 
			{ 
				if ( !(this._meter7 == null && value == null || this._meter7 != null && this._meter7.Equals( value ) && value != null)) 
				{ 
					_meter7 = value; 
					OnPropertyChanged( "Meter7" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod7 
		{ 
			get 
			{ 
				return _prod7; 
			}
			set 
			{ 
				if ( !(this._prod7 == null && value == null || this._prod7 != null && this._prod7.Equals( value ) && value != null)) 
				{ 
					_prod7 = value; 
					OnPropertyChanged( "Prod7" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter8 
		{ 
			get 
			{ 
				return _meter8; 
			}
			set 
			{ 
				if ( !(this._meter8 == null && value == null || this._meter8 != null && this._meter8.Equals( value ) && value != null)) 
				{ 
					_meter8 = value; 
					OnPropertyChanged( "Meter8" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod8 
		{ 
			get 
			{ 
				return _prod8; 
			}
			set 
			{ 
				if ( !(this._prod8 == null && value == null || this._prod8 != null && this._prod8.Equals( value ) && value != null)) 
				{ 
					_prod8 = value; 
					OnPropertyChanged( "Prod8" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter9 
		{ 
			get 
			{ 
				return _meter9; 
			}
			set 
			{ 
				if ( !(this._meter9 == null && value == null || this._meter9 != null && this._meter9.Equals( value ) && value != null)) 
				{ 
					_meter9 = value; 
					OnPropertyChanged( "Meter9" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod9 
		{ 
			get 
			{ 
				return _prod9; 
			}
			set 
			{ 
				if ( !(this._prod9 == null && value == null || this._prod9 != null && this._prod9.Equals( value ) && value != null)) 
				{ 
					_prod9 = value; 
					OnPropertyChanged( "Prod9" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter10 
		{ 
			get 
			{ 
				return _meter10; 
			}
			set 
			{ 
				if ( !(this._meter10 == null && value == null || this._meter10 != null && this._meter10.Equals( value ) && value != null)) 
				{ 
					_meter10 = value; 
					OnPropertyChanged( "Meter10" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod10 
		{ 
			get 
			{ 
				return _prod10; 
			}
			set 
			{ 
				if ( !(this._prod10 == null && value == null || this._prod10 != null && this._prod10.Equals( value ) && value != null)) 
				{ 
					_prod10 = value; 
					OnPropertyChanged( "Prod10" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter11 
		{ 
			get 
			{ 
				return _meter11; 
			}
			set 
			{ 
				if ( !(this._meter11 == null && value == null || this._meter11 != null && this._meter11.Equals( value ) && value != null)) 
				{ 
					_meter11 = value; 
					OnPropertyChanged( "Meter11" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod11 
		{ 
			get 
			{ 
				return _prod11; 
			}
			set 
			{ 
				if ( !(this._prod11 == null && value == null || this._prod11 != null && this._prod11.Equals( value ) && value != null)) 
				{ 
					_prod11 = value; 
					OnPropertyChanged( "Prod11" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter12 
		{ 
			get 
			{ 
				return _meter12; 
			}
			set 
			{ 
				if ( !(this._meter12 == null && value == null || this._meter12 != null && this._meter12.Equals( value ) && value != null)) 
				{ 
					_meter12 = value; 
					OnPropertyChanged( "Meter12" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod12 
		{ 
			get 
			{ 
				return _prod12; 
			}
			set 
			{ 
				if ( !(this._prod12 == null && value == null || this._prod12 != null && this._prod12.Equals( value ) && value != null)) 
				{ 
					_prod12 = value; 
					OnPropertyChanged( "Prod12" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter13 
		{ 
			get 
			{ 
				return _meter13; 
			}
			set 
			{ 
				if ( !(this._meter13 == null && value == null || this._meter13 != null && this._meter13.Equals( value ) && value != null)) 
				{ 
					_meter13 = value; 
					OnPropertyChanged( "Meter13" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod13 
		{ 
			get 
			{ 
				return _prod13; 
			}
			set 
			{ 
				if ( !(this._prod13 == null && value == null || this._prod13 != null && this._prod13.Equals( value ) && value != null)) 
				{ 
					_prod13 = value; 
					OnPropertyChanged( "Prod13" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter14 
		{ 
			get 
			{ 
				return _meter14; 
			}
			set 
			{ 
				if ( !(this._meter14 == null && value == null || this._meter14 != null && this._meter14.Equals( value ) && value != null)) 
				{ 
					_meter14 = value; 
					OnPropertyChanged( "Meter14" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod14 
		{ 
			get 
			{ 
				return _prod14; 
			}
			set 
			{ 
				if ( !(this._prod14 == null && value == null || this._prod14 != null && this._prod14.Equals( value ) && value != null)) 
				{ 
					_prod14 = value; 
					OnPropertyChanged( "Prod14" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter15 
		{ 
			get 
			{ 
				return _meter15; 
			}
			set 
			{ 
				if ( !(this._meter15 == null && value == null || this._meter15 != null && this._meter15.Equals( value ) && value != null)) 
				{ 
					_meter15 = value; 
					OnPropertyChanged( "Meter15" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod15 
		{ 
			get 
			{ 
				return _prod15; 
			}
			set 
			{ 
				if ( !(this._prod15 == null && value == null || this._prod15 != null && this._prod15.Equals( value ) && value != null)) 
				{ 
					_prod15 = value; 
					OnPropertyChanged( "Prod15" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter16 
		{ 
			get 
			{ 
				return _meter16; 
			}
			set 
			{ 
				if ( !(this._meter16 == null && value == null || this._meter16 != null && this._meter16.Equals( value ) && value != null)) 
				{ 
					_meter16 = value; 
					OnPropertyChanged( "Meter16" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod16 
		{ 
			get 
			{ 
				return _prod16; 
			}
			set 
			{ 
				if ( !(this._prod16 == null && value == null || this._prod16 != null && this._prod16.Equals( value ) && value != null)) 
				{ 
					_prod16 = value; 
					OnPropertyChanged( "Prod16" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter17 
		{ 
			get 
			{ 
				return _meter17; 
			}
			set 
			{ 
				if ( !(this._meter17 == null && value == null || this._meter17 != null && this._meter17.Equals( value ) && value != null)) 
				{ 
					_meter17 = value; 
					OnPropertyChanged( "Meter17" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod17 
		{ 
			get 
			{ 
				return _prod17; 
			}
			set 
			{ 
				if ( !(this._prod17 == null && value == null || this._prod17 != null && this._prod17.Equals( value ) && value != null)) 
				{ 
					_prod17 = value; 
					OnPropertyChanged( "Prod17" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter18 
		{ 
			get 
			{ 
				return _meter18; 
			}
			set 
			{ 
				if ( !(this._meter18 == null && value == null || this._meter18 != null && this._meter18.Equals( value ) && value != null)) 
				{ 
					_meter18 = value; 
					OnPropertyChanged( "Meter18" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod18 
		{ 
			get 
			{ 
				return _prod18; 
			}
			set 
			{ 
				if ( !(this._prod18 == null && value == null || this._prod18 != null && this._prod18.Equals( value ) && value != null)) 
				{ 
					_prod18 = value; 
					OnPropertyChanged( "Prod18" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter19 
		{ 
			get 
			{ 
				return _meter19; 
			}
			set 
			{ 
				if ( !(this._meter19 == null && value == null || this._meter19 != null && this._meter19.Equals( value ) && value != null)) 
				{ 
					_meter19 = value; 
					OnPropertyChanged( "Meter19" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod19 
		{ 
			get 
			{ 
				return _prod19; 
			}
			set 
			{ 
				if ( !(this._prod19 == null && value == null || this._prod19 != null && this._prod19.Equals( value ) && value != null)) 
				{ 
					_prod19 = value; 
					OnPropertyChanged( "Prod19" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter20 
		{ 
			get 
			{ 
				return _meter20; 
			}
			set 
			{ 
				if ( !(this._meter20 == null && value == null || this._meter20 != null && this._meter20.Equals( value ) && value != null)) 
				{ 
					_meter20 = value; 
					OnPropertyChanged( "Meter20" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod20 
		{ 
			get 
			{ 
				return _prod20; 
			}
			set 
			{ 
				if ( !(this._prod20 == null && value == null || this._prod20 != null && this._prod20.Equals( value ) && value != null)) 
				{ 
					_prod20 = value; 
					OnPropertyChanged( "Prod20" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter21 
		{ 
			get 
			{ 
				return _meter21; 
			}
			set 
			{ 
				if ( !(this._meter21 == null && value == null || this._meter21 != null && this._meter21.Equals( value ) && value != null)) 
				{ 
					_meter21 = value; 
					OnPropertyChanged( "Meter21" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod21 
		{ 
			get 
			{ 
				return _prod21; 
			}
			set 
			{ 
				if ( !(this._prod21 == null && value == null || this._prod21 != null && this._prod21.Equals( value ) && value != null)) 
				{ 
					_prod21 = value; 
					OnPropertyChanged( "Prod21" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter22 
		{ 
			get 
			{ 
				return _meter22; 
			}
			set 
			{ 
				if ( !(this._meter22 == null && value == null || this._meter22 != null && this._meter22.Equals( value ) && value != null)) 
				{ 
					_meter22 = value; 
					OnPropertyChanged( "Meter22" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod22 
		{ 
			get 
			{ 
				return _prod22; 
			}
			set 
			{ 
				if ( !(this._prod22 == null && value == null || this._prod22 != null && this._prod22.Equals( value ) && value != null)) 
				{ 
					_prod22 = value; 
					OnPropertyChanged( "Prod22" ); 
					_items = null; 
				} 
			} 
		}

		public virtual int Meter23 
		{ 
			get 
			{ 
				return _meter23; 
			}
			set 
			{ 
				if ( !(this._meter23 == null && value == null || this._meter23 != null && this._meter23.Equals( value ) && value != null)) 
				{ 
					_meter23 = value; 
					OnPropertyChanged( "Meter23" ); 
					_items = null; 
				} 
			} 
		}

		public virtual string Prod23 
		{ 
			get 
			{ 
				return _prod23; 
			}
			set 
			{ 
				if ( !(this._prod23 == null && value == null || this._prod23 != null && this._prod23.Equals( value ) && value != null)) 
				{ 
					_prod23 = value; 
					OnPropertyChanged( "Prod23" ); 
					_items = null; 
				} 
			} 
		}

		/// <summary>
		/// Last meter slot; same int change test as Meter1 through Meter23.
		/// </summary>
		public virtual int Meter24 
		{ 
			get 
			{ 
				return _meter24; 
			}
			set 
			{ 
				if ( !(this._meter24 == null && value == null || this._meter24 != null && this._meter24.Equals( value ) && value != null)) 
				{ 
					_meter24 = value; 
					OnPropertyChanged( "Meter24" ); 
					_items = null; 
				} 
			} 
		}

		/// <summary>
		/// Last product slot; same string null and equality rules as Group.
		/// </summary>
		public virtual string Prod24 
		{ 
			get 
			{ 
				return _prod24; 
			}
			set 
			{ 
				if ( !(this._prod24 == null && value == null || this._prod24 != null && this._prod24.Equals( value ) && value != null)) 
				{ 
					_prod24 = value; 
					OnPropertyChanged( "Prod24" ); 
					_items = null; 
				} 
			} 
		}

		#endregion

#region Constructors
		/// <summary>
		/// Leaves every field at its CLR default: 0, DateTime.MinValue or null. These are not the
		/// sentinels used by Empty or the loaders, so a fresh instance has Meter1 = 0 while Empty
		/// has Meter1 = int.MinValue. The other constructors chain to this one through this().
		/// </summary>
		public MeterReading()
		{
		}
		/// <summary>
		/// Constructor without primary keys
		/// </summary>
		public MeterReading(int site ,  DateTime date ,  DateTime time ,  int pOSId ,  short shift ,  short operatorID ,  int sequenceNumber ,  string group ,  int meter1 ,  string prod1 ,  int meter2 ,  string prod2 ,  int meter3 ,  string prod3 ,  int meter4 ,  string prod4 ,  int meter5 ,  string prod5 ,  int meter6 ,  string prod6 ,  int meter7 ,  string prod7 ,  int meter8 ,  string prod8 ,  int meter9 ,  string prod9 ,  int meter10 ,  string prod10 ,  int meter11 ,  string prod11 ,  int meter12 ,  string prod12 ,  int meter13 ,  string prod13 ,  int meter14 ,  string prod14 ,  int meter15 ,  string prod15 ,  int meter16 ,  string prod16 ,  int meter17 ,  string prod17 ,  int meter18 ,  string prod18 ,  int meter19 ,  string prod19 ,  int meter20 ,  string prod20 ,  int meter21 ,  string prod21 ,  int meter22 ,  string prod22 ,  int meter23 ,  string prod23 ,  int meter24 ,  string prod24 ) : this()
		{
			// Fields are written directly rather than through the setters, so building an object
			// this way raises no OnPropertyChanged. _items needs no reset because it starts null.
			this._site = site;
			this._date = date;
			this._time = time;
			this._pOSId = pOSId;
			this._shift = shift;
			this._operatorID = operatorID;
			this._sequenceNumber = sequenceNumber;
			this._group = group;
			this._meter1 = meter1;
			this._prod1 = prod1;
			this._meter2 = meter2;
			this._prod2 = prod2;
			this._meter3 = meter3;
			this._prod3 = prod3;
			this._meter4 = meter4;
			this._prod4 = prod4;
			this._meter5 = meter5;
			this._prod5 = prod5;
			this._meter6 = meter6;
			this._prod6 = prod6;
			this._meter7 = meter7;
			this._prod7 = prod7;
			this._meter8 = meter8;
			this._prod8 = prod8;
			this._meter9 = meter9;
			this._prod9 = prod9;
			this._meter10 = meter10;
			this._prod10 = prod10;
			this._meter11 = meter11;
			this._prod11 = prod11;
			this._meter12 = meter12;
			this._prod12 = prod12;
			this._meter13 = meter13;
			this._prod13 = prod13;
			this._meter14 = meter14;
			this._prod14 = prod14;
			this._meter15 = meter15;
			this._prod15 = prod15;
			this._meter16 = meter16;
			this._prod16 = prod16;
			this._meter17 = meter17;
			this._prod17 = prod17;
			this._meter18 = meter18;
			this._prod18 = prod18;
			this._meter19 = meter19;
			this._prod19 = prod19;
			this._meter20 = meter20;
			this._prod20 = prod20;
			this._meter21 = meter21;
			this._prod21 = prod21;
			this._meter22 = meter22;
			this._prod22 = prod22;
			this._meter23 = meter23;
			this._prod23 = prod23;
			this._meter24 = meter24;
			this._prod24 = prod24;
		}
		/// <summary>
		/// Fills every field from the reader's current row by column name, in the same order as the
		/// fields are declared. closeAfterRead controls whether the reader is closed afterwards.
		/// Like the full constructor, it writes fields directly and raises no change events.
		/// </summary>
		public MeterReading( IDataReader reader, bool closeAfterRead ) : this()
		{
			// Each lookup passes the column name and a fallback. The fallbacks match the values
			// Empty uses: int.MinValue and short.MinValue for numbers, DATETIME_NULL for dates and
			// null for strings.
			_site = DataHelper.TryGetValueFromReader( reader, "Site", int.MinValue );
			_date = DataHelper.TryGetValueFromReader( reader, "Date", MxConstants.DATETIME_NULL );
			_time = DataHelper.TryGetValueFromReader( reader, "Time", MxConstants.DATETIME_NULL );
			_pOSId = DataHelper.TryGetValueFromReader( reader, "POSId", int.MinValue );
			_shift = DataHelper.TryGetValueFromReader( reader, "Shift", short.MinValue );
			_operatorID = DataHelper.TryGetValueFromReader( reader, "OperatorID", short.MinValue );
			_sequenceNumber = DataHelper.TryGetValueFromReader( reader, "SequenceNumber", int.MinValue );
			// The string lookups name <string> explicitly because a bare null argument has no type
			// from which the generic type could be inferred.
			_group = DataHelper.TryGetValueFromReader<string>( reader, "Group", null );
			_meter1 = DataHelper.TryGetValueFromReader( reader, "Meter1", int.MinValue );
			_prod1 = DataHelper.TryGetValueFromReader<string>( reader, "Prod1", null );
			_meter2 = DataHelper.TryGetValueFromReader( reader, "Meter2", int.MinValue );
			_prod2 = DataHelper.TryGetValueFromReader<string>( reader, "Prod2", null );
			_meter3 = DataHelper.TryGetValueFromReader( reader, "Meter3", int.MinValue );
			_prod3 = DataHelper.TryGetValueFromReader<string>( reader, "Prod3", null );
			_meter4 = DataHelper.TryGetValueFromReader( reader, "Meter4", int.MinValue );
			_prod4 = DataHelper.TryGetValueFromReader<string>( reader, "Prod4", null );
			_meter5 = DataHelper.TryGetValueFromReader( reader, "Meter5", int.MinValue );
			_prod5 = DataHelper.TryGetValueFromReader<string>( reader, "Prod5", null );
			_meter6 = DataHelper.TryGetValueFromReader( reader, "Meter6", int.MinValue );
			_prod6 = DataHelper.TryGetValueFromReader<string>( reader, "Prod6", null );
			_meter7 = DataHelper.TryGetValueFromReader( reader, "Meter7", int.MinValue );
			_prod7 = DataHelper.TryGetValueFromReader<string>( reader, "Prod7", null );
			_meter8 = DataHelper.TryGetValueFromReader( reader, "Meter8", int.MinValue );
			_prod8 = DataHelper.TryGetValueFromReader<string>( reader, "Prod8", null );
			_meter9 = DataHelper.TryGetValueFromReader( reader, "Meter9", int.MinValue );
			_prod9 = DataHelper.TryGetValueFromReader<string>( reader, "Prod9", null );
			_meter10 = DataHelper.TryGetValueFromReader( reader, "Meter10", int.MinValue );
			_prod10 = DataHelper.TryGetValueFromReader<string>( reader, "Prod10", null );
			_meter11 = DataHelper.TryGetValueFromReader( reader, "Meter11", int.MinValue );
			_prod11 = DataHelper.TryGetValueFromReader<string>( reader, "Prod11", null );
			_meter12 = DataHelper.TryGetValueFromReader( reader, "Meter12", int.MinValue );
			_prod12 = DataHelper.TryGetValueFromReader<string>( reader, "Prod12", null );
			_meter13 = DataHelper.TryGetValueFromReader( reader, "Meter13", int.MinValue );
			_prod13 = DataHelper.TryGetValueFromReader<string>( reader, "Prod13", null );
			_meter14 = DataHelper.TryGetValueFromReader( reader, "Meter14", int.MinValue );
			_prod14 = DataHelper.TryGetValueFromReader<string>( reader, "Prod14", null );
			_meter15 = DataHelper.TryGetValueFromReader( reader, "Meter15", int.MinValue );
			_prod15 = DataHelper.TryGetValueFromReader<string>( reader, "Prod15", null );
			_meter16 = DataHelper.TryGetValueFromReader( reader, "Meter16", int.MinValue );
			_prod16 = DataHelper.TryGetValueFromReader<string>( reader, "Prod16", null );
			_meter17 = DataHelper.TryGetValueFromReader( reader, "Meter17", int.MinValue );
			_prod17 = DataHelper.TryGetValueFromReader<string>( reader, "Prod17", null );
			_meter18 = DataHelper.TryGetValueFromReader( reader, "Meter18", int.MinValue );
			_prod18 = DataHelper.TryGetValueFromReader<string>( reader, "Prod18", null );
			_meter19 = DataHelper.TryGetValueFromReader( reader, "Meter19", int.MinValue );
			_prod19 = DataHelper.TryGetValueFromReader<string>( reader, "Prod19", null );
			_meter20 = DataHelper.TryGetValueFromReader( reader, "Meter20", int.MinValue );
			_prod20 = DataHelper.TryGetValueFromReader<string>( reader, "Prod20", null );
			_meter21 = DataHelper.TryGetValueFromReader( reader, "Meter21", int.MinValue );
			_prod21 = DataHelper.TryGetValueFromReader<string>( reader, "Prod21", null );
			_meter22 = DataHelper.TryGetValueFromReader( reader, "Meter22", int.MinValue );
			_prod22 = DataHelper.TryGetValueFromReader<string>( reader, "Prod22", null );
			_meter23 = DataHelper.TryGetValueFromReader( reader, "Meter23", int.MinValue );
			_prod23 = DataHelper.TryGetValueFromReader<string>( reader, "Prod23", null );
			_meter24 = DataHelper.TryGetValueFromReader( reader, "Meter24", int.MinValue );
			_prod24 = DataHelper.TryGetValueFromReader<string>( reader, "Prod24", null );

			// The reader is closed only after every field has been read. A caller that still needs
			// the reader for more rows passes false; the single-argument constructor below always
			// passes true.
			if (closeAfterRead) 
				reader.Close();
		}

		/// <summary>
		/// Creates a new MeterReading object from an IDataReader.
		/// </summary>
		/// <param name="reader">The reader to load from.</param>
		public MeterReading( IDataReader reader ) : this( reader, true )
		{
		}

		/// <summary>
		/// Mirrors the reader constructor, but reads from a dictionary keyed by property name.
		/// These keys are the same ones Items produces, so another instance's Items dictionary has
		/// matching keys for this constructor.
		/// </summary>
		public MeterReading( IDictionary dictionary ) : this()
		{
			_site = DataHelper.TryGetValueFromDictionary( dictionary, "Site", int.MinValue );
			_date = DataHelper.TryGetValueFromDictionary( dictionary, "Date", MxConstants.DATETIME_NULL );
			_time = DataHelper.TryGetValueFromDictionary( dictionary, "Time", MxConstants.DATETIME_NULL );
			_pOSId = DataHelper.TryGetValueFromDictionary( dictionary, "POSId", int.MinValue );
			_shift = DataHelper.TryGetValueFromDictionary( dictionary, "Shift", short.MinValue );
			_operatorID = DataHelper.TryGetValueFromDictionary( dictionary, "OperatorID", short.MinValue );
			_sequenceNumber = DataHelper.TryGetValueFromDictionary( dictionary, "SequenceNumber", int.MinValue );
			_group = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Group", null );
			_meter1 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter1", int.MinValue );
			_prod1 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod1", null );
			_meter2 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter2", int.MinValue );
			_prod2 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod2", null );
			_meter3 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter3", int.MinValue );
			_prod3 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod3", null );
			_meter4 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter4", int.MinValue );
			_prod4 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod4", null );
			_meter5 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter5", int.MinValue );
			_prod5 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod5", null );
			_meter6 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter6", int.MinValue );
			_prod6 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod6", null );
			_meter7 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter7", int.MinValue );
			_prod7 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod7", null );
			_meter8 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter8", int.MinValue );
			_prod8 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod8", null );
			_meter9 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter9", int.MinValue );
			_prod9 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod9", null );
			_meter10 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter10", int.MinValue );
			_prod10 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod10", null );
			_meter11 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter11", int.MinValue );
			_prod11 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod11", null );
			_meter12 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter12", int.MinValue );
			_prod12 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod12", null );
			_meter13 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter13", int.MinValue );
			_prod13 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod13", null );
			_meter14 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter14", int.MinValue );
			_prod14 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod14", null );
			_meter15 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter15", int.MinValue );
			_prod15 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod15", null );
			_meter16 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter16", int.MinValue );
			_prod16 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod16", null );
			_meter17 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter17", int.MinValue );
			_prod17 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod17", null );
			_meter18 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter18", int.MinValue );
			_prod18 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod18", null );
			_meter19 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter19", int.MinValue );
			_prod19 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod19", null );
			_meter20 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter20", int.MinValue );
			_prod20 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod20", null );
			_meter21 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter21", int.MinValue );
			_prod21 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod21", null );
			_meter22 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter22", int.MinValue );
			_prod22 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod22", null );
			_meter23 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter23", int.MinValue );
			_prod23 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod23", null );
			_meter24 = DataHelper.TryGetValueFromDictionary( dictionary, "Meter24", int.MinValue );
			_prod24 = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Prod24", null );
		}

#endregion

#region Public Members
		/// <summary>
		/// Gets a IDictionary containing all the public properties of this domain object.
		/// </summary>
		[XmlIgnore]
		public override Dictionary<string,object> Items
		{
			// Builds the dictionary only when the cache is null, that is on first read or after
			// any setter changed a value. Later reads return the stored instance without copying.
			get
			{
				if ( this._items == null )
				{
					// The dictionary is a snapshot: the value-type fields are boxed copies taken
					// now. It follows later changes only because setters discard it. The keys are
					// all distinct, so none of these Add calls can hit a duplicate key.
					_items = new Dictionary<string, object>();
					_items.Add( "Site", this._site );
					_items.Add( "Date", this._date );
					_items.Add( "Time", this._time );
					_items.Add( "POSId", this._pOSId );
					_items.Add( "Shift", this._shift );
					_items.Add( "OperatorID", this._operatorID );
					_items.Add( "SequenceNumber", this._sequenceNumber );
					_items.Add( "Group", this._group );
					_items.Add( "Meter1", this._meter1 );
					_items.Add( "Prod1", this._prod1 );
					_items.Add( "Meter2", this._meter2 );
					_items.Add( "Prod2", this._prod2 );
					_items.Add( "Meter3", this._meter3 );
					_items.Add( "Prod3", this._prod3 );
					_items.Add( "Meter4", this._meter4 );
					_items.Add( "Prod4", this._prod4 );
					_items.Add( "Meter5", this._meter5 );
					_items.Add( "Prod5", this._prod5 );
					_items.Add( "Meter6", this._meter6 );
					_items.Add( "Prod6", this._prod6 );
					_items.Add( "Meter7", this._meter7 );
					_items.Add( "Prod7", this._prod7 );
					_items.Add( "Meter8", this._meter8 );
					_items.Add( "Prod8", this._prod8 );
					_items.Add( "Meter9", this._meter9 );
					_items.Add( "Prod9", this._prod9 );
					_items.Add( "Meter10", this._meter10 );
					_items.Add( "Prod10", this._prod10 );
					_items.Add( "Meter11", this._meter11 );
					_items.Add( "Prod11", this._prod11 );
					_items.Add( "Meter12", this._meter12 );
					_items.Add( "Prod12", this._prod12 );
					_items.Add( "Meter13", this._meter13 );
					_items.Add( "Prod13", this._prod13 );
					_items.Add( "Meter14", this._meter14 );
					_items.Add( "Prod14", this._prod14 );
					_items.Add( "Meter15", this._meter15 );
					_items.Add( "Prod15", this._prod15 );
					_items.Add( "Meter16", this._meter16 );
					_items.Add( "Prod16", this._prod16 );
					_items.Add( "Meter17", this._meter17 );
					_items.Add( "Prod17", this._prod17 );
					_items.Add( "Meter18", this._meter18 );
					_items.Add( "Prod18", this._prod18 );
					_items.Add( "Meter19", this._meter19 );
					_items.Add( "Prod19", this._prod19 );
					_items.Add( "Meter20", this._meter20 );
					_items.Add( "Prod20", this._prod20 );
					_items.Add( "Meter21", this._meter21 );
					_items.Add( "Prod21", this._prod21 );
					_items.Add( "Meter22", this._meter22 );
					_items.Add( "Prod22", this._prod22 );
					_items.Add( "Meter23", this._meter23 );
					_items.Add( "Prod23", this._prod23 );
					_items.Add( "Meter24", this._meter24 );
					_items.Add( "Prod24", this._prod24 );
				}
				// The same Dictionary object is handed to every caller until a setter clears it.
				// Any edit a caller makes to it is seen by later readers but is never written back
				// to the fields.
				return this._items;
			}
		}
#endregion

#region Static Members

		/// <summary>
		/// Backing field for the shared Empty instance, created on first access to Empty and then
		/// kept for the lifetime of the type.
		/// </summary>
		[DebuggerBrowsable( DebuggerBrowsableState.Never )]
		private static MeterReading _empty;
		/// <summary>
		/// Returns a MeterReading object with all values set to their defaults.
		/// </summary>
		public static MeterReading Empty
		{
			// Creates the instance only once; later calls return the same object.
			get
			{
				if ( _empty == null )
				{
					// The values are set through the public properties, not the fields, so each
					// real change raises OnPropertyChanged on the new object. For example, Meter1
					// goes from 0 to int.MinValue and raises "Meter1". Group stays null, so the
					// both-null case skips it and no "Group" event fires.
					_empty = new MeterReading();
					_empty.Site = int.MinValue;
					_empty.Date = MxConstants.DATETIME_NULL;
					_empty.Time = MxConstants.DATETIME_NULL;
					_empty.POSId = int.MinValue;
					_empty.Shift = short.MinValue;
					_empty.OperatorID = short.MinValue;
					_empty.SequenceNumber = int.MinValue;
					_empty.Group = null;
					_empty.Meter1 = int.MinValue;
					_empty.Prod1 = null;
					_empty.Meter2 = int.MinValue;
					_empty.Prod2 = null;
					_empty.Meter3 = int.MinValue;
					_empty.Prod3 = null;
					_empty.Meter4 = int.MinValue;
					_empty.Prod4 = null;
					_empty.Meter5 = int.MinValue;
					_empty.Prod5 = null;
					_empty.Meter6 = int.MinValue;
					_empty.Prod6 = null;
					_empty.Meter7 = int.MinValue;
					_empty.Prod7 = null;
					_empty.Meter8 = int.MinValue;
					_empty.Prod8 = null;
					_empty.Meter9 = int.MinValue;
					_empty.Prod9 = null;
					_empty.Meter10 = int.MinValue;
					_empty.Prod10 = null;
					_empty.Meter11 = int.MinValue;
					_empty.Prod11 = null;
					_empty.Meter12 = int.MinValue;
					_empty.Prod12 = null;
					_empty.Meter13 = int.MinValue;
					_empty.Prod13 = null;
					_empty.Meter14 = int.MinValue;
					_empty.Prod14 = null;
					_empty.Meter15 = int.MinValue;
					_empty.Prod15 = null;
					_empty.Meter16 = int.MinValue;
					_empty.Prod16 = null;
					_empty.Meter17 = int.MinValue;
					_empty.Prod17 = null;
					_empty.Meter18 = int.MinValue;
					_empty.Prod18 = null;
					_empty.Meter19 = int.MinValue;
					_empty.Prod19 = null;
					_empty.Meter20 = int.MinValue;
					_empty.Prod20 = null;
					_empty.Meter21 = int.MinValue;
					_empty.Prod21 = null;
					_empty.Meter22 = int.MinValue;
					_empty.Prod22 = null;
					_empty.Meter23 = int.MinValue;
					_empty.Prod23 = null;
					_empty.Meter24 = int.MinValue;
					_empty.Prod24 = null;
				}
				// Every caller receives this single instance. Setting a property on it changes
				// Empty for all other code that reads it afterwards.
				return _empty;
			}
		}

		/// <summary>
		/// Returns the PropertyInfo for each of the 56 public properties, in the same order used by
		/// Items, the constructors and Empty. A new collection is built on every call.
		/// </summary>
		public static PropertyInfoCollection PropertyInformation()
		{
			var infos = new PropertyInfoCollection();
			// The assignment shows PropertyInfoCollection is usable as a Collection<PropertyInfo>.
			// The items are added through that view and the original object is returned.
			Collection<PropertyInfo> list = infos;
			Type t = typeof( MeterReading );
			// GetProperty looks properties up by these string names and returns null when no
			// public property has that name. Renaming a property without updating its string here
			// would put a null entry in the list.
			list.Add( t.GetProperty( "Site" ) );
			list.Add( t.GetProperty( "Date" ) );
			list.Add( t.GetProperty( "Time" ) );
			list.Add( t.GetProperty( "POSId" ) );
			list.Add( t.GetProperty( "Shift" ) );
			list.Add( t.GetProperty( "OperatorID" ) );
			list.Add( t.GetProperty( "SequenceNumber" ) );
			list.Add( t.GetProperty( "Group" ) );
			list.Add( t.GetProperty( "Meter1" ) );
			list.Add( t.GetProperty( "Prod1" ) );
			list.Add( t.GetProperty( "Meter2" ) );
			list.Add( t.GetProperty( "Prod2" ) );
			list.Add( t.GetProperty( "Meter3" ) );
			list.Add( t.GetProperty( "Prod3" ) );
			list.Add( t.GetProperty( "Meter4" ) );
			list.Add( t.GetProperty( "Prod4" ) );
			list.Add( t.GetProperty( "Meter5" ) );
			list.Add( t.GetProperty( "Prod5" ) );
			list.Add( t.GetProperty( "Meter6" ) );
			list.Add( t.GetProperty( "Prod6" ) );
			list.Add( t.GetProperty( "Meter7" ) );
			list.Add( t.GetProperty( "Prod7" ) );
			list.Add( t.GetProperty( "Meter8" ) );
			list.Add( t.GetProperty( "Prod8" ) );
			list.Add( t.GetProperty( "Meter9" ) );
			list.Add( t.GetProperty( "Prod9" ) );
			list.Add( t.GetProperty( "Meter10" ) );
			list.Add( t.GetProperty( "Prod10" ) );
			list.Add( t.GetProperty( "Meter11" ) );
			list.Add( t.GetProperty( "Prod11" ) );
			list.Add( t.GetProperty( "Meter12" ) );
			list.Add( t.GetProperty( "Prod12" ) );
			list.Add( t.GetProperty( "Meter13" ) );
			list.Add( t.GetProperty( "Prod13" ) );
			list.Add( t.GetProperty( "Meter14" ) );
			list.Add( t.GetProperty( "Prod14" ) );
			list.Add( t.GetProperty( "Meter15" ) );
			list.Add( t.GetProperty( "Prod15" ) );
			list.Add( t.GetProperty( "Meter16" ) );
			list.Add( t.GetProperty( "Prod16" ) );
			list.Add( t.GetProperty( "Meter17" ) );
			list.Add( t.GetProperty( "Prod17" ) );
			list.Add( t.GetProperty( "Meter18" ) );
			list.Add( t.GetProperty( "Prod18" ) );
			list.Add( t.GetProperty( "Meter19" ) );
			list.Add( t.GetProperty( "Prod19" ) );
			list.Add( t.GetProperty( "Meter20" ) );
			list.Add( t.GetProperty( "Prod20" ) );
			list.Add( t.GetProperty( "Meter21" ) );
			list.Add( t.GetProperty( "Prod21" ) );
			list.Add( t.GetProperty( "Meter22" ) );
			list.Add( t.GetProperty( "Prod22" ) );
			list.Add( t.GetProperty( "Meter23" ) );
			list.Add( t.GetProperty( "Prod23" ) );
			list.Add( t.GetProperty( "Meter24" ) );
			list.Add( t.GetProperty( "Prod24" ) );
			return infos;
		}

		/// <summary>
		/// Gives the property list for reader-based loading. It can reuse PropertyInformation
		/// because the reader constructor uses the same names as the properties for its columns.
		/// </summary>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			// The call builds a fresh collection, so callers of this method never share one
			// instance.
			return MeterReading.PropertyInformation();
		}

#endregion
	}
}
