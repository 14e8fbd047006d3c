/*
 * Holds one mapping record (an id plus mapping type, code, name and category strings) as a
 * serializable EntityBase. It can be filled from explicit values, from the current row of an
 * IDataReader, or from an IDictionary. Setters raise OnPropertyChanged only when the value really
 * changes and then clear the cached Items dictionary, which the Items getter rebuilds from the
 * fields on its next read. Empty returns one shared placeholder with the same fallbacks the reader
 * and dictionary constructors use. PropertyInformation lists the five properties by reflection,
 * and LiveLinkMappingList.CreateReader uses that list.
 */
using System;
using System.Reflection;
using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Runtime.Serialization.Formatters.Binary;

using Brinofen.Common.Domain;
using Brinofen.Common.Data;

namespace Brinofen.BusinessObjects.LiveLink
{
	#region LiveLinkMapping class
	[Serializable]
	public  class LiveLinkMapping : EntityBase
	{
#region 			
		/// <summary>
		///  Variables'ın tanımlandığı bölgedir.
		/// </summary>		
		#region Private Variables
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Int64 _liveLinkMappingId;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _mappingType;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _code;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _name;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private String _category;

		/// <summary>
		/// Shared placeholder, created on the first read of Empty and reused afterwards.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static LiveLinkMapping _empty = null;
		/// <summary>
		/// Property-name to value cache filled by Items; any setter that changes a value sets it
		/// back to null.
		/// </summary>
		private Dictionary<String, Object> _items;
		#endregion
#endregion 

#region 			
		/// <summary>
		/// OnPropertyChanged event'inin tetiklendiği bölgedir.
		/// </summary>		
		#region Public Properties

		public virtual Int64 LiveLinkMappingId
		{
			set
			{
				// Only a value that differs from the stored one passes, so reassigning the same id
				// raises no event and keeps the cache.
				if ((_liveLinkMappingId == null && value != null) || (value != null && !_liveLinkMappingId.Equals(value) || value == null && _liveLinkMappingId != null)) 
				{ 
					_liveLinkMappingId = value;
					OnPropertyChanged("LiveLinkMappingId"); 
// The cache is cleared after the event is raised, so handlers reading Items during the event still
// see the old values.
_items = null;
				}
			}

			get
			{
				return _liveLinkMappingId;
			}
		}

		public virtual String MappingType
		{
			set
			{
				// Null against non-null counts as a change, and two nulls count as no change.
				// Equals runs only when both strings are non-null, and it compares ordinally with
				// case mattering, so "A" to "a" raises an event.
				if ((_mappingType == null && value != null) || (value != null && !_mappingType.Equals(value) || value == null && _mappingType != null)) 
				{ 
					_mappingType = value;
					OnPropertyChanged("MappingType"); 
_items = null;
				}
			}

			get
			{
				return _mappingType;
			}
		}

		public virtual String Code
		{
			set
			{
				if ((_code == null && value != null) || (value != null && !_code.Equals(value) || value == null && _code != null)) 
				{ 
					_code = value;
					OnPropertyChanged("Code"); 
_items = null;
				}
			}

			get
			{
				return _code;
			}
		}

		public virtual String Name
		{
			set
			{
				if ((_name == null && value != null) || (value != null && !_name.Equals(value) || value == null && _name != null)) 
				{ 
					_name = value;
					OnPropertyChanged("Name"); 
_items = null;
				}
			}

			get
			{
				return _name;
			}
		}

