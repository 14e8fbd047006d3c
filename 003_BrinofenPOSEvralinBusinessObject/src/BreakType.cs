/*
 * Holds one break type record with an id, name, description, paid flag and minimum length, which
 * can be filled from explicit values, a dictionary or an XML node. Each property setter assigns
 * only when the value differs, then raises OnPropertyChanged and drops the cached Items dictionary
 * so that the next read of Items rebuilds it from the fields. A lazily created static Empty
 * instance carries Int32.MinValue as its id. The static property-information methods expose the
 * five properties by reflection, in a fixed order, for readers.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Xml;
using System.Xml.Serialization;
using RENVATEC.Utilities;
using Brinofen.Common.Domain;
using Brinofen.Common.Data;
using Brinofen.Common;



namespace Brinofen.POS.Evralin.BusinessObjects  { 
	/// <summary>
	/// BreakType Business Object
	/// </summary>
	[Serializable ]
	public class BreakType : EntityBase
	{
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _id;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _name;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _desc;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _ispaid;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _minlength;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static BreakType _empty;
		private Dictionary<string, object> _items;
		
		#region Constructors
		/// <summary>
		/// Each of the other constructors chains here first, so the base setup runs before any
		/// field is assigned.
		/// </summary>
		public BreakType() : base() {}
		/// <summary>
		/// Fields are assigned directly rather than through the setters, so no change notification
		/// is raised.
		/// </summary>
		public BreakType(int id, string name, string desc, int ispaid, int minlength) : this()
		{
			_id = id;
			_name = name;
			_desc = desc;
			_ispaid = ispaid;
			_minlength = minlength;
		}

		public BreakType(System.Collections.IDictionary dictionary) : this()
		{
			// Int32.MinValue, null and 0 are passed as the fallback values for id, the strings,
			// and ispaid and minlength.
			_id = DataHelper.TryGetValueFromDictionary(dictionary, "id", Int32.MinValue);
			_name = DataHelper.TryGetValueFromDictionary(dictionary, "name", (string)null);
			_desc = DataHelper.TryGetValueFromDictionary(dictionary, "desc", (string)null);
			_ispaid = DataHelper.TryGetValueFromDictionary(dictionary, "ispaid", (int)0);
			_minlength = DataHelper.TryGetValueFromDictionary(dictionary, "minlength", (int)0);
		}

		public BreakType(XmlNode node) : this()
		{
			_id = DataHelper.TryGetValueFromNode(node, "id", Int32.MinValue);
			_name = DataHelper.TryGetValueFromNode(node, "name", (string)null);
			_desc = DataHelper.TryGetValueFromNode(node, "desc", (string)null);
			// Unlike the dictionary constructor, this one uses Int32.MinValue rather than 0 as the
			// fallback for ispaid and minlength.
			_ispaid = DataHelper.TryGetValueFromNode(node, "ispaid", Int32.MinValue);
			_minlength = DataHelper.TryGetValueFromNode(node, "minlength", Int32.MinValue);
		}
		#endregion

		#region Interface
		[XmlIgnore]
		public override Dictionary<string, object> Items {
            get
            {
                // The dictionary is built only on the first read after construction or after a
                // setter has cleared it. Callers then receive the same instance until a property
                // changes.
                if (_items == null)
                {
                    _items = new Dictionary<string, object>();
                    _items.Add("id", _id);
                    _items.Add("name", _name);
                    _items.Add("desc", _desc);
                    _items.Add("ispaid", _ispaid);
                    _items.Add("minlength", _minlength);
                }
                return _items;
            }
		}
		
		public virtual int id {
			get {
				return _id;
			}
			set {
                // An int boxed to object is never null, so only the Equals test can pass. Setting
                // id from 5 to 5 does nothing, while setting it from 5 to 7 assigns the value,
                // raises "id" and clears the Items cache.
                if (((object)_id == null && (object)value != null)
                    || (((object)value != null) && (!_id.Equals(value)))
                    || ((object)value == null && (object)_id != null))
                {
					_id = value;
					OnPropertyChanged("id");
					// Clearing _items makes the next Items read rebuild with the new value;
					// otherwise Items would keep reporting the old one.
					_items = null;
				}
			}
		}

		public virtual string name {
			get {
				return _name;
			}
			set {
                // For strings all three tests matter: null to "x" and "x" to null both count as
                // changes. The call to _name.Equals is reached only when the first test has
                // already ruled out a null _name with a non-null value.
                if ((_name == null && value != null)
                    || ((value != null) && (!_name.Equals(value)))
                    || (value == null && _name != null))
                {
					_name = value;
					OnPropertyChanged("name");
					_items = null;
				}
			}
		}

		public virtual string desc {
			get {
				return _desc;
			}
			set {
                if ((_desc == null && value != null)
                    || ((value != null) && (!_desc.Equals(value)))
                    || (value == null && _desc != null))
                {
					_desc = value;
					OnPropertyChanged("desc");
					_items = null;
				}
			}
		}

		public virtual int ispaid {
			get {
				return _ispaid;
			}
			set {
                // This uses the same value-only comparison as id, so assigning the current value
                // raises no event.
                if (((object)_ispaid == null && (object)value != null)
                    || (((object)value != null) && (!_ispaid.Equals(value)))
                    || ((object)value == null && (object)_ispaid != null))
                {
					_ispaid = value;
					OnPropertyChanged("ispaid");
					_items = null;
				}
			}
		}

		public virtual int minlength {
			get {
				return _minlength;
			}
			set {
                if (((object)_minlength == null && (object)value != null)
                    || (((object)value != null) && (!_minlength.Equals(value)))
                    || ((object)value == null && (object)_minlength != null))
                {
					_minlength = value;
					OnPropertyChanged("minlength");
					_items = null;
				}
			}
		}

        /// <summary>
        /// Represents empty object. Defines a non database entry.
        /// </summary>
        public static BreakType Empty 
        {
            get 
            {
                // The instance is created on first access and reused afterwards. Setting id from 0
                // to Int32.MinValue raises one property-changed event, while the null and 0
                // assignments match the defaults and raise none.
                if ((EntityBase)_empty == (EntityBase)null)
                {
                    _empty = new BreakType();
                    _empty.id = Int32.MinValue;
                    _empty.name = null;
                    _empty.desc = null;
                    _empty.ispaid = 0;
                    _empty.minlength = 0;
               }
               return _empty;
            }
        }
        #endregion

        #region Static Members
 
        /// <summary>
        /// Method to retrieve globally available property Information
        /// </summary>
        public static new PropertyInfoCollection PropertyInformation() 
        {   
        
            // Each call builds a new collection, listing the properties in the same order as the
            // Items keys.
            PropertyInfoCollection pi = new PropertyInfoCollection();
            Type boType = typeof (BreakType);
            pi.Add(boType.GetProperty("id"));
            pi.Add(boType.GetProperty("name"));
            pi.Add(boType.GetProperty("desc"));
            pi.Add(boType.GetProperty("ispaid"));
            pi.Add(boType.GetProperty("minlength"));
            return pi;
        }

        // Method to return the collections reader property information
        public static new PropertyInfoCollection ReaderPropertyInformation()
        {
            // This simply used the business object property information as it is the same.
            return PropertyInformation();
        }
 		#endregion        
   	}	
}
