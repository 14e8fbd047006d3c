/*
 * Holds one clerk record (sales main id, clerk id, clerk name, business day and cashier-close
 * flag) as a serializable EntityBase. It can be filled from explicit values, from the current row
 * of an IDataReader, or from an IDictionary. Property setters raise OnPropertyChanged only on a
 * real change and then drop the cached Items dictionary, which the Items getter rebuilds lazily
 * from the fields. Empty hands out one shared placeholder whose fields hold the same fallbacks the
 * reader and dictionary constructors pass to DataHelper. PropertyInformation lists the five
 * properties by reflection, and ClerkInfoList.CreateReader uses that list.
 */
using System;
using System.Reflection;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Runtime.Serialization.Formatters.Binary;

using Brinofen.Common.Domain;
using Brinofen.Common.Data;

namespace Brinofen.BusinessObjects.LiveLink
{
	#region ClerkInfo class
	[Serializable]
	public  class ClerkInfo : EntityBase
	{
#region 			
		/// <summary>
		///  Variables'ın tanımlandığı bölgedir.
		/// </summary>		
		#region Private Variables
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int64 _salesMainId;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int32 _clerkId;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _clerkName;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _businessDay;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Boolean _isCashierClose;

		/// <summary>
		/// One shared placeholder, created on the first read of Empty and returned to every later
		/// caller.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static ClerkInfo _empty = null;
		/// <summary>
		/// Cache mapping property names to field values, filled by Items and reset to null by every
		/// setter that changes a value.
		/// </summary>
		private Dictionary<String, Object> _items;
		#endregion
#endregion 

#region 			
		/// <summary>
		/// OnPropertyChanged event'inin tetiklendiği bölgedir.
		/// </summary>		
		#region Public Properties

		public virtual Int64 SalesMainId
		{
			set
			{
				// Only a differing value gets through: setting 5 when the field already holds 5
				// raises no event and keeps the Items cache.
				if ((_salesMainId == null && value != null) || (value != null && !_salesMainId.Equals(value) || value == null && _salesMainId != null)) 
				{ 
					_salesMainId = value;
					OnPropertyChanged("SalesMainId"); 
// The event fires before the cache is cleared, so a handler that reads Items during the event
// still gets the dictionary built before the change.
_items = null;
				}
			}

			get
			{
				return _salesMainId;
			}
		}

		public virtual Int32 ClerkId
		{
			set
			{
				if ((_clerkId == null && value != null) || (value != null && !_clerkId.Equals(value) || value == null && _clerkId != null)) 
				{ 
					_clerkId = value;
					OnPropertyChanged("ClerkId"); 
_items = null;
				}
			}

			get
			{
				return _clerkId;
			}
		}

		public virtual String ClerkName
		{
			set
			{
				// A null and a non-null name count as different, and two nulls count as equal, so
				// no event fires. Equals is only called once both sides are non-null, so no null
				// dereference occurs.
				if ((_clerkName == null && value != null) || (value != null && !_clerkName.Equals(value) || value == null && _clerkName != null)) 
				{ 
					_clerkName = value;
					OnPropertyChanged("ClerkName"); 
_items = null;
				}
			}

			get
			{
				return _clerkName;
			}
		}

		public virtual DateTime BusinessDay
		{
			set
			{
				if ((_businessDay == null && value != null) || (value != null && !_businessDay.Equals(value) || value == null && _businessDay != null)) 
				{ 
					_businessDay = value;
					OnPropertyChanged("BusinessDay"); 
_items = null;
				}
			}

			get
			{
				return _businessDay;
			}
		}

		public virtual Boolean IsCashierClose
		{
			set
			{
				if ((_isCashierClose == null && value != null) || (value != null && !_isCashierClose.Equals(value) || value == null && _isCashierClose != null)) 
				{ 
					_isCashierClose = value;
					OnPropertyChanged("IsCashierClose"); 
_items = null;
				}
			}

			get
			{
				return _isCashierClose;
			}
		}

		#endregion
		//of Public Properties
#endregion 

#region 			
		/// <summary>
		/// Public constructorlar bu bölgededir.
		/// </summary>		
		#region Public Constructors

		public ClerkInfo()
			: base()
		{
		}

		/// <summary>
		/// Assigns the fields directly, so no PropertyChanged events are raised; Items is built on
		/// its first read.
		/// </summary>
		public ClerkInfo(Int64 salesMainId,Int32 clerkId,String clerkName,DateTime businessDay,Boolean isCashierClose)
			: this()
		{
			_salesMainId = salesMainId;

			_clerkId = clerkId;

			_clerkName = clerkName;

			_businessDay = businessDay;

			_isCashierClose = isCashierClose;


		}