		public virtual String Category
		{
			set
			{
				if ((_category == null && value != null) || (value != null && !_category.Equals(value) || value == null && _category != null)) 
				{ 
					_category = value;
					OnPropertyChanged("Category"); 
_items = null;
				}
			}

			get
			{
				return _category;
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

		public LiveLinkMapping()
			: base()
		{
		}

		/// <summary>
		/// Sets fields directly, raising no PropertyChanged events.
		/// </summary>
		public LiveLinkMapping(Int64 liveLinkMappingId,String mappingType,String code,String name,String category)
			: this()
		{
			_liveLinkMappingId = liveLinkMappingId;

			_mappingType = mappingType;

			_code = code;

			_name = name;

			_category = category;


		}

		/// <summary>
		/// Reads only the current row, so the caller must already have called Read. closeAfterRead
		/// true closes the reader afterwards, which is why list loaders pass false.
		/// </summary>
		public LiveLinkMapping(IDataReader reader, bool closeAfterRead)
			: this()
		{
			// The fallback for the id equals Int64.MinValue and the string fallbacks are null,
			// matching what Empty holds.
			_liveLinkMappingId = DataHelper.TryGetValueFromReader<Int64>(reader, "LiveLinkMappingId", -9223372036854775808);
			_mappingType = DataHelper.TryGetValueFromReader<String>(reader, "MappingType", null);
			_code = DataHelper.TryGetValueFromReader<String>(reader, "Code", null);
			_name = DataHelper.TryGetValueFromReader<String>(reader, "Name", null);
			_category = DataHelper.TryGetValueFromReader<String>(reader, "Category", null);
			if (closeAfterRead)
				reader.Close();
		}
		
		/// <summary>
		/// Closes the reader after the single row it reads.
		/// </summary>
		public LiveLinkMapping(IDataReader reader)
			: this(reader, true)
		{
		}
		

		/// <summary>
		/// Same keys and fallbacks as the reader constructor, read from a dictionary.
		/// </summary>
		public LiveLinkMapping(IDictionary dictionary)
			: this()
		{
			_liveLinkMappingId = DataHelper.TryGetValueFromDictionary<Int64>(dictionary, "LiveLinkMappingId", -9223372036854775808);
			_mappingType = DataHelper.TryGetValueFromDictionary<String>(dictionary, "MappingType", null);
			_code = DataHelper.TryGetValueFromDictionary<String>(dictionary, "Code", null);
			_name = DataHelper.TryGetValueFromDictionary<String>(dictionary, "Name", null);
			_category = DataHelper.TryGetValueFromDictionary<String>(dictionary, "Category", null);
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
				// Built on the first read after construction or after a changing setter, then
				// reused.
				if (_items == null)
				{
					_items = new Dictionary<string, object>();
					_items.Add("LiveLinkMappingId", _liveLinkMappingId);
					_items.Add("MappingType", _mappingType);
					_items.Add("Code", _code);
					_items.Add("Name", _name);
					_items.Add("Category", _category);
				}
				return _items;
			}
		}
		#endregion 
#region 			
		/// <summary>
		/// Readonly public propertiler bu bölgededir.
		/// </summary>		
		

		public static LiveLinkMapping Empty
		{
			get
			{
				// Set through the setters: LiveLinkMappingId moves from 0 to Int64.MinValue and
				// raises an event, while the four strings are already null and raise none. All
				// callers receive this same object, so a change through one reference shows
				// through every other.
				if (_empty == null)
				{
					_empty = new LiveLinkMapping();
					_empty.LiveLinkMappingId = Int64.MinValue;
					_empty.MappingType = null;
					_empty.Code = null;
					_empty.Name = null;
					_empty.Category = null;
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
			// GetProperty yields null for a name it cannot find, so a renamed property must also
			// be renamed in these strings.
			RENVATEC.Utilities.PropertyInfoCollection propertyInfoList = new RENVATEC.Utilities.PropertyInfoCollection();
			Type type = typeof(LiveLinkMapping);
			propertyInfoList.Add(type.GetProperty("LiveLinkMappingId"));
			propertyInfoList.Add(type.GetProperty("MappingType"));
			propertyInfoList.Add(type.GetProperty("Code"));
			propertyInfoList.Add(type.GetProperty("Name"));
			propertyInfoList.Add(type.GetProperty("Category"));
			return propertyInfoList;
		}

		public static RENVATEC.Utilities.PropertyInfoCollection ReaderPropertyInformation()
		{
			// Same result as PropertyInformation: the five properties in the order listed there.
			return PropertyInformation();
		}

		#endregion
	}
	#endregion
}