		/// <summary>
		/// Reads only the reader's current row, so the caller must already have called Read. With
		/// closeAfterRead true the reader is closed afterwards, which is why list loaders pass
		/// false.
		/// </summary>
		public ClerkInfo(IDataReader reader, bool closeAfterRead)
			: this()
		{
			// The last argument is the fallback handed to DataHelper. The numeric ones equal
			// Int64.MinValue and Int32.MinValue, and DATETIME_NULL is also what Empty uses.
			_salesMainId = DataHelper.TryGetValueFromReader<Int64>(reader, "SalesMainId", -9223372036854775808);
			_clerkId = DataHelper.TryGetValueFromReader<Int32>(reader, "ClerkId", -2147483648);
			_clerkName = DataHelper.TryGetValueFromReader<String>(reader, "ClerkName", null);
			_businessDay = DataHelper.TryGetValueFromReader<DateTime>(reader, "BusinessDay", RENVATEC.Utilities.MxConstants.DATETIME_NULL);
			_isCashierClose = DataHelper.TryGetValueFromReader<Boolean>(reader, "IsCashierClose", false);
			if (closeAfterRead)
				reader.Close();
		}
		
		/// <summary>
		/// Closes the reader after taking one row, so it suits a single-row result only.
		/// </summary>
		public ClerkInfo(IDataReader reader)
			: this(reader, true)
		{
		}
		

		/// <summary>
		/// Uses the same keys and fallbacks as the reader constructor, taken from a dictionary
		/// instead.
		/// </summary>
		public ClerkInfo(IDictionary dictionary)
			: this()
		{
			_salesMainId = DataHelper.TryGetValueFromDictionary<Int64>(dictionary, "SalesMainId", -9223372036854775808);
			_clerkId = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "ClerkId", -2147483648);
			_clerkName = DataHelper.TryGetValueFromDictionary<String>(dictionary, "ClerkName", null);
			_businessDay = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "BusinessDay", RENVATEC.Utilities.MxConstants.DATETIME_NULL);
			_isCashierClose = DataHelper.TryGetValueFromDictionary<Boolean>(dictionary, "IsCashierClose", false);
		}

		#endregion
#endregion 

		#region Readonly Public Properties
#region 			
				
		[System.Xml.Serialization.XmlIgnore()]
		public override Dictionary<String, Object> Items
		{
			get
			{
				// Built once and reused until a setter changes a value; entries are taken from the
				// fields as they stand at build time.
				if (_items == null)
				{
					_items = new Dictionary<string, object>();
					_items.Add("SalesMainId", _salesMainId);
					_items.Add("ClerkId", _clerkId);
					_items.Add("ClerkName", _clerkName);
					_items.Add("BusinessDay", _businessDay);
					_items.Add("IsCashierClose", _isCashierClose);
				}
				return _items;
			}
		}
		#endregion 
#region 			
		/// <summary>
		/// Readonly public propertiler bu bölgededir.
		/// </summary>		
		

		public static ClerkInfo Empty
		{
			get
			{
				// Fills the placeholder through the setters. ClerkId goes from 0 to Int32.MinValue
				// and raises an event, while ClerkName and IsCashierClose already hold null and
				// false and raise none. Every caller shares this one object, so a change made
				// through one reference is seen by all.
				if (_empty == null)
				{
					_empty = new ClerkInfo();
					_empty.SalesMainId = Int64.MinValue;
					_empty.ClerkId = Int32.MinValue;
					_empty.ClerkName = null;
					_empty.BusinessDay = RENVATEC.Utilities.MxConstants.DATETIME_NULL;
					_empty.IsCashierClose = false;
				}
				return _empty;
			}
		}

		#endregion 
		#endregion

		/// <summary>
		/// Member variablelara ulaşmak için static metodlar
		/// </summary>
		#region Static Metodlar

		public static new RENVATEC.Utilities.PropertyInfoCollection PropertyInformation()
		{
			// Type.GetProperty returns null for a name it cannot find, so renaming a property
			// without updating its string here would pass null to Add.
			RENVATEC.Utilities.PropertyInfoCollection propertyInfoList = new RENVATEC.Utilities.PropertyInfoCollection();
			Type type = typeof(ClerkInfo);
			propertyInfoList.Add(type.GetProperty("SalesMainId"));
			propertyInfoList.Add(type.GetProperty("ClerkId"));
			propertyInfoList.Add(type.GetProperty("ClerkName"));
			propertyInfoList.Add(type.GetProperty("BusinessDay"));
			propertyInfoList.Add(type.GetProperty("IsCashierClose"));
			return propertyInfoList;
		}

		public static RENVATEC.Utilities.PropertyInfoCollection ReaderPropertyInformation()
		{
			// Delegates to PropertyInformation, so both return the same five properties in the
			// same order.
			return PropertyInformation();
		}

		#endregion
	}
	#endregion
}
